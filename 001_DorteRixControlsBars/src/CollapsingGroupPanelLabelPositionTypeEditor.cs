/*
 * Shows a drop-down picker in the property grid for choosing a CollapsingGroupPanel label
 * position. EditValue starts from the current value, or LeftCenter when it is null, hosts the
 * picker through the editor service and returns whatever position the picker holds once the
 * drop-down closes.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace DorteRix.Controls.Bars
{
  //  Display a drop-down label position editor
  //
  internal class CollapsingGroupPanelLabelPositionTypeEditor : UITypeEditor
  {
    public CollapsingGroupPanelLabelPositionTypeEditor() : base()
    {
    }

    public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
    {
      return UITypeEditorEditStyle.DropDown;
    }

    public override System.Object EditValue(System.ComponentModel.ITypeDescriptorContext context,
      IServiceProvider provider, Object value)
    {
      IWindowsFormsEditorService edSvc = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
      CollapsingGroupPanelLabelPosition position = CollapsingGroupPanelLabelPosition.LeftCenter;
      if (value != null)
      {
        position = (CollapsingGroupPanelLabelPosition)value;
      }

      // Because of the 'as' cast, the picker receives null when the edited object is not a
      // CollapsingGroupPanel.
      CollapsingGroupControlLabelPositionTypeEditorControl lfBox =
        new CollapsingGroupControlLabelPositionTypeEditorControl(edSvc, (context.Instance as CollapsingGroupPanel), position);
      // DropDownControl blocks until the drop-down closes, so the LabelPosition read next is the
      // user's final choice.
      edSvc.DropDownControl(lfBox);

      return lfBox.LabelPosition;
    }
  }
}
