using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms.Design;

namespace DorteRix.Controls.Bars {

  /// <summary>
  /// FadeDirection type editor.
  /// </summary>
  internal class FadeDirectionTypeEditor : UITypeEditor {

    /// <summary>
    /// Initializes a new instance of the <see cref="FadeDirectionTypeEditor"/> class.
    /// </summary>
    public FadeDirectionTypeEditor() {
    }

    /// <summary>
    /// Gets the editor style.
    /// </summary>
    /// <param name="context">The context.</param>
    /// <returns></returns>
    public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context) {
      // The editor shows a drop-down control under the property grid instead of a modal dialog.
      return UITypeEditorEditStyle.DropDown;
    }

    /// <summary>
    /// Edits the value.
    /// </summary>
    /// <param name="context">The context.</param>
    /// <param name="provider">The provider.</param>
    /// <param name="value">The value.</param>
    /// <returns></returns>
    public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value) {
      IWindowsFormsEditorService edSvc = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));

      // A null value starts the picker at N.
      FadeDirection fadeDirection = FadeDirection.N;

      if (value != null) {
        fadeDirection = (FadeDirection)value;
      }

      FadeDirectionTypeEditorControl fadeDirectionTypeEditorControl = new FadeDirectionTypeEditorControl(edSvc, fadeDirection);
      // DropDownControl blocks until the drop-down closes, so the value read next is the user's
      // final choice.
      edSvc.DropDownControl(fadeDirectionTypeEditorControl);
      return fadeDirectionTypeEditorControl.FadeDirection;
    }
  }

}
