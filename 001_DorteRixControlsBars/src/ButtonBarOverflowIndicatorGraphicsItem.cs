/*
 * A ButtonBar item that is clickable and focusable but not selectable, and that opens the bar's
 * overflow menu beside itself. GetOperation offers only IClickOperation and returns the item
 * itself, so the bar reaches Perform through that interface. Perform copies each button's Checked
 * state onto its menu entry, lays the menu out, and then picks a screen side from the bar's
 * ButtonBarPosition. Drawing goes to the bar's visualiser, which gets this item and can read its
 * two colours and its move effect. The item itself adds only the focus rectangle.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    internal class ButtonBarOverflowIndicatorGraphicsItem : GraphicsItemBase, IControlSurfaceItemContainer, IMoveEffectContainer, IClickOperation
    {
        private ControlSurfaceItemColor pForeColor, pBackColor;
        private ControlSurfaceItemColor[] pControlSurfaceItems;
        private MoveEffect pMoveEffect;
        private MoveEffect[] pMoveEffects;

        public override bool Selectable
        {
            get { return false; }
        }

        public override bool Focusable
        {
            get { return true; }
        }

        public ControlSurfaceItemColor[] ControlSurfaceItemColors
        {
            get { return pControlSurfaceItems; }
        }

        public MoveEffect[] MoveEffects
        {
            get { return pMoveEffects; }
        }


        public override Cursor GetCursor(Point mouseLocation)
        {
            return Cursors.Hand;
        }

        public ButtonBarOverflowIndicatorGraphicsItem(ButtonBar buttonBar, ControlSurfaceItemColor foreColor, ControlSurfaceItemColor backColor, Rectangle bounds)
            :
            base(buttonBar, null, bounds)
        {
            pForeColor = foreColor;
            pBackColor = backColor;
            // Both colours are exposed through ControlSurfaceItemColors, in fore then back order.
            pControlSurfaceItems = new ControlSurfaceItemColor[] { foreColor, backColor };
            // The third MoveEffect argument is true when the back colour is in the Checked state.
            // Animate changes only the last two arguments, from 1 and 1 to 2 and 4.
            if (buttonBar.Animate)
            {
                pMoveEffect = new MoveEffect(1, 1, backColor.State == ControlSurfaceState.Checked, 2, 4);
            }
            else
            {
                pMoveEffect = new MoveEffect(1, 1, backColor.State == ControlSurfaceState.Checked, 1, 1);
            }
            // A one-element array that holds the same effect, returned by MoveEffects.
            pMoveEffects = new MoveEffect[] { pMoveEffect };
        }
        
        public override void Draw(Point MouseLocation, Rectangle clipRectangle, Graphics graphics)
        {
            // Nothing is drawn unless the clip rectangle touches the item.
            if (clipRectangle.IntersectsWith(Bounds))
            {
                ButtonBar buttonBar = (ButtonBar)Bar;

                buttonBar.Visualiser.DrawOverflowIndicator(graphics, this);

                if (Focused && buttonBar.ShowFocus)
                {
                    Rectangle rect = Bounds;
                    // Shrinks the focus rectangle by 2 px on every side, so bounds of
                    // (10,10,20,20) give a focus rectangle of (12,12,16,16).
                    rect.Inflate(-2, -2);
                    ControlPaint.DrawFocusRectangle(graphics, rect);
                }
            }
        }

        public override object GetOperation(Type requiredOperationType)
        {
            // Any other operation type gets null.
            if (requiredOperationType == typeof(IClickOperation))
            {
                return this;
            }
            return null;
        }

        public void Perform(Bar bar)
        {
            ButtonBar buttonBar = (ButtonBar)bar;

            // Check marks are refreshed before layout and showing, so the menu shows the buttons'
            // current state.
            CheckMenuItems(buttonBar);
            // Layout comes before the position is worked out because the Bottom and Right cases
            // use the menu's Height and Width. Without it those sizes could be stale.
            buttonBar.OverflowMenu.PerformLayout();

            // work out screen position
            Point menuPosition;
            // Top puts the menu below the item, Bottom puts it above, and Left puts it to the
            // right. Any other position puts it to the left. For Bottom with Bounds.Top 200 and a
            // menu height of 80, the menu opens at y 120, so its lower edge meets the item.
            if (buttonBar.ButtonBarPosition == ButtonBarPosition.Top)
            {
                menuPosition = new Point(Bounds.Left, Bounds.Bottom);
            }
            else if (buttonBar.ButtonBarPosition == ButtonBarPosition.Bottom)
            {
                menuPosition = new Point(Bounds.Left, Bounds.Top - buttonBar.OverflowMenu.Height);
            }
            else if (buttonBar.ButtonBarPosition == ButtonBarPosition.Left)
            {
                menuPosition = new Point(Bounds.Right, Bounds.Top);
            }
            else
            {
                menuPosition = new Point(Bounds.Left - buttonBar.OverflowMenu.Width, Bounds.Top);
            }

            buttonBar.MouseUpEnableSwitch.Enabled = false;
            // The point is relative to the bar because Show is given the bar as its reference
            // control.
            buttonBar.OverflowMenu.Show(bar, menuPosition);
        }

        private static void CheckMenuItems(ButtonBar buttonBar)
        {
            foreach (ToolStripItem item in buttonBar.OverflowMenu.Items)
            {
                // Entries whose Tag is not a ButtonBarButton, or that are not ToolStripMenuItems
                // (such as separators), are left unchanged.
                ButtonBarButton button = item.Tag as ButtonBarButton;
                ToolStripMenuItem menuItem = item as ToolStripMenuItem;
                if (menuItem != null && button != null)
                {
                    menuItem.Checked = button.Checked;
                }
            }
        }

        internal ControlSurfaceItemColor ForeColor
        {
            get { return pForeColor; }
        }

        internal ControlSurfaceItemColor BackColor
        {
            get { return pBackColor; }
        }
    }
}
