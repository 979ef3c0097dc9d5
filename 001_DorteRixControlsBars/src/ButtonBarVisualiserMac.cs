/*
 * Paints a button bar in a striped, rounded style through the IButtonBarVisualiser members.
 * AttachButtonBar stores the bar, and every gutter property and draw method reads its position,
 * orientation or flags from that stored bar, so it must be called first. Initialise then builds
 * the shared background brush, the two stripe pens and the chevron rectangle, which DrawBackground
 * and DrawOverflowIndicator reuse until Initialise runs again. Each button, sub-button or overflow
 * indicator goes through DrawGraphicsItem: a gradient fill, a rounded border chosen by bar
 * position and by which half of a split button it is, then three shading lines per open side, with
 * every tool disposed at the end.
 */
#region Using Directives

using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

using DorteRix.Controls;

#endregion
namespace DorteRix.Controls.Bars
{
    internal class ButtonBarVisualiserMac : IButtonBarVisualiser
    {
        /// <summary>
        /// Corner radius in pixels for item borders; fills use one less (5) so they sit inside the
        /// border, and the overflow chevron is laid out as a ROUNDING-by-ROUNDING square.
        /// </summary>
        private const int ROUNDING = 6;
        /// <summary>
        /// Set only by AttachButtonBar; the properties, Initialise and most draw methods
        /// dereference it, so they throw if called before it is set.
        /// </summary>
        private ButtonBar pButtonBar;
        /// <summary>
        /// This brush and the two pens below are owned here: Initialise disposes each previous
        /// instance before replacing it, so repeated calls do not leave GDI objects behind.
        /// </summary>
        private Brush pBackgroundBrush;
        private Pen pLineDarkPen;
        private Pen pLineLightPen;
        /// <summary>
        /// Rectangle.Empty after Initialise when the bar has no overflow indicator item; otherwise
        /// the square the chevron is drawn into.
        /// </summary>
        private Rectangle pChevronRectangle;

        #region Properties

        /// <summary>
        /// A bar at Left, or with Unknown position, gets the wide 8-pixel gutter at the top and 1
        /// at the bottom; every other position swaps them, as BottomGutter mirrors this same test.
        /// </summary>
        public int TopGutter
        {
            get
            {
                if (pButtonBar.ButtonBarPosition == ButtonBarPosition.Left || pButtonBar.ButtonBarPosition == ButtonBarPosition.Unknown)
                {
                    return 8;
                }

                return 1;
            }
        }

        public int BottomGutter
        {
            get
            {
                if (pButtonBar.ButtonBarPosition == ButtonBarPosition.Left || pButtonBar.ButtonBarPosition == ButtonBarPosition.Unknown)
                {
                    return 1;
                }

                return 8;
            }
        }

        /// <summary>
        /// One pixel more room around buttons when the bar animates: 6 instead of 5.
        /// </summary>
        public int ButtonGutter
        {
            get
            {
                if (pButtonBar.Animate)
                {
                    return 6;
                }

                return 5;
            }
        }

        /// <summary>
        /// 3 pixels between buttons in a vertical bar, 1 in a horizontal one.
        /// </summary>
        public int ButtonSpacing
        {
            get
            {
                if (pButtonBar.Orientation == ButtonBarOrientation.Vertical)
                {
                    return 3;
                }

                return 1;
            }
        }

        /// <summary>
        /// Fixed sizes in pixels: 9 for a separator and 23 for the overflow indicator;
        /// OverflowIndicatorAtEnd is always false.
        /// </summary>
        public int SeparatorDimension
        {
            get
            {
                return 9;
            }
        }

        public int ButtonOverflowIndicatorDimension
        {
            get
            {
                return 23;
            }
        }

        public bool OverflowIndicatorAtEnd
        {
            get
            {
                return false;
            }
        }
        #endregion

        #region Methods

        public void AttachButtonBar(ButtonBar buttonBar)
        {
            pButtonBar = buttonBar;
        }

        /// <summary>
        /// The brush copies BackColor and the chevron rectangle copies the indicator's bounds at
        /// the time of the call, so later changes to either show only after Initialise runs again.
        /// </summary>
        public void Initialise()
        {
            if (pBackgroundBrush != null)
            {
                pBackgroundBrush.Dispose();
            }

            pBackgroundBrush = new SolidBrush(pButtonBar.BackColor);

            // Stripe colours are black at alpha 10 and 40 out of 255, so the stripes darken
            // whatever BackColor lies beneath them.
            Color lightColor = Color.FromArgb(10, Color.Black);
            Color darkColor = Color.FromArgb(40, Color.Black);

            if (pLineDarkPen != null)
            {
                pLineDarkPen.Dispose();
            }

            if (pLineLightPen != null)
            {
                pLineLightPen.Dispose();
            }

            pLineDarkPen = new Pen(darkColor, 1.0f);
            pLineLightPen = new Pen(lightColor, 1.0f);

            pChevronRectangle = Rectangle.Empty;

            // Only the first overflow indicator found is used; the loop stops there.
            foreach (IGraphicsItem item in pButtonBar.GraphicsItems)
            {
                ButtonBarOverflowIndicatorGraphicsItem overflowIndicator = item as ButtonBarOverflowIndicatorGraphicsItem;

                if (overflowIndicator != null)
                {
                    pChevronRectangle = LayoutUtility.LayoutItem(ContentAlignment.MiddleCenter,
                        new Size(ROUNDING, ROUNDING), overflowIndicator.Bounds);

                    break;
                }
            }
        }

        /// <summary>
        /// A Transparent back colour skips both the fill and the stripes. The fill uses
        /// pBackgroundBrush from Initialise, so that must have run; it is drawn with a half-pixel
        /// offset, which is reset to None before the stripes.
        /// </summary>
        public void DrawBackground(Graphics graphics, ButtonBar buttonBar)
        {
            if (buttonBar.BackColor != Color.Transparent)
            {
                graphics.SmoothingMode = SmoothingMode.None;
                graphics.PixelOffsetMode = PixelOffsetMode.Half;
                graphics.FillRectangle(pBackgroundBrush, buttonBar.ButtonBarBounds);
                graphics.PixelOffsetMode = PixelOffsetMode.None;

                DrawBackgroundStripes(graphics, buttonBar);
            }
        }

        public void DrawButton(Graphics graphics, ButtonBarButton button)
        {
            // GraphicsItems[0] is cast to the button item, and [1] in DrawSubButton to the
            // sub-button item; any other order throws InvalidCastException. Passing
            // button.SubButton as hasSubButton makes a split button's main part skip its right
            // shading and take the border shape for a button with a sub-button.
            ButtonBarButtonGraphicsItem buttonItem = (ButtonBarButtonGraphicsItem)button.GraphicsItems[0];
            DrawGraphicsItem(graphics, button.SubButton, false, buttonItem.BackColor, buttonItem);
        }

        public void DrawSubButton(Graphics graphics, ButtonBarButton button)
        {
            // isSubButton true skips the left shading and selects the sub-button border shape;
            // hasSubButton false keeps the right shading.
            ButtonBarSubButtonGraphicsItem subButtonItem = (ButtonBarSubButtonGraphicsItem)button.GraphicsItems[1];
            DrawGraphicsItem(graphics, false, true, subButtonItem.BackColor, subButtonItem);
        }

        public void DrawSeparator(Graphics graphics, ButtonBarSeparator separator)
        {
            // Separators are painted only in design mode; at run time nothing is drawn.
            if (pButtonBar.IsDesignMode)
            {
                ButtonBarSeparatorGraphicsItem separatorItem = (ButtonBarSeparatorGraphicsItem)separator.GraphicsItems[0];
                DrawingUtilities.DrawDesignTimeSeparator(graphics, pButtonBar.ButtonBarPosition, separatorItem.StartPoint, separatorItem.EndPoint);
            }
        }

        public void DrawOverflowIndicator(Graphics graphics, ButtonBarOverflowIndicatorGraphicsItem graphicsItem)
        {
            DrawGraphicsItem(graphics, false, false, graphicsItem.BackColor, graphicsItem);

            // A horizontal bar gets a chevron oriented Left, a vertical one Bottom; it goes into
            // pChevronRectangle from Initialise, which is Empty when no indicator was found.
            Orientation orientation = pButtonBar.Orientation == ButtonBarOrientation.Horizontal ? Orientation.Left :
                Orientation.Bottom;

            DrawingUtilities.DrawChevron(graphics, pChevronRectangle, graphicsItem.ForeColor.CurrentColor, orientation);
        }

        /// <summary>
        /// Order matters: the fill is painted first without antialiasing, then the antialiased
        /// border over its edge, then the shading lines inside the border rectangle. A lone button
        /// (both flags false) gets left and right shading, a main button with a sub-button only
        /// left, and a sub-button only right. All five tools are created per call and disposed
        /// here.
        /// </summary>
        private void DrawGraphicsItem(Graphics graphics, bool hasSubButton, bool isSubButton, ControlSurfaceItemColor color, IGraphicsItem graphicsItem)
        {
            Brush backgroundBrush;
            Pen borderPen;
            Pen outerPen;
            Pen middlePen;
            Pen innerPen;

            CreateDrawingTools(color.IsDepressed, graphicsItem.Bounds, color, out backgroundBrush, out borderPen,
                out outerPen, out middlePen, out innerPen);

            DrawGraphicsItemBackground(graphics, hasSubButton, isSubButton, graphicsItem, backgroundBrush);

            graphics.SmoothingMode = SmoothingMode.AntiAlias;
            graphics.PixelOffsetMode = PixelOffsetMode.None;

            Rectangle borderRectangle = DrawGraphicsItemBorder(graphics, hasSubButton, isSubButton, graphicsItem, borderPen);

            if (!isSubButton)
            {
                DrawLeftShading(graphics, outerPen, middlePen, innerPen, borderRectangle);
            }

            if (!hasSubButton)
            {
                DrawRightShading(graphics, outerPen, middlePen, innerPen, borderRectangle);
            }

            backgroundBrush.Dispose();
            borderPen.Dispose();
            outerPen.Dispose();
            middlePen.Dispose();
            innerPen.Dispose();
        }

        /// <summary>
        /// Returns the full Bounds rectangle as the border rectangle; DrawLeftShading and
        /// DrawRightShading place their lines relative to it.
        /// </summary>
        private Rectangle DrawGraphicsItemBorder(Graphics graphics, bool hasSubButton, bool isSubButton,
            IGraphicsItem graphicsItem, Pen borderPen)
        {
            Rectangle borderRectangle;

            if (isSubButton)
            {
                borderRectangle = new Rectangle(graphicsItem.Bounds.Left, graphicsItem.Bounds.Top,
                    graphicsItem.Bounds.Width, graphicsItem.Bounds.Height);
            }
            else
            {
                borderRectangle = new Rectangle(graphicsItem.Bounds.Left, graphicsItem.Bounds.Top,
                    graphicsItem.Bounds.Width, graphicsItem.Bounds.Height);
            }

            GraphicsPath path = null;

            // For each position: a button with a sub-button rounds only its outer corner, the
            // sub-button rounds the other end, and a lone button rounds both. Unknown is drawn
            // as Left.
            switch (pButtonBar.ButtonBarPosition)
            {
                case ButtonBarPosition.Top:
                    if (hasSubButton)
                    {
                        path = DrawingUtilities.RoundedRectangle(false, borderRectangle, ROUNDING, 0, 0, 0);
                    }
                    else if (isSubButton)
                    {
                        // Three-sided path leaves the left side, shared with the main button, open.
                        path = DrawingUtilities.ThreeSidedRoundedRectangle(false, borderRectangle, 0, ROUNDING, 0, 0, RectangleEdge.Left);
                    }
                    else
                    {
                        path = DrawingUtilities.RoundedRectangle(false, borderRectangle, ROUNDING, ROUNDING, 0, 0);
                    }
                    break;
                case ButtonBarPosition.Bottom:
                    if (hasSubButton)
                    {
                        path = DrawingUtilities.RoundedRectangle(false, borderRectangle, 0, 0, 0, ROUNDING);
                    }
                    else if (isSubButton)
                    {
                        path = DrawingUtilities.ThreeSidedRoundedRectangle(false, borderRectangle, 0, 0, ROUNDING, 0, RectangleEdge.Left);
                    }
                    else
                    {
                        path = DrawingUtilities.RoundedRectangle(false, borderRectangle, 0, 0, ROUNDING, ROUNDING);
                    }

                    break;
                case ButtonBarPosition.Unknown:
                case ButtonBarPosition.Left:
                    if (hasSubButton)
                    {
                        path = DrawingUtilities.RoundedRectangle(false, borderRectangle, ROUNDING, 0, 0, ROUNDING);
                    }
                    else if (isSubButton)
                    {
                        path = DrawingUtilities.ThreeSidedRoundedRectangle(false, borderRectangle, 0, 0, 0, 0, RectangleEdge.Left);
                    }
                    else
                    {
                        path = DrawingUtilities.RoundedRectangle(false, borderRectangle, ROUNDING, 0, 0, ROUNDING);
                    }
                    break;
                case ButtonBarPosition.Right:
                    if (hasSubButton)
                    {
                        path = DrawingUtilities.RoundedRectangle(false, borderRectangle, 0, 0, 0, 0);
                    }
                    else if (isSubButton)
                    {
                        path = DrawingUtilities.ThreeSidedRoundedRectangle(false, borderRectangle, 0, ROUNDING, ROUNDING, 0, RectangleEdge.Left);
                    }
                    else
                    {
                        path = DrawingUtilities.RoundedRectangle(false, borderRectangle, 0, ROUNDING, ROUNDING, 0);
                    }
                    break;
            }

            // Every position, Unknown included, sets a path before DrawPath.
            graphics.DrawPath(borderPen, path);
            return borderRectangle;
        }

        /// <summary>
        /// Fills a rectangle one pixel in from the top and sides so the border drawn afterwards
        /// covers its edge; a sub-button keeps its left edge. Example: Bounds (10, 5, 40, 20) gives
        /// (11, 6, 38, 19) for a button and (10, 6, 39, 19) for a sub-button.
        /// </summary>
        private void DrawGraphicsItemBackground(Graphics graphics, bool hasSubButton, bool isSubButton,
            IGraphicsItem graphicsItem, Brush backgroundBrush)
        {
            graphics.SmoothingMode = SmoothingMode.None;
            graphics.PixelOffsetMode = PixelOffsetMode.Half;

            Rectangle backgroundRectangle;

            if (isSubButton)
            {
                backgroundRectangle = new Rectangle(graphicsItem.Bounds.Left, graphicsItem.Bounds.Top + 1,
                    graphicsItem.Bounds.Width - 1, graphicsItem.Bounds.Height - 1);
            }
            else
            {
                backgroundRectangle = new Rectangle(graphicsItem.Bounds.Left + 1, graphicsItem.Bounds.Top + 1,
                    graphicsItem.Bounds.Width - 2, graphicsItem.Bounds.Height - 1);
            }

            GraphicsPath path = null;

            // Radii here are ROUNDING - 1 (5) against the border's 6, with the same corner choice
            // per position and split-button case as DrawGraphicsItemBorder.
            switch (pButtonBar.ButtonBarPosition)
            {
                case ButtonBarPosition.Top:
                    if (hasSubButton)
                    {
                        path = DrawingUtilities.RoundedRectangle(true, backgroundRectangle, (ROUNDING - 1), 0, 0, 0);
                    }
                    else if (isSubButton)
                    {
                        path = DrawingUtilities.RoundedRectangle(true, backgroundRectangle, 0, (ROUNDING - 1), 0, 0);
                    }
                    else
                    {
                        path = DrawingUtilities.RoundedRectangle(true, backgroundRectangle, (ROUNDING - 1), (ROUNDING - 1), 0, 0);
                    }
                    break;
                case ButtonBarPosition.Bottom:
                    if (hasSubButton)
                    {
                        path = DrawingUtilities.RoundedRectangle(true, backgroundRectangle, 0, 0, 0, (ROUNDING - 1));
                    }
                    else if (isSubButton)
                    {
                        path = DrawingUtilities.RoundedRectangle(true, backgroundRectangle, 0, 0, (ROUNDING - 1), 0);
                    }
                    else
                    {
                        path = DrawingUtilities.RoundedRectangle(true, backgroundRectangle, 0, 0, (ROUNDING - 1), (ROUNDING - 1));
                    }
                    break;
                case ButtonBarPosition.Unknown:
                case ButtonBarPosition.Left:
                    if (hasSubButton)
                    {
                        path = DrawingUtilities.RoundedRectangle(true, backgroundRectangle, (ROUNDING - 1), 0, 0, (ROUNDING - 1));
                    }
                    else if (isSubButton)
                    {
                        path = DrawingUtilities.RoundedRectangle(true, backgroundRectangle, 0, 0, 0, 0);
                    }
                    else
                    {
                        path = DrawingUtilities.RoundedRectangle(true, backgroundRectangle, (ROUNDING - 1), 0, 0, (ROUNDING - 1));
                    }
                    break;
                case ButtonBarPosition.Right:
                    if (hasSubButton)
                    {
                        path = DrawingUtilities.RoundedRectangle(true, backgroundRectangle, 0, 0, 0, 0);
                    }
                    else if (isSubButton)
                    {
                        path = DrawingUtilities.RoundedRectangle(true, backgroundRectangle, 0, (ROUNDING - 1), (ROUNDING - 1), 0);
                    }
                    else
                    {
                        path = DrawingUtilities.RoundedRectangle(true, backgroundRectangle, 0, (ROUNDING - 1), (ROUNDING - 1), 0);
                    }
                    break;
            }

            // An Unknown position is filled as Left, so FillPath always gets a path.
            graphics.FillPath(backgroundBrush, path);
        }

        private void DrawRightShading(Graphics graphics, Pen outerPen, Pen middlePen, Pen innerPen, Rectangle borderRectangle)
        {
            int outerGutter = pButtonBar.ButtonBarPosition == ButtonBarPosition.Unknown ||
                pButtonBar.ButtonBarPosition == ButtonBarPosition.Right ? 4 : 1;
            int middleGutter = pButtonBar.ButtonBarPosition == ButtonBarPosition.Unknown ||
                pButtonBar.ButtonBarPosition == ButtonBarPosition.Right ? 2 : 1;
            int innerGutter = pButtonBar.ButtonBarPosition == ButtonBarPosition.Unknown ||
                pButtonBar.ButtonBarPosition == ButtonBarPosition.Right ? 2 : 1;
            int outerReduce = pButtonBar.ButtonBarPosition == ButtonBarPosition.Bottom ||
                pButtonBar.ButtonBarPosition == ButtonBarPosition.Right ? 4 : 1;
            int middleReduce = pButtonBar.ButtonBarPosition == ButtonBarPosition.Bottom ||
                pButtonBar.ButtonBarPosition == ButtonBarPosition.Right ? 2 : 1;
            int innerReduce = pButtonBar.ButtonBarPosition == ButtonBarPosition.Bottom ||
                pButtonBar.ButtonBarPosition == ButtonBarPosition.Right ? 2 : 1;

            graphics.DrawLine(outerPen, borderRectangle.Right - 2, borderRectangle.Top + outerGutter,
                borderRectangle.Right - 2, borderRectangle.Bottom - outerReduce);
            graphics.DrawLine(middlePen, borderRectangle.Right - 3, borderRectangle.Top + middleGutter,
                borderRectangle.Right - 3, borderRectangle.Bottom - middleReduce);
            graphics.DrawLine(innerPen, borderRectangle.Right - 4, borderRectangle.Top + innerGutter,
                borderRectangle.Right - 4, borderRectangle.Bottom - innerReduce);
        }

        /// <summary>
        /// Mirror of DrawRightShading at 1, 2 and 3 pixels in from the left edge; the longer insets
        /// apply at the top for Left or Unknown and at the bottom for Bottom or Left.
        /// </summary>
        private void DrawLeftShading(Graphics graphics, Pen outerPen, Pen middlePen, Pen innerPen, Rectangle borderRectangle)
        {
            int outerGutter = pButtonBar.ButtonBarPosition == ButtonBarPosition.Unknown ||
                pButtonBar.ButtonBarPosition == ButtonBarPosition.Left ? 4 : 1;
            int middleGutter = pButtonBar.ButtonBarPosition == ButtonBarPosition.Unknown ||
                pButtonBar.ButtonBarPosition == ButtonBarPosition.Left ? 2 : 1;
            int innerGutter = pButtonBar.ButtonBarPosition == ButtonBarPosition.Unknown ||
                pButtonBar.ButtonBarPosition == ButtonBarPosition.Left ? 2 : 1;
            int outerReduce = pButtonBar.ButtonBarPosition == ButtonBarPosition.Bottom ||
                pButtonBar.ButtonBarPosition == ButtonBarPosition.Left ? 4 : 1;
            int middleReduce = pButtonBar.ButtonBarPosition == ButtonBarPosition.Bottom ||
                pButtonBar.ButtonBarPosition == ButtonBarPosition.Left ? 2 : 1;
            int innerReduce = pButtonBar.ButtonBarPosition == ButtonBarPosition.Bottom ||
                pButtonBar.ButtonBarPosition == ButtonBarPosition.Left ? 2 : 1;

            graphics.DrawLine(outerPen, borderRectangle.Left + 1, borderRectangle.Top + outerGutter,
                borderRectangle.Left + 1, borderRectangle.Bottom - outerReduce);
            graphics.DrawLine(middlePen, borderRectangle.Left + 2, borderRectangle.Top + middleGutter,
                borderRectangle.Left + 2, borderRectangle.Bottom - middleReduce);
            graphics.DrawLine(innerPen, borderRectangle.Left + 3, borderRectangle.Top + innerGutter,
                borderRectangle.Left + 3, borderRectangle.Bottom - innerReduce);
        }

        /// <summary>
        /// Creates the drawing tools required to draw the mac button bar.
        /// </summary>
        private void CreateDrawingTools(bool depressed, Rectangle buttonBounds, ControlSurfaceItemColor color,
            out Brush backgroundBrush, out Pen borderPen, out Pen outerPen, out Pen middlePen, out Pen innerPen)
        {
            // Hot items get a black border at alpha 140, others gray at 90, raised to the item's
            // current opacity when that is higher; opacity 200 on a non-hot item gives gray at
            // 200.
            bool isHot = color.IsHot;
            backgroundBrush = CreateBrush(depressed, buttonBounds, Color.FromArgb(color.CurrentOpacity, Color.White), color.CurrentColor);
            int borderAlpha = isHot ? 140 : 90;
            Color borderColor = isHot ? Color.Black : Color.Gray;
            borderAlpha = Math.Max(borderAlpha, color.CurrentOpacity);
            borderPen = new Pen(Color.FromArgb(borderAlpha, borderColor));

            // Hot items use stronger shading: 140, 100 and 60 against 110, 70 and 30.
            int outerAlpha = isHot ? 140 : 110;
            int middleAlpha = isHot ? 100 : 70;
            int innerAlpha = isHot ? 60 : 30;

            // Blend factors are shares of the end colour, so each shading pen starts at full black
            // strength, is halfway to transparent three-quarters along and transparent at the end.
            // Angle 90 runs top to bottom; a depressed item uses 270, which puts the dark end at
            // the bottom.
            Blend blend = new Blend();
            blend.Factors = new float[3] { 0, 0.5f, 1 };
            blend.Positions = new float[3] { 0, 0.75f, 1 };

            LinearGradientBrush outerBrush = new LinearGradientBrush(buttonBounds, Color.FromArgb(outerAlpha, Color.Black), Color.Transparent,
                depressed ? 270 : 90);
            outerBrush.Blend = blend;

            LinearGradientBrush middleBrush = new LinearGradientBrush(buttonBounds, Color.FromArgb(middleAlpha, Color.Black), Color.Transparent,
                depressed ? 270 : 90);
            middleBrush.Blend = blend;

            LinearGradientBrush innerBrush = new LinearGradientBrush(buttonBounds, Color.FromArgb(innerAlpha, Color.Black), Color.Transparent,
                depressed ? 270 : 90);
            innerBrush.Blend = blend;

            outerPen = new Pen(outerBrush);
            middlePen = new Pen(middleBrush);
            innerPen = new Pen(innerBrush);
        }

        /// <summary>
        /// Vertical gradient from topColor (white at the item's current opacity) to bottomColor,
        /// with factors as shares of bottomColor. Unpressed: 0.3 at the top, 0.5 at 0.49, a jump to
        /// 1.0 at 0.51, then 0 at the bottom. Depressed starts at 0.6 and ends at 0.3, so both
        /// edges lean further toward the item colour.
        /// </summary>
        private Brush CreateBrush(bool depressed, Rectangle bounds, Color topColor, Color bottomColor)
        {
            float startRange = depressed ? 0.6f : 0.3f;
            float endRange = depressed ? 0.3f : 0f;

            LinearGradientBrush brush = new LinearGradientBrush(bounds, topColor, bottomColor, 90.0f);
            Blend blend = new Blend();
            blend.Factors = new float[4] { startRange, 0.5f, 1.0f, endRange };
            blend.Positions = new float[4] { 0.0f, 0.49f, 0.51f, 1.0f };
            brush.Blend = blend;

            return brush;
        }

        /// <summary>
        /// Repeats a light-dark-light line triple every 4 pixels, horizontal lines for a horizontal
        /// bar and vertical ones otherwise. The loop includes the bottom or right edge, so with Top
        /// 0 and Bottom 10 the dark lines fall at 0, 4 and 8 and the light ones at -1, 1, 3, 5, 7
        /// and 9.
        /// </summary>
        private void DrawBackgroundStripes(Graphics graphics, ButtonBar buttonBar)
        {
            if (buttonBar.Orientation == ButtonBarOrientation.Horizontal)
            {
                for (int y = buttonBar.ButtonBarBounds.Top; y <= buttonBar.ButtonBarBounds.Bottom; y += 4)
                {
                    graphics.DrawLine(pLineLightPen, buttonBar.ButtonBarBounds.Left, y - 1,
                        buttonBar.ButtonBarBounds.Right - 1, y - 1);
                    graphics.DrawLine(pLineDarkPen, buttonBar.ButtonBarBounds.Left, y,
                        buttonBar.ButtonBarBounds.Right - 1, y);
                    graphics.DrawLine(pLineLightPen, buttonBar.ButtonBarBounds.Left, y + 1,
                        buttonBar.ButtonBarBounds.Right - 1, y + 1);
                }
            }
            else
            {
                for (int x = buttonBar.ButtonBarBounds.Left; x <= buttonBar.ButtonBarBounds.Right; x += 4)
                {
                    graphics.DrawLine(pLineLightPen, x - 1, buttonBar.ButtonBarBounds.Top,
                        x - 1, buttonBar.ButtonBarBounds.Bottom - 1);
                    graphics.DrawLine(pLineDarkPen, x, buttonBar.ButtonBarBounds.Top,
                        x, buttonBar.ButtonBarBounds.Bottom - 1);
                    graphics.DrawLine(pLineLightPen, x + 1, buttonBar.ButtonBarBounds.Top,
                        x + 1, buttonBar.ButtonBarBounds.Bottom - 1);
                }
            }
        }
        #endregion
    }
}
