/*
 * Declares one method that attaches a Windows Forms control as the parent.
 */
using System.Windows.Forms;

namespace DorteRix.Controls.Bars {
	internal interface IChildProperty {
		void AttachParent(Control component);
	}
}
