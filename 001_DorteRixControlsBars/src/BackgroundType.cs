namespace DorteRix.Controls.Bars
{
	#region BackgroundType

	/// <summary>Enumeration of possible image types.</summary>
	public enum BackgroundType
	{
		/// <summary>No background.</summary>
		None,
		/// <summary>Solid color background.</summary>
		Solid,
		/// <summary>Background that fades between two colors.</summary>
		Faded,
		/// <summary>No background; the same value as None.</summary>
		[System.ComponentModel.Browsable(false)]
		Flat = None,
		/// <summary>Solid color background; the same value as Solid.</summary>
		[System.ComponentModel.Browsable(false)]
		SingleColor = Solid,
	}

	#endregion
}
