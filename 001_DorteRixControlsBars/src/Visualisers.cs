/*
 * Returns the painters for a TaskBar style as a new two-element array, the title visualiser first
 * and the body visualiser second. Each call creates new instances. A style with no matching case
 * leaves the array null, so callers receive null for it. Code that indexes the result depends on
 * that title-then-body order.
 */
using System.Windows.Forms;
using System.Drawing.Design;
using System.ComponentModel.Design;

#region DorteRix.Controls.Bars
namespace DorteRix.Controls.Bars
{
   internal class Visualisers
   {
      public static ITaskBarVisualiser[] CreateVisualisers(TaskBarStyle style)
      {
         ITaskBarVisualiser[] visualisers = null;

         switch (style)
         {
            case TaskBarStyle.Classic:
               visualisers = new ITaskBarVisualiser[]
                  {
                     new TaskBarVisualiserClassicTitle(),
                     new TaskBarVisualiserClassicBody()
                  };
               break;
            case TaskBarStyle.Funky:
               visualisers = new ITaskBarVisualiser[]
                  {
                     new TaskBarVisualiserFunkyTitle(),
                     new TaskBarVisualiserFunkyBody()
                  };
               break;
            case TaskBarStyle.Mac:
               visualisers = new ITaskBarVisualiser[]
                  {
                     new TaskBarVisualiserMacTitle(),
                     new TaskBarVisualiserMacBody()
                  };
               break;
            case TaskBarStyle.Modern:
               visualisers = new ITaskBarVisualiser[]
                  {
                     new TaskBarVisualiserModernTitle(),
                     new TaskBarVisualiserModernBody()
                  };
               break;
            case TaskBarStyle.Publisher:
               visualisers = new ITaskBarVisualiser[]
                  {
                     new TaskBarVisualiserPublisherTitle(),
                     new TaskBarVisualiserPublisherBody()
                  };
               break;
            case TaskBarStyle.Windows:
               visualisers = new ITaskBarVisualiser[]
                  {
                     new TaskBarVisualiserWindowsTitle(),
                     new TaskBarVisualiserWindowsBody()
                  };
               break;
            case TaskBarStyle.WindowsXP:
               visualisers = new ITaskBarVisualiser[]
                  {
                     new TaskBarVisualiserXPStyleTitle(),
                     new TaskBarVisualiserXPStyleBody()
                  };
               break;
            case TaskBarStyle.VisualStyle:
               visualisers = new ITaskBarVisualiser[]
                  {
                     new TaskBarVisualiserVisualStyleTitle(),
                     new TaskBarVisualiserVisualStyleBody()
                  };
               break;
         }

         // Null when the style matched none of the eight cases.
         return visualisers;
      }
   }
}
#endregion
