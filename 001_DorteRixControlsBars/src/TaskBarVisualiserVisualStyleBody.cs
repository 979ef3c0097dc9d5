/*
 * Paints a task bar body with the ExplorerBar normal group background visual style. Layout claims
 * the whole given bounds, and drawing ignores the colours, opacity and clip rectangle passed in.
 */
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;
using System.Drawing;

namespace DorteRix.Controls.Bars
{
	/// <summary>
	/// Visual Style Body Visualisation for a task panel.
	/// </summary>
	class TaskBarVisualiserVisualStyleBody : ITaskBarVisualiser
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
			TaskBar commandPanel
			)
		{
			VisualStyleRenderer renderer = new VisualStyleRenderer(VisualStyleElement.ExplorerBar.NormalGroupBackground.Normal);
			renderer.DrawBackground(graphics, bounds);
		}
    }
}
