namespace DorteRix.Controls.Bars
{
	#region BackgroundFadeGradient

	/// <summary>Gradient of a background fade.</summary>
	public enum BackgroundFadeGradient
	{
		/// <summary>Flat gradient, so the effect is a solid color</summary>
		Flat,
		/// <summary>Very gentle gradient.</summary>
		VeryGentle,
		/// <summary>Gentle gradient.</summary>
		Gentle,
		/// <summary>Normal gradient.</summary>
		Normal,
		/// <summary>Steep gradient.</summary>
		Steep,
		/// <summary>Very steep gradient.</summary>
		VerySteep,
		/// <summary>Very extreme gradient, as if the two colors were being jammed together at light speed.</summary>
		Sheer,
	}

	#endregion
}
