namespace DorteRix.Controls.Bars
{
	#region CollapsingGroupPanelImageLayout

	/// <summary>Enumeration of the possible choices for the image layout of a CollapsingGroupPanel.</summary>
	public enum CollapsingGroupPanelImageLayout
	{
		/// <summary>Center a single image.</summary>
		Central = 0,
		/// <summary>Extend above the control.</summary>
		ExtendAbove = 1,
		/// <summary>Extend below the control.</summary>
		ExtendBelow = 2,
		/// <summary>Size the control to the image.</summary>
		SizeToImage = 3,
	}

	#endregion
}
