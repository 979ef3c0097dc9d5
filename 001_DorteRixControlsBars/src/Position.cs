/*
 * Declares side, justification and orientation enums. Position begins with None, so each of its
 * sides is one higher than the matching Orientation value.
 */
namespace DorteRix.Controls.Bars {
	public enum Position : int {
		None,
		Top,
		Bottom,
		Left,
		Right,
	}


	public enum Justification : int {
		Left,
		Right,
		Center,
	}


	internal enum Orientation : int {
		Top,
		Bottom,
		Left,
		Right,
	}

}
