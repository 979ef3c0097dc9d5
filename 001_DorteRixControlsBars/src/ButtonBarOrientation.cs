namespace DorteRix.Controls.Bars
{
	#region ButtonBarOrientation

	/// <summary>Orientation of the ButtonBar items.</summary>
	internal enum ButtonBarOrientation
	{
		/// <summary>Items are put in horizontally across the bar, so when you add a new item, it will be placed right of the last added item.</summary>
		Horizontal,
		/// <summary>Items are put in vertically down the bar, so when you add a new item, it will be placed below the last added item.</summary>
		Vertical,
	}

	#endregion
}
