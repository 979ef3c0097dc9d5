using System;
using System.Drawing;

namespace DorteRix.Controls.Bars
{
   /// <summary>
   /// Changes the saturation or the brightness of a colour by converting it to hue, saturation and
   /// lightness and back.
   /// </summary>
   internal static class RGBHSL
   {
      #region Methods

      /// <summary>
      /// Multiplies the saturation by the factor, clamped to 0..1; 0.85 gives a slightly greyer
      /// colour. Alpha is kept.
      /// </summary>
      public static Color ModifySaturation(Color color, double factor)
      {
         double hue, saturation, lightness;
         ToHSL(color, out hue, out saturation, out lightness);
         return FromHSL(color.A, hue, Clamp(saturation * factor), lightness);
      }

      /// <summary>
      /// Multiplies the lightness by the factor, clamped to 0..1; 1.15 lightens and 0.85 darkens.
      /// Alpha is kept.
      /// </summary>
      public static Color ModifyBrightness(Color color, double factor)
      {
         double hue, saturation, lightness;
         ToHSL(color, out hue, out saturation, out lightness);
         return FromHSL(color.A, hue, saturation, Clamp(lightness * factor));
      }

      private static double Clamp(double value)
      {
         if (value < 0.0)
            value = 0.0;
         else if (value > 1.0)
            value = 1.0;
         return value;
      }

      /// <summary>
      /// Hue is in 0..1 (a fraction of the colour circle); saturation and lightness are in 0..1.
      /// A grey has hue and saturation 0.
      /// </summary>
      private static void ToHSL(Color color, out double hue, out double saturation, out double lightness)
      {
         double red = color.R / 255.0;
         double green = color.G / 255.0;
         double blue = color.B / 255.0;

         double max = Math.Max(red, Math.Max(green, blue));
         double min = Math.Min(red, Math.Min(green, blue));
         double delta = max - min;

         lightness = (max + min) / 2.0;
         hue = 0.0;
         saturation = 0.0;

         if (delta > 0.0)
         {
            saturation = lightness <= 0.5 ? delta / (max + min) : delta / (2.0 - max - min);

            if (max == red)
               hue = (green - blue) / delta + (green < blue ? 6.0 : 0.0);
            else if (max == green)
               hue = (blue - red) / delta + 2.0;
            else
               hue = (red - green) / delta + 4.0;
            hue /= 6.0;
         }
      }

      private static Color FromHSL(int alpha, double hue, double saturation, double lightness)
      {
         double red, green, blue;

         if (saturation == 0.0)
         {
            red = green = blue = lightness;
         }
         else
         {
            double q = lightness < 0.5 ? lightness * (1.0 + saturation) : lightness + saturation - lightness * saturation;
            double p = 2.0 * lightness - q;
            red = HueToComponent(p, q, hue + 1.0 / 3.0);
            green = HueToComponent(p, q, hue);
            blue = HueToComponent(p, q, hue - 1.0 / 3.0);
         }

         return Color.FromArgb(alpha, ToByte(red), ToByte(green), ToByte(blue));
      }

      private static double HueToComponent(double p, double q, double t)
      {
         if (t < 0.0)
            t += 1.0;
         if (t > 1.0)
            t -= 1.0;
         if (t < 1.0 / 6.0)
            return p + (q - p) * 6.0 * t;
         if (t < 1.0 / 2.0)
            return q;
         if (t < 2.0 / 3.0)
            return p + (q - p) * (2.0 / 3.0 - t) * 6.0;
         return p;
      }

      private static int ToByte(double value)
      {
         return (int)Math.Round(Clamp(value) * 255.0);
      }

      #endregion
   }
}
