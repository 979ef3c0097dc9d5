using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// This holds static conversions between Windows Forms alignment enums and GDI+ string
    /// alignment.
    /// </summary>
    class ConversionUtilities
    {
        #region Conversion

        /// <summary>
        /// Converts the between a HorizontalAlignment value to a StringAlignment value
        /// </summary>
        /// <param name="alignment">The alignment to convert.</param>
        /// <returns>The converted alignment.</returns>
        public static StringAlignment StringAlignmentFromHorizontalAlignment(HorizontalAlignment alignment)
        {
            // Center is the result for HorizontalAlignment.Center and for any value that is not
            // Left or Right.
            StringAlignment result = StringAlignment.Center;

            if (alignment == HorizontalAlignment.Left)
            {
                result = StringAlignment.Near;
            } 
            else if (alignment == HorizontalAlignment.Right)
            {
                result = StringAlignment.Far;
            }

            return result;
        }

        #endregion
    }
}
