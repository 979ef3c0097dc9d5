/*
 * Paints the rounded body of the Mac-style task bar. PerformLayout builds the fill path and a
 * border path with one less pixel of rounding, and it must run before Draw, which uses those paths
 * to fill, stripe and outline the body.
 */
namespace DorteRix.Controls.Bars {
  using System;
  using System.Drawing;
  using System.Drawing.Drawing2D;
  using System.Windows.Forms;

  internal class TaskBarVisualiserMacBody : ITaskBarVisualiser {
    private const int ROUNDING = 6;
    private GraphicsPath pBodyPath;
    private GraphicsPath pBodyBorderPath;

    public Size PerformLayout(Rectangle bounds, Graphics graphics, TaskBar commandPanel) {
      pBodyPath = DrawingUtilities.RoundedRectangle(true, bounds, ROUNDING);
      pBodyBorderPath = DrawingUtilities.RoundedRectangle(false, bounds, ROUNDING - 1);
      return bounds.Size;
    }

    public void Draw(Color titleForeColor, Color titleBackColor, Color backColor, int opacity, Rectangle bounds, Rectangle clipRectangle, Graphics graphics, TaskBar commandPanel) {
      // Opacity is scaled by the panel's BackgroundOpacity and then by the colour's own alpha. For
      // example, opacity 255, BackgroundOpacity 128 and alpha 255 give 128.
      opacity = (opacity * commandPanel.BackgroundOpacity) / 255;
      backColor = Color.FromArgb((opacity * backColor.A) / 255, backColor);
      Brush brush = new SolidBrush(backColor);
      Pen borderPen = new Pen(Color.FromArgb(opacity, Color.Gray), 2);
      
      // The fill and stripes are drawn without anti-aliasing at a half-pixel offset. The border
      // switches to anti-aliasing.
      graphics.SmoothingMode = SmoothingMode.None;
      graphics.PixelOffsetMode = PixelOffsetMode.Half;

      graphics.FillPath(brush, pBodyPath);
      Rectangle innerBounds = bounds;
      innerBounds.Inflate(-2, -2);
      DrawingUtilities.DrawStripes(graphics, 20, 10, innerBounds);

      graphics.SmoothingMode = SmoothingMode.AntiAlias;
      graphics.PixelOffsetMode = PixelOffsetMode.None;
      graphics.DrawPath(borderPen, pBodyBorderPath);
      
      brush.Dispose();
      borderPen.Dispose();
    }
  }
}
