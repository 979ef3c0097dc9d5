/*
 * Paints a task-bar body by filling the bounds with the back color and tracing three sides with a
 * title-colored edge overlaid by translucent black, every alpha scaled by both the opacity
 * argument and the panel's BackgroundOpacity. Layout claims exactly the given bounds.
 */
using System;
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
    internal class TaskBarVisualiserPublisherBody : ITaskBarVisualiser
    {
        #region ITaskBarVisualiser Members

        public Size PerformLayout(Rectangle bounds, System.Drawing.Graphics graphics, TaskBar commandPanel)
        {
            return bounds.Size;
        }

        public void Draw(Color titleForeColor, Color titleBackColor, Color backColor,int opacity, Rectangle bounds, Rectangle clipRectangle, Graphics graphics, TaskBar commandPanel)
        {
            Color FullBackColor = backColor;
            Color FullTitleBackColor = titleBackColor;

            // Each factor is 0–255, so dividing by 255 keeps the result in range: opacity 128 with
            // BackgroundOpacity 255 gives 128, and a back color with alpha 200 then gets 100.
            int RealOpacity = (opacity * commandPanel.BackgroundOpacity) / 255;
            FullBackColor = Color.FromArgb((RealOpacity * backColor.A) / 255, backColor);
            FullTitleBackColor = Color.FromArgb((RealOpacity * titleBackColor.A) / 255, titleBackColor);
            
            Brush backBrush = new SolidBrush(FullBackColor);
            Pen edgePen = new Pen(FullTitleBackColor);
            Pen borderPen = new Pen(Color.FromArgb((80 * RealOpacity) / 255, 0, 0, 0));

            graphics.SmoothingMode = SmoothingMode.None;

            // fill in insides
            graphics.PixelOffsetMode = PixelOffsetMode.Half;
            graphics.FillRectangle(backBrush, bounds);
            graphics.PixelOffsetMode = PixelOffsetMode.None;

            // draw three sides of border
            DrawingUtilities.DrawThreeSidesOfRectangle(graphics, edgePen, bounds, 1);
            // Same bounds and width as the edge pen, so the translucent black lands over the
            // title-colored edge and darkens it.
            DrawingUtilities.DrawThreeSidesOfRectangle(graphics, borderPen, bounds, 1);

            backBrush.Dispose();
            edgePen.Dispose();
            borderPen.Dispose();
        }

        #endregion
    }
}
