namespace DorteRix.Controls.Bars
{
	#region ButtonBarStyle

	/// <summary>Enumeration of the appearance of the ButtonBar.</summary>
	public enum ButtonBarStyle
	{
		/// <summary>The ButtonBar will be rendered in the standard XP style.</summary>
		Standard,
		/// <summary>The ButtonBar will be rendered in the standard XP style.</summary>
		Explorer,
		/// <summary>The ButtonBar will be rendered in the Office 2007 style.</summary>
		Office2007,
		/// <summary>The ButtonBar will be rendered in the Vista style with gradient buttons.</summary>
		Vista,
		/// <summary>The ButtonBar will be rendered in a "funky" style where sub buttons are white in normal states, and the whole bar has rounding at the edges.</summary>
		Funky,
		/// <summary>The ButtonBar will be rendered in a "flat" style, perfect for Netscape users.</summary>
		Flat,
		/// <summary>The ButtonBar will be rendered in the Mac OS X Dock style with shading on the background of the bar and small white arch around the buttons.</summary>
		Mac,
		/// <summary>The ButtonBar will be rendered in the Modern style, with only the border restored when a button has focus.</summary>
		Modern,
	}

	#endregion
}
