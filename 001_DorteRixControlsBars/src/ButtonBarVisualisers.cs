/*
 * Maps each ButtonBarStyle value to a newly created visualiser; every call returns a fresh
 * instance, so visualisers obtained here share no state with each other.
 */
#region Using Directives

using System.Drawing.Drawing2D;
using System.Windows.Forms;
using DorteRix.Controls;

#endregion
namespace DorteRix.Controls.Bars
{
    internal class ButtonBarVisualisers
    {
        #region Methods
        public static IButtonBarVisualiser GetVisualiser(ButtonBarStyle style)
        {
            IButtonBarVisualiser visualiser = null;

            switch (style)
            {
                case ButtonBarStyle.Standard:
                    visualiser = new ButtonBarVisualiserStandard();
                    break;
                case ButtonBarStyle.Explorer:
                    visualiser = new ButtonBarVisualiserExplorer();
                    break;
                case ButtonBarStyle.Office2007:
                    visualiser = new ButtonBarVisualiserOffice2007();
                    break;
                case ButtonBarStyle.Flat:
                    visualiser = new ButtonBarVisualiserFlat();
                    break;
                case ButtonBarStyle.Vista:
                    visualiser = new ButtonBarVisualiserVista();
                    break;
                case ButtonBarStyle.Funky:
                    visualiser = new ButtonBarVisualiserFunky();
                    break;
                case ButtonBarStyle.Mac:
                    visualiser = new ButtonBarVisualiserMac();
                    break;
                case ButtonBarStyle.Modern:
                    visualiser = new ButtonBarVisualiserModern();
                    break;
            }

            // A style with no matching case leaves visualiser null, and null is returned rather
            // than an exception thrown.
            return visualiser;
        }
        #endregion
    }

}
