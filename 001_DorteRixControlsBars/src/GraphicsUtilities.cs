/*
 * Translates fade settings into numbers for GDI+ gradient painting and decides whether a
 * background paints anything. Three lookups turn fade enums into an angle in degrees, a position
 * fraction and an exponent. GenerateBlend builds a 21-point Blend whose factors peak at a centre
 * fraction and fall to zero at both ends, with a steepness exponent reshaping the curve. Each
 * lookup falls back to a fixed default when the enum value matches no case.
 */
using System;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Drawing;

#region DorteRix.Behaviors.Bars
namespace DorteRix.Controls.Bars
{
   internal class GraphicsUtilities
   {
      /// <summary>
      /// Angles step by 45 degrees clockwise from east, as GDI+ measures them with y pointing down,
      /// so S is 90 and N is 270; an unmatched value gives 0.
      /// </summary>
      public static float GetFadeAngle(FadeDirection nDirection)
      {
         float fAngle = 0;

         switch (nDirection)
         {
            case FadeDirection.E:
               fAngle = 0f;
               break;
            case FadeDirection.SE:
               fAngle = 45f;
               break;
            case FadeDirection.S:
               fAngle = 90f;
               break;
            case FadeDirection.SW:
               fAngle = 135f;
               break;
            case FadeDirection.W:
               fAngle = 180f;
               break;
            case FadeDirection.NW:
               fAngle = 225f;
               break;
            case FadeDirection.N:
               fAngle = 270f;
               break;
            case FadeDirection.NE:
               fAngle = 315f;
               break;
         }

         return fAngle;
      }

      /// <summary>
      /// Maps the enum onto a fraction between 0.5 and 1 in eighths; an unmatched value gives 1.
      /// </summary>
      public static Single GetFadeLocation(BackgroundFadeLocation nLocation)
      {
         Single fLocation = 1f;

         switch (nLocation)
         {
            case BackgroundFadeLocation.Middle:
               fLocation = 0.5f;
               break;
            case BackgroundFadeLocation.NearMiddle:
               fLocation = 0.625f;
               break;
            case BackgroundFadeLocation.Quarter:
               fLocation = 0.75f;
               break;
            case BackgroundFadeLocation.NearEdge:
               fLocation = 0.875f;
               break;
            case BackgroundFadeLocation.Edge:
               fLocation = 1.0f;
               break;
         }

         return fLocation;
      }

      /// <summary>
      /// Flat gives 0.05, then each step doubles from 0.5 to 16; an unmatched value gives 1.
      /// </summary>
      public static Single GetFadeGradient(BackgroundFadeGradient nGradient)
      {
         Single fGradient = 1f;

         switch (nGradient)
         {
            case BackgroundFadeGradient.Flat:
               fGradient = 0.05f;
               break;
            case BackgroundFadeGradient.VeryGentle:
               fGradient = 0.5f;
               break;
            case BackgroundFadeGradient.Gentle:
               fGradient = 1f;
               break;
            case BackgroundFadeGradient.Normal:
               fGradient = 2f;
               break;
            case BackgroundFadeGradient.Steep:
               fGradient = 4f;
               break;
            case BackgroundFadeGradient.VerySteep:
               fGradient = 8f;
               break;
            case BackgroundFadeGradient.Sheer:
               fGradient = 16f;
               break;
         }

         return fGradient;
      }

      public static System.Drawing.Drawing2D.Blend GenerateBlend(float nCentre, float nSteepness)
      {
         // Calculate the transparent color's positions.
         System.Drawing.Drawing2D.Blend nBlend = new System.Drawing.Drawing2D.Blend(21);

         // For 0% and 100% centre the middle transparent part is ignored.
         if (nCentre == 0 || nCentre == 1)
         {
            // With the centre at an end there is no inner half to split, so the 21 positions are
            // spaced evenly at 0.05 apart.
            for (int i = 0; i <= 20; i++)
            {
               nBlend.Positions[i] = i / 20f;
            }
         }
         else
         {
            // Blend positions for inner to centre.
            for (int i = 0; i < 10; i++)
            {
               // Ten equal steps from 0 up to the centre, then ten from the centre to 1; for a
               // centre of 0.25 this gives 0, 0.025, ... 0.225, 0.25, then 0.325, 0.4, ... 1.
               nBlend.Positions[i] = i * nCentre / 10f;
            }

            // Middle position.
            nBlend.Positions[10] = nCentre;

            // Blend positions for centre to outer.
            for (int i = 11; i <= 20; i++)
            {
               nBlend.Positions[i] = nCentre + (i - 10) * (1f - nCentre) / 10f;
            }
         }

         // Calculate the transparent color's opacity on positions with blend fatcors.
         for (int i = 0; i <= 20; i++)
         {
            // Precedence reads this as (position <= centre and centre != 0) or centre == 1, which
            // keeps a centre of 0 out of the left formula and a centre of 1 out of the right one,
            // each of which would divide by zero. Both formulas are parabolas equal to 1 at the
            // centre and 0 at the ends: centre 0.25, position 0.125 gives 1 - (0.125 / 0.25)^2 =
            // 0.75.
            if (nBlend.Positions[i] <= nCentre && nCentre != 0 || nCentre == 1)
            {
               nBlend.Factors[i] =
                  1 -
                  (1 / (nCentre * nCentre)) *
                  (nBlend.Positions[i] - nCentre) * (nBlend.Positions[i] - nCentre);
            }
            else
            {
               nBlend.Factors[i] =
                  1 -
                  (1 / ((1 - nCentre) * (1 - nCentre))) *
                  (nBlend.Positions[i] - nCentre) * (nBlend.Positions[i] - nCentre);
            }
         }


         // Take the steepness factor into account.
         for (int i = 0; i <= 20; i++)
         {
            // The exponent is applied only to the wider side of the centre, or to both sides when
            // the centre is exactly 0.5. Factors lie in 0 to 1, so steepness above 1 narrows the
            // peak and below 1 widens it: 0.75 raised to 2 becomes 0.5625.
            if (
               (nCentre > 0.5f && nBlend.Positions[i] <= nCentre) ||
               (nCentre < 0.5f && nBlend.Positions[i] >= nCentre) ||
               (nCentre == 0.5f))
            {
               nBlend.Factors[i] = (float)Math.Pow(nBlend.Factors[i], nSteepness);
            }
         }

         return nBlend;
      }

      /// <summary>
      /// Only a SingleColor background whose main and fade colours are both empty or fully
      /// transparent returns false. A visible SingleColor returns true, and every other type
      /// returns true.
      /// </summary>
      public static Boolean IsVisible(Background nBackground)
      {
         if (nBackground.Type == BackgroundType.SingleColor)
         {
            if (nBackground.Color == Color.Empty || nBackground.Color.A == 0)
            {
               if (nBackground.FadeColor == Color.Empty || nBackground.FadeColor.A == 0)
               {
                  return false;
               }

               return true;
            }

            return true;
         }
         else
         {
            return true;
         }
      }
   }
}
#endregion
