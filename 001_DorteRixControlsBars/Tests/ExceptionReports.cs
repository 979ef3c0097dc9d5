using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars.Tests
{
   /// <summary>
   /// The exception reports the controls show while a test runs.
   /// </summary>
   internal static class ExceptionReports
   {
      /// <summary>
      /// Runs an action while a timer closes every exception report that opens, and returns the
      /// details text of each report closed.
      /// </summary>
      public static List<string> CloseDuring(Action action)
      {
         List<string> reports = new List<string>();
         using (Timer timer = new Timer())
         {
            timer.Interval = 50;
            timer.Tick += delegate
            {
               List<Form> open = new List<Form>();
               foreach (Form form in Application.OpenForms)
                  open.Add(form);
               foreach (Form form in open)
               {
                  if (form is ExceptionReportingDialog)
                  {
                     reports.Add(form.Controls.Find("textBoxDetails", false)[0].Text);
                     form.Close();
                  }
               }
            };
            timer.Start();
            action();
            timer.Stop();
         }
         return reports;
      }
   }
}
