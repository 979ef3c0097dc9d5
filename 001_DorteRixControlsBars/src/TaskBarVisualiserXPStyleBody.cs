/*
 * Draws the XP-style task bar body as a filled rectangle with a white border on three sides.
 * Layout takes the full given bounds unchanged.
 */
using System.Drawing;

namespace DorteRix.Controls.Bars
{
  /// <summary>
  /// XpStyleDrawingStrategy:
  /// 
  /// 1) Draw the Body.
  /// </summary>
  internal class TaskBarVisualiserXPStyleBody : ITaskBarVisualiser
  {
    public Size PerformLayout(Rectangle bounds, Graphics graphics, TaskBar commandPanel)
    {
      return bounds.Size;
    }

    public void Draw(Color titleForeColor, Color titleBackColor, Color backColor, int opacity, Rectangle bounds, 
                     Rectangle clipRectangle, Graphics graphics, TaskBar commandPanel)
    {
      // Combines both opacities on a 0-255 scale with integer division: 200 * 128 / 255 gives 100.
      opacity = (opacity * commandPanel.BackgroundOpacity) / 255;

      // The back colour's own alpha is scaled again, so alpha 255 becomes 100 in that example. The
      // border uses the combined opacity directly.
      backColor = Color.FromArgb((opacity * backColor.A) / 255, backColor);
      Color borderColor = Color.FromArgb(opacity, Color.White);

      Brush b = new SolidBrush(backColor);
      Pen p = new Pen(borderColor);
      {
        // Antialiasing and pixel offsetting are turned off so the fill and the one-pixel border
        // land on whole pixels.
        graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;
        graphics.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.None;
        graphics.FillRectangle(b, bounds);

        // Top border(s):
        DrawingUtilities.DrawThreeSidesOfRectangle(graphics, p, bounds, 1);
      }
      p.Dispose();
      b.Dispose();
    }
  }
}
