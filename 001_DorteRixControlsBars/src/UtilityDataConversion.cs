/*
 * Converts loosely typed values, often strings, to a required type and turns colours into text and
 * back. ConvertValue sends colour strings to FromString and enum strings to Enum.Parse. Any other
 * IConvertible goes to Convert.ChangeType, and everything else comes back unchanged. ToString
 * writes a named colour by name and any other colour as "R,G,B", which FromString reads back as an
 * opaque colour.
 */
using System;
using System.Drawing;

namespace DorteRix.Controls.Bars
{
    internal class UtilityDataConversion
    {
        public static object ConvertValue(Type requiredType, object value)
        {
            if (requiredType == typeof(Color) && value is string)
            {
                return FromString((string)value);
            }
            else if (requiredType.IsEnum && value is string)
            {
                // Enum.Parse here is case-sensitive and throws on a name it does not know.
                return Enum.Parse(requiredType, (string)value);
            }
            else if (value is IConvertible)
            {
                // Throws when the value cannot be converted to requiredType.
                return Convert.ChangeType(value, requiredType);
            }
            return value;
        }

        public static Color FromString(string colorString)
        {
            Color newColor;
            string[] parts = colorString.Split(',');
            // "12,34,56" becomes an opaque RGB colour. A part that is not a number makes int.Parse
            // throw, and a value outside 0 to 255 makes FromArgb throw.
            if (parts.Length == 3)
            {
                newColor = Color.FromArgb(int.Parse(parts[0]), int.Parse(parts[1]), int.Parse(parts[2]));
            }
            else if (colorString=="")
            {
                newColor = Color.Empty;
            }
            else
            {
                // Any other text is taken as a colour name.
                newColor = Color.FromName(colorString);
            }
            return newColor;
        }

        public static string ToString(Color color)
        {
            if (color.IsNamedColor)
            {
                return color.Name;
            }
            else
            {
                // Alpha is not written, so a translucent colour comes back opaque after a round
                // trip.
                return string.Format("{0},{1},{2}", color.R, color.G, color.B);
            }
        }
    }
}
