/*
 * Lays out and paints a flat rectangular task bar title. PerformLayout places the heading items
 * using a 4-pixel left gutter, no top gutter and 16-pixel buttons. It caches a border rectangle
 * derived from the new Bounds and returns the computed title height. Draw fills Bounds with a
 * vertical gradient from white to the title back colour and outlines the cached rectangle in that
 * same colour. For this reason PerformLayout must run before Draw.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Design;
using System.Windows.Forms.ComponentModel;
using System.Windows.Forms.Design;
using System.Resources;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    internal class TaskBarVisualiserModernTitle :
        TaskBarTitleBase,
        ITaskBarVisualiser
    {
        private Rectangle pBorderRectangle;

        #region ITaskBarVisualiser Members

        public Size PerformLayout(Rectangle bound, Graphics graphics, TaskBar taskBar)
        {
            int leftTitleGutter = 4;
            int topTitleGutter = 0;
            int buttonDimension = 16;
            TaskBarLayoutUtilities.LayoutPanelHeadingItems(bound, graphics, taskBar, leftTitleGutter, topTitleGutter, buttonDimension, this);
            
            // Derived from Bounds for use with DrawRectangle, and kept until the next layout.
            this.pBorderRectangle = DrawingUtilities.FillToBorderRectangle(this.Bounds);
            return TaskBarLayoutUtilities.CalculateTitleHeight(this);
        }

        public void Draw(Color titleForeColor, Color titleBackColor, Color backColor, int opacity, Rectangle bounds, Rectangle clipRectangle, Graphics graphics, TaskBar commandPanel)
        {
            // The gradient runs top to bottom, from white to titleBackColor, across the title's
            // own Bounds.
            LinearGradientBrush backBrush = new LinearGradientBrush(this.Bounds, Color.White, titleBackColor, LinearGradientMode.Vertical);
            Pen border = new Pen(titleBackColor);

            // Smoothing and pixel offset are both turned off so the one-pixel border lands on
            // whole pixels.
            graphics.SmoothingMode = SmoothingMode.None;
            graphics.PixelOffsetMode = PixelOffsetMode.None;
            graphics.FillRectangle(backBrush, this.Bounds);
            graphics.DrawRectangle(border, pBorderRectangle);


            border.Dispose();
            backBrush.Dispose();
        }

        #endregion
    }
}
