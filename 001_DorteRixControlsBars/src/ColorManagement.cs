/*
 * Static color helpers that lighten, darken or rescale a color by passing it through RGBHSL
 * saturation and brightness changes while keeping its own alpha, plus a clamp for opacity values.
 */
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
    internal class ColorManagement
    {
        public static Color LightenColor(Color color)
        {
            return Color.FromArgb(color.A, RGBHSL.ModifyBrightness(RGBHSL.ModifySaturation(color, 0.85), 1.15));
        }

        public static Color DarkenColor(Color color)
        {
            return Color.FromArgb(color.A, RGBHSL.ModifyBrightness(RGBHSL.ModifySaturation(color, 0.85), 0.85));
        }

        public static Color ModifyIntensity(Color color, float factor)
        {
            // The saturation factor never exceeds 1: factor 2 gives saturation 0.5 with brightness
            // 2, while factor 0.5 gives 0.5 for both.
            float SaturationFactor = factor > 1 ? 1f / factor : factor;
            return Color.FromArgb(color.A, RGBHSL.ModifyBrightness(RGBHSL.ModifySaturation(color, SaturationFactor), factor));
        }

        /// <summary>
        /// Clamps into 0–255, so 300 becomes 255 and -5 becomes 0.
        /// </summary>
        public static int ClipOpacity(int opacity)
        {
            if (opacity < 0)
                opacity = 0;
            else if (opacity > 255)
                opacity = 255;
            return opacity;
        }
    }
}
