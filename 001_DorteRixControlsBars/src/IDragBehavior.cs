/*
 * Declares drag handling: starting on a graphics item at a mouse point, updating with new points,
 * ending, cancelling and painting.
 */
using System.Drawing;
using System.Diagnostics.CodeAnalysis;

namespace DorteRix.Controls.Bars {
	internal interface IDragBehavior {
		void Start(IGraphicsItem graphicsItem, Point mouseLocation);
		void Update(Point mouseLocation);
		void End();
		void Cancel();
		void Paint(Graphics graphics, Rectangle clipRectangle);
	}
}
