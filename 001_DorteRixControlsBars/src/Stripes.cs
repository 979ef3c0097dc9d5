/*
 * Draws parallel stripes of equal width and spacing across a rectangle, optionally clipped to a
 * path. The constructor fixes the geometry and builds a single pen, solid or gradient, whose
 * colours are scaled by an opacity. Draw then repeats that pen along the chosen orientation.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System;

namespace DorteRix.Controls.Bars
{

    class Stripes
    {

        #region  Fields 

        private int pX;

        private int pY;

        private int pWidth;

        private int pHeight;

        private int pStripeWidth;

        private int pStripeSpace;

        private StripeOrientation pOrientation;

        GraphicsPath pPath;

        private Pen pPen;

        #endregion

        #region  Constructors 

        public Stripes(GraphicsPath nPath, BackgroundType nBackground, FadeDirection nGradientDirection, BackgroundFadeLocation nGradientEndLocation, BackgroundFadeGradient nFadeGradient, Color nColor, Color nGradientColor, int nOpacity, StripeOrientation nOrientation, int nStripeWidth, int nStripeSpace, int nX, int nY, int nWidth, int nHeight)
        {
            // setup individual stripe properties
            pX = nX;
            pY = nY;
            pWidth = nWidth;
            pHeight = nHeight;
            pStripeWidth = nStripeWidth;
            pStripeSpace = nStripeSpace;
            pOrientation = nOrientation;
            pPath = nPath;
            // Scales alpha by an opacity of 0 to 255: an opacity of 128 on a colour with alpha 255
            // gives (128 * 255) / 255 = 128.
            nColor = Color.FromArgb((nOpacity * nColor.A) / 255, nColor);
            nGradientColor = Color.FromArgb((nOpacity * nGradientColor.A) / 255, nGradientColor);
            // setup stripe brush
            if (nBackground == BackgroundType.Faded)
            {
                // The gradient spans the target rectangle grown by one pixel on each side; a 100
                // by 20 area at 0,0 gives a brush rectangle at -1,-1 of 102 by 22.
                LinearGradientBrush linearBrush = new LinearGradientBrush(new Rectangle(nX - 1, nY - 1, nWidth + 2, nHeight + 2), nColor, nGradientColor, GraphicsUtilities.GetFadeAngle(nGradientDirection), false);
                linearBrush.Blend = GraphicsUtilities.GenerateBlend(GraphicsUtilities.GetFadeLocation(nGradientEndLocation), GraphicsUtilities.GetFadeGradient(nFadeGradient));
                // The pen is as wide as a stripe, so each line drawn is one whole stripe.
                pPen = new Pen(linearBrush, nStripeWidth);
            }
            else
            {
                pPen = new Pen(nColor, nStripeWidth);
            }
            pPen.EndCap = LineCap.Flat;
        }

        #endregion

        #region  Methods 

        public void Draw(Graphics nGraphics)
        {
            if (pPath != null)
            {
                // Without a path nothing is clipped, and diagonal lines, which start and end a
                // stripe width outside the rectangle, are drawn in full.
                nGraphics.SetClip(pPath);
            }
            if (pOrientation == StripeOrientation.Horizontal)
            {
                // The step is stripe width plus space: width 2, space 3 and height 12 put lines at
                // offsets 0, 5 and 10.
                for (int index = 0;
                        index < pHeight;
                        index += (pStripeWidth + pStripeSpace))
                {
                    nGraphics.DrawLine(pPen, pX, pY + index, pX + pWidth, pY + index);
                }
            }
            else if (pOrientation == StripeOrientation.Vertical)
            {
                for (int index = 0;
                        index < pWidth;
                        index += (pStripeWidth + pStripeSpace))
                {
                    nGraphics.DrawLine(pPen, pX + index, pY, pX + index, pY + pHeight);
                }
            }
            else if (pOrientation == StripeOrientation.RightDiagonal)
            {
                int val1 = 0;
                int val2 = 0;
                // Step between diagonals: width 2 and space 2 give ceil(1.4 * 4) = ceil(5.6) = 6.
                int inc = (int)Math.Ceiling(1.4 * (pStripeWidth + pStripeSpace));
                int max = pWidth + pHeight;
                for (val1 = 0; val1 < max; val1 += inc)
                {
                    // Each line joins the left edge, val2 below the top, to the top edge, val1
                    // right of the left. Both grow together, so the lines stay parallel until
                    // width plus height covers the far corner.
                    nGraphics.DrawLine(pPen, pX - pStripeWidth, pY + val2 + pStripeWidth, pX + val1 + pStripeWidth, pY - pStripeWidth);
                    val2 += inc;
                }
            }
            else if (pOrientation == StripeOrientation.LeftDiagonal)
            {
                int val1 = pWidth;
                int val2 = 0;
                int inc = (int)Math.Ceiling(1.4 * (pStripeWidth + pStripeSpace));
                int max = pHeight + pStripeWidth;
                // val1 runs from the right end of the top edge leftwards past zero and stops after
                // passing minus (height + stripe width), so the lower-left area is covered too.
                for (val1 = pWidth; val1 >= -max; val1 -= inc)
                {
                    nGraphics.DrawLine(pPen, pX + val1 - pStripeWidth, pY - pStripeWidth, pX + pWidth + pStripeWidth, pY + val2 + pStripeWidth);
                    val2 += inc;
                }
            }
            if (pPath != null)
            {
                // Clears the clip to unlimited; a clip the caller set before Draw is not restored.
                nGraphics.ResetClip();
            }
        }

        #endregion
    }
}
