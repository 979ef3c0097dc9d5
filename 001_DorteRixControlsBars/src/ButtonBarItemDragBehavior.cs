/*
 * Moves a dragged item to a new position inside a ButtonBar. Start records the dragged item, the
 * point where it was grabbed, and its rectangles shifted to the origin. Update recomputes the drop
 * index and repaints the bar on each mouse move. Paint draws a copy of the item under the cursor
 * plus a drop indicator line, and End moves the item to the last drop index. Start must run before
 * Update, Paint or End, because they read the state it sets.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// This class implements dragging behaviour within a ButtonBar.
    /// </summary>
    internal class ButtonBarItemDragBehavior : IDragBehavior
    {
        #region Constants And Fields

        #region Fields

        private ButtonBar pButtonBar;
        private ButtonBarItem pDraggedItem;
        /// <summary>
        /// Insertion position among the bar's visible items, from 0 to NumberOfVisibleItems
        /// inclusive.
        /// </summary>
        private Int32 pDropIndex;
        /// <summary>
        /// Distance from the mouse to the top-left corner of the item's first graphics item, kept
        /// so the dragged copy stays under the same grab point.
        /// </summary>
        private Size pOffset;
        private Rectangle pItemBounds;
        private Rectangle pTextBounds;
        private Rectangle pImageBounds;

        #endregion

        #endregion

        #region Constructors

        public ButtonBarItemDragBehavior(Bar bar)
        {
            pButtonBar = (ButtonBar) bar;
        }

        #endregion

        #region Methods

        #region Methods - Public

        #region Methods - Public - IDragBehavior Implementation

        public void Start(IGraphicsItem item, Point mouseLocation)
        {
            pDraggedItem = (ButtonBarItem) item.Item;
            pDropIndex = pButtonBar.GetItemDropIndex(mouseLocation);
            // Example: a first graphics item at (40,10) with the mouse at (50,18) gives an offset
            // of (-10,-8).
            pOffset = new Size(pDraggedItem.GraphicsItems[0].Bounds.Left - mouseLocation.X,
                               pDraggedItem.GraphicsItems[0].Bounds.Top - mouseLocation.Y);

            pItemBounds = pDraggedItem.GraphicsItemsBounds;

            // make any drawing draw relative to a zero offset.
            int dx = pItemBounds.Left;
            int dy = pItemBounds.Top;

            // The item, text and image rectangles are all shifted by the same amount, so they keep
            // their relative positions and Paint only has to add the current mouse position.
            pItemBounds.Offset(-dx, -dy);

            ButtonBarButton button = pDraggedItem as ButtonBarButton;

            if (button != null)
            {
                // if we are dragging an item, it will only contain a DrawingItem, so no need to 
                // use pDraggedItem.DrawingItems
                ButtonBarButtonGraphicsItem bbitem = (ButtonBarButtonGraphicsItem) button.GraphicsItems[0];

                pTextBounds = bbitem.TextBounds;
                pImageBounds = bbitem.ImageBounds;

                pTextBounds.Offset(-dx, -dy);
                pImageBounds.Offset(-dx, -dy);
            }
        }

        public void Update(Point mouseLocation)
        {
            pDropIndex = pButtonBar.GetItemDropIndex(mouseLocation);
            // The whole bar is invalidated because both the dragged copy and the indicator move
            // with the mouse.
            pButtonBar.Invalidate();
        }

        public void End()
        {
            pButtonBar.MoveBarItem(pButtonBar, pDraggedItem, pDropIndex, pButtonBar.Items);
        }

        /// <summary>
        /// Start and Update never change the bar's items, so there is nothing to undo.
        /// </summary>
        public void Cancel()
        {
        }

        public void Paint(Graphics graphics, Rectangle clipRectangle)
        {
            int x = 0;
            int y = 0;

            Point mouseScreenPosition = Cursor.Position;
            // The cursor position is read at paint time and converted to bar coordinates to match
            // the item rectangles.
            Point mouseClientPosition = pButtonBar.PointToClient(mouseScreenPosition);

            // Figure out where to draw the indicator
            if (pDropIndex == 0)
            {
                Rectangle b = pButtonBar.VisibleItems[pDropIndex].GraphicsItems[0].Bounds;
                x = b.Left;
                y = b.Top;
            }
            else if (pDropIndex == pButtonBar.NumberOfVisibleItems)
            {
                // You can drop at the far left of the far right, one more than the last thing
                Rectangle b = pButtonBar.VisibleItems[pButtonBar.NumberOfVisibleItems - 1].GraphicsItemsBounds;
                x = b.Right;
                y = b.Bottom;
            }
            else
            {
                Rectangle b1 = pButtonBar.VisibleItems[pDropIndex - 1].GraphicsItemsBounds;
                Rectangle b2 = pButtonBar.VisibleItems[pDropIndex].GraphicsItems[0].Bounds;

                // Centres the indicator in the gap between neighbours; the division by 2f makes it
                // floating point. Example: b1.Right 100, b2.Left 106 and an indicator width of 2
                // give ceiling((100+106-2)/2f) = 102.
                x = (int) (Math.Ceiling((b1.Right + b2.Left - DrawingUtilities.DropLocationIndicatorWidth)/2f));
                y = (int) (Math.Ceiling((b1.Bottom + b2.Top - DrawingUtilities.DropLocationIndicatorWidth)/2f));
            }

            Rectangle itemBounds = pItemBounds;
            Rectangle imageBounds = pImageBounds;
            Rectangle textBounds = pTextBounds;

            // With the offset from Start, the copy's top-left corner lands at the mouse position
            // plus the offset. Mouse (100,30) with offset (-10,-8) places it at (90,22).
            itemBounds.Offset(mouseClientPosition.X + pOffset.Width, mouseClientPosition.Y + pOffset.Height);
            imageBounds.Offset(mouseClientPosition.X + pOffset.Width, mouseClientPosition.Y + pOffset.Height);
            textBounds.Offset(mouseClientPosition.X + pOffset.Width, mouseClientPosition.Y + pOffset.Height);

            if (pDraggedItem is ButtonBarButton)
            {
                ButtonBarButtonGraphicsItem.DrawDragButton(graphics, clipRectangle,
                                                           (ButtonBarButton) pDraggedItem, itemBounds,
                                                           textBounds, imageBounds);
            }

            // The indicator line is inset 5 pixels at both ends. In a horizontal bar it is a
            // vertical line at x; in a vertical bar it is a horizontal line at y.
            int offset = 5;
            Point dropIndicatorStart;
            Point dropIndicatorEnd;
            if (pButtonBar.Orientation == ButtonBarOrientation.Horizontal)
            {
                dropIndicatorStart = new Point(x, pButtonBar.ButtonBarBounds.Top + offset);
                dropIndicatorEnd = new Point(x, pButtonBar.ButtonBarBounds.Bottom - offset);
            }
            else
            {
                Rectangle b = pButtonBar.ButtonBarBounds;
                dropIndicatorStart = new Point(b.Left + offset, y);
                dropIndicatorEnd = new Point(pButtonBar.ButtonBarBounds.Right - offset, y);
            }

            DrawingUtilities.DrawDropLocationIndicator(graphics, pButtonBar.BackColor,
                                                       dropIndicatorStart, dropIndicatorEnd);
        }

        #endregion

        #endregion

        #endregion
    }
}
