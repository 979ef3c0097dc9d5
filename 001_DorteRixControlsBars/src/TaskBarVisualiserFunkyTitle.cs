using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Provides the visualisation of a task bar title that looks like a weird leftover from the 1970's
    /// </summary>
    class TaskBarVisualiserFunkyTitle : TaskBarTitleBase, ITaskBarVisualiser
    {
        #region Fields

        /// <summary>
        /// The path and brush bounds are built in PerformLayout and are null or empty until it has
        /// run.
        /// </summary>
        private GraphicsPath pTitleBarPath;
        private Rectangle pTitleBarGradientBrushBounds;

        #endregion
        #region Layout

        /// <summary>
        /// Performs the layout required for the passed in collection of items.
        /// </summary>
        /// <param name="bound">The bounding rectangle where the title can be laid out.</param>
        /// <param name="graphics">The graphics context that could be used to measure the title.</param>
        /// <param name="taskBar">The <see cref="TaskBar"/> that the title will appear on.</param>
        /// <returns>The size of the title bar header.</returns>
        public Size PerformLayout(Rectangle bound, Graphics graphics, TaskBar taskBar)
        {
            int leftTitleGutter = 5;
            int rounding = 10;
            int buttonDimension = 16;

            TaskBarLayoutUtilities.LayoutPanelHeadingItems(bound, graphics, taskBar,
                                                           leftTitleGutter, rounding,
                                                           buttonDimension, this);

            // The gradient rectangle is one pixel larger on each side than the title, so the
            // gradient covers the whole path with no band at its edge.
            pTitleBarGradientBrushBounds = this.Bounds;
            pTitleBarGradientBrushBounds.Inflate(1, 1);

            Rectangle borderBounds = this.Bounds;
            // The outline path is one pixel inside the bounds so that half of the 2-pixel border
            // pen stays inside the title.
            borderBounds.Inflate(-1, -1);
            // The corner radius uses rounding, so it is 10.
            pTitleBarPath = DrawingUtilities.RoundedRectangle(false, borderBounds, rounding);

            // The three extra pixels are height below the drawn path.
            return TaskBarLayoutUtilities.CalculateTitleHeight(this) + new Size(0, 3); // add a little extra room for a bit more fun in the title
        }

        #endregion
        #region Drawing

        /// <summary>
        /// Draws the control.
        /// </summary>
        /// <param name="titleForeColor">The foreground color for the title.</param>
        /// <param name="titleBackColor">The background color for the title.</param>
        /// <param name="backColor">The back color for the region the title defines.</param>
        /// <param name="opacity">The opacity of the title.</param>
        /// <param name="bounds">The bounds of the title.</param>
        /// <param name="clipRectangle">The clip rectangle for the title.</param>
        /// <param name="graphics">The graphics used to draw the title.</param>
        /// <param name="commandPanel">The command panel the title is in.</param>
        public void Draw(Color titleForeColor, Color titleBackColor, Color backColor, int opacity, Rectangle bounds, Rectangle clipRectangle, Graphics graphics, TaskBar commandPanel)
        {
            // The gradient runs from white to the title back colour.
            Color fromColor = Color.White;
            Color toColor = titleBackColor;
            Brush fillBrush = PredefinedBrushes.GetOffice2007Brush(fromColor, toColor, pTitleBarGradientBrushBounds);

            Pen borderPen = new Pen(titleBackColor, 2);

            // The fill uses a half-pixel offset with no smoothing, then the border is drawn
            // anti-aliased on top to soften the fill's hard edge.
            graphics.PixelOffsetMode = PixelOffsetMode.Half;
            graphics.SmoothingMode = SmoothingMode.None;
            graphics.FillPath(fillBrush, pTitleBarPath);
            // Pixel offset and smoothing are changed on the caller's Graphics and are not put back
            // afterwards.
            graphics.PixelOffsetMode = PixelOffsetMode.None;
            graphics.SmoothingMode = SmoothingMode.AntiAlias;
            graphics.DrawPath(borderPen, pTitleBarPath);            
            
            // The brush and pen are created on every draw, so they are disposed here.
            fillBrush.Dispose();
            borderPen.Dispose();
        }
        #endregion
    }
}
