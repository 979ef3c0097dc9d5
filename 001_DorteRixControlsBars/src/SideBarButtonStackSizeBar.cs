/*
 * A thin grip bar that can be neither selected nor focused: it shows a north–south resize cursor
 * and returns the IDragBehavior given at construction from GetOperation. Draw paints a
 * top-to-bottom gradient, dark top and bottom lines with a white highlight, and a centred row of
 * five grip marks.
 */
using System;
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
    internal class SideBarButtonStackSizeBar : GraphicsItemBase
    {
        private Color pColor;
        private Color pBorderColor;
        private IDragBehavior pDragBehavior;

        /// <summary>
        /// Always null; the drag support for this bar is reached through GetOperation instead.
        /// </summary>
        public IClickOperation Operation
        {
            get
            {
                return null;
            }
        }

        public override bool Selectable
        {
            get
            {
                return false;
            }
        }

        public override bool Focusable
        {
            get
            {
                return false;
            }
        }
        public SideBarButtonStackSizeBar(SideBar sideBar, BarItem item, Rectangle bounds, Color color, Color borderColor, IDragBehavior dragBehavior) : base(sideBar, item, bounds)
        {
            pColor = color;
            pBorderColor = borderColor;
            pDragBehavior = dragBehavior;
        }

        #region IGraphicsItem Members

        public override Cursor GetCursor(Point mouseLocation)
        {
            return Cursors.SizeNS;
        }

        public override void Draw(Point MouseLocation, Rectangle clipRectangle, Graphics graphics)
        {
            if (clipRectangle.IntersectsWith(Bounds))
            {
                graphics.SmoothingMode = SmoothingMode.None;

                Rectangle TempBounds = Bounds;
                // The gradient rectangle is one pixel bigger on each side than the filled Bounds,
                // so the whole fill lies inside the brush's range.
                TempBounds.Inflate(1, 1);

                LinearGradientBrush BackgroundBrush = new LinearGradientBrush(TempBounds, Color.White, pColor, 90f);
                Blend BlendZone = new Blend();
                BlendZone.Positions = new float[] { 0.0f, (float)1 };
                // Angle 90 runs the gradient top to bottom; a start factor of 0.2 puts the top row
                // a fifth of the way from white to pColor, and the bottom row is fully pColor.
                BlendZone.Factors = new float[] { 0.2f, (float)1 };
                BackgroundBrush.Blend = BlendZone;

                Pen borderPen = new Pen(pBorderColor);

                graphics.FillRectangle(BackgroundBrush, Bounds);

                // draw border
                graphics.DrawLine(borderPen, Bounds.Left, Bounds.Top, Bounds.Right - 1, Bounds.Top);
                graphics.DrawLine(Pens.White, Bounds.Left, Bounds.Top + 1, Bounds.Right - 1, Bounds.Top + 1);
                // Bottom is exclusive, so the lower border line sits at Bottom - 1.
                graphics.DrawLine(borderPen, Bounds.Left, Bounds.Bottom - 1, Bounds.Right - 1, Bounds.Bottom - 1);


                int NumBoxes = 5;
                // Five 2-pixel marks placed 4 pixels apart span 4 × 4 + 2 = 18 pixels, so this
                // centres the row; a 100-pixel-wide bar starts it at Left + 41.
                int OriginX = Bounds.Left + (Bounds.Width - 18) / 2;
                Brush colorBrush = new SolidBrush(pBorderColor);
                Brush whiteBrush = new SolidBrush(Color.FromArgb(150, Color.White));

                for (int i = 0; i < NumBoxes; i++)
                    DrawGripButton(graphics, colorBrush, whiteBrush, new Point(OriginX + ((4 ) * i), Bounds.Top + 3));

                BackgroundBrush.Dispose();
                borderPen.Dispose();
                colorBrush.Dispose();
                whiteBrush.Dispose();
            }
        }

        /// <summary>
        /// Only an IDragBehavior request is answered; every other type gets null.
        /// </summary>
        public override object GetOperation(Type requiredOperationType)
        {
            if (requiredOperationType == typeof(IDragBehavior))
                return pDragBehavior;
            else
                return null;
        }
        #endregion

        private void DrawGripButton(Graphics graphics, Brush colorBrush, Brush whiteBrush, Point topLeftPosition)
        {
            // The translucent white square is shifted one pixel right and down over the dark one,
            // leaving a dark L on the top and left of each mark.
            Rectangle whiteBounds = new Rectangle(topLeftPosition.X+1, topLeftPosition.Y+1, 2,2);
            Rectangle colorBounds = new Rectangle(topLeftPosition.X, topLeftPosition.Y, 2, 2);

            graphics.FillRectangle(colorBrush, colorBounds);
            graphics.FillRectangle(whiteBrush, whiteBounds);
        }
    }
}
