/*
 * Holds the shared state of one item drawn on a bar: its owning bar, its bar item, a fixed
 * rectangle and a focus flag. Subclasses supply selectability, focusability and drawing, while hit
 * tests, cursor, tip and operation lookup have defaults they can override.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars {
  internal abstract class GraphicsItemBase : IGraphicsItem {
    private Rectangle pBounds;
    private BarItem pItem;
    private Bar pBar;
    private bool pFocused;

    public abstract bool Selectable { get; }
    public abstract bool Focusable { get; }
    public abstract void Draw(Point MouseLocation, Rectangle clipRectangle, Graphics graphics);

    public Rectangle Bounds { get { return pBounds; } }
    public BarItemCommand CommandItem { get { return Item as BarItemCommand; } }
    public BarItem Item { get { return pItem; } }
    public Bar Bar { get { return pBar; } }

    public bool Focused {
      // The stored flag counts only while the bar itself is focused and no child control is
      // active.
      get { return Bar.Focused && Bar.ActiveControl == null && pFocused; }
      set {
        // Repaints just this item's rectangle, and only when the flag actually changes.
        if(pFocused != value) {
          pBar.Invalidate(Bounds);
        }
        pFocused = value;
      }
    }

    public virtual string Tip {
      get {
        var commandItem = CommandItem;
        return commandItem != null ? commandItem.Tip : "";
      }
    }

    public GraphicsItemBase(Bar bar, BarItem item, Rectangle bounds) {
      pBar = bar; pItem = item; pBounds = bounds;
    }

    public virtual object GetOperation(Type requiredOperationType) {
      return null;
    }

    public virtual Cursor GetCursor(Point mouseLocation) {
      return Cursors.Default;
    }

    public virtual bool ContainsPoint(Point point) {
      return pBounds.Contains(point);
    }
  }
}
