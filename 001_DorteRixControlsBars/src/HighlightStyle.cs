namespace DorteRix.Controls.Bars
{
	#region HighlightStyle

	/// <summary>Visual style used to highlight an item.</summary>
	public enum HighlightStyle
	{
		/// <summary>No highlighting at all shown.</summary>
		None,
		/// <summary>Line highlight contrasted with the control's back color.</summary>
		Line,
		/// <summary>Rectangle highlight contrasted with the control's back color.</summary>
		Rectangle,
	}

	#endregion
}
