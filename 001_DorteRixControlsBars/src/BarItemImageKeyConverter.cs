using System;
using System.ComponentModel.Design;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// A type converter to convert image key property values to/from strings
    /// </summary>
    class BarItemImageKeyConverter : TypeConverter
    {
        #region Constants

        /// <summary>
        /// Shown in the property grid in place of an empty key; an empty key is how no image is
        /// stored.
        /// </summary>
        private const string noImageString = "(none)";

        #endregion
        #region Conversion

        /// <summary>
        /// Determines if this type converter can convert from the supplied type.
        /// </summary>
        /// <param name="context">The formatting context description.</param>
        /// <param name="sourceType">The source type.</param>
        /// <returns>True if conversion is possible.</returns>
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            // we only support string conversions
            return (sourceType == typeof(string));
        }

        /// <summary>
        /// Determines if this type converter can convert to the supplied type.
        /// </summary>
        /// <param name="context">The formatting context description.</param>
        /// <param name="destinationType">The destination type.</param>
        /// <returns>True if conversion is possible.</returns>
        public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
        {
            // we only support string conversions
            return (destinationType == typeof(string));
        }

        /// <summary>
        /// Convert the supplied object to the type supported by this converter.
        /// </summary>
        /// <param name="context">The formatting context description.</param>
        /// <param name="culture">The culture to convert to.</param>
        /// <param name="value">The value to convert.</param>
        /// <returns>A value of the supported type.</returns>
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            // default value
            object result = "";

            // convert the string
            string s = value as string;
            
            // is it valid ?
            if ((s != null) && (s != "") && (s != noImageString))
            {
                // A null value, an empty string and "(none)" all convert to the empty key.
                result = s;
            }
            
            // The string is not checked against the image list here; exclusivity comes only from
            // the standard values list.
            return result;
        }

        /// <summary>
        /// Convert the supplied object into the supplied type.
        /// </summary>
        /// <param name="context">The formatting context description.</param>
        /// <param name="culture">The culture to convert to.</param>
        /// <param name="value">The value to convert.</param>
        /// <param name="destinationType">The type to convert to.</param>
        /// <returns>The converted value.</returns>
        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            // default value
            object result = value;

            // convert string
            if (destinationType == typeof(string))
            {
                // value must not be null, since ToString is called on it without a check.
                string valueString = value.ToString();

                // The empty key is shown as "(none)" so the grid has a visible entry that
                // round-trips through ConvertFrom.
                if (valueString == "")
                {
                    result = noImageString;
                }
                else
                {
                    result = valueString;
                }
            }
                
            return result;
        }

        /// <summary>
        /// Gets a value indicating whether a list of properties from this type converter contains a standard set of values that is complete.
        /// </summary>
        /// <param name="context">The formatting context description.</param>
        /// <returns>True if the list of values is complete.</returns>
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            // Standard values are offered, and GetStandardValuesExclusive limits entry to that
            // list.
            return true;
        }

        /// <summary>
        /// Determines if the list of images will accept values outside of this list.
        /// </summary>
        /// <param name="context">The formatting context description.</param>
        /// <returns>True if all values are contained in list.</returns>
        public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
        {
            return true;
        }

        /// <summary>
        /// Gets a collection of images available to select.
        /// </summary>
        /// <param name="context">The formatting context description.</param>
        /// <returns>The collecti9on of images to select.</returns>
        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // default values
            TypeConverter.StandardValuesCollection standardValues = new TypeConverter.StandardValuesCollection(new string[] { "" });
            
            try
            {
                ImageList parentImageList = BarItemImageIndexConverter.GetParentImageList(context);

                if (parentImageList != null)
                {
                    // There is one slot per image plus a last slot for "(none)"; with 3 images the
                    // keys go to indexes 0 to 2 and "(none)" to 3.
                    string[] keys = new string[parentImageList.Images.Count + 1];

                    keys[keys.Length - 1] = noImageString;

                    for (int index = 0; index < parentImageList.Images.Count; index++)
                    {
                        // Images added without a key give an empty key here, which ConvertFrom
                        // reads as no image.
                        keys[index] = parentImageList.Images.Keys[index];
                    }

                    standardValues = new TypeConverter.StandardValuesCollection(keys);
                }
            }
            catch (Exception ex)
            {
                // On failure the default list holding only the empty key is returned.
                ExceptionHandler.Process(ex);
            }

            return standardValues;
        }

        #endregion
    }
}
