/*
 * Drives the drag of a task bar item to a new position. Start records the item, the drop index
 * under the mouse, the grab offset and the item's image and text bounds from the layout manager.
 * Update tracks the drop index and repaints. Paint draws the dragged item at the cursor and a
 * horizontal line at the drop position. End moves the item there, and Cancel does nothing. Start
 * must run first, because the other members read the fields it sets.
 */
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    internal class TaskBarItemDragBehavior : IDragBehavior
    {
        #region Public Methods

        public TaskBarItemDragBehavior(Bar bar)
        {
            pTaskBar = (TaskBar)bar;
        }

        #endregion

        #region IDragBehavior Members

        public void Start(IGraphicsItem item, Point mouseLocation)
        {
            pDraggedItem = (TaskBarItem)item.Item;
            pDropIndex = pTaskBar.GetItemDropIndex(mouseLocation);
            // Gives the distance from the mouse to the item's top-left corner; for example, an
            // item at (10, 50) grabbed at (30, 60) gives (-20, -10). Paint adds this offset to the
            // cursor position when it places the dragged image and text.
            pOffset = new Size(pDraggedItem.GraphicsItems[0].Bounds.Left - mouseLocation.X, pDraggedItem.GraphicsItems[0].Bounds.Top - mouseLocation.Y);

            // Determine text bounds for dragging
            int maxImageWidth;
            int maxTextWidth;
            TaskBarLayoutManager.GetMaximumItemWidths(pTaskBar, out maxImageWidth, out maxTextWidth);

            TaskBarLayoutManager.LayoutTaskBarItem(pTaskBar, pDraggedItem, maxImageWidth, maxTextWidth, 0, out pImageBounds, out pTextBounds);
        }

        public void Update(Point mouseLocation)
        {
            // Invalidating the bar makes it repaint with the new drop index.
            pDropIndex = pTaskBar.GetItemDropIndex(mouseLocation);
            pTaskBar.Invalidate();
        }

        public void End()
        {
            // Hands the item and the last computed drop index to the bar, which performs the
            // reorder within Items.
            pTaskBar.MoveBarItem(pTaskBar, pDraggedItem, pDropIndex, pTaskBar.Items);
        }

        public void Cancel()
        {
        }

        public void Paint(Graphics graphics, Rectangle clipRectangle)
        {
            int y = 0;

            // Determine text bounds we want for the selected item
            Point cursorLocation = pTaskBar.PointToClient(Cursor.Position);
            Rectangle tagDragTextBounds = pTextBounds;
            tagDragTextBounds.Offset(cursorLocation.X + pOffset.Width, cursorLocation.Y + pOffset.Height);
            Rectangle tagDragImageBounds = pImageBounds;
            tagDragImageBounds.Offset(cursorLocation.X + pOffset.Width, cursorLocation.Y + pOffset.Height);

            if (pDropIndex == 0)
            {
                Rectangle startBounds = pTaskBar.Items[0].GraphicsItems[0].Bounds;
                y = startBounds.Top - 4;
            }
            else if (pDropIndex == pTaskBar.VisibleItems)
            {
                Rectangle endBounds = pTaskBar.Items[pTaskBar.VisibleItems - 1].GraphicsItems[0].Bounds;
                y = endBounds.Bottom + 4;
            }
            else
            {
                Rectangle bounds1 = pTaskBar.Items[pDropIndex - 1].GraphicsItems[0].Bounds;
                Rectangle bounds2 = pTaskBar.Items[pDropIndex].GraphicsItems[0].Bounds;

                y = (bounds1.Bottom + bounds2.Top) / 2;
            }

            // Drawing this after all other items so we don't get graphic corruption
            TaskBarItemGraphic.DrawDragButton(graphics, clipRectangle, pDraggedItem, tagDragTextBounds, tagDragImageBounds);

            // The line runs across the bar inside its padding, inset a further 10 pixels at each
            // end.
            DrawingUtilities.DrawDropLocationIndicator(graphics, pTaskBar.BackColor, new Point(pTaskBar.Padding.Left + 10, y), new Point(pTaskBar.Width - pTaskBar.Padding.Right - 10, y));
        }

        #endregion

        #region Instance Variables

        private TaskBar pTaskBar;
        private TaskBarItem pDraggedItem;
        private int pDropIndex;
        private Size pOffset;
        private Rectangle pTextBounds;
        private Rectangle pImageBounds;

        #endregion
    }
}
