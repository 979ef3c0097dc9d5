/*
 * A SideBar item that cannot be selected or focused. It draws a horizontal separator through the
 * bar's SideBarVisualiser. The stored line colour is kept per item.
 */
using System.Drawing;

namespace DorteRix.Controls.Bars
{
    internal class SideBarButtonSeparator : GraphicsItemBase
    {
        private Color pLineColor;

        public override bool Selectable
        {
            get { return false; }
        }

        public override bool Focusable
        {
            get { return false; }
        }

        public SideBarButtonSeparator(SideBar sideBar, BarItem item, Rectangle bounds, Color lineColor) :
            base(sideBar, item, bounds)
        {
            pLineColor = lineColor;
        }

        public override void Draw(Point MouseLocation, Rectangle clipRectangle, Graphics graphics)
        {
            SideBar bar = (SideBar)Bar;
            // Skips painting when the clip rectangle misses the item.
            if (clipRectangle.IntersectsWith(Bounds))
            {

                // The line runs from the top-left to the top-right corner of Bounds, so the item's
                // height affects only the space it takes up, not where the line sits.
                bar.SideBarVisualiser.PaintSeparator(bar, graphics, new Point(Bounds.Left, Bounds.Top), new Point(Bounds.Right, Bounds.Top));
            }
        }
    }
}
