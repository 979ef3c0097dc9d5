/*
 * Paints the plain body of a task bar. PerformLayout reports the offered size unchanged, so the
 * body takes whatever space it is given. Draw fills those bounds with a solid brush of the back
 * colour passed in, then disposes the brush.
 */
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
	internal class TaskBarVisualiserClassicBody : ITaskBarVisualiser
	{
		public Size PerformLayout(Rectangle bounds, Graphics graphics, TaskBar commandPanel)
		{
			return bounds.Size;
		}

		public void Draw(
			Color titleForeColor,
			Color titleBackColor,
			Color backColor,
			int opacity,
			Rectangle bounds,
			Rectangle clipRectangle,
			Graphics graphics,
			TaskBar commandPanel)
		{
			Brush backgroundBrush = new SolidBrush(backColor);
			opacity = opacity * commandPanel.BackgroundOpacity / 255;
			backColor = Color.FromArgb(
							opacity*backColor.A/255,
							backColor);
			graphics.FillRectangle(backgroundBrush, bounds);
			backgroundBrush.Dispose();
		}
	}
}
