/*
 * A side bar button that opens the SideBar's menu when clicked. The bar's click handling asks it
 * for an IClickOperation and gets the button itself, then calls Perform, which calls ShowMenu on
 * the bar. Drawing and the tooltip both go through the owning SideBar, so the button expects Bar
 * to be a SideBar. Its background is painted only while it is not Normal or is still
 * transitioning; the glyph is always painted, and a focus rectangle is added when the bar shows
 * focus.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.ComponentModel;

namespace DorteRix.Controls.Bars
{
    #region SideBarButtonMenu

    internal class SideBarButtonMenu : 
        SideBarButton,
        IClickOperation        
    {
        /// <summary>
        /// The button bounds grown by one pixel on every side; for example, (10,10,20,20) becomes
        /// (9,9,22,22).
        /// </summary>
        private Rectangle pBrushBounds;

        public override string Tip
        {
            get
            {
                SideBar sideBar = Bar as SideBar;
                // If Bar is not a SideBar, the "as" cast yields null and this line throws.
                return sideBar.TipMenuButton;
            }
        }

        public SideBarButtonMenu(SideBar sideBar, SideBarItem item, Rectangle bounds, Rectangle textBounds, Rectangle imageBounds, ControlSurfaceItemColor foreColor, ControlSurfaceItemColor backColor)
            : base(sideBar, item, bounds, foreColor, backColor)
        {
            this.pBrushBounds = bounds;
            this.pBrushBounds.Inflate(1, 1);
        }


        public override void Draw(Point mouseLocation, Rectangle clipRectangle, Graphics graphics)
        {
            // The test uses the Graphics clip bounds, not the clipRectangle argument, to skip
            // buttons outside the repaint area.
            if (graphics.ClipBounds.IntersectsWith(this.Bounds))
            {
                SideBar sideBar = Bar as SideBar;
                
                // A Normal button that is not transitioning gets no background, so the side bar's
                // own background shows through.
                if (this.BackColor.State != ControlSurfaceState.Normal || this.BackColor.BusyWithTransition)
                {
                    sideBar.SideBarVisualiser.PaintButtonBackground(sideBar, graphics, this.Bounds, this.BackColor);
                }
                sideBar.SideBarVisualiser.PaintMenuButtonGlyph(sideBar, graphics, this.Bounds);

                if (sideBar.ShowFocus && this.Focused)
                {
                    ControlPaint.DrawFocusRectangle(graphics, this.Bounds);
                }
            }
        }

        #region IClickOperation Members

        public override object GetOperation(Type requiredOperationType)
        {
            // Only the click operation is supported. Every other requested type gets null.
            if (requiredOperationType == typeof(IClickOperation))
            {
                return this;
            }
            return null;
        }

        public override Cursor GetCursor(Point mouseLocation)
        {
            return Cursors.Hand;
        }

        public void Perform(Bar bar)
        {
            // The direct cast throws InvalidCastException for a bar that is not a SideBar.
            SideBar sideBar = (SideBar)bar;
            sideBar.ShowMenu();
         }

        #endregion
    }
    #endregion
}
