/*
 * Builds, once at construction, the GDI+ paths, brush and pens for a rounded rectangle with an
 * optional fill and a flat, raised or lowered border, and paints them on demand. Each constructor
 * derives or receives a gradient rectangle and calls CreateRoundRectangle3D. That method clamps
 * the corner radii, builds a closed fill path set inside the border, and splits the border into
 * two open paths that meet just past the top-left and bottom-right corners, so each half gets its
 * own pen. Draw fills and then strokes both halves; IsOn and IsOnBackground hit-test the outer
 * bounds and the fill path.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
  internal class RoundRectangle3D
  {
    /// <summary>
    /// Pens and open paths for the two border halves; under a Flat border both pen fields hold the
    /// same pen. They are null when there is no border or the shape is empty.
    /// </summary>
    private Pen pTopRightPen;
    private Pen pBottomLeftPen;
    private GraphicsPath pTopRightEdge;
    private GraphicsPath pBottomLeftEdge;
    /// <summary>
    /// Fill path and brush; both are null for a Flat background, an empty shape, or a fill area
    /// narrower than one pixel.
    /// </summary>
    private Brush pBackgroundBrush;
    private GraphicsPath pBackground;
    /// <summary>
    /// Outer bounds, including the half of the border pen that lies outside the centre line.
    /// </summary>
    private Rectangle pRect;

    /// <summary>
    /// Uses one radius for all four corners. The gradient rectangle is the shape grown by 1 pixel
    /// on each side for a Flat background, and otherwise by half the border plus 1; e.g. x 10,
    /// width 100, border 3 gives x 8, width 105.
    /// </summary>
    public RoundRectangle3D(string nName, BorderType nStyle, BackgroundType nBackground, FadeDirection nGradientDirection, BackgroundFadeLocation nGradientEndLocation, BackgroundFadeGradient nFadeGradient, Color nColor, Color nGradientColor, int nOpacity, int nBorderWidth, int nX, int nY, int nWidth, int nHeight, int nRounding)
    {
      int mGradientX;
      int mGradientY;
      int mGradientWidth;
      int mGradientHeight;

      if (nBackground == BackgroundType.Flat)
      {
        mGradientX = nX - 1;
        mGradientY = nY - 1;
        mGradientWidth = nWidth + 2;
        mGradientHeight = nHeight + 2;
      }
      else
      {
        mGradientX = nX - nBorderWidth / 2 - 1;
        mGradientY = nY - nBorderWidth / 2 - 1;
        mGradientWidth = nWidth + nBorderWidth + 2;
        mGradientHeight = nHeight + nBorderWidth + 2;
      }

      CreateRoundRectangle3D(nName, nStyle, nBackground, nGradientDirection, nGradientEndLocation, nFadeGradient, nColor, nGradientColor, nOpacity, nBorderWidth, nX, nY, nWidth, nHeight, nRounding, nRounding, nRounding, nRounding, mGradientX, mGradientY, mGradientWidth, mGradientHeight, 0, 0);
    }

    /// <summary>
    /// Same as the single-radius form, but with a separate radius for each corner.
    /// </summary>
    public RoundRectangle3D(string nName, BorderType nStyle, BackgroundType nBackground, FadeDirection nGradientDirection, BackgroundFadeLocation nGradientEndLocation, BackgroundFadeGradient nFadeGradient, Color nColor, Color nGradientColor, int nOpacity, int nBorderWidth, int nX, int nY, int nWidth, int nHeight, int nRoundingTopLeft, int nRoundingTopRight, int nRoundingBottomLeft, int nRoundingBottomRight)
    {
      int mGradientX;
      int mGradientY;
      int mGradientWidth;
      int mGradientHeight;

      if (nBackground == BackgroundType.Flat)
      {
        mGradientX = nX - 1;
        mGradientY = nY - 1;
        mGradientWidth = nWidth + 2;
        mGradientHeight = nHeight + 2;
      }
      else
      {
        mGradientX = nX - nBorderWidth / 2 - 1;
        mGradientY = nY - nBorderWidth / 2 - 1;
        mGradientWidth = nWidth + nBorderWidth + 2;
        mGradientHeight = nHeight + nBorderWidth + 2;
      }

      CreateRoundRectangle3D(nName, nStyle, nBackground, nGradientDirection, nGradientEndLocation, nFadeGradient, nColor, nGradientColor, nOpacity, nBorderWidth, nX, nY, nWidth, nHeight, nRoundingTopLeft, nRoundingTopRight, nRoundingBottomLeft, nRoundingBottomRight, mGradientX, mGradientY, mGradientWidth, mGradientHeight, 0, 0);
    }

    /// <summary>
    /// Adds offsets that are passed on to CreateRoundRectangle3D; the gradient rectangle is derived
    /// as in the other constructors.
    /// </summary>
    public RoundRectangle3D(string nName, BorderType nStyle, BackgroundType nBackground, FadeDirection nGradientDirection, BackgroundFadeLocation nGradientEndLocation, BackgroundFadeGradient nFadeGradient, Color nColor, Color nGradientColor, int nOpacity, int nBorderWidth, int nX, int nY, int nWidth, int nHeight, int nRoundingTopLeft, int nRoundingTopRight, int nRoundingBottomLeft, int nRoundingBottomRight, int nXOffset, int nYOffset)
    {
      int mGradientX;
      int mGradientY;
      int mGradientWidth;
      int mGradientHeight;

      if (nBackground == BackgroundType.Flat)
      {
        mGradientX = nX - 1;
        mGradientY = nY - 1;
        mGradientWidth = nWidth + 2;
        mGradientHeight = nHeight + 2;
      }
      else
      {
        mGradientX = nX - nBorderWidth / 2 - 1;
        mGradientY = nY - nBorderWidth / 2 - 1;
        mGradientWidth = nWidth + nBorderWidth + 2;
        mGradientHeight = nHeight + nBorderWidth + 2;
      }

      CreateRoundRectangle3D(nName, nStyle, nBackground, nGradientDirection, nGradientEndLocation, nFadeGradient, nColor, nGradientColor, nOpacity, nBorderWidth, nX, nY, nWidth, nHeight, nRoundingTopLeft, nRoundingTopRight, nRoundingBottomLeft, nRoundingBottomRight, mGradientX, mGradientY, mGradientWidth, mGradientHeight, nXOffset, nYOffset);
    }

    /// <summary>
    /// Takes the gradient rectangle from the caller instead of deriving it; the offsets are passed
    /// as zero.
    /// </summary>
    public RoundRectangle3D(string nName, BorderType nStyle, BackgroundType nBackground, FadeDirection nGradientDirection, BackgroundFadeLocation nGradientEndLocation, BackgroundFadeGradient nFadeGradient, Color nColor, Color nGradientColor, int nOpacity, int nBorderWidth, int nX, int nY, int nWidth, int nHeight, int nRoundingTopLeft, int nRoundingTopRight, int nRoundingBottomLeft, int nRoundingBottomRight, int nGradientX, int nGradientY, int nGradientWidth, int nGradientHeight)
    {
      CreateRoundRectangle3D(nName, nStyle, nBackground, nGradientDirection, nGradientEndLocation, nFadeGradient, nColor, nGradientColor, nOpacity, nBorderWidth, nX, nY, nWidth, nHeight, nRoundingTopLeft, nRoundingTopRight, nRoundingBottomLeft, nRoundingBottomRight, nGradientX, nGradientY, nGradientWidth, nGradientHeight, 0, 0);
    }

    private void CreateRoundRectangle3D(string nName, BorderType nStyle, BackgroundType nBackground, FadeDirection nGradientDirection, BackgroundFadeLocation nGradientEndLocation, BackgroundFadeGradient nFadeGradient, Color nColor, Color nGradientColor, int nOpacity, int nBorderWidth, int nX, int nY, int nWidth, int nHeight, int nRoundingTopLeft, int nRoundingTopRight, int nRoundingBottomLeft, int nRoundingBottomRight, int nGradientX, int nGradientY, int nGradientWidth, int nGradientHeight, int nXOffset, int nYOffset)
    {
      // The border path runs along the given rectangle's outline and the pen is centred on it, so
      // half the pen width lies outside. For x 10, y 10, 100 by 40 with border 3, this gives (9,
      // 9, 103, 43), because 3 / 2 truncates to 1.
      pRect = new Rectangle(nX - nBorderWidth / 2, nY - nBorderWidth / 2, nWidth + nBorderWidth, nHeight + nBorderWidth);
      // nOpacity scales each colour's own alpha: 255 keeps it, and 128 turns 255 into 128. Values
      // outside 0..255 can push alpha out of range, and Color.FromArgb then throws.
      Color vColor = Color.FromArgb(nOpacity * nColor.A / 255, nColor);
      Color vGradientCol = Color.FromArgb(nOpacity * nGradientColor.A / 255, nGradientColor);

      // A zero width or height leaves nothing to draw or to hit-test on the background, but pRect
      // is already set, so IsOn and Bounds still work.
      if (nWidth == 0 || nHeight == 0)
      {
        pBackground = null;
        pBackgroundBrush = null;
        pTopRightEdge = null;
        pBottomLeftEdge = null;
        pTopRightPen = null;
        pBottomLeftPen = null;
      }
      else
      {
        // Radii are first capped at half the shorter side and then raised to at least the border
        // width, so a border wider than the cap wins. E.g. 100 by 40 caps at 20, turning 30 into
        // 20; with border 3, a radius of 0 becomes 3.
        if (nRoundingTopLeft > Math.Min(nWidth, nHeight) / 2) nRoundingTopLeft = Math.Min(nWidth, nHeight) / 2;
        if (nRoundingTopRight > Math.Min(nWidth, nHeight) / 2) nRoundingTopRight = Math.Min(nWidth, nHeight) / 2;
        if (nRoundingBottomLeft > Math.Min(nWidth, nHeight) / 2) nRoundingBottomLeft = Math.Min(nWidth, nHeight) / 2;
        if (nRoundingBottomRight > Math.Min(nWidth, nHeight) / 2) nRoundingBottomRight = Math.Min(nWidth, nHeight) / 2;
        if (nRoundingTopLeft < nBorderWidth) nRoundingTopLeft = nBorderWidth;
        if (nRoundingTopRight < nBorderWidth) nRoundingTopRight = nBorderWidth;
        if (nRoundingBottomLeft < nBorderWidth) nRoundingBottomLeft = nBorderWidth;
        if (nRoundingBottomRight < nBorderWidth) nRoundingBottomRight = nBorderWidth;

        float vBackgroundX;
        float vBackgroundY;
        float vBackgroundWidth;
        float vBackgroundHeight;
        int vBackgroundRoundingTopLeft;
        int vBackgroundRoundingTopRight;
        int vBackgroundRoundingBottomLeft;
        int vBackgroundRoundingBottomRight;

        if (nBackground == BackgroundType.Flat)
        {
          pBackground = null;
          pBackgroundBrush = null;
        }
        else
        {
          pBackground = new GraphicsPath();

          // With a border, the fill starts (border + 1) / 2 - 1 pixels inside the outline and is
          // border - 2 smaller overall, so it reaches under the inner side of the pen. E.g. border
          // 3 moves x by 1, turns width 100 into 99, and makes each radius 2 smaller.
          if (nBorderWidth > 0)
          {
            vBackgroundX = (float)(nX + (nBorderWidth + 1) / 2 - 1);
            vBackgroundWidth = nWidth - nBorderWidth + 2;
            vBackgroundY = (float)(nY + (nBorderWidth + 1) / 2 - 1);
            vBackgroundHeight = nHeight - nBorderWidth + 2;
            vBackgroundRoundingTopLeft = nRoundingTopLeft - (nBorderWidth + 1) / 2;
            vBackgroundRoundingTopRight = nRoundingTopRight - (nBorderWidth + 1) / 2;
            vBackgroundRoundingBottomLeft = nRoundingBottomLeft - (nBorderWidth + 1) / 2;
            vBackgroundRoundingBottomRight = nRoundingBottomRight - (nBorderWidth + 1) / 2;
          }
          else
          {
            vBackgroundX = (float)nX;
            vBackgroundWidth = (float)nWidth;
            vBackgroundY = (float)nY;
            vBackgroundHeight = (float)nHeight;
            vBackgroundRoundingTopLeft = nRoundingTopLeft;
            vBackgroundRoundingTopRight = nRoundingTopRight;
            vBackgroundRoundingBottomLeft = nRoundingBottomLeft;
            vBackgroundRoundingBottomRight = nRoundingBottomRight;
          }

          // Thick borders can make the inset radii negative; clamping them gives square fill
          // corners.
          if (vBackgroundRoundingTopLeft < 0) vBackgroundRoundingTopLeft = 0;
          if (vBackgroundRoundingTopRight < 0) vBackgroundRoundingTopRight = 0;
          if (vBackgroundRoundingBottomLeft < 0) vBackgroundRoundingBottomLeft = 0;
          if (vBackgroundRoundingBottomRight < 0) vBackgroundRoundingBottomRight = 0;

          // A border too thick for the shape leaves less than one pixel to fill, e.g. width 4 with
          // border 6 gives 0, so no fill is made.
          if (vBackgroundWidth < 1.0F || vBackgroundHeight < 1.0F)
          {
            pBackground = null;
            pBackgroundBrush = null;
          }
          else
          {
            int vBackgroundOffset = 0;

            // The inset changes the sizes, so the radii are capped again at half the shorter fill
            // side, truncated to whole pixels.
            if (vBackgroundRoundingTopLeft > Math.Min(vBackgroundWidth / 2.0F, vBackgroundHeight / 2.0F)) vBackgroundRoundingTopLeft = (int)Math.Min(vBackgroundWidth / 2.0F, vBackgroundHeight / 2.0F);
            if (vBackgroundRoundingTopRight > Math.Min(vBackgroundWidth / 2.0F, vBackgroundHeight / 2.0F)) vBackgroundRoundingTopRight = (int)Math.Min(vBackgroundWidth / 2.0F, vBackgroundHeight / 2.0F);
            if (vBackgroundRoundingBottomLeft > Math.Min(vBackgroundWidth / 2.0F, vBackgroundHeight / 2.0F)) vBackgroundRoundingBottomLeft = (int)Math.Min(vBackgroundWidth / 2.0F, vBackgroundHeight / 2.0F);
            if (vBackgroundRoundingBottomRight > Math.Min(vBackgroundWidth / 2.0F, vBackgroundHeight / 2.0F)) vBackgroundRoundingBottomRight = (int)Math.Min(vBackgroundWidth / 2.0F, vBackgroundHeight / 2.0F);

            // Traces clockwise on screen: up the left side, the top-left arc from 180 degrees,
            // along the top, the top-right arc from 270, down the right side, the bottom-right arc
            // from 0, back along the bottom, the bottom-left arc from 90, and then closes. A
            // corner with radius 0 gets no arc, and its lines meet directly.
            pBackground.AddLine(vBackgroundX, vBackgroundY + vBackgroundHeight - vBackgroundRoundingBottomLeft, vBackgroundX, vBackgroundY + vBackgroundRoundingTopLeft);
            if (vBackgroundRoundingTopLeft > 0) pBackground.AddArc(vBackgroundX - vBackgroundOffset, vBackgroundY - vBackgroundOffset, 2 * vBackgroundRoundingTopLeft, 2 * vBackgroundRoundingTopLeft, 180.0F, 90.0F);
            pBackground.AddLine(vBackgroundX + vBackgroundRoundingTopLeft, vBackgroundY, vBackgroundX + vBackgroundWidth - vBackgroundRoundingTopRight, vBackgroundY);
            if (vBackgroundRoundingTopRight > 0) pBackground.AddArc(vBackgroundX + vBackgroundWidth - 2 * vBackgroundRoundingTopRight, vBackgroundY - vBackgroundOffset, 2 * vBackgroundRoundingTopRight, 2 * vBackgroundRoundingTopRight, 270.0F, 90.0F);
            pBackground.AddLine(vBackgroundX + vBackgroundWidth, vBackgroundY + vBackgroundRoundingTopRight, vBackgroundX + vBackgroundWidth, vBackgroundY + vBackgroundHeight - vBackgroundRoundingBottomRight);
            if (vBackgroundRoundingBottomRight > 0) pBackground.AddArc(vBackgroundX + vBackgroundWidth - 2 * vBackgroundRoundingBottomRight, vBackgroundY + vBackgroundHeight - 2 * vBackgroundRoundingBottomRight, 2 * vBackgroundRoundingBottomRight, 2 * vBackgroundRoundingBottomRight, 0.0F, 90.0F);
            pBackground.AddLine(vBackgroundX + vBackgroundWidth - vBackgroundRoundingBottomRight, vBackgroundY + vBackgroundHeight, vBackgroundX + vBackgroundRoundingBottomLeft, vBackgroundY + vBackgroundHeight);
            if (vBackgroundRoundingBottomLeft > 0) pBackground.AddArc(vBackgroundX - vBackgroundOffset, vBackgroundY + vBackgroundHeight - 2 * vBackgroundRoundingBottomLeft, 2 * vBackgroundRoundingBottomLeft, 2 * vBackgroundRoundingBottomLeft, 90.0F, 90.0F);
            pBackground.CloseFigure();

            if (nBackground == BackgroundType.Faded)
            {
              // The gradient rectangle is widened by one more pixel on each side. The angle and
              // the Blend come from the direction, end location and steepness settings.
              Rectangle vFadeRect = new Rectangle(nGradientX - 1, nGradientY - 1, nGradientWidth + 2, nGradientHeight + 2);
              LinearGradientBrush vFadedBrush = new LinearGradientBrush(vFadeRect, vColor, vGradientCol, GetFadeAngle(nGradientDirection), false);
              vFadedBrush.Blend = GenerateBlend(GetFadeLocation(nGradientEndLocation), GetFadeGradient(nFadeGradient));
              pBackgroundBrush = vFadedBrush;
            }
            else
            {
              // Any background type other than Flat or Faded gets a solid fill in the
              // opacity-scaled colour.
              pBackgroundBrush = new SolidBrush(vColor);
            }
          }
        }

        float vBorderEdgeWidth;
        float vBorderEdgeGap;

        // A border width of zero means no border paths and no pens at all.
        if (nBorderWidth == 0)
        {
          pTopRightEdge = null;
          pTopRightPen = null;
          pBottomLeftEdge = null;
          pBottomLeftPen = null;
        }
        else
        {
          pTopRightEdge = new GraphicsPath();
          pBottomLeftEdge = new GraphicsPath();

          vBorderEdgeGap = 1.5F;
          vBorderEdgeWidth = 1.5F;

          // First half: a 1.5-pixel stub up the left side just below the top-left corner, then the
          // top-left arc, the top, the top-right arc, and the right side down to 1.5 pixels above
          // the bottom-right corner. The coordinates are the pen's centre line.
          pTopRightEdge.AddLine(nX, nY + nRoundingTopLeft + vBorderEdgeGap, nX, nY + nRoundingTopLeft);
          if (nRoundingTopLeft > 0) pTopRightEdge.AddArc(nX, nY, 2 * nRoundingTopLeft, 2 * nRoundingTopLeft, 180.0F, 90.0F);
          pTopRightEdge.AddLine(nX + nRoundingTopLeft, nY, nX + nWidth - nRoundingTopRight, nY);
          if (nRoundingTopRight > 0) pTopRightEdge.AddArc(nX + nWidth - 2 * nRoundingTopRight, nY, 2 * nRoundingTopRight, 2 * nRoundingTopRight, 270.0F, 90.0F);
          // Each side segment is skipped when the height cannot hold both corner radii plus 1.5
          // pixels, e.g. height 40 with radii 20 and 20.
          if (nHeight >= nRoundingTopRight + nRoundingBottomRight + vBorderEdgeWidth) pTopRightEdge.AddLine(nX + nWidth, nY + nRoundingTopRight, nX + nWidth, nY + nHeight - nRoundingBottomRight - vBorderEdgeWidth);
          // Second half: the left side from where the first half's stub begins, the bottom-left
          // arc swept backwards (-90) so the path keeps moving right, the bottom, the bottom-right
          // arc, and a 1.5-pixel stub up the right side that meets the end of the first half.
          if (nHeight >= nRoundingTopLeft + nRoundingBottomLeft + vBorderEdgeWidth) pBottomLeftEdge.AddLine(nX, nY + nRoundingTopLeft + vBorderEdgeWidth, nX, nY + nHeight - nRoundingBottomLeft);
          if (nRoundingBottomLeft > 0) pBottomLeftEdge.AddArc(nX, nY + nHeight - 2 * nRoundingBottomLeft, 2 * nRoundingBottomLeft, 2 * nRoundingBottomLeft, 180.0F, -90.0F);
          pBottomLeftEdge.AddLine(nX + nRoundingBottomLeft, nY + nHeight, nX + nWidth - nRoundingBottomRight, nY + nHeight);
          if (nRoundingBottomRight > 0) pBottomLeftEdge.AddArc(nX + nWidth - 2 * nRoundingBottomRight, nY + nHeight - 2 * nRoundingBottomRight, 2 * nRoundingBottomRight, 2 * nRoundingBottomRight, 90.0F, -90.0F);
          pBottomLeftEdge.AddLine(nX + nWidth, nY + nHeight - nRoundingBottomRight, nX + nWidth, nY + nHeight - nRoundingBottomRight - vBorderEdgeGap);
        }

        // The sum is divided as an integer before it becomes a float, so radii 3, 3, 3, 4 average
        // 3. Both scales are fractions of width + height + border and serve as Blend positions
        // below; e.g. 100 by 40, border 3, radii 10 gives 10 / 143 ≈ 0.07 and 3 / 143 ≈ 0.021.
        float vRoundAverage = (nRoundingTopRight + nRoundingTopLeft + nRoundingBottomRight + nRoundingBottomLeft) / 4;
        float vRoundScale = vRoundAverage / (nWidth + nHeight + nBorderWidth);
        float vBorderScale = (float)nBorderWidth / (nWidth + nHeight + nBorderWidth);
        // Multipliers passed to ColorManagement.ModifyIntensity for the two gradient end colours.
        float vAmbient = (float)0.65;
        float vIntensity = (float)1.35;

        float vGradientFocalPoint;
        float vLowThreshold;
        float vHighThreshold;
        LinearGradientBrush vGradientBrush;
        Blend vBlend;

        switch (nStyle)
        {
          // A Flat border strokes both halves with one pen in nColor as given, not the
          // opacity-scaled colour.
          case BorderType.Flat:
            pTopRightPen = new Pen(nColor, nBorderWidth);
            pBottomLeftPen = pTopRightPen;
            break;
          case BorderType.Raised:
            // Focal point where the Blend climbs from 0.15 to 0.9, as a fraction of width + height
            // + 2 * border; 100 by 40 with border 3 gives 103 / 146 ≈ 0.71. The thresholds lie one
            // round scale on either side, and a threshold that falls outside 0..1 collapses onto
            // the focal point.
            vGradientFocalPoint = (float)(nWidth + nBorderWidth) / (nWidth + nHeight + 2 * nBorderWidth);
            vLowThreshold = vGradientFocalPoint - vRoundScale;
            vHighThreshold = vGradientFocalPoint + vRoundScale;
            if (vLowThreshold < 0) vLowThreshold = vGradientFocalPoint;
            if (vHighThreshold > 1) vHighThreshold = vGradientFocalPoint;

            // Raised: a 45-degree gradient across the outer bounds, from the 1.35-intensity colour
            // to the 0.65-intensity colour. The factors hold the start colour across the border
            // width, ease to 15% through the rounding, hold there, then move to 90% around the
            // focal point and 100% at the end.
            vGradientBrush = new LinearGradientBrush(new Rectangle(nX - nBorderWidth / 2, nY - nBorderWidth / 2, nWidth + nBorderWidth, nHeight + nBorderWidth), ColorManagement.ModifyIntensity(nColor, vIntensity), ColorManagement.ModifyIntensity(nColor, vAmbient), 45);
            vBlend = new Blend();
            vBlend.Positions = new float[] { 0, vBorderScale, vBorderScale + vRoundScale, vLowThreshold, vHighThreshold, 1 };
            vBlend.Factors = new float[] { 0, 0, 0.15F, 0.15F, 0.9F, 1 };
            vGradientBrush.Blend = vBlend;

            pTopRightPen = new Pen(vGradientBrush, nBorderWidth);

            // The bottom-left pen uses the height-based focal point, 43 / 146 ≈ 0.29 in the
            // example, with the same end colours and factors.
            vGradientFocalPoint = (float)(nHeight + nBorderWidth) / (nWidth + nHeight + 2 * nBorderWidth);
            vLowThreshold = vGradientFocalPoint - vRoundScale;
            vHighThreshold = vGradientFocalPoint + vRoundScale;
            if (vLowThreshold < 0) vLowThreshold = vGradientFocalPoint;
            if (vHighThreshold > 1) vHighThreshold = vGradientFocalPoint;

            vGradientBrush = new LinearGradientBrush(new Rectangle(nX - nBorderWidth / 2, nY - nBorderWidth / 2, nWidth + nBorderWidth, nHeight + nBorderWidth), ColorManagement.ModifyIntensity(nColor, vIntensity), ColorManagement.ModifyIntensity(nColor, vAmbient), 45);
            vBlend = new Blend();
            vBlend.Positions = new float[] { 0, vBorderScale, vBorderScale + vRoundScale, vLowThreshold, vHighThreshold, 1 };
            vBlend.Factors = new float[] { 0, 0, 0.15F, 0.15F, 0.9F, 1 };
            vGradientBrush.Blend = vBlend;

            pBottomLeftPen = new Pen(vGradientBrush, nBorderWidth);
            break;
          // Lowered repeats Raised with the two intensity ends swapped.
          case BorderType.Lowered:
            vGradientFocalPoint = (float)(nWidth + nBorderWidth) / (nWidth + nHeight + 2 * nBorderWidth);
            vLowThreshold = vGradientFocalPoint - vRoundScale;
            vHighThreshold = vGradientFocalPoint + vRoundScale;
            if (vLowThreshold < 0) vLowThreshold = vGradientFocalPoint;
            if (vHighThreshold > 1) vHighThreshold = vGradientFocalPoint;

            vGradientBrush = new LinearGradientBrush(new Rectangle(nX - nBorderWidth / 2, nY - nBorderWidth / 2, nWidth + nBorderWidth, nHeight + nBorderWidth), ColorManagement.ModifyIntensity(nColor, vAmbient), ColorManagement.ModifyIntensity(nColor, vIntensity), 45);
            vBlend = new Blend();
            vBlend.Positions = new float[] { 0, vBorderScale, vBorderScale + vRoundScale, vLowThreshold, vHighThreshold, 1 };
            vBlend.Factors = new float[] { 0, 0, 0.15F, 0.15F, 0.9F, 1 };
            vGradientBrush.Blend = vBlend;

            pTopRightPen = new Pen(vGradientBrush, nBorderWidth);

            vGradientFocalPoint = (float)(nHeight + nBorderWidth) / (nWidth + nHeight + 2 * nBorderWidth);
            vLowThreshold = vGradientFocalPoint - vRoundScale;
            vHighThreshold = vGradientFocalPoint + vRoundScale;
            if (vLowThreshold < 0) vLowThreshold = vGradientFocalPoint;
            if (vHighThreshold > 1) vHighThreshold = vGradientFocalPoint;

            vGradientBrush = new LinearGradientBrush(new Rectangle(nX - nBorderWidth / 2, nY - nBorderWidth / 2, nWidth + nBorderWidth, nHeight + nBorderWidth), ColorManagement.ModifyIntensity(nColor, vAmbient), ColorManagement.ModifyIntensity(nColor, vIntensity), 45);
            vBlend = new Blend();
            vBlend.Positions = new float[] { 0, vBorderScale, vBorderScale + vRoundScale, vLowThreshold, vHighThreshold, 1 };
            vBlend.Factors = new float[] { 0, 0, 0.15F, 0.15F, 0.9F, 1 };
            vGradientBrush.Blend = vBlend;

            pBottomLeftPen = new Pen(vGradientBrush, nBorderWidth);
            break;
        }
      }
    }

    public void Draw(Graphics nGraphics)
    {
      // The fill is drawn without smoothing and with a half-pixel offset; the borders are then
      // drawn over it antialiased with no offset. The Graphics keeps these last modes after Draw
      // returns.
      nGraphics.SmoothingMode = SmoothingMode.None;
      nGraphics.PixelOffsetMode = PixelOffsetMode.Half;

      if (pBackground != null) nGraphics.FillPath(pBackgroundBrush, pBackground);

      nGraphics.SmoothingMode = SmoothingMode.AntiAlias;
      nGraphics.PixelOffsetMode = PixelOffsetMode.None;

      if (pTopRightEdge != null) nGraphics.DrawPath(pTopRightPen, pTopRightEdge);
      if (pBottomLeftEdge != null) nGraphics.DrawPath(pBottomLeftPen, pBottomLeftEdge);
    }

    public bool IsOnBackground(int nX, int nY)
    {
      // Tests against the rounded fill path, so points outside the corner curves, and any shape
      // without a fill, return false.
      return pBackground != null && pBackground.IsVisible(nX, nY);
    }

    public bool IsOn(int nX, int nY)
    {
      // Plain rectangle test on the outer bounds, so the rounded-off corners and the whole border
      // width count as inside.
      return pRect.Contains(nX, nY);
    }

    public Rectangle Bounds
    {
      get
      {
        return pRect;
      }
    }

    /// <summary>
    /// Maps a compass direction to a LinearGradientBrush angle, measured clockwise from east
    /// because screen y grows downward; any other value gives 0.
    /// </summary>
    private float GetFadeAngle(FadeDirection nDirection)
    {
      float vAngle = 0;

      switch (nDirection)
      {
        case FadeDirection.E:
          vAngle = 0;
          break;
        case FadeDirection.SE:
          vAngle = 45;
          break;
        case FadeDirection.S:
          vAngle = 90;
          break;
        case FadeDirection.SW:
          vAngle = 135;
          break;
        case FadeDirection.W:
          vAngle = 180;
          break;
        case FadeDirection.NW:
          vAngle = 225;
          break;
        case FadeDirection.N:
          vAngle = 270;
          break;
        case FadeDirection.NE:
          vAngle = 315;
          break;
      }

      return vAngle;
    }

    /// <summary>
    /// Fraction across the gradient where GenerateBlend puts its peak; any other value gives 1.
    /// </summary>
    private float GetFadeLocation(BackgroundFadeLocation nLocation)
    {
      float vLocation = 1;

      switch (nLocation)
      {
        case BackgroundFadeLocation.Middle:
          vLocation = 0.5F;
          break;
        case BackgroundFadeLocation.NearMiddle:
          vLocation = 0.625F;
          break;
        case BackgroundFadeLocation.Quarter:
          vLocation = 0.75F;
          break;
        case BackgroundFadeLocation.NearEdge:
          vLocation = 0.875F;
          break;
        case BackgroundFadeLocation.Edge:
          vLocation = 1;
          break;
      }

      return vLocation;
    }

    /// <summary>
    /// Exponent used by GenerateBlend; any other value gives 1.
    /// </summary>
    private float GetFadeGradient(BackgroundFadeGradient nGradient)
    {
      float vSteepness = 1;

      switch (nGradient)
      {
        case BackgroundFadeGradient.Flat:
          vSteepness = 0.25F;
          break;
        case BackgroundFadeGradient.VeryGentle:
          vSteepness = 0.5F;
          break;
        case BackgroundFadeGradient.Gentle:
          vSteepness = 1;
          break;
        case BackgroundFadeGradient.Normal:
          vSteepness = 2;
          break;
        case BackgroundFadeGradient.Steep:
          vSteepness = 4;
          break;
        case BackgroundFadeGradient.VerySteep:
          vSteepness = 8;
          break;
        case BackgroundFadeGradient.Sheer:
          vSteepness = 16;
          break;
      }

      return vSteepness;
    }

    private Blend GenerateBlend(float nCentre, float nSteepness)
    {
      // Builds 21 Blend points. A centre of 0 or 1 spaces them evenly in steps of 0.05. Otherwise
      // ten points run evenly up to the centre, index 10 is the centre, and ten more run evenly to
      // 1; e.g. centre 0.75 gives 0, 0.075 … 0.675, 0.75, 0.775 … 1.
      Blend vBlend = new Blend(21);
      int vEdge;

      if (nCentre == 0 || nCentre == 1)
      {
        for (vEdge = 0; vEdge <= 20; vEdge++)
        {
          vBlend.Positions[vEdge] = (float)vEdge / 20;
        }
      }
      else
      {
        for (vEdge = 0; vEdge < 10; vEdge++)
        {
          vBlend.Positions[vEdge] = vEdge * nCentre / 10;
        }

        vBlend.Positions[10] = nCentre;

        for (vEdge = 11; vEdge <= 20; vEdge++)
        {
          vBlend.Positions[vEdge] = nCentre + (vEdge - 10) * (1 - nCentre) / 10;
        }
      }

      // The factors form a parabola that is 1 at the centre and 0 at the far ends, scaled
      // separately on each side: 1 - ((p - c) / c)² on the left and 1 - ((p - c) / (1 - c))² on
      // the right. A centre of 1 uses only the left form and a centre of 0 only the right. E.g. c
      // 0.75, p 0.375 gives 0.75.
      for (vEdge = 0; vEdge <= 20; vEdge++)
      {
        if ((vBlend.Positions[vEdge] <= nCentre && nCentre != 0) || nCentre == 1)
        {
          vBlend.Factors[vEdge] = 1.0F - (float)1 / (nCentre * nCentre) * (vBlend.Positions[vEdge] - nCentre) * (vBlend.Positions[vEdge] - nCentre);
        }
        else
        {
          vBlend.Factors[vEdge] = 1.0F - (float)1 / ((1 - nCentre) * (1 - nCentre)) * (vBlend.Positions[vEdge] - nCentre) * (vBlend.Positions[vEdge] - nCentre);
        }
      }

      // The exponent applies only on the longer side of the centre, or on both sides when the
      // centre is 0.5, 0 or 1. Factors lie in 0..1, so exponents above 1 pull them toward 0, e.g.
      // 0.75 becomes 0.5625 with Normal (2).
      for (vEdge = 0; vEdge <= 20; vEdge++)
      {
        if ((nCentre > 0.5 && vBlend.Positions[vEdge] <= nCentre) || (nCentre < 0.5 && vBlend.Positions[vEdge] >= nCentre) || nCentre == 0.5)
        {
          vBlend.Factors[vEdge] = (float)Math.Pow(vBlend.Factors[vEdge], nSteepness);
        }
      }

      return vBlend;
    }
  }
}
