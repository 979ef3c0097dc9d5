/*
 * A clickable, focusable button on a side bar that toggles the bar's Collapsed state. The arrow
 * direction is chosen once in the constructor from the bar's Dock and Collapsed values, while the
 * tooltip reads Collapsed again on every request. Drawing is handed to the bar's visualiser, and
 * click handling is offered by returning the button itself from GetOperation for IClickOperation.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
  internal class SideBarCollapseExpandButton : GraphicsItemBase, IClickOperation, IControlSurfaceItemContainer
  {
    private Orientation pOrientation;
    private ControlSurfaceItemColor pColor;

    public SideBarCollapseExpandButton(SideBar sideBar, BarItem item, Rectangle bounds, ControlSurfaceItemColor color) : base (sideBar, item, bounds)
    {
      pColor = color;

      // Docked right: collapsed gives Left and expanded gives Right; every other Dock value gives
      // the reverse. This class does not update the value afterwards.
      if (sideBar.Dock == DockStyle.Right)
      {
        if (sideBar.Collapsed)
        {
          pOrientation = Orientation.Left;
        }
        else
        {
          pOrientation = Orientation.Right;
        }
      }
      else
      {
        if (sideBar.Collapsed)
        {
          pOrientation = Orientation.Right;
        }
        else
        {
          pOrientation = Orientation.Left;
        }
      }
    }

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

    public override System.Windows.Forms.Cursor GetCursor(System.Drawing.Point mouseLocation)
    {
      return Cursors.Hand;
    }

    public override string Tip
    {
      get
      {
        SideBar vSideBar = (SideBar)Bar;
        if (vSideBar.Collapsed)
        {
          return vSideBar.TipExpand;
        }
        else
        {
          return vSideBar.TipCollapse;
        }
      }
    }

    public ControlSurfaceItemColor[] ControlSurfaceItemColors
    {
      get
      {
        return new ControlSurfaceItemColor[] { pColor };
      }
    }

    public override void Draw(Point MouseLocation, Rectangle clipRectangle, Graphics graphics)
    {
      SideBar vSideBar = (SideBar)Bar;

      // Painting is skipped when the clip area misses the button; the focus rectangle is drawn
      // over it only when the bar shows focus and the button has it.
      if (clipRectangle.IntersectsWith(Bounds))
      {
        vSideBar.SideBarVisualiser.PaintExpandCollapseButton(vSideBar, graphics, Bounds, pColor, pOrientation);

        if (vSideBar.ShowFocus && Focused)
        {
          ControlPaint.DrawFocusRectangle(graphics, Bounds);
        }
      }
    }

    public override object GetOperation(Type requiredOperationType)
    {
      if (requiredOperationType == typeof(IClickOperation))
      {
        return this;
      }

      return null;
    }

    public void Perform(Bar bar)
    {
      SideBar vSideBar = (SideBar)bar;

      // In design mode a click leaves Collapsed unchanged.
      if (!vSideBar.IsDesignMode)
      {
        vSideBar.Collapsed = !vSideBar.Collapsed;
      }
    }
  }
}
