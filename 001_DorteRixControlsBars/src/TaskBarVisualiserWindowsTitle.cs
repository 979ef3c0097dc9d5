using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
	/// <summary>
	/// Windows title visualiser for a task panel.
	/// </summary>
	class TaskBarVisualiserWindowsTitle : TaskBarTitleBase, ITaskBarVisualiser
	{	
		public Size PerformLayout(Rectangle bound, Graphics graphics, TaskBar taskBar)
		{
			// Leaves a 5 pixel margin around the heading items, no rounding, and a 16 pixel
			// expand/collapse button.
			int leftTitleGutter = 5;
			int topTitleGutter = 0;
			int buttonDimension = 16;

			TaskBarLayoutUtilities.LayoutPanelHeadingItems(
				bound,
				graphics,
				taskBar,
				leftTitleGutter,
				topTitleGutter,
				buttonDimension,
				this
				);

			// The title height comes from the items just laid out, so layout must run before this
			// call.
			return TaskBarLayoutUtilities.CalculateTitleHeight(this);
		}

		public void Draw(
			Color titleForeColor,
			Color titleBackColor,
			Color backColor,
			int opacity,
			Rectangle bounds,
			Rectangle clipRectangle,
			Graphics graphics,
			TaskBar commandPanel
			)
		{
			graphics.SmoothingMode = SmoothingMode.None;
			// Half pixel offset with no smoothing keeps the flat band edges crisp.
			graphics.PixelOffsetMode = PixelOffsetMode.Half;

			// Use the specified background.
			SolidBrush backgroundBrush = new SolidBrush(titleBackColor);
			// Fills this title's own bounds rather than the bounds argument.
			graphics.FillRectangle(backgroundBrush, base.Bounds);
			backgroundBrush.Dispose();
		}
	}
}
