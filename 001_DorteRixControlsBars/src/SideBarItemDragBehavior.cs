/*
 * Lets the user reorder side-bar items by dragging. Start records the dragged item, its position
 * among the visible items, grab offsets and button layouts placed at the origin; Update turns the
 * pointer into a drop index and repaints; Paint draws a translucent ghost under the pointer, as a
 * stack or footer button depending on the drop index, plus a drop-spot line; End maps visible
 * positions to Items positions and moves the item. Start must run first, since the other calls
 * read what it stores.
 */
using System;
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Drawing2D;
using DorteRix.Common.Licensing;

namespace DorteRix.Controls.Bars
{
    internal class SideBarItemDragBehavior : IDragBehavior
    {
        private SideBar pSideBar;
        private SideBarItem pDraggedItem;
        private int pDropIndex;
        private int pDraggedItemIndex;
        /// <summary>
        /// Offset from the pointer to the ghost's top-left: the large one is used for the
        /// stack-button ghost, the small one for the footer-button ghost.
        /// </summary>
        private System.Drawing.Size pLargeButtonOffset;
        private System.Drawing.Size pSmallButtonOffset;
        private Rectangle pButtonBounds;
        private Rectangle pButtonTextBounds;
        private Rectangle pButtonImageBounds;
        private Rectangle pFooterButtonBounds;
        private Rectangle pFooterButtonImageBounds;

        public SideBarItemDragBehavior(Bar bar)
        {
            pSideBar = (SideBar)bar;
        }

        #region IDragBehavior Members

        public void Start(IGraphicsItem graphicsItem, Point mouseLocation)
        {
            pDraggedItem = (SideBarItem)graphicsItem.Item;
            pDraggedItemIndex = pSideBar.VisibleItems.IndexOf(pDraggedItem);
            pDropIndex = pDraggedItemIndex;

            Size LargeButtonSize = Size.Empty;
            Size SmallButtonSize = Size.Empty;
            // When collapsed the small size stays Empty, so if the drag began on a stack button
            // the footer ghost is drawn with its top-left at the pointer.
            if (pSideBar.Collapsed == false)
                SmallButtonSize = GetSmallButtonSize();
            LargeButtonSize = GetLargeButtonSize();

            // Negative when the pointer is inside the button: a button at (10, 200) grabbed at
            // (30, 210) gives (-20, -10), so the ghost keeps the same grab point.
            Size ButtonOffset = new Size(pDraggedItem.GraphicsItems[0].Bounds.Left - mouseLocation.X, pDraggedItem.GraphicsItems[0].Bounds.Top - mouseLocation.Y);

            // Dragging a stack button keeps the real grab offset for the stack ghost and centres
            // the footer ghost on the pointer; dragging a footer button does the reverse. A 24 ×
            // 30 size centres with (-12, -15).
            if (pDraggedItemIndex < pSideBar.ActualNumberOfStackButtons)
            {
                // small button was pressed
                pLargeButtonOffset = ButtonOffset;
                pSmallButtonOffset = new Size(-SmallButtonSize.Width / 2, -SmallButtonSize.Height / 2);
            }
            else
            {
                // large button was pressed
                pSmallButtonOffset = ButtonOffset;
                pLargeButtonOffset = new Size(-LargeButtonSize.Width / 2, -LargeButtonSize.Height / 2);
            }

            pButtonBounds = new Rectangle(0, 0, pSideBar.SideBarBounds.Width - 2, pSideBar.SideBarButtonHeight);
            if (pSideBar.Collapsed)
                SideBarButtonCollapsed.LayoutButton(pButtonBounds, pDraggedItem, out pButtonImageBounds);
            else
                SideBarButtonExpanded.LayoutButton(pButtonBounds, pSideBar, pDraggedItem, out pButtonTextBounds, out pButtonImageBounds);

            pFooterButtonBounds = new Rectangle(0, 0, 26, 33);
            SideBarFooterButton.LayoutButton(pFooterButtonBounds, out pFooterButtonImageBounds);
        }

        public void Update(Point mouseLocation)
        {
            // Invalidate makes Paint redraw the ghost and indicator for the new drop index.
            pDropIndex = pSideBar.GetItemDropIndex(mouseLocation);
            pSideBar.Invalidate();
        }

        public void End()
        {
            // Items can also hold items that are not visible, so visible positions are mapped to
            // Items indices. A drop index equal to VisibleItems.Count means after the last visible
            // item: with Items [A, B, C] and B hidden, dropping at 2 gives C's index 2 plus 1 = 3.
            int OldIndex = pSideBar.Items.IndexOf(pSideBar.VisibleItems[pDraggedItemIndex]);
            int NewIndex = -1;
            if (pDropIndex == pSideBar.VisibleItems.Count)
                NewIndex = pSideBar.Items.IndexOf(pSideBar.VisibleItems[pDropIndex - 1]) + 1;
            else
                NewIndex = pSideBar.Items.IndexOf(pSideBar.VisibleItems[pDropIndex]);
            pSideBar.MoveBarItem(pSideBar, pDraggedItem, NewIndex, pSideBar.Items);
        }

        /// <summary>
        /// Nothing is changed before End, so there is nothing to undo.
        /// </summary>
        public void Cancel()
        {
        }

        public void Paint(System.Drawing.Graphics graphics, Rectangle clipRectangle)
        {
            // Cursor.Position is in screen coordinates; the ghost follows the live pointer rather
            // than the point last passed to Update.
            Point MouseLocation = pSideBar.PointToClient(System.Windows.Forms.Cursor.Position);
            IGraphicsItem DraggedGraphicsItem = pDraggedItem.GraphicsItems[0];

            Brush overlay = new SolidBrush(Color.FromArgb(80, Color.White));

            // The footer ghost is used past the stack area, or at its boundary when the item came
            // from beyond it: with 3 stack buttons, dragging index 5 to 3 shows a footer ghost,
            // dragging index 1 to 3 a stack ghost.
            bool UseFooterButton = ((pDropIndex == pSideBar.ActualNumberOfStackButtons) &&
                pDropIndex <= pDraggedItemIndex) || (pDropIndex > pSideBar.ActualNumberOfStackButtons);

            if (UseFooterButton)
            {
                Rectangle ButtonBounds = pFooterButtonBounds;
                Rectangle ButtonImageBounds = pFooterButtonImageBounds;

                ButtonBounds.Offset(MouseLocation.X + pSmallButtonOffset.Width, MouseLocation.Y + pSmallButtonOffset.Height);
                ButtonImageBounds.Offset(MouseLocation.X + pSmallButtonOffset.Width, MouseLocation.Y + pSmallButtonOffset.Height);

                graphics.FillRectangle(overlay, ButtonBounds);
                SideBarFooterButton.DrawDragButton(graphics, clipRectangle, pDraggedItem, ButtonImageBounds);
            }
            else
            {
                Rectangle ButtonBounds = pButtonBounds;
                Rectangle ButtonTextBounds = pButtonTextBounds;
                Rectangle ButtonImageBounds = pButtonImageBounds;

                ButtonBounds.Offset(MouseLocation.X + pLargeButtonOffset.Width, MouseLocation.Y + pLargeButtonOffset.Height);
                ButtonTextBounds.Offset(MouseLocation.X + pLargeButtonOffset.Width, MouseLocation.Y + pLargeButtonOffset.Height);
                ButtonImageBounds.Offset(MouseLocation.X + pLargeButtonOffset.Width, MouseLocation.Y + pLargeButtonOffset.Height);

                graphics.FillRectangle(overlay, ButtonBounds);
                if (pSideBar.Collapsed)
                    SideBarButtonCollapsed.DrawDragButton(graphics, clipRectangle, pDraggedItem, ButtonImageBounds);
                else
                    SideBarButtonExpanded.DrawDragButton(graphics, clipRectangle, pDraggedItem, ButtonTextBounds, ButtonImageBounds);
            }

            DrawDropIndicator(graphics);
        }

        /// <summary>
        /// Stack targets get a horizontal line on their top edge; footer targets get a vertical
        /// line on their left edge, or on the right edge of the last visible footer button when
        /// dropping past all of them.
        /// </summary>
        private void DrawDropIndicator(System.Drawing.Graphics graphics)
        {
            Rectangle Bounds = Rectangle.Empty;

            if (pDropIndex < pSideBar.ActualNumberOfStackButtons)
            {
                Bounds = pSideBar.VisibleItems[pDropIndex].GraphicsItems[0].Bounds;
                DrawingUtilities.DrawDropLocationIndicator(graphics, pSideBar.ButtonBackColor, new Point(Bounds.Left, Bounds.Top), new Point(Bounds.Right - 1, Bounds.Top));
            }
            else if (pDropIndex > pSideBar.ActualNumberOfStackButtons)
            {
                if (pDropIndex >= pSideBar.ActualNumberOfStackButtons + pSideBar.NumberOfVisibleFooterButtons)
                {
                    Bounds = pSideBar.VisibleItems[pSideBar.ActualNumberOfStackButtons + pSideBar.NumberOfVisibleFooterButtons - 1].GraphicsItems[0].Bounds;
                    DrawingUtilities.DrawDropLocationIndicator(graphics, pSideBar.SideBarVisualiser.GetFooterBackColor(pSideBar), new Point(Bounds.Right, Bounds.Top), new Point(Bounds.Right, Bounds.Bottom));
                }
                else
                {
                    Bounds = pSideBar.VisibleItems[pDropIndex].GraphicsItems[0].Bounds;
                    DrawingUtilities.DrawDropLocationIndicator(graphics, pSideBar.SideBarVisualiser.GetFooterBackColor(pSideBar), new Point(Bounds.Left, Bounds.Top), new Point(Bounds.Left, Bounds.Bottom));
                }
            }
            else
            {
                // At the boundary, an item coming from the stack gets a line under the last stack
                // button; otherwise a vertical line marks the left of the first footer button.
                if (pDropIndex > pDraggedItemIndex)
                {
                    Bounds = pSideBar.VisibleItems[pDropIndex - 1].GraphicsItems[0].Bounds;
                    DrawingUtilities.DrawDropLocationIndicator(graphics, pSideBar.ButtonBackColor, new Point(Bounds.Left, Bounds.Bottom), new Point(Bounds.Right, Bounds.Bottom));
                }
                else
                {
                    Bounds = pSideBar.VisibleItems[pDropIndex].GraphicsItems[0].Bounds;
                    DrawingUtilities.DrawDropLocationIndicator(graphics,pSideBar.ButtonBackColor, new Point(Bounds.Left, Bounds.Top), new Point(Bounds.Left, Bounds.Bottom));
                }
            }
        }

        /// <summary>
        /// Takes the first item after the stack as the footer size, or Empty when there is none.
        /// </summary>
        private Size GetSmallButtonSize()
        {
            Size tempSize = Size.Empty;

            if (pSideBar.VisibleItems.Count > pSideBar.ActualNumberOfStackButtons)
            {
                IGraphicsItem graphicsItem = pSideBar.VisibleItems[pSideBar.ActualNumberOfStackButtons].GraphicsItems[0];
                tempSize = graphicsItem.Bounds.Size;
            }

            return tempSize;
        }

        /// <summary>
        /// Size of the first visible item, taken only when stack buttons exist; otherwise Empty,
        /// which makes the centring offset zero.
        /// </summary>
        private Size GetLargeButtonSize()
        {
            Size tempSize = Size.Empty;

            if (pSideBar.VisibleItems.Count > 0 && pSideBar.ActualNumberOfStackButtons > 0)
            {
                IGraphicsItem graphicsItem = pSideBar.VisibleItems[0].GraphicsItems[0];
                tempSize = graphicsItem.Bounds.Size;
            }

            return tempSize;
        }

        #endregion
    }
}
