/*
 * Represents a separator on a ButtonBar as a graphics item that can never be selected or focused.
 * The constructor reduces the item's bounds to a line through its centre, running across the bar's
 * direction of flow. Drawing is left to the bar's visualiser, and in design mode the item adds
 * selection and hidden-state markers on top.
 */
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    internal class ButtonBarSeparatorGraphicsItem : GraphicsItemBase
    {
        /// <summary>
        /// Set once in the constructor from the bounds; they are not recomputed if Bounds changes
        /// later.
        /// </summary>
        private Point pStartPoint, pEndPoint;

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

        internal Point StartPoint
        {
            get
            {
                return pStartPoint;
            }
        }

        internal Point EndPoint
        {
            get
            {
                return pEndPoint;
            }
        }

        public ButtonBarSeparatorGraphicsItem(ButtonBar buttonBar, 
            ButtonBarItem item, Rectangle bounds)
            : base(buttonBar, item, bounds)
        {
            // On a horizontal bar the line is vertical at the horizontal centre, for example Left
            // 10 and Right 15 give x = 12 (integer division truncates), running from Top to
            // Bottom. On a vertical bar it is horizontal at the vertical centre.
            if (buttonBar.Orientation == ButtonBarOrientation.Horizontal)
            {
                this.pStartPoint = new Point((bounds.Left + bounds.Right) / 2, bounds.Top);
                this.pEndPoint = new Point((bounds.Left + bounds.Right) / 2, bounds.Bottom);
            }
            else
            {
                this.pStartPoint = new Point(bounds.Left, (bounds.Top + bounds.Bottom) / 2);
                this.pEndPoint = new Point(bounds.Right, (bounds.Top + bounds.Bottom) / 2);
            }
        }

        public override void Draw(Point MouseLocation, Rectangle clipRectangle, Graphics graphics)
        {
            // Skips all drawing when the separator lies outside the area being repainted.
            if (clipRectangle.IntersectsWith(this.Bounds))
            {
                ButtonBar bar = (ButtonBar)base.Bar;
                ButtonBarSeparator item =  (ButtonBarSeparator)base.Item;

                bar.Visualiser.DrawSeparator(graphics, item);

                if (bar.IsDesignMode)
                {
                    // A designer-selected separator gets a focus rectangle around its whole
                    // bounds, not just the line.
                    if (item.DesignTimeSelected)
                    {
                        ControlPaint.DrawFocusRectangle(graphics, Bounds);
                    }

                    // Hidden separators are still painted at design time, shaded with a 50-alpha
                    // black fill so they remain visible and can be told apart.
                    if (!item.Visible)
                    {
                        Brush brush = new SolidBrush(Color.FromArgb(50, Color.Black));
                        graphics.FillRectangle(brush, Bounds);
                        brush.Dispose();
                    }
                }
            }
        }
    }
}
