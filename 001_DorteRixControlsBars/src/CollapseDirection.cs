namespace DorteRix.Controls.Bars
{
	#region CollapseDirection

	/// <summary>Possible directions the CollapsingGroupPanel can slide to collapse or expand.</summary>
	public enum CollapseDirection
	{
		/// <summary>The CollapsingGroupPanel is hinged from the left or right edge and hidden in the direction of collapse or expansion by sliding it horizontally.</summary>
		Horizontal,
		/// <summary>The CollapsingGroupPanel is hinged from the top or bottom edge and hidden in the direction of collapse or expansion by sliding it vertically.</summary>
		Vertical,
	}

	#endregion
}
