/*
 * Shows an exception in a reporting dialog, one at a time: an exception raised while a dialog is
 * open is dropped, and the flag clears in finally even if showing fails.
 */
using System;

namespace DorteRix.Controls.Bars
{

    class ExceptionHandler
    {

        #region  Fields 

        static bool pBusyDisplayingException;

        #endregion

        #region Methods 

        public static void Process(Exception exp)
        {
			if (!pBusyDisplayingException) {
				try {
					pBusyDisplayingException = true;
					ExceptionReportingDialog dlg = new ExceptionReportingDialog(exp);
					dlg.ShowDialog();
				} finally {
					pBusyDisplayingException = false;
				}
			}
        }

        #endregion

    }

}
