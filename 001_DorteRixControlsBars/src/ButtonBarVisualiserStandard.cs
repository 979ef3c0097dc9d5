/*
 * Paints a ButtonBar in the standard style: a gradient background, separator lines, and bordered
 * gradient buttons, sub buttons and overflow indicator. AttachButtonBar must run before everything
 * except the fixed metrics, because those members read the stored bar. Initialise then builds the
 * cached background brush and line pen and finds the chevron rectangle; it runs again whenever
 * those need rebuilding. Per-item drawing builds a fresh brush and pen from the item's
 * ControlSurfaceItemColor on each call and disposes them afterwards. The gradient direction
 * follows the bar's position and turns 180 degrees for pressed or checked items.
 */
using System;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms.ComponentModel;

namespace DorteRix.Controls.Bars
{
    #region ButtonBarVisualiserStandard

    internal class ButtonBarVisualiserStandard :
        IButtonBarVisualiser       
    {
        /// <summary>
        /// Set by AttachButtonBar. Each member that reads it fails with a null reference if nothing
        /// has been attached.
        /// </summary>
        private ButtonBar pButtonBar;
        /// <summary>
        /// The brush and pen are owned here. Initialise disposes the old ones before replacing
        /// them, and DrawBackground, DrawSeparator and DrawOverflowIndicator reuse them between
        /// calls.
        /// </summary>
        private Brush pBackgroundBrush;
        private Pen pLinePen;
        /// <summary>
        /// Empty until Initialise finds an overflow indicator. It is then a 6x6 square centred in
        /// the indicator's bounds.
        /// </summary>
        private Rectangle pChevronRectangle;

        #region IButtonBarVisualiser Members

        /// <summary>
        /// A Top or Left bar gets 3 pixels here and 4 in BottomGutter; a Bottom or Right bar gets
        /// the reverse.
        /// </summary>
        public int TopGutter
        {
            get
            {
                if (pButtonBar.ButtonBarPosition == ButtonBarPosition.Top || pButtonBar.ButtonBarPosition == ButtonBarPosition.Left)
                {
                    return 3;
                }
                return 4;
            }
        }

        public int BottomGutter
        {
            get
            {
                if (pButtonBar.ButtonBarPosition == ButtonBarPosition.Top || pButtonBar.ButtonBarPosition == ButtonBarPosition.Left)
                {
                    return 4;
                }
                return 3;
            }
        }

        /// <summary>
        /// Animated bars get one extra pixel (4 instead of 3).
        /// </summary>
        public int ButtonGutter
        {
            get
            {
                if (pButtonBar.Animate)
                {
                    return 4;
                }
                return 3;
            }
        }

        public int ButtonSpacing
        {
            get
            {
                return 3;
            }
        }
        public int SeparatorDimension
        {
            get
            {

                return 8;
            }
        }

        public int ButtonOverflowIndicatorDimension
        {
            get
            {
                return 15;
            }
        }

        public bool OverflowIndicatorAtEnd
        {
            get
            {
                return true;
            }
        }

        public void AttachButtonBar(ButtonBar buttonBar)
        {
            pButtonBar = buttonBar;
        }

        /// <summary>
        /// Can be called repeatedly, for example after the bar's bounds or BackColor change. Each
        /// call rebuilds the gradient from white to BackColor over ButtonBarBounds, and the line
        /// pen at 0.75 of BackColor's intensity.
        /// </summary>
        public void Initialise()
        {
            Color start = Color.White;
            Color end = pButtonBar.BackColor;
            if (pBackgroundBrush != null)
            {
                pBackgroundBrush.Dispose();
            }
            pBackgroundBrush = CreateBrush(false, pButtonBar.ButtonBarBounds, start, end);

            Color line = ColorManagement.ModifyIntensity(pButtonBar.BackColor, 0.75f);
            if (pLinePen != null)
            {
                pLinePen.Dispose();
            }
            pLinePen = new Pen(line);
            pChevronRectangle = Rectangle.Empty;
            // Only the first overflow indicator in GraphicsItems sets the chevron rectangle. With
            // none, the rectangle stays Empty.
            foreach (IGraphicsItem graphicsItem in pButtonBar.GraphicsItems)
            {
                ButtonBarOverflowIndicatorGraphicsItem indicator = graphicsItem as ButtonBarOverflowIndicatorGraphicsItem;
                if (indicator != null)
                {
                    pChevronRectangle = LayoutUtility.LayoutItem(ContentAlignment.MiddleCenter, new Size(6, 6), indicator.Bounds);
                    break;
                }
            }
        }

        public void DrawBackground(Graphics graphics, ButtonBar buttonBar)
        {
            // A Transparent bar gets neither the background fill nor the bar line.
            if (buttonBar.BackColor != Color.Transparent)
            {
                graphics.FillRectangle(pBackgroundBrush, buttonBar.ButtonBarBounds);
                DrawingUtilities.DrawButtonBarLine(graphics, pLinePen, buttonBar);
            }             
        }

        public void DrawButton(Graphics graphics, ButtonBarButton button)
        {
            // We are defending the existence of the ButtonBarButton GraphicsItem
            // as it is the first one in the collection
            ButtonBarButtonGraphicsItem graphicsItem =
                (ButtonBarButtonGraphicsItem)button.GraphicsItems[0];

            // False selects the full rectangular border rather than the sub button's three-sided
            // one.
            DrawGraphicsItem(graphics, false, graphicsItem.BackColor, graphicsItem);
        }

        public void DrawSubButton(Graphics graphics, ButtonBarButton button)
        {
            // We are defending the existence of the ButtonBarSubButton GraphicsItem
            // as it is the second one in the collection
            ButtonBarSubButtonGraphicsItem graphicsItem=
                (ButtonBarSubButtonGraphicsItem)button.GraphicsItems[1];
            
            // True gives the sub button a three-sided border, with RectangleEdge.Left passed to
            // DrawThreeSidesOfRectangle.
            DrawGraphicsItem(graphics, true, graphicsItem.BackColor, graphicsItem);
        }

        public void DrawSeparator(Graphics graphics, ButtonBarSeparator separator)
        {
            ButtonBarSeparatorGraphicsItem graphicsItem =
                (ButtonBarSeparatorGraphicsItem)separator.GraphicsItems[0];
            
            if (pButtonBar.BackColor != Color.Transparent)
            {
                // The separator is shortened by 7 pixels at each end across the bar. For a
                // horizontal bar, start (40,0) and end (40,30) become (40,7) and (40,23). The dark
                // line is drawn at x=39 and the white line at x=40, from y=8 to 24.
                int offset = 7;
                Point startPoint = graphicsItem.StartPoint;
                Point endPoint = graphicsItem.EndPoint;

                if (pButtonBar.Orientation == ButtonBarOrientation.Horizontal)
                {
                    startPoint.Offset(0, offset);
                    endPoint.Offset(0, -offset);
                }
                else
                {
                    startPoint.Offset(offset, 0);
                    endPoint.Offset(-offset, 0);
                }

                graphics.DrawLine(pLinePen, startPoint.X - 1, startPoint.Y, endPoint.X - 1, endPoint.Y);
                graphics.DrawLine(Pens.White, startPoint.X, startPoint.Y + 1, endPoint.X, endPoint.Y + 1);
            }
            else
            {
                // On a transparent bar a separator is drawn only in design mode, as a design-time
                // marker. At run time nothing is drawn.
                if (pButtonBar.IsDesignMode)
                {
                    DrawingUtilities.DrawDesignTimeSeparator(graphics,
                        pButtonBar.ButtonBarPosition,
                        graphicsItem.StartPoint,
                        graphicsItem.EndPoint);
                }
            }
        }

        public void DrawOverflowIndicator(Graphics graphics, ButtonBarOverflowIndicatorGraphicsItem graphicsItem)
        {
            DrawGraphicsItem(graphics, false, graphicsItem.BackColor, graphicsItem);
            // A horizontal bar gets a right-pointing chevron and a vertical bar a downward one.
            // The chevron uses the cached rectangle from Initialise, not the indicator's current
            // bounds.
            Orientation direction = pButtonBar.Orientation == ButtonBarOrientation.Horizontal
                ? Orientation.Right
                : Orientation.Bottom;
            DrawingUtilities.DrawChevron(graphics, pChevronRectangle, Color.Black, direction);
        }

        #endregion

        #region Private Implementation

        private void DrawGraphicsItem(Graphics graphics, bool isSubButton, ControlSurfaceItemColor color, IGraphicsItem graphicsItem)
        {
            Brush backgroundBrush;
            Pen borderPen;

            // The gradient spans the whole ButtonBarBounds rather than the item, so every item
            // samples the same gradient at its own position on the bar.
            CreateDrawingTools(pButtonBar.ButtonBarBounds, color, out backgroundBrush, out borderPen);

            // The fill uses a half-pixel offset. The border then switches back to None so its
            // one-pixel lines land on whole pixels.
            graphics.PixelOffsetMode = PixelOffsetMode.Half;
            graphics.FillRectangle(backgroundBrush, graphicsItem.Bounds);

            graphics.PixelOffsetMode = PixelOffsetMode.None;

            if (isSubButton)
            {
                DrawingUtilities.DrawThreeSidesOfRectangle(graphics, borderPen, graphicsItem.Bounds, RectangleEdge.Left);   
            }
            else
            {
                Rectangle rectangle = DrawingUtilities.FillToBorderRectangle(graphicsItem.Bounds);                
                graphics.DrawRectangle(borderPen, rectangle);
            }

            // Both tools are created for each draw, so they are disposed here after use.
            backgroundBrush.Dispose();
            borderPen.Dispose();
        }

        private void CreateDrawingTools(Rectangle buttonBounds, ControlSurfaceItemColor color,
            out Brush backgroundBrush, out Pen borderPen)
        {
            // Pressed and Checked states invert the gradient direction. The top colour is white
            // and the border is black, both at the item's CurrentOpacity, so a fully faded item
            // (opacity 0) leaves only the CurrentColor end of the gradient visible.
            bool invert =(color.State == ControlSurfaceState.Pressed || color.State == ControlSurfaceState.Checked);

            backgroundBrush = 
                CreateBrush(invert,buttonBounds,
                Color.FromArgb(color.CurrentOpacity, Color.White),
                color.CurrentColor);

            borderPen = new Pen(Color.FromArgb(color.CurrentOpacity, Color.Black));
        }

        private Brush CreateBrush(bool invert, Rectangle bounds, Color topColor, Color bottomColor)
        {
            // The first and last 10 pixels across the bar's thickness hold the ramps. For a
            // horizontal bar 40 high, sizeFactor is 0.25 and otherChangeFactor is 0.75, so the
            // blend reaches 0.4 at 10 pixels, stays between 0.4 and 0.6 through the middle, and
            // reaches 1 over the last 10 pixels.
            float sizeFactor = 10f / (pButtonBar.Orientation == ButtonBarOrientation.Horizontal
                ? bounds.Height
                : bounds.Width);

            float otherChangeFactor = 1f - sizeFactor;

            float angle = GetBackgroundAngle(invert);

            LinearGradientBrush backgroundBrush =
                new LinearGradientBrush(bounds, topColor, bottomColor, angle);

            Blend blend = new Blend();
            blend.Factors = new float[] { 0f, 0.4f, 0.6f, 1f };
            blend.Positions = new float[] { 0f, sizeFactor, otherChangeFactor, 1f };
            backgroundBrush.Blend = blend;

            return backgroundBrush;
        }
      
        /// <summary>
        /// Top gives 90, Bottom 270, Left 0 and Right 180; invert adds 180. For example, an
        /// inverted Bottom bar gives 450, which becomes 90. An inverted Right bar gives exactly
        /// 360, which is kept because the check is strictly greater than 360.
        /// </summary>
        private float GetBackgroundAngle(bool invert)
        {
            float angle = 90f;

            switch (pButtonBar.ButtonBarPosition)
            {                
                case ButtonBarPosition.Top:
                    angle = 90f;
                    break;
                case ButtonBarPosition.Bottom:
                    angle = 270f;
                    break;
                case ButtonBarPosition.Left:
                    angle = 0f;
                    break;
                case ButtonBarPosition.Right:
                    angle = 180f;
                    break;
            }
            if (invert)
            {
                angle += 180f;
            }
            if (angle > 360f)
            {
                angle -= 360f;
            }
            return angle;
        }
       
        #endregion
    }
    #endregion
}
