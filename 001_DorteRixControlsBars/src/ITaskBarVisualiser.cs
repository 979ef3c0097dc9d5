using System.Drawing;

namespace DorteRix.Controls.Bars
{
  /// <summary>
  /// Lays out and paints one part of a TaskBar. PerformLayout may simply return bounds.Size, as the
  /// body visualiser does.
  /// </summary>
  internal interface ITaskBarVisualiser
  {
    /// <summary>
    /// Lays out the panel inside bounds and returns the size it needs.
    /// </summary>
    //	Calculates the layout within the given bounds.
    //	Returns the size of the layout.
    //
    Size PerformLayout(Rectangle bounds, Graphics graphics, TaskBar nTaskBar);

    //	bounds is the area where the entire panel is to be rendered.
    //
    //	clipRectangle is the area that the PaintEventArgs requires that we render.
    //
    void Draw(Color titleForeColor, Color titleBackColor, Color backColor, int opacity, Rectangle bounds, Rectangle clipRectangle, Graphics graphics, TaskBar commandPanel);
  }
}
