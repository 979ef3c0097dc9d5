namespace DorteRix.Controls.Bars
{
	#region BorderWidth

	/// <summary>Enumeration of possible border widths.</summary>
	public enum BorderWidth
	{
		/// <summary>No border.</summary>
		None = 0,
		/// <summary>A thin border.</summary>
		Thin =1,
		/// <summary>A medium (standard) border.</summary>
		Medium = 2,
		/// <summary>A thick border.</summary>
		Thick = 3,
	}

	#endregion
}
