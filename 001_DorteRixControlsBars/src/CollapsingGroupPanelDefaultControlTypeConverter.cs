/*
 * Lets a property grid edit a Control-typed property by name. The value shows as the control's
 * Name, and picking a name turns it back into a control. Both the list of choices and the lookup
 * come from a depth-first walk of the children of the control being edited (context.Instance), so
 * only its descendants can be picked, never the instance itself. The standard values are
 * exclusive, so the grid offers a fixed list rather than free text.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars {
  internal class CollapsingGroupPanelDefaultControlTypeConverter : TypeConverter {
    public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType) {
      return sourceType == typeof(string);
    }

    public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value) {
      string vControlName = value as string;
      Control vInstance = context.Instance as Control;

      // A null or empty name maps to null, which clears the property.
      if (vControlName == null || vControlName == "") {
        return null;
      }

      // Returns null when no descendant has this name; if names repeat, the first match in
      // depth-first order wins.
      return FindControl(vInstance, vControlName);
    }

    public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType) {
      return destinationType == typeof(string);
    }

    public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType) {
      // Null or a value that isn't a Control shows as an empty string, which ConvertFrom maps back
      // to null.
      Control vControl = value as Control;

      if (vControl != null) {
        return vControl.Name;
      }

      return "";
    }

    public override bool GetStandardValuesSupported(ITypeDescriptorContext context) {
      return true;
    }

    public override bool GetStandardValuesExclusive(ITypeDescriptorContext context) {
      return true;
    }

    public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context) {
      List<Control> vControls = new List<Control>();
      Control vInstance = context.Instance as Control;
      AddControls(vInstance, vControls);
      vControls.Sort(new ControlNameComparer());

      return new StandardValuesCollection(vControls);
    }

    private void AddControls(Control parentControl, List<Control> controls) {
      foreach (Control vControl in parentControl.Controls) {
        // Unnamed controls are left out of the list, but their children are still visited.
        if (vControl.Name != "") {
          controls.Add(vControl);
        }

        AddControls(vControl, controls);
      }
    }

    private Control FindControl(Control parentControl, string controlName) {
      foreach (Control vControl in parentControl.Controls) {
        if (vControl.Name == controlName) {
          return vControl;
        }

        Control vChildSearch = FindControl(vControl, controlName);
        if (vChildSearch != null) {
          return vChildSearch;
        }
      }

      return null;
    }
  }
}
