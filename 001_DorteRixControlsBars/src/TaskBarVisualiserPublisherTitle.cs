/*
 * Lays out and paints a task bar title with rounded corners and a faint outline. ROUNDING serves
 * both as the top gutter during layout and as the corner rounding during painting. Draw builds its
 * paths on each call from the current Bounds. It fills a path with rounding 10 in the title back
 * colour, then draws a second path, built with the false flag and rounding 9, antialiased in
 * translucent black.
 */
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Resources;
using System.Windows.Forms;
using System.Windows.Forms.ComponentModel;
using System.Windows.Forms.Design;

namespace DorteRix.Controls.Bars
{
    internal class TaskBarVisualiserPublisherTitle :
        TaskBarTitleBase,
        ITaskBarVisualiser
    {
        /// <summary>
        /// Changing this value moves the heading items down or up and also changes the corner size,
        /// because PerformLayout and Draw both use it.
        /// </summary>
        private const int ROUNDING = 10;

        #region ITaskBarVisualiser Members

        public Size PerformLayout(Rectangle bound, Graphics graphics, TaskBar taskBar)
        {
            int leftTitleGutter = 5;
            int topTitleGutter = ROUNDING;
            int buttonDimension = 16;
            // Uses a 5-pixel left gutter and 16-pixel buttons; the top gutter equals ROUNDING.
            TaskBarLayoutUtilities.LayoutPanelHeadingItems(bound, graphics, taskBar, leftTitleGutter, topTitleGutter, buttonDimension, this);
            return TaskBarLayoutUtilities.CalculateTitleHeight(this);
        }

        public void Draw(Color titleForeColor, Color titleBackColor, Color backColor, int opacity, Rectangle bounds, Rectangle clipRectangle, Graphics graphics, TaskBar commandPanel)
        {
            SolidBrush backBrush = new SolidBrush(titleBackColor);
            // The outline is black at alpha 80, so it reads as a soft shadow over any title
            // colour.
            Pen border = new Pen(Color.FromArgb(80, 0, 0, 0));

            GraphicsPath path1 = DrawingUtilities.RoundedRectangle(true, this.Bounds, ROUNDING, ROUNDING, 0, 0);
            // The outline path is built with the false flag and one less rounding than the fill
            // path.
            GraphicsPath path2 = DrawingUtilities.RoundedRectangle(false, this.Bounds, ROUNDING - 1, ROUNDING - 1, 0, 0);
            // The fill is drawn without smoothing and with a half-pixel offset. The outline that
            // follows is antialiased with no offset.
            graphics.SmoothingMode = SmoothingMode.None;
            graphics.PixelOffsetMode = PixelOffsetMode.Half;
            graphics.FillPath(backBrush, path1);

            graphics.SmoothingMode = SmoothingMode.AntiAlias;
            graphics.PixelOffsetMode = PixelOffsetMode.None;
            graphics.DrawPath(border, path2);
            

            border.Dispose();
            backBrush.Dispose();
        }

        #endregion
    }
}
