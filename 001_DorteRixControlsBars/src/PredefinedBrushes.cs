/*
 * Static factories for linear-gradient brushes in several visual styles. Each one inflates the
 * bounds by one pixel before building the brush, so the gradient reaches past the painted edges.
 * Each then shapes the colour change with a Blend whose factors give the fraction of the way from
 * the first colour to the second at each relative position. Callers own the returned brushes and
 * dispose them.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars {
  internal class PredefinedBrushes {
    public static Brush GetOutlook2007Brush(Color back, Color fore, Rectangle bounds) {
      Rectangle rectangle = bounds;
      rectangle.Inflate(1, 1);
      LinearGradientBrush brush = new LinearGradientBrush(rectangle, back, fore, 90f);
      Blend blend = new Blend();
      // The factor jumps from 0.7 to 0.9 at 36% of the height, giving a sharp band across the
      // brush instead of a smooth fade.
      blend.Factors = new[] { 0.1f, 0.7f, 0.9f, 0.7f, 0.5f };
      blend.Positions = new[] { 0f, 0.36f, 0.36f, 0.85f, 1f };
      brush.Blend = blend;
      return brush;
    }

    public static Brush GetOutlook2003Brush(Color back, Color fore, Rectangle bounds, bool inverse) {
      Rectangle rectangle = bounds;
      rectangle.Inflate(1, 1);
      // With inverse set, the angle of 270 degrees runs the gradient upward, swapping which colour
      // sits at the top.
      LinearGradientBrush brush = new LinearGradientBrush(rectangle, back, fore, inverse ? 270f : 90f);
      Blend blend = new Blend();
      blend.Factors = new[] { 0, .5f, 1 };
      blend.Positions = new[] { 0, .4f, 1 };
      brush.Blend = blend;
      return brush;
    }

    public static Brush GetOffice2007Brush(Color back, Color fore, Rectangle bounds) {
      Rectangle rectangle = bounds;
      rectangle.Inflate(1, 1);
      LinearGradientBrush brush = new LinearGradientBrush(rectangle, back, fore, 90f);
      Blend blend = new Blend();
      blend.Factors = new[] { .0f, .5f, 1, .75f, .2f };
      blend.Positions = new[] { 0, .48f, .52f, .8f, 1.0f };
      brush.Blend = blend;
      return brush;
    }

    public static Brush GetModernBrush(Color back, Color fore, Rectangle bounds) {
      Rectangle rectangle = bounds;
      rectangle.Inflate(1, 1);
      LinearGradientBrush brush = new LinearGradientBrush(rectangle, back, fore, 90f);
      Blend blend = new Blend();
      blend.Factors = new[] { 0, .33f, 1, 0 };
      blend.Positions = new[] { 0, .45f, .55f, 1 };
      brush.Blend = blend;
      return brush;
    }

    public static Brush GetMacBrush(Color start, Color end, Rectangle bounds) {
      Rectangle rectangle = bounds;
      rectangle.Inflate(1, 1);
      LinearGradientBrush brush = new LinearGradientBrush(rectangle, start, end, 90f);
      Blend blend = new Blend();
      blend.Factors = new[] { .4f, .8f, 1, .1f };
      blend.Positions = new[] { 0, .45f, .46f, 1 };
      brush.Blend = blend;
      return brush;
    }

    /// <summary>
    /// The direction comes from the caller. The factors move only 0.45 within the first and last
    /// 7.5%, and only 0.1 across the long middle span, so the middle stays almost flat.
    /// </summary>
    public static Brush GetRaisedServiceBrush(Color lightColor, Color darkColor, Rectangle bounds, float direction) {
      Rectangle rectangle = bounds;
      rectangle.Inflate(1, 1);
      LinearGradientBrush brush = new LinearGradientBrush(rectangle, lightColor, darkColor, direction);
      Blend blend = new Blend();
      blend.Factors = new[] { 0f, .45f, 0.55f, 1f};
      blend.Positions = new[] { 0, .075f, .925f, 1f };
      brush.Blend = blend;
      return brush;
    }
  }
}
