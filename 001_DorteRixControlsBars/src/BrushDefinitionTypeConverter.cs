/*
 * Lets the forms designer show a BrushDefinition as an expandable property and write it into
 * generated code as a constructor call. ConvertTo builds an InstanceDescriptor that names the
 * ten-argument BrushDefinition constructor and carries the current property values. ConvertFrom
 * invokes such a descriptor to rebuild the object. CreateInstance rebuilds it from the property
 * grid's edited values, keyed by property name. Exceptions in each conversion go to
 * ExceptionHandler.Process instead of propagating, so callers get null or a default instance back.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Drawing;
using System.Globalization;
using System.Reflection;

namespace DorteRix.Controls.Bars
{
  internal class BrushDefinitionTypeConverter : ExpandableObjectConverter
  {
    public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
    {
      // Accepting InstanceDescriptor lets ConvertFrom rebuild a BrushDefinition by invoking the
      // descriptor's constructor.
      if (sourceType == typeof(InstanceDescriptor))
      {
        return true;
      }
      return base.CanConvertFrom(context, sourceType);
    }

    public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
    {
      if (destinationType == typeof(InstanceDescriptor))
      {
        return true;
      }
      return base.CanConvertTo(destinationType);
    }

    public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
    {
      // Stays null when value is not a BrushDefinition or when a step throws, so those cases
      // return null.
      object result = null;

      try
      {
        BrushDefinition bi = value as BrushDefinition;
        if (bi != null)
        {
          if (destinationType == typeof(string))
          {
            // The string form is empty, so the collapsed grid row shows no text and only the
            // expanded child properties show values.
            return "";
          }
          else if (destinationType == typeof(InstanceDescriptor))
          {
            // The parameter types must match a BrushDefinition constructor in exactly this order,
            // or GetConstructor finds nothing.
            ConstructorInfo ci = typeof(BrushDefinition).GetConstructor(new Type[]{typeof(BrushStyle), typeof(Color), typeof(int),
                                                                                   typeof(Color), typeof(int),
                                                                                   typeof(FadeDirection), typeof(Color), typeof(int),
                                                                                   typeof(Color), typeof(int)});
            // The values must follow the same order as the parameter types above, position for
            // position.
            object[] arrVals = new object[]{bi.BrushStyle, bi.Color, bi.ColorOpacity, 
                                            bi.FadeColor, bi.FadeColorOpacity, 
                                            bi.FadeDirection, 
                                            bi.HotColor, bi.HotColorOpacity, 
                                            bi.HotFadeColor, bi.HotFadeColorOpacity};

            result = new InstanceDescriptor(ci, arrVals);
          }
          else
          {
            result = base.ConvertTo(context, culture, value, destinationType);
          }
        }
      }
      catch (Exception exc)
      {
        ExceptionHandler.Process(exc);
      }

      return result;
    }

    public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
    {
      object result = null;

      try
      {
        if (value is InstanceDescriptor)
        {
          InstanceDescriptor id = value as InstanceDescriptor;
          result = id.Invoke();
        }
        else
        {
          result = base.ConvertFrom(context, culture, value);
        }
      }
      catch (Exception exc)
      {
        ExceptionHandler.Process(exc);
      }

      return result;
    }

    /// <summary>
    /// Returning true makes the property grid call CreateInstance whenever a child property
    /// changes, so a new object replaces the old one.
    /// </summary>
    public override bool GetCreateInstanceSupported(ITypeDescriptorContext context)
    {
      return true;
    }

    public override object CreateInstance(ITypeDescriptorContext context, IDictionary propertyValues)
    {
      // A default instance is built first, so a missing key or failed cast still returns a usable
      // BrushDefinition.
      BrushDefinition result = new BrushDefinition();

      try
      {
        // Each key must be present; a missing key yields null, and unboxing null into Color, int
        // or an enum throws, which falls back to the default above.
        result = new BrushDefinition((BrushStyle)propertyValues["BrushStyle"], (Color)propertyValues["Color"], (int)propertyValues["ColorOpacity"],
                                       (Color)propertyValues["FadeColor"], (int)propertyValues["FadeColorOpacity"], 
                                       (FadeDirection)propertyValues["FadeDirection"], 
                                       (Color)propertyValues["HotColor"], (int)propertyValues["HotColorOpacity"], 
                                       (Color)propertyValues["HotFadeColor"], (int)propertyValues["HotFadeColorOpacity"]);
      }
      catch (Exception exc)
      {
        ExceptionHandler.Process(exc);
      }

      return result;
    }
  }
}
