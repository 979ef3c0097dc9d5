/*
 * Paints a task bar body as a rounded, gradient-filled shape with a darker border. PerformLayout
 * must run before Draw. It stores the bounds and builds the rounded path, and Draw fills and
 * outlines that cached path with the cached rectangle rather than its own bounds argument. It must
 * run again whenever the bounds change.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
    internal class TaskBarVisualiserFunkyBody : ITaskBarVisualiser
    {
        private Rectangle pBodyRectangle = Rectangle.Empty;
        private GraphicsPath pBodyPath;

        public Size PerformLayout(Rectangle bounds, Graphics graphics, TaskBar commandPanel)
        {
            int curve = 10;

            pBodyRectangle = bounds;

            // Moves the top-left corner in by 1 px and cuts the size by 1, so the right and bottom
            // edges stay where they were.
            Rectangle path = new Rectangle(bounds.Left + 1, bounds.Top + 1, bounds.Width - 1, bounds.Height - 1);
            pBodyPath = DrawingUtilities.RoundedRectangle(false, path, curve);
            return bounds.Size;
        }

        public void Draw(Color titleForeColor, Color titleBackColor, Color backColor, int opacity, Rectangle bounds, Rectangle clipRectangle, Graphics graphics, TaskBar commandPanel)
        {
            Color lightColour = Color.White;

            // Example: an opacity of 255 with a BackgroundOpacity of 128 gives 128. A back colour
            // with alpha 200 then gets alpha 128*200/255 = 100.
            opacity = opacity * commandPanel.BackgroundOpacity / 255;
            backColor = Color.FromArgb(opacity * backColor.A / 255, backColor);

            lightColour = Color.FromArgb(opacity, Color.White);

            // The gradient runs at 45 degrees from translucent white to the faded back colour.
            LinearGradientBrush bodyBrush = new LinearGradientBrush(pBodyRectangle, lightColour, backColor, 45);
            // The border pen is 2 px wide, in the faded back colour with its intensity changed by
            // a factor of 0.7.
            Pen borderPen = new Pen(ColorManagement.ModifyIntensity(backColor, 0.7f), 2);

            // The fill is drawn without anti-aliasing and the border with it. The Graphics modes
            // are left as set here after drawing.
            graphics.PixelOffsetMode = PixelOffsetMode.Half;
            graphics.SmoothingMode = SmoothingMode.None;
            graphics.FillPath(bodyBrush, pBodyPath);
            graphics.SmoothingMode = SmoothingMode.AntiAlias;
            graphics.DrawPath(borderPen, pBodyPath);

            bodyBrush.Dispose();
            borderPen.Dispose();
        }
    }
}
