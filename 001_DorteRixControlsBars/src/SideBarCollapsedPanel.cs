/*
 * A graphics item that fills a collapsed side bar with a strip showing the selected item's text
 * turned to read bottom to top. It draws a tinted background with white top and left edges, then
 * the rotated text and, when focused, a focus rectangle. The click is its only operation: it
 * raises the side bar's navigation-panel event and may open the navigation pane window. It can
 * take focus but not selection, and shows a hand cursor outside design mode.
 */
using System;
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Drawing2D;
using DorteRix.Common.Licensing;

namespace DorteRix.Controls.Bars
{
    internal class SideBarCollapsedPanel : GraphicsItemBase, IControlSurfaceItemContainer, IClickOperation
    {
        private ControlSurfaceItemColor pForeColor;
        private ControlSurfaceItemColor pBackColor;

        /// <summary>
        /// Holds the fore and back colour objects in that order; ControlSurfaceItemColors returns
        /// this array itself.
        /// </summary>
        private ControlSurfaceItemColor[] pControlSurfaceColorItems;

        public SideBarCollapsedPanel(SideBar sideBar, Rectangle bounds, ControlSurfaceItemColor foreColor, ControlSurfaceItemColor backColor) : base(sideBar, null, bounds)
        {
            pForeColor = foreColor;
            pBackColor = backColor;
            pControlSurfaceColorItems = new ControlSurfaceItemColor[] { pForeColor, pBackColor };
        }

        #region IGraphicsItem Members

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
                return true;
            }
        }

        public override Cursor GetCursor(Point mouseLocation)
        {
            if (Bar.IsDesignMode)
                return Cursors.Default;
            else
                return Cursors.Hand;
        }

        public ControlSurfaceItemColor[] ControlSurfaceItemColors
        {
            get
            {
                return pControlSurfaceColorItems;
            }
        }

        public override void Draw(Point mouseLocation, Rectangle clipRectangle, Graphics graphics)
        {
            // Nothing is painted when the clip region does not reach this item.
            if (graphics.ClipBounds.IntersectsWith(this.Bounds))
            {
                graphics.SmoothingMode = SmoothingMode.None;
                LinearGradientBrush brush = CreateBackgroundBrush();
                DrawBackground(graphics, brush);
                DrawText(graphics);
                // A new brush is made on each Draw and disposed once both drawing steps are done.
                brush.Dispose();
            }
        }

        public override object GetOperation(Type requiredOperationType)
        {
            // Only a click is offered; any other operation type gives null.
            if (requiredOperationType == typeof(IClickOperation))
                return this;
            else
                return null;
        }

        #endregion

        #region IClickOperation Members

        public void Perform(Bar bar)
        {
            SideBar sideBar = bar as SideBar;
            // A click does nothing while no item is selected; otherwise the event is raised before
            // the pane window may be shown.
            if (sideBar.SelectedItem != null)
            {
                sideBar.RaiseNavigationPanelClicked();
                if (sideBar.ShowCollapsedPanelWhenClicked)
                    sideBar.ShowNavigationPaneWindow();
            }
        }

        #endregion

        private void DrawText(Graphics graphics)
        {
            SideBar sideBar = (SideBar)this.Bar;

            StringFormat sf = new StringFormat(StringFormat.GenericTypographic);
            sf.Alignment = StringAlignment.Center;
            sf.LineAlignment = StringAlignment.Center;

            // Width and height are swapped because the text is laid out before the -90 degree
            // turn; taking 8 from each leaves a 4-pixel margin on every side, so a 30x200 item
            // gives a 192x22 box.
            Rectangle bounds = new Rectangle(0, 0, Bounds.Height-8, Bounds.Width-8);

            graphics.RotateTransform(-90);
            // With the rotation, this shift maps box point (x, y) to (Left + 4 + y, Bottom - 4 -
            // x), placing the box inside the item, 4 pixels from each edge, with the text running
            // upward.
            graphics.TranslateTransform(-Bounds.Bottom + 4, Bounds.Left + 4);
            if (sideBar.SelectedItem  != null)
                graphics.DrawString(sideBar.SelectedItem.Text, sideBar.TitleFont, new SolidBrush(sideBar.TitleForeColor), bounds, sf);

            if (sideBar.ShowFocus && Focused)
                ControlPaint.DrawFocusRectangle(graphics, bounds);

            // Clears the rotation so later drawing on this Graphics is not turned; any transform
            // set before Draw is cleared as well.
            graphics.ResetTransform();
        }

        private void DrawBackground(Graphics graphics, LinearGradientBrush brush)
        {
            SideBar sideBar = (SideBar)this.Bar;

            graphics.FillRectangle(brush, Bounds);
            // White left and top edges, then a bottom edge in the side bar's button back colour.
            graphics.DrawLine(Pens.White, Bounds.Left, Bounds.Bottom - 1, Bounds.Left, Bounds.Top);
            graphics.DrawLine(Pens.White, Bounds.Left, Bounds.Top, Bounds.Right - 1, Bounds.Top);

            graphics.DrawLine(new Pen(sideBar.ButtonBackColor), Bounds.Left, Bounds.Bottom - 1, Bounds.Right - 1, Bounds.Bottom - 1);
        }

        private LinearGradientBrush CreateBackgroundBrush()
        {
            Rectangle BrushBounds = Bounds;
            // The brush area is one pixel larger than the filled area on each side.
            BrushBounds.Inflate(1, 1);

            LinearGradientBrush Brush = new LinearGradientBrush(BrushBounds, Color.White, pBackColor.CurrentColor, 90f);
            Blend Blender = new Blend();
            Blender.Positions = new float[] { 0, 1 };
            // Both factors are 0.6, so every position gets 60% of the way from white to the back
            // colour: the fill is one flat tint, not a gradient.
            Blender.Factors = new float[] { 0.6f, 0.6f };
            Brush.Blend = Blender;

            return Brush;
        }
    }
}
