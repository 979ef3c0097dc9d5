/*
 * Event data that carries one Rectangle, the new body bounds, set once by the constructor and then
 * read-only.
 */
using System;
using System.Drawing;

namespace DorteRix.Controls.Bars {
  public class CollapsingGroupPanelBodyBoundsChangedEventArgs : EventArgs {
    private Rectangle pBounds;

    public CollapsingGroupPanelBodyBoundsChangedEventArgs(Rectangle bounds) {
      pBounds = bounds;
    }

    public Rectangle Bounds {
      get {
        return pBounds;
      }
    }
  }
}
