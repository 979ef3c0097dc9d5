/*
 * Base for side-bar buttons: it keeps a foreground and a background surface color and exposes both
 * through the container interface, leaving drawing to subclasses.
 */
using System.Drawing;

namespace DorteRix.Controls.Bars {
  internal abstract class SideBarButton : GraphicsItemBase, IControlSurfaceItemContainer {
    private ControlSurfaceItemColor pForeColor;
    private ControlSurfaceItemColor pBackColor;
    private ControlSurfaceItemColor[] pControlSurfaceColorItems;

    public override bool Selectable { get { return true; } }
    /// <summary>
    /// A button with no item stays focusable; one with an item needs it both enabled and visible.
    /// </summary>
    public override bool Focusable { get { return Item == null || (Item.Enabled && Item.Visible); } }
    
    public ControlSurfaceItemColor[] ControlSurfaceItemColors { get { return pControlSurfaceColorItems; } }

    public SideBarButton(SideBar sideBar, SideBarItem item, Rectangle bounds,
      ControlSurfaceItemColor foreColor, ControlSurfaceItemColor backColor) : base(sideBar, item, bounds) {
        pForeColor = foreColor;
        pBackColor = backColor;
        // Array order is fore color first, then back color.
        pControlSurfaceColorItems = new ControlSurfaceItemColor[] {
          pForeColor, pBackColor
        };
    }

    protected ControlSurfaceItemColor ForeColor { get { return pForeColor; } }
    protected ControlSurfaceItemColor BackColor { get { return pBackColor; } }
  }
}
