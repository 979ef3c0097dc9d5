/*
 * Declares expand and collapse states, including the two in transition, and eight edge and corner
 * size modes.
 */
namespace DorteRix.Controls.Bars {
	internal enum SizeState : int {
		Collapsed,
		Expanding,
		Expanded,
		Collapsing,
	}


	internal enum SizeMode : int {
		Top,
		Bottom,
		Left,
		Right,
		TopLeft,
		TopRight,
		BottomLeft,
		BottomRight,
	}

}
