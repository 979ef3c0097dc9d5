namespace DorteRix.Controls.Bars
{
	#region ButtonBarTextOptions

	/// <summary>Choices for display of text on ButtonBarButtons when the ButtonBar hasn't explicitly defined the option.</summary>
	public enum ButtonBarTextOptions
	{
		/// <summary>Show text on the ButtonBarButton.</summary>
		ShowText,
		/// <summary>Show ButtonBarButton text depending on where the ButtonBarButton resides. Hide text at the top and bottom of the ButtonBar.</summary>
		ShowSelectiveText,
		/// <summary>Hide text on the ButtonBarButton.</summary>
		ShowNoText,
	}

	#endregion
}
