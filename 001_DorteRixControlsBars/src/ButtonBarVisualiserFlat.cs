/*
 * Draws a button bar in a flat style: it reports fixed layout metrics, fills the background, and
 * draws rectangular buttons, sub-buttons, separator lines and an overflow indicator with a
 * chevron. AttachButtonBar must run before any member that reads pButtonBar. Initialise must run
 * before DrawBackground and DrawOverflowIndicator, because it creates the cached background brush
 * and the chevron rectangle. Buttons, sub-buttons and the overflow indicator share GetDrawingTools
 * and DrawGraphicsItem, which create a brush and pen on each call that the caller then disposes.
 */
using System;
using System.Linq;
using System.Drawing;

namespace DorteRix.Controls.Bars {
	internal class ButtonBarVisualiserFlat : IButtonBarVisualiser {
		private ButtonBar pButtonBar = null;
		private Brush pBackgroundBrush = null;
		private Rectangle pChevronRectangle = Rectangle.Empty;

		#region IVisualiser Members

		public int TopGutter {
			get {return 4;}
		}
		
		public int BottomGutter {
			get {return 4;}
		}

		public int ButtonGutter {
			// The gutter is one pixel wider while the bar animates, so it needs AttachButtonBar to
			// have run.
			get {return (pButtonBar.Animate ? 4 : 3);}
		}

		public int ButtonSpacing {
			get {return 4;}
		}

		public int SeparatorDimension {
			get {return 5;}
		}

		public int ButtonOverflowIndicatorDimension {
			get {return 11;}
		}

		public bool OverflowIndicatorAtEnd {
			get {return true;}
		}
		
		public void AttachButtonBar(ButtonBar buttonBar) {
			pButtonBar = buttonBar;
		}

		// -------------------------------------------------------------------------
		public void Initialise() {
			// Initialise may run more than once, so the old brush is disposed before it is
			// replaced. The brush keeps the BackColor read at this moment, and a later colour
			// change shows only after Initialise runs again.
			if (pBackgroundBrush != null){pBackgroundBrush.Dispose();}
			pBackgroundBrush = new SolidBrush(pButtonBar.BackColor);

			// The rectangle stays Empty when no overflow indicator item is found in GraphicsItems.
			pChevronRectangle = Rectangle.Empty;
			foreach (IGraphicsItem graphicsItem in pButtonBar.GraphicsItems) {
				ButtonBarOverflowIndicatorGraphicsItem current = graphicsItem as ButtonBarOverflowIndicatorGraphicsItem;
				if (current != null) {
					// Only the first overflow indicator item is used: a 6x6 box is centred in its
					// bounds and reused by every later DrawOverflowIndicator call.
					pChevronRectangle = LayoutUtility.LayoutItem(ContentAlignment.MiddleCenter, new Size(6, 6), current.Bounds);
					break;
				}
			}
		}

		// -------------------------------------------------------------------------
		public void DrawBackground(Graphics graphics, ButtonBar buttonBar) {
			// A transparent bar skips the fill entirely, so whatever lies behind the bar shows
			// through.
			if (buttonBar.BackColor != Color.Transparent) {
				graphics.FillRectangle(pBackgroundBrush, buttonBar.ButtonBarBounds);
			}
		}

		public void DrawButton(Graphics graphics, ButtonBarButton button) {
			// This assumes the first graphics item of a button is its main part; any other type
			// makes the cast throw InvalidCastException.
			ButtonBarButtonGraphicsItem graphicsItem = (ButtonBarButtonGraphicsItem)button.GraphicsItems[0];
			Brush backgroundBrush; Pen borderPen;

			// The border pen's alpha follows the item's current opacity, so the border fades with
			// the item's back colour.
			GetDrawingTools(graphicsItem.BackColor.CurrentOpacity, graphicsItem.BackColor, out backgroundBrush, out borderPen);
			DrawGraphicsItem(graphics, false, graphicsItem, backgroundBrush, borderPen);
			backgroundBrush.Dispose(); borderPen.Dispose();
		}

		public void DrawSubButton(Graphics graphics, ButtonBarButton button) {
			// The second graphics item of a button must be its sub-button part.
			ButtonBarSubButtonGraphicsItem graphicsItem = (ButtonBarSubButtonGraphicsItem)button.GraphicsItems[1];
			Brush backgroundBrush; Pen borderPen;

			GetDrawingTools(graphicsItem.BackColor.CurrentOpacity, graphicsItem.BackColor, out backgroundBrush, out borderPen);
			DrawGraphicsItem(graphics, true, graphicsItem, backgroundBrush, borderPen);
			backgroundBrush.Dispose(); borderPen.Dispose();
		}

		public void DrawSeparator(Graphics graphics, ButtonBarSeparator separator) {
			ButtonBarSeparatorGraphicsItem graphicsItem = (ButtonBarSeparatorGraphicsItem)separator.GraphicsItems[0];
			if (pButtonBar.BackColor != Color.Transparent) {
				// Only bars with a visible background get a black line; a transparent bar draws
				// nothing at run time and only an outline in design mode.
				graphics.DrawLine(Pens.Black ,graphicsItem.StartPoint, graphicsItem.EndPoint);
			}
			else if (pButtonBar.IsDesignMode) {
				// Design-time transparent separator outline.
				DrawingUtilities.DrawDesignTimeSeparator(graphics, pButtonBar.ButtonBarPosition, graphicsItem.StartPoint, graphicsItem.EndPoint);
			}
		}

		public void DrawOverflowIndicator(Graphics graphics, ButtonBarOverflowIndicatorGraphicsItem graphicsItem) {
			// Opacity has a floor of 80 on the 0-255 alpha scale, so the border and chevron stay
			// visible: 30 becomes 80, while 200 stays 200.
			int opacity = Math.Max(80, graphicsItem.BackColor.CurrentOpacity);
			Brush backgroundBrush; Pen borderPen;
			GetDrawingTools(opacity, graphicsItem.BackColor, out backgroundBrush, out borderPen);

			DrawGraphicsItem(graphics, false, graphicsItem, backgroundBrush, borderPen);
			// The chevron uses the rectangle cached by Initialise, not graphicsItem.Bounds.
			DrawingUtilities.DrawChevron(graphics, pChevronRectangle, Color.FromArgb(opacity, Color.Black), Orientation.Right);
			backgroundBrush.Dispose(); borderPen.Dispose();
		}
		
		/// <summary>
		/// The item is filled first, inset to leave room for the border, and then the border is
		/// drawn over it.
		/// </summary>
		private static void DrawGraphicsItem(Graphics graphics, bool isSubButton, IGraphicsItem graphicsItem, Brush backgroundBrush, Pen borderPen) {
			// Apply offsets to correct for overdrawing borders on the right or bottom.
			Rectangle backgroundRectangle;
			if (isSubButton) {
				// Sub-buttons are inset only at the top, other items at the top and left. For
				// example, bounds (10,5,30,20) give a fill of (11,6,29,19) for a button and
				// (10,6,30,19) for a sub-button.
				backgroundRectangle = new Rectangle(graphicsItem.Bounds.Left, graphicsItem.Bounds.Top + 1, graphicsItem.Bounds.Width, graphicsItem.Bounds.Height - 1);
			}
			else {
				backgroundRectangle = new Rectangle(graphicsItem.Bounds.Left + 1, graphicsItem.Bounds.Top + 1, graphicsItem.Bounds.Width - 1, graphicsItem.Bounds.Height - 1);
			}

			// The Half offset applies only to the fill. The mode is then set to None, not back to
			// its earlier value, before the border is drawn.
			graphics.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.Half;
			graphics.FillRectangle(backgroundBrush, backgroundRectangle);
			graphics.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.None;

			if (isSubButton) {
				// Sub-buttons draw their border with DrawThreeSidesOfRectangle, which is passed
				// the Left edge; other items get a full rectangle.
				DrawingUtilities.DrawThreeSidesOfRectangle(graphics, borderPen, graphicsItem.Bounds, RectangleEdge.Left);
			}
			else {
				Rectangle borderRectangle = DrawingUtilities.FillToBorderRectangle(graphicsItem.Bounds);
				graphics.DrawRectangle(borderPen, borderRectangle);
			}
		}

		private static void GetDrawingTools(int opacity, ControlSurfaceItemColor color, out Brush backgroundBrush, out Pen borderPen) {
			// The caller owns both new objects and must dispose them, as every draw method in this
			// class does.
			backgroundBrush = new SolidBrush(color.CurrentColor);
			borderPen = new Pen(Color.FromArgb(opacity, Color.Black));
		}

		#endregion
	}
}
