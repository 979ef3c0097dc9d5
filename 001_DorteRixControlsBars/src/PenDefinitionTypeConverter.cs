using System;
using System.Globalization;
using System.ComponentModel;
using System.Collections;
using System.Reflection;
using System.Windows.Forms;
using System.Drawing;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// A type converter class to convert between PenDefinition structures and the design time view of them
    /// </summary>
    class PenDefinitionTypeConverter : ExpandableObjectConverter
    {
        #region Conversion

        /// <summary>
        /// Returns whether this converter can convert an object of the given type to the type of this converter.
        /// </summary>
        /// <param name="context">Context description.</param>
        /// <param name="sourceType">The type to convert from.</param>
        /// <returns>True if the conversion is possible.</returns>
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            // InstanceDescriptor support lets the designer write pen definitions into code and
            // read them back.
            if (sourceType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor))
            {
                return true;
            }
            return base.CanConvertFrom(context, sourceType);
        }

        /// <summary>
        /// Returns whether this converter can convert the object to the specified type.
        /// </summary>
        /// <param name="context">Context description.</param>
        /// <param name="destinationType">The type to convert to.</param>
        /// <returns>True if the conversion is possible.</returns>
        public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
        {
            if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor))
            {
                return true;
            }
            return base.CanConvertTo(context, destinationType);
        }

        /// <summary>
        /// Converts the given value object to the specified type, using the specified context and culture information.
        /// </summary>
        /// <param name="context">Context description.</param>
        /// <param name="culture">Culture type to perform conversion in.</param>
        /// <param name="value">The object to convert.</param>
        /// <param name="destinationType">The type to convert to.</param>
        /// <returns>The result of the conversion if valid.</returns>
        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            // The result stays null when the value is not a PenDefinition or the conversion
            // throws.
            object result = null;

            PenDefinition penDefinition = value as PenDefinition;

            try
            {                
                if (penDefinition != null)
                {
                    // Convert to string
                    if (destinationType == typeof(String))
                    {
                        // The grid shows an empty string for the collapsed pen; its Color and
                        // Opacity are edited as expandable sub-properties.
                        result = "";
                    }
                    else
                    {
                        // Convert to code declaration
                        if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor))
                        {
                            // This needs a public PenDefinition constructor taking (Color, int) in
                            // that order. The args below must match that order.
                            ConstructorInfo	ci = typeof(PenDefinition).GetConstructor(new Type[] { typeof(Color), typeof(int) });
                            object[] args = new object[] { penDefinition.Color, penDefinition.Opacity };

                            result = new System.ComponentModel.Design.Serialization.InstanceDescriptor(ci, args);
                        }
                        else
                        {
                            // Default to base implementation
                            result = base.ConvertTo(context, culture, value, destinationType);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }

            return result;
        }

        /// <summary>
        /// Converts the given value object to the type of this converter, using the specified context and culture information.
        /// </summary>
        /// <param name="context">Context description.</param>
        /// <param name="culture">Culture type to perform conversion in.</param>
        /// <param name="value">The object to convert.</param>
        /// <returns>The result of the conversion if valid.</returns>
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            object result = null;

            try
            {
                // Is this reversing the conversion
                if (value is System.ComponentModel.Design.Serialization.InstanceDescriptor)
                {
                    System.ComponentModel.Design.Serialization.InstanceDescriptor	id = value as System.ComponentModel.Design.Serialization.InstanceDescriptor;                    
                    // Invoke runs the constructor that the descriptor holds to rebuild the
                    // PenDefinition.
                    result = id.Invoke();
                }
                else
                {
                    // Default to base implementation
                    result = base.ConvertFrom(context, culture, value);
                }
            }
            catch (Exception ex)
            {
                // Errors are passed to the handler and null is returned, not thrown to the
                // designer.
                ExceptionHandler.Process(ex);
            }

            return result;
        }

        #endregion
        #region Creation

        /// <summary>
        /// Designer class if creating new instance from changed properties.
        /// </summary>
        /// <param name="context">Context.</param>
        /// <returns>True since this class does support the CreateInstance method.</returns>
        public override bool GetCreateInstanceSupported(ITypeDescriptorContext context)
        {
            // This makes the grid call CreateInstance to build a new pen whenever a sub-property
            // changes.
            return true;
        }

        /// <summary>
        /// Creates an instance of PenDefinition from the supplied property value collection.
        /// </summary>
        /// <param name="context">Context description.</param>
        /// <param name="propertyValues">Collection of required properties.</param>
        /// <returns>New instance of PenDefinition.</returns>
        public override object CreateInstance(ITypeDescriptorContext context, System.Collections.IDictionary propertyValues)
        {
            // Create a row to set
            PenDefinition newPen = new PenDefinition();

            try
            {
                // Create new instance from collection of modified properties
                newPen = new PenDefinition();
                // The dictionary keys must match the property names exactly. If a key is missing
                // or a cast fails, the handler is called and the pen returns with only the values
                // set so far.
                newPen.Color = (Color)propertyValues["Color"];
                newPen.Opacity = (int)propertyValues["Opacity"];
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }

            // Return new item
            return newPen;
        }

        #endregion
    }
}
