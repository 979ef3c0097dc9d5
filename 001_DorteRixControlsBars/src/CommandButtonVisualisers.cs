/*
 * Maps a ButtonStyle value to a newly created IButtonVisualiser for that style, so each call
 * yields a separate visualiser object. The CommandButton stores it and delegates its border width,
 * sub-button size and all background and adornment drawing to it.
 */
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
	/// <summary>
	/// A utility class to return an IButtonVisualiser of the correct type based
	/// on the supplied ButtonStyle.
	/// </summary>

    internal class CommandButtonVisualisers
    {
		public static IButtonVisualiser GetVisualiser(ButtonStyle style)
		{
			IButtonVisualiser vis = null;
			switch(style)
			{
			    case ButtonStyle.Outlook :
				    vis = new ButtonVisualiserOutlook();
				    break;
				case ButtonStyle.Flat :
					vis = new ButtonVisualiserFlat();
					break;
				case ButtonStyle.Rounded :
					vis = new ButtonVisualiserRounded();
					break;
				case ButtonStyle.Standard :
					vis = new ButtonVisualiserStandard();
					break;
				case ButtonStyle.Modern :
					vis = new ButtonVisualiserModern();
					break;
				case ButtonStyle.Vista :
					vis = new ButtonVisualiserVista();
					break;
				case ButtonStyle.Office2007 :
					vis = new ButtonVisualiserOffice2007();
					break;
				case ButtonStyle.Mac :
					vis = new ButtonVisualiserMac();
					break;
			}
			// A style that matches no case returns null.
			return vis;
		}
    }
}
