/*
 * Declares text direction, up or down, and text orientation, horizontal or vertical.
 */
namespace DorteRix.Controls.Bars {
	internal enum TextDirection : int {
		Up,
		Down,
	}


	internal enum TextOrientation : int {
		Horizontal,
		Vertical,
	}

}
