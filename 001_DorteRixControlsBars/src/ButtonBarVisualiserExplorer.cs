/*
 * Draws a button bar: a diagonal gradient background with a three-line edge, bevelled buttons,
 * split sub-buttons, separators and an overflow chevron. AttachButtonBar must come first.
 * Initialise must then run before any Draw method, because it builds the background brush, the
 * three edge pens and the chevron rectangle from the attached bar's colour and current layout, and
 * keeps them until it is called again. Buttons, sub-buttons and the overflow indicator are all
 * drawn by DrawGraphicsItem, which creates its brush and pens on each call from the item's
 * ControlSurfaceItemColor and disposes them before returning. The gutter and dimension properties
 * give the spacing this style needs.
 */
namespace DorteRix.Controls.Bars
{
    using System.Drawing;
    using System.Drawing.Drawing2D;

    internal class ButtonBarVisualiserExplorer : IButtonBarVisualiser
    {
        #region Class Member Declarations
        private ButtonBar pButtonBar;
        private Brush pBackgroundBrush;
        private Pen pLine1Pen;
        private Pen pLine2Pen;
        private Pen pLine3Pen;
        private Rectangle pChevronRectangle;
        #endregion

        #region Properties
        /// <summary>
        /// Gives a 3-pixel top gutter when the bar sits at the top or left, or when no bar is
        /// attached. BottomGutter is the mirror and gives 3 in the other positions.
        /// </summary>
        public int TopGutter
        {
            get
            {
                if (pButtonBar == null || pButtonBar.ButtonBarPosition == ButtonBarPosition.Top || pButtonBar.ButtonBarPosition == ButtonBarPosition.Left)
                {
                    return 3;
                }

                return 0;
            }
        }

        public int BottomGutter
        {
            get
            {
                if (pButtonBar == null || pButtonBar.ButtonBarPosition == ButtonBarPosition.Top || pButtonBar.ButtonBarPosition == ButtonBarPosition.Left)
                {
                    return 0;
                }

                return 3;
            }
        }

        /// <summary>
        /// One pixel wider when Animate is set. Unlike the gutters, this reads pButtonBar without a
        /// null check, so a bar must be attached first.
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

        public int ButtonSpacing
        {
            get
            {
                return 1;
            }
        }

        public int SeparatorDimension
        {
            get
            {
                return 7;
            }
        }

        public int ButtonOverflowIndicatorDimension
        {
            get
            {
                return 19;
            }
        }

        public bool OverflowIndicatorAtEnd
        {
            get
            {
                return true;
            }
        }
        #endregion

        public void AttachButtonBar(ButtonBar buttonBar)
        {
            pButtonBar = buttonBar;
        }

        public void Initialise()
        {
            // All five colours are scaled from the bar's BackColor. The edge colours darken from
            // 0.9 to 0.7, so the outermost edge line is the darkest.
            Color topColor = ColorManagement.ModifyIntensity(pButtonBar.BackColor, 1.2f);
            Color bottomColor = ColorManagement.ModifyIntensity(pButtonBar.BackColor, 0.8f);
            Color border1Color = ColorManagement.ModifyIntensity(pButtonBar.BackColor, 0.9f);
            Color border2Color = ColorManagement.ModifyIntensity(pButtonBar.BackColor, 0.8f);
            Color border3Color = ColorManagement.ModifyIntensity(pButtonBar.BackColor, 0.7f);
            
            // Old brushes and pens are disposed before being replaced, so repeated calls after a
            // style or colour change do not pile up.
            if (pBackgroundBrush != null)
            {
                pBackgroundBrush.Dispose();
            }
            // The gradient is laid out over ButtonBarBounds as they are now. For it to follow new
            // bounds the bar must be initialised again.
            pBackgroundBrush = this.CreateBrush(pButtonBar.ButtonBarBounds, topColor, bottomColor);

            if (pLine1Pen != null)
            {
                pLine1Pen.Dispose();
            }
            
            if (pLine2Pen != null)
            {
                pLine2Pen.Dispose();
            }

            if (pLine3Pen != null)
            {
                pLine3Pen.Dispose();
            }

            pLine1Pen = new Pen(border1Color);
            pLine2Pen = new Pen(border2Color);
            pLine3Pen = new Pen(border3Color);

            // The chevron is a 6 by 6 square centred in the first overflow indicator item found.
            // With no indicator it stays empty.
            pChevronRectangle = Rectangle.Empty;
            foreach (IGraphicsItem graphicsItem in pButtonBar.GraphicsItems)
            {
                ButtonBarOverflowIndicatorGraphicsItem buttonBarOverflowIndicatorGraphicsItem = graphicsItem as ButtonBarOverflowIndicatorGraphicsItem;
                if (buttonBarOverflowIndicatorGraphicsItem != null)
                {
                    pChevronRectangle = LayoutUtility.LayoutItem(ContentAlignment.MiddleCenter, new Size(6, 6), buttonBarOverflowIndicatorGraphicsItem.Bounds);
                    break;
                }
            }
        }

        public void DrawBackground(Graphics graphics, ButtonBar buttonBar)
        {
            // A transparent bar gets no fill and no edge lines.
            if (buttonBar.BackColor != Color.Transparent)
            {
                graphics.SmoothingMode = SmoothingMode.None;
                graphics.FillRectangle(pBackgroundBrush, buttonBar.ButtonBarBounds);
                if (pButtonBar.ButtonBarPosition == ButtonBarPosition.Top)
                {
                    // For a top bar the three lines run along the bottom edge, lightest at Bottom
                    // - 3 and darkest at Bottom - 1. The other positions put the same three lines
                    // on the edge opposite the docked side, again with the darkest line on the
                    // outermost pixel.
                    graphics.DrawLine(pLine1Pen, buttonBar.ButtonBarBounds.Left, buttonBar.ButtonBarBounds.Bottom - 3, buttonBar.ButtonBarBounds.Right - 1, buttonBar.ButtonBarBounds.Bottom - 3);
                    graphics.DrawLine(pLine2Pen, buttonBar.ButtonBarBounds.Left, buttonBar.ButtonBarBounds.Bottom - 2, buttonBar.ButtonBarBounds.Right - 1, buttonBar.ButtonBarBounds.Bottom - 2);
                    graphics.DrawLine(pLine3Pen, buttonBar.ButtonBarBounds.Left, buttonBar.ButtonBarBounds.Bottom - 1, buttonBar.ButtonBarBounds.Right - 1, buttonBar.ButtonBarBounds.Bottom - 1);
                }
                else if (pButtonBar.ButtonBarPosition == ButtonBarPosition.Bottom)
                {
                    graphics.DrawLine(pLine1Pen, buttonBar.ButtonBarBounds.Left, buttonBar.ButtonBarBounds.Top + 2, buttonBar.ButtonBarBounds.Right - 1, buttonBar.ButtonBarBounds.Top + 2);
                    graphics.DrawLine(pLine2Pen, buttonBar.ButtonBarBounds.Left, buttonBar.ButtonBarBounds.Top + 1, buttonBar.ButtonBarBounds.Right - 1, buttonBar.ButtonBarBounds.Top + 1);
                    graphics.DrawLine(pLine3Pen, buttonBar.ButtonBarBounds.Left, buttonBar.ButtonBarBounds.Top, buttonBar.ButtonBarBounds.Right - 1, buttonBar.ButtonBarBounds.Top);
                }
                else if (pButtonBar.ButtonBarPosition == ButtonBarPosition.Left)
                {
                    graphics.DrawLine(pLine1Pen, buttonBar.ButtonBarBounds.Right - 3, buttonBar.ButtonBarBounds.Top, buttonBar.ButtonBarBounds.Right - 3, buttonBar.ButtonBarBounds.Bottom - 1);
                    graphics.DrawLine(pLine2Pen, buttonBar.ButtonBarBounds.Right - 2, buttonBar.ButtonBarBounds.Top, buttonBar.ButtonBarBounds.Right - 2, buttonBar.ButtonBarBounds.Bottom - 1);
                    graphics.DrawLine(pLine3Pen, buttonBar.ButtonBarBounds.Right - 1, buttonBar.ButtonBarBounds.Top, buttonBar.ButtonBarBounds.Right - 1, buttonBar.ButtonBarBounds.Bottom - 1);
                }
                else if (pButtonBar.ButtonBarPosition == ButtonBarPosition.Right)
                {
                    graphics.DrawLine(pLine1Pen, buttonBar.ButtonBarBounds.Left + 2, buttonBar.ButtonBarBounds.Top, buttonBar.ButtonBarBounds.Left + 2, buttonBar.ButtonBarBounds.Bottom - 1);
                    graphics.DrawLine(pLine2Pen, buttonBar.ButtonBarBounds.Left + 1, buttonBar.ButtonBarBounds.Top, buttonBar.ButtonBarBounds.Left + 1, buttonBar.ButtonBarBounds.Bottom - 1);
                    graphics.DrawLine(pLine3Pen, buttonBar.ButtonBarBounds.Left, buttonBar.ButtonBarBounds.Top, buttonBar.ButtonBarBounds.Left, buttonBar.ButtonBarBounds.Bottom - 1);
                }
            }
        }

        public void DrawButton(Graphics graphics, ButtonBarButton button)
        {
            // GraphicsItems[0] holds the main button. Its SubButton flag decides the corner trims
            // and the bevel layout in DrawGraphicsItem.
            ButtonBarButtonGraphicsItem buttonBarButtonGraphicsItem = (ButtonBarButtonGraphicsItem)button.GraphicsItems[0];
            this.DrawGraphicsItem(graphics, button.SubButton, false, buttonBarButtonGraphicsItem, buttonBarButtonGraphicsItem.BackColor);
        }

        public void DrawSubButton(Graphics graphics, ButtonBarButton button)
        {
            // The sub-button's item is GraphicsItems[1]. It is drawn as a sub-button that has no
            // sub-button of its own.
            ButtonBarSubButtonGraphicsItem buttonBarSubButtonGraphicsItem = (ButtonBarSubButtonGraphicsItem)button.GraphicsItems[1];
            this.DrawGraphicsItem(graphics, false, true, buttonBarSubButtonGraphicsItem, buttonBarSubButtonGraphicsItem.BackColor);
        }

        public void DrawSeparator(Graphics graphics, ButtonBarSeparator separator)
        {
            ButtonBarSeparatorGraphicsItem buttonBarSeparatorGraphicsItem = (ButtonBarSeparatorGraphicsItem)separator.GraphicsItems[0];
            if (pButtonBar.BackColor != Color.Transparent)
            {
                // The line is shortened by 4 pixels at the start for Left and Top bars, and at the
                // end for Right and Bottom bars. For a top bar, a separator from (10,0) to (10,24)
                // is drawn from (10,4) to (10,24).
                int adjustment = 4;
                int gutterAdjustment = 4;

                int startOffsetX = (pButtonBar.ButtonBarPosition == ButtonBarPosition.Left ? adjustment : 0);
                int startOffsetY = (pButtonBar.ButtonBarPosition == ButtonBarPosition.Top ? gutterAdjustment : 0);
                int endOffsetX = (pButtonBar.ButtonBarPosition == ButtonBarPosition.Right ? adjustment : 0);
                int endOffsetY = (pButtonBar.ButtonBarPosition == ButtonBarPosition.Bottom ? gutterAdjustment : 0);

                graphics.DrawLine(pLine3Pen, buttonBarSeparatorGraphicsItem.StartPoint.X + startOffsetX, buttonBarSeparatorGraphicsItem.StartPoint.Y + startOffsetY, buttonBarSeparatorGraphicsItem.EndPoint.X - endOffsetX, buttonBarSeparatorGraphicsItem.EndPoint.Y - endOffsetY);
            }
            else if (pButtonBar.IsDesignMode)
            {
                DrawingUtilities.DrawDesignTimeSeparator(graphics, pButtonBar.ButtonBarPosition, buttonBarSeparatorGraphicsItem.StartPoint, buttonBarSeparatorGraphicsItem.EndPoint);
            }
        }

        public void DrawOverflowIndicator(Graphics graphics, ButtonBarOverflowIndicatorGraphicsItem graphicsItem)
        {
            // The indicator gets the plain, fully trimmed button look. Its chevron goes in the
            // rectangle from the last Initialise, not one worked out from the current bounds.
            this.DrawGraphicsItem(graphics, false, false, graphicsItem, graphicsItem.BackColor);
            DrawingUtilities.DrawChevron(graphics, pChevronRectangle, graphicsItem.ForeColor.CurrentColor, Orientation.Right);
        }

        #region InstanceMethods
        private void DrawGraphicsItem(Graphics graphics, bool hasSubButton, bool isSubButton, IGraphicsItem graphicsItem, ControlSurfaceItemColor color)
        {
            Brush backgroundBrush;
            Pen borderPen;
            Pen lightMiddleBorderPen;
            Pen lightInnerBorderPen;
            Pen darkMiddleBorderPen;
            Pen darkInnerBorderPen;

            // topTrim is passed as the first and last corner argument and trimSize as the two
            // middle ones. A plain button uses 3 for all four. A button with a sub-button sets the
            // middle pair to 0, and a sub-button sets the outer pair to 0.
            int topTrim = 3;
            int trimSize = 3;
            
            if (hasSubButton)
            {
                trimSize = 0;
            }
            else if (isSubButton)
            {
                topTrim = 0;
            }

            this.CreateDrawingTools(graphicsItem.Bounds, color, out backgroundBrush, out borderPen, out lightMiddleBorderPen, out lightInnerBorderPen, out darkMiddleBorderPen, out darkInnerBorderPen);

            // The half-pixel offset applies to the background fill only. It is reset before the
            // border and the bevel lines are drawn.
            graphics.PixelOffsetMode = PixelOffsetMode.Half;
            graphics.SmoothingMode = SmoothingMode.None;

            Rectangle backgroundBounds;
            // Plain buttons and buttons with a sub-button are inset by 1 on every side, while a
            // sub-button keeps its left edge. With bounds (10, 5, 30, 20), a button fills (11, 6,
            // 28, 18) and a sub-button fills (10, 6, 29, 18).
            if (isSubButton)
            {
                backgroundBounds = new Rectangle(graphicsItem.Bounds.Left, graphicsItem.Bounds.Top + 1, graphicsItem.Bounds.Width - 1, graphicsItem.Bounds.Height - 2);
            }
            else if (hasSubButton)
            {
                backgroundBounds = new Rectangle(graphicsItem.Bounds.Left + 1, graphicsItem.Bounds.Top + 1, graphicsItem.Bounds.Width - 2, graphicsItem.Bounds.Height - 2);
            }
            else
            {
                backgroundBounds = new Rectangle(graphicsItem.Bounds.Left + 1, graphicsItem.Bounds.Top + 1, graphicsItem.Bounds.Width - 2, graphicsItem.Bounds.Height - 2);
            }

            GraphicsPath backgroundPath = DrawingUtilities.RoundedRectangle(true, backgroundBounds, topTrim, trimSize, trimSize, topTrim);
            graphics.FillPath(backgroundBrush, backgroundPath);

            graphics.PixelOffsetMode = PixelOffsetMode.None;

            GraphicsPath borderPath = null;
            Rectangle borderBounds;
            // A sub-button's outline uses the three-sided path with RectangleEdge.Left as its edge
            // argument, and every other item gets a full rounded outline. Both outlines use the
            // bounds without any inset.
            if (isSubButton)
            {
                borderBounds = new Rectangle(graphicsItem.Bounds.Left, graphicsItem.Bounds.Top, graphicsItem.Bounds.Width, graphicsItem.Bounds.Height);
                borderPath = DrawingUtilities.ThreeSidedRoundedRectangle(false, borderBounds, topTrim, trimSize, trimSize, topTrim, RectangleEdge.Left);
            }
            else
            {
                borderBounds = new Rectangle(graphicsItem.Bounds.Left, graphicsItem.Bounds.Top, graphicsItem.Bounds.Width, graphicsItem.Bounds.Height);
                borderPath = DrawingUtilities.RoundedRectangle(false, borderBounds, topTrim, trimSize, trimSize, topTrim);
            }

            graphics.DrawPath(borderPen, borderPath);

            Pen topPen;
            Pen topMiddlePen;

            Pen bottomPen;
            Pen bottomMiddlePen;

            // Normally the light lines go at the top and the dark lines at the bottom and right. A
            // depressed item swaps them so it looks pressed in.
            if (color.IsDepressed)
            {
                topPen = darkInnerBorderPen;
                topMiddlePen = darkMiddleBorderPen;
                bottomPen = lightInnerBorderPen;
                bottomMiddlePen = lightMiddleBorderPen;
            }
            else
            {
                topPen = lightInnerBorderPen;
                topMiddlePen = lightMiddleBorderPen;
                bottomPen = darkInnerBorderPen;
                bottomMiddlePen = darkMiddleBorderPen;
            }

            // Top.
            if (isSubButton)
            {
                graphics.DrawLine(topPen, borderBounds.Left, borderBounds.Top + 1, borderBounds.Right - 3, borderBounds.Top + 1);
                graphics.DrawLine(topMiddlePen, borderBounds.Left, borderBounds.Top + 2, borderBounds.Right - 3, borderBounds.Top + 2);

                //Bottom.
                graphics.DrawLine(bottomMiddlePen, borderBounds.Left, borderBounds.Bottom - 2, borderBounds.Right - 3, borderBounds.Bottom - 2);
                graphics.DrawLine(bottomPen, borderBounds.Left, borderBounds.Bottom - 3, borderBounds.Right - 3, borderBounds.Bottom - 3);
                
                // Right.
                graphics.DrawLine(bottomMiddlePen, borderBounds.Right - 2, borderBounds.Bottom - 3, borderBounds.Right - 2, borderBounds.Top + 2);
                graphics.DrawLine(bottomPen, borderBounds.Right - 3, borderBounds.Bottom - 4, borderBounds.Right - 3, borderBounds.Top + 3);
            }
            else if (hasSubButton)
            {
                // A button with a sub-button runs its inner top line and middle bottom line to
                // Right - 2, where a plain button stops every line at Right - 3.
                graphics.DrawLine(topPen, borderBounds.Left + 2, borderBounds.Top + 1, borderBounds.Right - 2, borderBounds.Top + 1);
                graphics.DrawLine(topMiddlePen, borderBounds.Left + 1, borderBounds.Top + 2, borderBounds.Right - 3, borderBounds.Top + 2);

                //Bottom.
                graphics.DrawLine(bottomMiddlePen, borderBounds.Left + 2, borderBounds.Bottom - 2, borderBounds.Right - 2, borderBounds.Bottom - 2);
                graphics.DrawLine(bottomPen, borderBounds.Left + 1, borderBounds.Bottom - 3, borderBounds.Right - 3, borderBounds.Bottom - 3);

                // Right.
                graphics.DrawLine(bottomMiddlePen, borderBounds.Right - 2, borderBounds.Bottom - 3, borderBounds.Right - 2, borderBounds.Top + 2);
                graphics.DrawLine(bottomPen, borderBounds.Right - 3, borderBounds.Bottom - 4, borderBounds.Right - 3, borderBounds.Top + 3);
            }
            else
            {
                graphics.DrawLine(topPen, borderBounds.Left + 2, borderBounds.Top + 1, borderBounds.Right - 3, borderBounds.Top + 1);
                graphics.DrawLine(topMiddlePen, borderBounds.Left + 1, borderBounds.Top + 2, borderBounds.Right - 3, borderBounds.Top + 2);

                graphics.DrawLine(bottomMiddlePen, borderBounds.Left + 2, borderBounds.Bottom - 2, borderBounds.Right - 3, borderBounds.Bottom - 2);
                graphics.DrawLine(bottomPen, borderBounds.Left + 1, borderBounds.Bottom - 3, borderBounds.Right - 3, borderBounds.Bottom - 3);

                // Right.
                graphics.DrawLine(bottomMiddlePen, borderBounds.Right - 2, borderBounds.Bottom - 3, borderBounds.Right - 2, borderBounds.Top + 2);
                graphics.DrawLine(bottomPen, borderBounds.Right - 3, borderBounds.Bottom - 4, borderBounds.Right - 3, borderBounds.Top + 3);
            }

            // All six drawing tools were made for this call alone and are disposed here.
            backgroundBrush.Dispose();
            borderPen.Dispose();
            lightMiddleBorderPen.Dispose();
            lightInnerBorderPen.Dispose();
            darkMiddleBorderPen.Dispose();
            darkInnerBorderPen.Dispose();
        }

        private void CreateDrawingTools(Rectangle buttonBounds, ControlSurfaceItemColor color, out Brush backgroundBrush, out Pen borderPen, out Pen lightMiddleBorderPen, out Pen lightInnerBorderPen, out Pen darkMiddleBorderPen, out Pen darkInnerBorderPen)
        {
            this.CreateDrawingTools(buttonBounds, color, out backgroundBrush, out borderPen);
            
            // Bevel alpha is a fraction of the item's current opacity, so the bevels fade with the
            // item. At 255 the light pens get 127 and 85, and the dark pens get 31 and 21.
            lightMiddleBorderPen = new Pen(Color.FromArgb(color.CurrentOpacity / 2, Color.White));
            lightInnerBorderPen = new Pen(Color.FromArgb(color.CurrentOpacity / 3, Color.White));
            darkMiddleBorderPen = new Pen(Color.FromArgb(color.CurrentOpacity / 8, Color.Black));
            darkInnerBorderPen = new Pen(Color.FromArgb(color.CurrentOpacity / 12, Color.Black));
        }

        private void CreateDrawingTools(Rectangle buttonBounds, ControlSurfaceItemColor color, out Brush backgroundBrush, out Pen borderPen)
        {
            backgroundBrush = new SolidBrush(color.CurrentColor);

            // The border is the item colour at 0.8 intensity, with the full current opacity as its
            // alpha.
            Color borderColor = ColorManagement.ModifyIntensity(color.CurrentColor, 0.8f);
            borderPen = new Pen(Color.FromArgb(color.CurrentOpacity, borderColor));
        }

        private Brush CreateBrush(Rectangle bounds, Color topColor, Color bottomColor)
        {
            // The colours run from the top colour to the bottom colour at 45 degrees across the
            // bounds.
            return new LinearGradientBrush(bounds, topColor, bottomColor, 45.0f);
        }
        #endregion
    }
}
