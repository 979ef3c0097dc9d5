/*
 * Paints a task bar body as a white-to-back-colour diagonal gradient with a one-pixel border in
 * the title back colour. PerformLayout stores the rectangle that Draw paints, so it must run
 * first. Draw ignores its bounds argument.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
	internal class TaskBarVisualiserModernBody : ITaskBarVisualiser
	{
		Rectangle pBodyRectangle = Rectangle.Empty;

		public Size PerformLayout(Rectangle bounds, Graphics graphics, TaskBar commandPanel)
		{
			// One pixel narrower and shorter, because DrawRectangle covers width+1 by height+1
			// pixels, which keeps the border inside bounds.
			pBodyRectangle = new Rectangle(bounds.Left, bounds.Top, bounds.Width-1, bounds.Height-1);
			return bounds.Size;
		}

		public void Draw(Color titleForeColor, Color titleBackColor, Color backColor, int opacity, Rectangle bounds, Rectangle clipRectangle, Graphics graphics, TaskBar commandPanel)
		{
			// Combines the given opacity with the panel's BackgroundOpacity, then each colour's
			// own alpha. For example, 255 with 128 gives 128, and an opaque colour then gets alpha
			// 128.
			opacity = (opacity * commandPanel.BackgroundOpacity) / 255;

			backColor = Color.FromArgb((opacity * backColor.A) / 255, backColor);
			titleBackColor = Color.FromArgb((opacity * titleBackColor.A) / 255, titleBackColor);
			LinearGradientBrush brush = new LinearGradientBrush(pBodyRectangle, Color.White, backColor, LinearGradientMode.ForwardDiagonal);


			Pen pen = new Pen(titleBackColor, 1);

			graphics.SmoothingMode = SmoothingMode.None;
			graphics.PixelOffsetMode = PixelOffsetMode.None;
			graphics.FillRectangle(brush, pBodyRectangle);
			graphics.DrawRectangle(pen, pBodyRectangle);
			pen.Dispose();
			brush.Dispose();
		}
	}
}
