/*
 * Paints a task bar body as a solid fill with a two-pixel border in the title back colour, and
 * reports the given bounds as its layout size.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
	internal class TaskBarVisualiserWindowsBody : ITaskBarVisualiser
	{
		public Size PerformLayout(Rectangle bounds, Graphics graphics, TaskBar commandPanel)
		{
			return bounds.Size;
		}

		public void Draw(Color titleForeColor, Color titleBackColor, Color backColor, int opacity, Rectangle bounds,
						 Rectangle clipRectangle, Graphics graphics, TaskBar commandPanel)
		{
            // Scales the requested opacity by the bar's background opacity, then each colour's own
            // alpha by the result; for example, 255 and 128 give 128, so an opaque colour ends at
            // alpha 128.
            opacity = (opacity * commandPanel.BackgroundOpacity)/255;
            backColor = Color.FromArgb(opacity * backColor.A / 255, backColor);
			titleBackColor = Color.FromArgb(opacity * titleBackColor.A / 255, titleBackColor);
			
			Brush bBackBrush = new SolidBrush(backColor);
			Pen		borderPen  = new Pen(titleBackColor, 2.0f);
            borderPen.EndCap = LineCap.Square;

			// Turn off smoothing
			graphics.SmoothingMode = SmoothingMode.None;
			graphics.PixelOffsetMode = PixelOffsetMode.None;
			// Paint back
			graphics.FillRectangle(bBackBrush, bounds);
			
			Rectangle rBounds = new Rectangle(bounds.Left+1, bounds.Top, bounds.Width-1, bounds.Height);

			DrawingUtilities.DrawThreeSidesOfRectangle(graphics, borderPen, rBounds, 1);

			// Clean up
			borderPen.Dispose();
			bBackBrush.Dispose();
		}

	}
}
