namespace DorteRix.Controls.Bars
{
	#region ButtonStyle

	/// <summary>Enumeration of standard button styles.</summary>
	public enum ButtonStyle
	{
		/// <summary>Flat buttons typically found in simple toolbars.</summary>
		Flat,
		/// <summary>Button resembling the Mac OS X dock.</summary>
		Mac,
		/// <summary>Button that has a modern style as seen in many XP applications with toolbars.</summary>
		Modern,
		/// <summary>Button that has a Microsoft Office 2007 appearance.</summary>
		Office2007,
		/// <summary>Button that has an Outlook style, where the Outlook constant is passed to the Windows UX theme API.</summary>
		Outlook,
		/// <summary>Buttons that have rounded edges, but appear flat reminiscent of the many window title bar buttons on Microsoft Office 2003.</summary>
		Rounded,
		/// <summary>Buttons that have rounded edges, but appear flat reminiscent of the many window title bar buttons on Microsoft Office 2003.</summary>
		Standard,
		/// <summary>Glossy buttons that have a glassy appearance typical in Windows Vista.</summary>
		Vista,
	}

	#endregion
}
