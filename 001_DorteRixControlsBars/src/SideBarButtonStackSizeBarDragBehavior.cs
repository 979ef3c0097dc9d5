/*
 * Drag handler that sets how many buttons the side bar's stack shows from the vertical mouse
 * position. Start records the current count. Each Update recomputes the count and writes it
 * straight to the side bar, so the change shows while dragging. In design mode only, End stores
 * the final count as a design-time property value. Cancel and Paint do nothing.
 */
namespace DorteRix.Controls.Bars
{
    using System.ComponentModel.Design.Serialization;
    using System.Drawing;
    using System.Windows.Forms;

    internal class SideBarButtonStackSizeBarDragBehavior : IDragBehavior
    {
        #region Class Member Declarations
        private SideBar pSideBar;
        private int pOldNumberOfStackButtons;
        private int pNewNumberOfStackButtons;
        #endregion

        public SideBarButtonStackSizeBarDragBehavior(SideBar sideBar)
        {
            pSideBar = sideBar;
        }

        #region Instance Methods

        #region IDragBehavior Implementation
        public void Start(IGraphicsItem graphicsItem, Point mouseLocation)
        {
            pOldNumberOfStackButtons = pSideBar.RequiredNumberOfStackButtons;
            pNewNumberOfStackButtons = pOldNumberOfStackButtons;
        }

        public void Update(Point mouseLocation)
        {
            UpdateNumberOfButtons(mouseLocation);
        }

        public void End()
        {
            if (pSideBar.IsDesignMode)
            {
                PropertyUtilities.SetDesignTimePropertyValue(pSideBar, "RequiredNumberOfStackButtons", pNewNumberOfStackButtons);
            }
        }

        public void Cancel()
        {
            // Do nothing.
        }

        public void Paint(Graphics graphics, Rectangle clipRectangle)
        {
            // Do nothing.
        }
        #endregion

        private void UpdateNumberOfButtons(Point mouseLocation)
        {
            // Takes the space below the mouse, less the size bar and footer, and divides it by a
            // button height plus one pixel, truncating. With bottom 400, mouse at 250, size bar 8
            // and footer 22, the difference is 120; with 31-pixel buttons, (120 + 1) / 32 gives 3.
            // A negative result is clamped to 0.
            int difference = pSideBar.SideBarBounds.Bottom - mouseLocation.Y - pSideBar.SizeBarBounds.Height - pSideBar.FooterBounds.Height;
            pNewNumberOfStackButtons = (difference + 1) / (pSideBar.SideBarButtonHeight + 1);
            if (pNewNumberOfStackButtons < 0)
            {
                pNewNumberOfStackButtons = 0;
            }

            pSideBar.RequiredNumberOfStackButtons = pNewNumberOfStackButtons;
        }
        #endregion
    }
}
