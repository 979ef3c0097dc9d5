using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars.Example
{
   internal static class Program
   {
      /// <summary>
      /// Starts the example form. Without a licence key the licensed controls refuse to be
      /// created; the host then shows that refusal.
      /// </summary>
      [STAThread]
      private static void Main()
      {
         Application.EnableVisualStyles();
         try
         {
            Application.Run(new ExampleForm());
         }
         catch (LicenseException ex)
         {
            MessageBox.Show(ex.Message, "Licence refused", MessageBoxButtons.OK, MessageBoxIcon.Stop);
         }
      }
   }
}
