using System.Drawing;

namespace DorteRix.Controls.Bars {
	internal interface ITaskBarVisualiser {
		/// <summary>
		/// Lays out the panel inside bounds and returns the size it needs.
		/// </summary>
		Size PerformLayout(Rectangle bounds, Graphics graphics, TaskBar commandPanel);

		void Draw(Color titleForeColor, Color titleBackColor, Color backColor, int opacity, Rectangle bounds, Rectangle clipRectangle, Graphics graphics, TaskBar commandPanel);
	}
}
