namespace DorteRix.Controls.Bars
{
	#region BarSizeState

	/// <summary>Enumeration of the size state of the bar.</summary>
	internal enum BarSizeState
	{
		/// <summary>The bar is fully collapsed.</summary>
		Collapsed,
		/// <summary>The bar is currently collapsing.</summary>
		Collapsing,
		/// <summary>The bar is currently expanding.</summary>
		Expanding,
		/// <summary>The bar is fully expanded.</summary>
		Expanded,
	}

	#endregion
}
