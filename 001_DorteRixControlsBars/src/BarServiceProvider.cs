/*
 * Wraps a designer's service provider so that UI type editors asking for
 * IWindowsFormsEditorService get this object. Dialogs are shown modally, drop-down requests are
 * ignored, and every other service type is forwarded to the wrapped provider.
 */
using System;
using System.ComponentModel.Design;
using System.Windows.Forms.Design;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars {
  internal class BarServiceProvider : IServiceProvider, IWindowsFormsEditorService {
    private IServiceProvider pCommandPanelDesigner;

    public BarServiceProvider(IServiceProvider commandPanelDesigner) {
      pCommandPanelDesigner = commandPanelDesigner;
    }

    public object GetService(Type type) {
      if(type == typeof(IWindowsFormsEditorService)) {
        return this;
      }
      else {
        return pCommandPanelDesigner.GetService(type);
      }
    }

    /// <summary>
    /// Left empty because DropDownControl never opens anything, so there is nothing to close.
    /// </summary>
    public void CloseDropDown() {
    }

    public void DropDownControl(Control control) {
    }

    public DialogResult ShowDialog(Form dialog) {
      return dialog.ShowDialog();
    }
  }
}
