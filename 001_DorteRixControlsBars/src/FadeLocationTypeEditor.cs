/*
 * Property-grid editor for a BackgroundFadeLocation value. It shows FadeLocationTypeEditorControl
 * as a drop-down, starting from the current value, or from Edge when the value is null. It returns
 * the control's ExtendedBackgroundFadeLocation once the drop-down closes.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars {
	class FadeLocationTypeEditor : UITypeEditor {
		public FadeLocationTypeEditor() {
		}
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context) {
			return System.Drawing.Design.UITypeEditorEditStyle.DropDown;
		}
		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value) {
			IWindowsFormsEditorService editorService = (IWindowsFormsEditorService)(provider.GetService(typeof(IWindowsFormsEditorService)));
			BackgroundFadeLocation initialSelection = BackgroundFadeLocation.Edge;
			if (value != null) {
				initialSelection = (BackgroundFadeLocation)(value);
			}
			FadeLocationTypeEditorControl control = new FadeLocationTypeEditorControl(editorService, initialSelection);
			// DropDownControl returns only after the drop-down closes, so the next line reads the
			// final selection.
			editorService.DropDownControl(control);
			return control.ExtendedBackgroundFadeLocation;
		}
	}

}
