/*
 * Lays out and paints a task bar title with a rounded outline. PerformLayout places the heading
 * items using a 5-pixel left gutter, a 6-pixel top gutter and 16-pixel buttons. It rebuilds the
 * outline path from the resulting Bounds and returns the computed title height. Draw only fills
 * that cached path with the title back colour, so PerformLayout must run first.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
    internal class TaskBarVisualiserClassicTitle :
        TaskBarTitleBase,
        ITaskBarVisualiser
    {
        private GraphicsPath pTitlePath;

        #region Implementation

        public Size PerformLayout(Rectangle bounds, Graphics graphics, TaskBar taskBar)
        {
            int leftTitleGutter = 5;
            int topTitleGutter = 6;
            int buttonDimension = 16;
            TaskBarLayoutUtilities.LayoutPanelHeadingItems(bounds, graphics, taskBar, leftTitleGutter, topTitleGutter, buttonDimension, this);

            // The path is rebuilt on each layout from the new Bounds. Its rounding arguments reuse
            // topTitleGutter (6), followed by two zeros.
            this.pTitlePath = DrawingUtilities.RoundedRectangle(true, this.Bounds, topTitleGutter, topTitleGutter, 0, 0);
            return TaskBarLayoutUtilities.CalculateTitleHeight(this);
        }

        public void Draw(Color titleForeColor, Color titleBackColor, Color backColor, int opacity, Rectangle bounds, Rectangle clipRectangle, Graphics graphics, TaskBar commandPanel)
        {
            SolidBrush background = new SolidBrush(titleBackColor);
            // The fill uses a half-pixel offset, which is reset to None afterwards so later
            // drawing on the same Graphics is not shifted.
            graphics.PixelOffsetMode = PixelOffsetMode.Half;
            graphics.FillPath(background, pTitlePath);
            graphics.PixelOffsetMode = PixelOffsetMode.None;
            background.Dispose();
        }

        #endregion       
    }
}
