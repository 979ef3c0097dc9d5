namespace DorteRix.Controls.Bars
{
	#region CollapseMode

	/// <summary>Enumeration of the modes of a collapsing group control.</summary>
	public enum CollapseMode
	{
		/// <summary>The collapsing group control will not collaps or expand. Useful if you are writing your own logic.</summary>
		None,
		/// <summary>The collapsing group control will only collapse or expand when you click the top of the group control.</summary>
		Manual,
		/// <summary>The collapsing group control will automatically collapse or expand when the mouse moves over the top of the control.</summary>
		Automatic,
		/// <summary>The collapsing group control will automatically expand when the mouse moves over the top of the control.</summary>
		AutomaticExpand,
		/// <summary>The collapsing group control will automatically collapse when the mouse leave the top of the control.</summary>
		AutomaticCollapse,
	}

	#endregion
}
