using System;

namespace DorteRix.Controls.Bars
{
	/// <summary>
	/// Indicates that the property decorated with this attribute affects
	/// the visual style of the control.
	/// </summary>
	internal class StylePropertyAttribute : Attribute
	{
		/// <summary>
		/// This is a marker attribute with no data, applied to properties that change the control's
		/// look.
		/// </summary>
		public StylePropertyAttribute() : base()
		{
		}
	}
}
