using System.Drawing;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// XpStyleDrawingStrategy:
    /// 
    /// 1) Draw the Title: rounded top corners and a horizontal fade from white into the title
    /// back colour, leaving the text on a light background and the round expand/collapse button
    /// on the coloured end. The body half is TaskBarVisualiserXPStyleBody.
    /// </summary>
    internal class TaskBarVisualiserXPStyleTitle :
        TaskBarTitleBase,
        ITaskBarVisualiser
    {
        private const int ROUNDING = 6;

        /// <summary>
        /// Built in PerformLayout and reused when drawing, so Draw must not run before the first
        /// layout.
        /// </summary>
        private GraphicsPath pTitlePath;
        private Rectangle pTitleBrushBounds;

        #region ITaskBarVisualiser Members

        public Size PerformLayout(Rectangle bound, Graphics graphics, TaskBar taskBar)
        {
            int leftTitleGutter = 5;
            int topTitleGutter = ROUNDING;
            // The round XP button is a little larger than the arrow buttons of the other styles.
            int buttonDimension = 18;
            TaskBarLayoutUtilities.LayoutPanelHeadingItems(bound, graphics, taskBar, leftTitleGutter, topTitleGutter, buttonDimension, this);

            // Only the top corners are rounded, so the title joins the square-topped body.
            this.pTitlePath = DrawingUtilities.RoundedRectangle(true, this.Bounds, ROUNDING, ROUNDING, 0, 0);

            // The gradient rectangle is one pixel larger on each side than the title, so no
            // wrapped colour line shows at its edges.
            this.pTitleBrushBounds = this.Bounds;
            this.pTitleBrushBounds.Inflate(1, 1);

            return TaskBarLayoutUtilities.CalculateTitleHeight(this);
        }

        public void Draw(Color titleForeColor, Color titleBackColor, Color backColor, int opacity, Rectangle bounds, Rectangle clipRectangle, Graphics graphics, TaskBar commandPanel)
        {
            LinearGradientBrush backBrush = new LinearGradientBrush(this.pTitleBrushBounds, Color.White, titleBackColor, LinearGradientMode.Horizontal);
            // The left half stays close to white, so the title text is readable; the colour
            // comes in over the right half.
            Blend blend = new Blend();
            blend.Positions = new float[] { 0.0f, 0.5f, 1.0f };
            blend.Factors = new float[] { 0.0f, 0.2f, 1.0f };
            backBrush.Blend = blend;

            graphics.SmoothingMode = SmoothingMode.None;
            graphics.PixelOffsetMode = PixelOffsetMode.Half;
            graphics.FillPath(backBrush, this.pTitlePath);
            graphics.PixelOffsetMode = PixelOffsetMode.None;

            backBrush.Dispose();
        }

        #endregion
    }
}
