/*
 * Lets the property grid edit an item's image index as text and offers a drop-down of valid
 * indices. ConvertTo shows any negative index as the none text and other indices as digits, and
 * ConvertFrom turns that text back into an int. GetStandardValues gets the image count from
 * GetParentImageList. That method follows the edited item's Parent property to the owning bar and
 * reads its ImageList or ImageSmallList. When no list is found, -1 is the only choice offered.
 */
namespace DorteRix.Controls.Bars
{
    using System;
    using System.ComponentModel;
    using System.Windows.Forms;

    //
    // BAR ITEMS IMAGE INDEX CONVERTER CLASS
    //
    internal class BarItemImageIndexConverter : TypeConverter
    {
        #region Class Constants
        /// <summary>
        /// Display text for any negative index. ConvertFrom maps it, and the empty string, back to
        /// -1.
        /// </summary>
        private const string noImageString = "(none)";
        #endregion

        //
        // INSTANCE METHODS
        //
        #region Instance Methods

        #region TypeConverter Implementation
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            return sourceType == typeof(string);
        }

        public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
        {
            return destinationType == typeof(string);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            // Any value that is not a string falls through to this -1.
            object convertedValue = -1;

            string stringValue = value as String;
            if (stringValue != null)
            {
                if (stringValue == "" || stringValue == noImageString)
                {
                    convertedValue = -1;
                }
                else
                {
                    // Any other text goes to int.Parse, so text that is not a number throws a
                    // FormatException, which is not caught here.
                    convertedValue = int.Parse(stringValue);
                }
            }

            return convertedValue;
        }

        public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            // The value is unboxed as int, so anything other than a boxed int throws here. For a
            // destination other than string the result stays null; -2 becomes the none text and 4
            // becomes "4".
            int typedValue = (int)value;

            object convertedValue = null;

            if (destinationType == typeof(String))
            {
                if (typedValue < 0)
                {
                    convertedValue = noImageString;
                }
                else
                {
                    convertedValue = typedValue.ToString();
                }
            }

            return convertedValue;
        }

        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        /// <summary>
        /// Exclusive, so the grid lets the user pick only from the list built by GetStandardValues.
        /// </summary>
        public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
        {
            return true;
        }

        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // Create some default presets.
            StandardValuesCollection standardValues = new StandardValuesCollection(new int[] { -1 });

            // Then if we have an icon container, we can create values for that.
            try
            {
                ImageList imageList = GetParentImageList(context);
                if (imageList != null)
                {
                    // One extra slot holds -1. With 3 images the list becomes {0, 1, 2, -1}.
                    int[] indices = new int[imageList.Images.Count + 1];
                    for (int imageIndex = 0; imageIndex < imageList.Images.Count; imageIndex++)
                    {
                        indices[imageIndex] = imageIndex;
                    }

                    // The none image goes at the end because when it's at the beginning
                    // nothing can actually be selected.
                    indices[indices.Length - 1] = -1;
                    standardValues = new StandardValuesCollection(indices);
                }
            }
            catch (Exception exception)
            {
                // A failure while reading the parent's list goes to the shared handler, and the
                // default list holding only -1 is still returned.
                ExceptionHandler.Process(exception);
            }

            return standardValues;
        }
        #endregion

        public static ImageList GetParentImageList(ITypeDescriptorContext context)
        {
            ImageList imageList = null;

            if (context.Instance != null)
            {
                // Only a Parent property of type Bar on the edited item is looked up. Without one,
                // or with a null parent, the method returns null.
                System.Reflection.PropertyInfo parentProperty = context.Instance.GetType().GetProperty("Parent", typeof(Bar));
                if (parentProperty != null)
                {
                    object parent = parentProperty.GetValue(context.Instance, null);
                    if (parent != null)
                    {
                        // Get the value of the ImageSmallList or ImageList.
                        string imageListPropertyName = context.PropertyDescriptor.Name.Contains("Small") ? "ImageSmallList" : "ImageList";
                        // A property whose name contains Small reads the parent's ImageSmallList,
                        // and all others read its ImageList. The property is looked up by name at
                        // run time.
                        System.Reflection.PropertyInfo imageListProperty = parent.GetType().GetProperty(imageListPropertyName);
                        imageList = (ImageList)imageListProperty.GetValue(parent, null);
                    }
                }
            }

            return imageList;
        }
        #endregion
    }
}
