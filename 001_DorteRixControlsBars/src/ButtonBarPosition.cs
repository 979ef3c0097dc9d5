namespace DorteRix.Controls.Bars
{
	#region ButtonBarPosition

	/// <summary>Possible positions a button bar can reside.</summary>
	public enum ButtonBarPosition
	{
		/// <summary>The button bar will be docked to the top.</summary>
		Top,
		/// <summary>The button bar will be docked to the bottom.</summary>
		Bottom,
		/// <summary>The button bar will be docked to the left.</summary>
		Left,
		/// <summary>The button bar will be docked to the right.</summary>
		Right,
		/// <summary>The button bar is not docked to a side.</summary>
		Unknown,
	}

	#endregion
}
