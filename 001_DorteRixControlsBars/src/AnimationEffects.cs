/*
 * Linearly interpolates a colour, channel by channel in ARGB, or an integer opacity, from a start
 * value toward an end value at step out of numberOfSteps.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

#region DorteRix.Controls.Bars
namespace DorteRix.Controls.Bars
{
   internal class AnimationEffects
   {
      public static Color GetTransitionColor(Color start, Color end, Int32 step, Int32 numberOfSteps)
      {
         Int32 A1 = end.A - start.A;
         Int32 R1 = end.R - start.R;
         Int32 G1 = end.G - start.G;
         Int32 B1 = end.B - start.B;
         float fraction = (float) step / (float) numberOfSteps;
         return Color.FromArgb((Int32)(start.A + fraction * A1), (Int32)(start.R + fraction * R1), (Int32)(start.G + fraction * G1), (Int32)(start.B + fraction * B1));
      }

      public static Int32 GetTransitionOpacity(Int32 start, Int32 end, Int32 step, Int32 numberOfSteps)
      {
         Int32 delta = end - start;
         // Multiplication happens before integer division: start 0, end 255, step 1 of 3 gives 255
         // / 3 = 85. A numberOfSteps of zero throws DivideByZeroException.
         return start + delta * step / numberOfSteps;
      }
   }
}
#endregion
