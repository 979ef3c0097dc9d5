using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Represents a footer button on the SideBar.
    /// </summary>
    class SideBarFooterButton : SideBarButton
    {
        #region Fields

        private Rectangle   pImageBounds;
        private Rectangle   pBrushBounds;

        #endregion
        #region Constructor

        /// <summary>
        /// Creates a new instance of the <see cref="SideBarFooterButton"/>
        /// </summary>
        /// <param name="sideBar">The sidebar the header button is laid out in.</param>
        /// <param name="item">The item the header button represents.</param>
        /// <param name="bounds">The bounds on the sliding pane the header button is displayed in.</param>
        public SideBarFooterButton(SideBar sideBar, SideBarItem item, Rectangle bounds, Rectangle imageBounds, ControlSurfaceItemColor foreColor, ControlSurfaceItemColor backColor) : base(sideBar, item, bounds, foreColor, backColor)
        {
            // The image bounds come from LayoutButton and are used as given for drawing and focus.
            pImageBounds = imageBounds;
            pBrushBounds = this.Bounds;
            // The brush bounds are one pixel larger than the button on each side, matching the
            // title gradients.
            pBrushBounds.Inflate(1, 1);
        }

        #endregion
        #region Drawing

        /// <summary>
        /// Gets the cursor to display when the mouse is over the header button.
        /// </summary>
        /// <param name="mouseLocation">The current mouse location.</param>
        /// <returns>The cursor to show.</returns>
        public override Cursor GetCursor(Point mouseLocation)
        {
            // The designer keeps the default cursor, so a hand appears only at run time.
            if (this.Bar.IsDesignMode)
            {
                return Cursors.Default;
            }

            return Cursors.Hand;
        }

        /// <summary>
        /// Draws the item.
        /// </summary>
        /// <param name="mouseLocation">The current mouse location.</param>
        /// <param name="clipRectangle">The rectangle to draw the item in.</param>
        /// <param name="graphics">The graphics context used to draw the item.</param>
        public override void Draw(Point mouseLocation, Rectangle clipRectangle, Graphics graphics)
        {
            SideBarItem footerItem = (SideBarItem)this.Item;
            SideBar sideBar = (SideBar)this.Bar;

            // check the draw is needed
            if (clipRectangle.IntersectsWith(this.Bounds))
            {
                // anti aliased image fragments never look quite right so turn it off for this part
                graphics.SmoothingMode = SmoothingMode.None;

                // draw background
                if ((this.BackColor.State != ControlSurfaceState.Normal) || (this.BackColor.BusyWithTransition))
                {
                    // The background is painted only while hot, pressed or fading, so a normal
                    // idle button shows the side bar behind it.
                    sideBar.SideBarVisualiser.PaintButtonBackground(sideBar, graphics, this.Bounds, this.BackColor);
                }

                // draw image
                if (footerItem.ItemSmallImage != null)
                {
                    if (footerItem.Enabled)
                    {
                        graphics.DrawImage(footerItem.ItemSmallImage, pImageBounds);
                    }
                    else
                    {
                        // The full alpha of 255 keeps the disabled image opaque; only its colour
                        // changes.
                        DrawingUtilities.DrawDisabledImage(255, clipRectangle, graphics, pImageBounds, footerItem.ItemSmallImage);
                    }
                }
                else
                {
                    // With no small image, an outline of the image area is drawn instead.
                    graphics.DrawRectangle(sideBar.BorderPen, DrawingUtilities.FillToBorderRectangle(pImageBounds));
                }
                
                // draw focus rect
                if (((sideBar.ShowFocus) && (this.Focused)) || ((sideBar.IsDesignMode) && (this.Item.DesignTimeSelected)))
                {
                    Rectangle focusRectangle = pImageBounds;
                    // The focus cue is 2 pixels outside the image, not around the whole button.
                    focusRectangle.Inflate(2, 2);
                    ControlPaint.DrawFocusRectangle(graphics, focusRectangle);
                }
            }
        }

        /// <summary>
        /// Draws an item as a drag button.
        /// </summary>
        /// <param name="graphics">The graphics to draw the button on.</param>
        /// <param name="clipRectangle">The clip rectangle.</param>
        /// <param name="item">The item the drag button represents.</param>
        /// <param name="imageBounds">The location of the image on the button.</param>
        public static void DrawDragButton(Graphics graphics, Rectangle clipRectangle, SideBarItem item, Rectangle imageBounds)
        {
            if (item.ItemSmallImage != null)
            {
                // At alpha 180 the dragged image is partly see-through; with no image nothing is
                // drawn.
                DrawingUtilities.DrawTransparentImage(180, clipRectangle, graphics, imageBounds, item.ItemSmallImage);
            }
        }

        /// <summary>
        /// Returns the image offset for the button.
        /// </summary>
        /// <param name="bounds">The bounds of thte button.</param>
        /// <param name="imageRectangle">The offset of the image in the button.</param>
        public static void LayoutButton(Rectangle bounds, out Rectangle imageRectangle)
        {         
            // This centres a fixed 16x16 image. For example a 40x30 button at (0,0) gives (12,7).
            // A button smaller than 16 gives a negative offset.
            imageRectangle = new Rectangle(bounds.Left + (bounds.Width - 16) / 2, bounds.Top + (bounds.Height - 16) / 2, 16, 16);
        }

        #endregion
    }
}
