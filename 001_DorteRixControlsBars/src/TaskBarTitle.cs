/*
 * Holds the laid-out rectangles of a task bar title and draws one title style with a rounded
 * gradient. TaskBarTitleBase keeps the title, image, text and expand/collapse button rectangles,
 * which the layout utility fills through the visualiser passed to it.
 * TaskBarVisualiserMacTitle.PerformLayout fills them, builds the rounded fill and border paths and
 * the gradient area, and returns the title size. Draw paints from those cached values, so
 * PerformLayout must run first.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// A plain holder with no logic; its rectangles change only through the setters.
    /// </summary>
    internal class TaskBarTitleBase
    {
        #region Constants And Fields

        #region Fields

        private Rectangle pBounds;

        private Rectangle pImageBounds;

        private Rectangle pTextBounds;

        private Rectangle pExpandCollapseButtonBounds;

        #endregion

        #endregion

        #region Constructors

        #region Constructors - Public

        public TaskBarTitleBase()
        {
        }

        #endregion

        #endregion

        #region Properties

        #region Properties - Public

        public Rectangle Bounds {
            get { return pBounds; }
            set { pBounds = value; }
        }

        public Rectangle ImageBounds {
            get { return pImageBounds; }
            set { pImageBounds = value; }
        }

        public Rectangle TextBounds {
            get { return pTextBounds; }
            set { pTextBounds = value; }
        }

        public Rectangle ExpandCollapseButtonBounds {
            get { return pExpandCollapseButtonBounds; }
            set { pExpandCollapseButtonBounds = value; }
        }

        #endregion
        #endregion
    }

    internal class TaskBarVisualiserMacTitle : TaskBarTitleBase, ITaskBarVisualiser
    {
        #region Constants And Fields

        #region Fields

        /// <summary>
        /// Rounded fill outline with radius 6, rebuilt on each PerformLayout.
        /// </summary>
        private GraphicsPath pTitleBarPath;

        /// <summary>
        /// Border outline whose radius is one smaller than the fill path's.
        /// </summary>
        private GraphicsPath pTitleBarBorderPath;

        /// <summary>
        /// Area the gradient brush spans, which is Bounds grown by one pixel on each side.
        /// </summary>
        private Rectangle pTitleBarGradientBrushBounds;

        #endregion

        #endregion

        #region Constructors

        #region Constructors - Public

        public TaskBarVisualiserMacTitle()
        {
        }

        #endregion

        #endregion

        #region Methods

        #region Methods - Public

        #region Methods - Public - ITaskBarVisualiser Members

        public Size PerformLayout(Rectangle bound, Graphics graphics, TaskBar taskBar)
        {
            int gap = 4;
            int radius = 6;
            int buttonDimension = 16;

            // Passes this object so the layout fills in the inherited rectangles; Bounds is read
            // straight afterwards, so this call must come first.
            TaskBarLayoutUtilities.LayoutPanelHeadingItems(bound, graphics, taskBar, gap, radius,
                                                           buttonDimension, this);

            pTitleBarGradientBrushBounds = Bounds;
            pTitleBarGradientBrushBounds.Inflate(1, 1);

            pTitleBarBorderPath = DrawingUtilities.RoundedRectangle(false, Bounds, radius - 1);
            pTitleBarPath = DrawingUtilities.RoundedRectangle(true, Bounds, radius);

            // Adds 3 pixels of height to the size computed from the laid-out rectangles.
            return TaskBarLayoutUtilities.CalculateTitleHeight(this) + new Size(0, 3);
        }

        public void Draw(Color titleForeColor, Color titleBackColor, Color backColor, int opacity,
                         Rectangle bounds, Rectangle clipRectangle, Graphics graphics, TaskBar commandPanel)
        {
            Color c1 = Color.White;
            Color c2 = titleBackColor;
            // The gradient runs from white to the title back color across the inflated bounds.
            Brush backgroundBrush = PredefinedBrushes.GetMacBrush(c1, c2, pTitleBarGradientBrushBounds);
            Pen borderPen = new Pen(titleBackColor, 1);

            // The fill is drawn with half-pixel offset and no antialiasing, then the border with
            // antialiasing; the Graphics keeps the border settings afterwards.
            graphics.PixelOffsetMode = PixelOffsetMode.Half;
            graphics.SmoothingMode = SmoothingMode.None;

            graphics.FillPath(backgroundBrush, pTitleBarPath);
            graphics.PixelOffsetMode = PixelOffsetMode.None;
            graphics.SmoothingMode = SmoothingMode.AntiAlias;

            graphics.DrawPath(borderPen, pTitleBarBorderPath);

            // The brush and pen are created on every call and disposed here.
            backgroundBrush.Dispose();
            borderPen.Dispose();
        }

        #endregion

        #endregion

        #endregion
    }
}
