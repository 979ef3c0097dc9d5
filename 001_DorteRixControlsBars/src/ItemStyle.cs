/*
 * Defines public int-backed enums for side bar and task bar styles, stripe direction, tip
 * appearance and title placement.
 */
namespace DorteRix.Controls.Bars {
	#region Basic Style

	public enum SideBarStyle : int {
		Flat,
		Office2003,
		Office2007,
		Mac,
		Modern,
		Vista
	}


	public enum StripeOrientation : int {
		Vertical,
		Horizontal,
		RightDiagonal,
		LeftDiagonal
	}

	#endregion Basic Style

	#region Enums

	public enum TaskBarStyle : int {
		Classic,
		Funky,
		Mac,
		Modern,
		Publisher,
		VisualStyle,
		Windows,
		WindowsXP,
	}

	public enum TipAppearance : int {
		Standard,
		Gradient,
	}

	/// <summary>
	/// Holds three positions for each side, with the sides in the order top, right, bottom, left,
	/// so the values run from TopLeft as 0 to LeftBottom as 11.
	/// </summary>
	public enum TitlePosition : int {
		TopLeft,
		TopCenter,
		TopRight,
		RightTop,
		RightCenter,
		RightBottom,
		BottomLeft,
		BottomCenter,
		BottomRight,
		LeftTop,
		LeftCenter,
		LeftBottom
	}

	#endregion Enums
}
