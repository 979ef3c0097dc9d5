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
	}

	#endregion
}
