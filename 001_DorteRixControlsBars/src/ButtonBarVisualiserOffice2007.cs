using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
	/// <summary>
	/// Office 2007-style visualiser for a ButtonBar. Initialise must run after AttachButtonBar and
	/// again whenever the bar's bounds, colour or overflow item change, because the background
	/// brush, line pen and chevron rectangle are cached.
	/// </summary>
	internal class ButtonBarVisualiserOffice2007 : IButtonBarVisualiser
	{
		#region Instance values
		private ButtonBar pButtonBar;
		private Brush pBackgroundBrush;
		private Pen pLinePen;
		private Rectangle pChevronRectangle;
		private int ROUNDING = 3;
		#endregion

		#region IButtonBarVisualiser Members
		/// <summary>
		/// Gets the top gutter.
		/// </summary>
		public int TopGutter
		{
			// Gives one extra pixel on the side away from the bar's docked edge; the bottom gutter
			// below does the reverse.
			get { return pButtonBar.ButtonBarPosition == ButtonBarPosition.Top || pButtonBar.ButtonBarPosition == ButtonBarPosition.Left ? 3 : 4; }
		}
		/// <summary>
		/// Gets the bottom gutter.
		/// </summary>
		public int BottomGutter
		{
			get { return pButtonBar.ButtonBarPosition == ButtonBarPosition.Top || pButtonBar.ButtonBarPosition == ButtonBarPosition.Left ? 4 : 3; }
		}
		/// <summary>
		/// Gets the button gutter.
		/// </summary>
		public int ButtonGutter
		{
			// When animation is on, one extra pixel of gutter is reserved.
			get { return pButtonBar.Animate ? 5 : 4; }
		}
		/// <summary>
		/// Gets the button spacing.
		/// </summary>
		public int ButtonSpacing
		{
			get { return 4; }
		}
		/// <summary>
		/// Gets the separator dimension.
		/// </summary>
		public int SeparatorDimension
		{
			get { return 10; }
		}
		/// <summary>
		/// Gets the button overflow indicator.
		/// </summary>
		public int ButtonOverflowIndicatorDimension
		{
			get { return 15; }
		}
		/// <summary>
		/// Gets a value indicating whether the indicator is at the end.
		/// </summary>
		/// <value>
		/// 	<c>true</c> if [overflow indicator at end]; otherwise, <c>false</c>.
		/// </value>
		public bool OverflowIndicatorAtEnd
		{
			get { return true; }
		}

		/// <summary>
		/// Attaches the button bar.
		/// </summary>
		/// <param name="buttonBar">The button bar.</param>
		public void AttachButtonBar(ButtonBar buttonBar)
		{
			pButtonBar = buttonBar;
		}

		/// <summary>
		/// Initialises this instance.
		/// </summary>
		public void Initialise()
		{
			Color topEndColor = Color.White;
			Color botEndColor = pButtonBar.BackColor;

			if (pBackgroundBrush != null)
				pBackgroundBrush.Dispose();

			// The gradient covers the whole ButtonBarBounds, so the fill has to be rebuilt
			// whenever those bounds change.
			pBackgroundBrush = CreateBrush(true, false, pButtonBar.ButtonBarBounds, topEndColor, botEndColor);

			Color lineColor = ColorManagement.ModifyIntensity(pButtonBar.BackColor, 0.75f);

			if (pLinePen != null)
				pLinePen.Dispose();

			pLinePen = new Pen(lineColor);

			// If there is no overflow item, the chevron rectangle stays empty.
			pChevronRectangle = Rectangle.Empty;

			foreach (IGraphicsItem item in pButtonBar.GraphicsItems)
			{
				ButtonBarOverflowIndicatorGraphicsItem overflow = item as ButtonBarOverflowIndicatorGraphicsItem;
				if (overflow != null)
				{
					// A 6x6 chevron box centred in the overflow item.
					pChevronRectangle = LayoutUtility.LayoutItem(ContentAlignment.MiddleCenter, new Size(6, 6), overflow.Bounds);
					break;
				}
			}
		}

		/// <summary>
		/// Draws the background.
		/// </summary>
		/// <param name="graphics">The graphics.</param>
		public void DrawBackground(Graphics graphics, ButtonBar buttonBar)
		{
			// A transparent bar draws no background or edge line.
			if (buttonBar.BackColor != Color.Transparent)
			{
				graphics.SmoothingMode = SmoothingMode.None;
				graphics.PixelOffsetMode = PixelOffsetMode.None;

				graphics.FillRectangle(pBackgroundBrush, buttonBar.ButtonBarBounds);

				DrawingUtilities.DrawButtonBarLine(graphics, pLinePen, buttonBar);
			}
		}

		/// <summary>
		/// Draws the button.
		/// </summary>
		/// <param name="graphics">The graphics.</param>
		/// <param name="button">The button.</param>
		public void DrawButton(Graphics graphics, ButtonBarButton button)
		{
			// Index 0 holds the main button item and index 1 the sub button item, as the cast in
			// DrawSubButton shows.
			ButtonBarButtonGraphicsItem item = (ButtonBarButtonGraphicsItem)button.GraphicsItems[0];

			DrawGraphicsItem(graphics, button.SubButton, false, item.BackColor, item);
		}

		/// <summary>
		/// Draws the sub button.
		/// </summary>
		/// <param name="graphics">The graphics.</param>
		/// <param name="button">The button.</param>
		public void DrawSubButton(Graphics graphics, ButtonBarButton button)
		{
			ButtonBarSubButtonGraphicsItem item = (ButtonBarSubButtonGraphicsItem)button.GraphicsItems[1];

			DrawGraphicsItem(graphics, false, true, item.BackColor, item);
		}

		/// <summary>
		/// Draws the separator.
		/// </summary>
		/// <param name="graphics">The graphics.</param>
		/// <param name="separator">The separator.</param>
		public void DrawSeparator(Graphics graphics, ButtonBarSeparator separator)
		{
			ButtonBarSeparatorGraphicsItem item = (ButtonBarSeparatorGraphicsItem)separator.GraphicsItems[0];

			if (pButtonBar.BackColor != Color.Transparent)
			{
				if (pButtonBar.Orientation == ButtonBarOrientation.Horizontal)
				{
					// A dark line with a white line offset by 1 pixel gives an etched look. The
					// end points are pulled in so the line stays clear of the edges.
					graphics.DrawLine(pLinePen, item.StartPoint.X, item.StartPoint.Y + 1,
						item.EndPoint.X, item.EndPoint.Y - 2);

					graphics.DrawLine(Pens.White, item.StartPoint.X + 1, item.StartPoint.Y + 2,
						item.EndPoint.X + 1, item.EndPoint.Y - 1);
				}
				else
				{
					graphics.DrawLine(pLinePen, item.StartPoint.X + 1, item.StartPoint.Y,
						item.EndPoint.X - 2, item.EndPoint.Y);

					graphics.DrawLine(Pens.White, item.StartPoint.X + 2, item.StartPoint.Y + 1,
						item.EndPoint.X - 1, item.EndPoint.Y + 1);
				}
			}
			else
			{
				// A transparent bar shows separators only in the designer.
				if (pButtonBar.IsDesignMode)
				{
					DrawingUtilities.DrawDesignTimeSeparator(graphics, pButtonBar.ButtonBarPosition, item.StartPoint, item.EndPoint);
				}
			}
		}

		/// <summary>
		/// Draws the overflow indicator.
		/// </summary>
		/// <param name="graphics">The graphics.</param>
		/// <param name="graphicsItem">The overflow indicator graphics item.</param>
		public void DrawOverflowIndicator(Graphics graphics, ButtonBarOverflowIndicatorGraphicsItem graphicsItem)
		{
			DrawGraphicsItem(graphics, false, false, graphicsItem.BackColor, graphicsItem);

			Orientation orientation = pButtonBar.Orientation == ButtonBarOrientation.Vertical ? Orientation.Bottom : Orientation.Right;
			DrawingUtilities.DrawChevron(graphics, pChevronRectangle, pButtonBar.ForeColor, orientation);
		}
		#endregion

		#region Methods
		private void DrawGraphicsItem(Graphics graphics, bool hasSubButton, bool isSubButton, ControlSurfaceItemColor color, IGraphicsItem graphicsItem)
		{           
			Brush backgroundBrush;
			Pen outerBorderPen, innerBorderPen;

			// Create the drawing tools
			this.CreateDrawingTools(graphicsItem.Bounds, color, out backgroundBrush, out outerBorderPen, out innerBorderPen);
              
			// If required switch off the anti-aliasing
			graphics.SmoothingMode = SmoothingMode.None;
			graphics.PixelOffsetMode = PixelOffsetMode.Half;

			GraphicsPath backgroundFill = null;
			// The fill is inset 1 pixel and uses the radius one smaller than the outer border's,
			// so it sits inside the inner border.
			Rectangle backgroundRectangle = new Rectangle(graphicsItem.Bounds.Left + 1, graphicsItem.Bounds.Top + 1, graphicsItem.Bounds.Width - 2, graphicsItem.Bounds.Height - 2);

			// A button with a sub button rounds only its left corners, and the sub button rounds
			// only its right ones, so the two join flat.
			if (hasSubButton)
				backgroundFill = DrawingUtilities.RoundedRectangle(true, backgroundRectangle, ROUNDING - 1, 0, 0, ROUNDING - 1);
			else if (isSubButton)
				backgroundFill = DrawingUtilities.RoundedRectangle(true, backgroundRectangle, 0, ROUNDING - 1, ROUNDING - 1, 0);
			else
				backgroundFill = DrawingUtilities.RoundedRectangle(true, backgroundRectangle, ROUNDING - 1, ROUNDING - 1, ROUNDING - 1, ROUNDING - 1);

			// Draw the bar
			graphics.FillPath(backgroundBrush, backgroundFill);

			// Resize the item
			Rectangle outerRectangle = graphicsItem.Bounds;
			Rectangle innerRectangle = outerRectangle;
			innerRectangle.Inflate(-1, -1);

			// The fill is drawn without anti-aliasing; the borders are drawn with it.
			graphics.SmoothingMode = SmoothingMode.AntiAlias;
			graphics.PixelOffsetMode = PixelOffsetMode.None;

			GraphicsPath outerBorder;
			GraphicsPath innerBorder;

			if (hasSubButton)
			{
				outerBorder = DrawingUtilities.RoundedRectangle(false, outerRectangle, ROUNDING, 0, 0, ROUNDING);
				innerBorder = DrawingUtilities.RoundedRectangle(false, innerRectangle, ROUNDING - 1, 0, 0, ROUNDING - 1);
			}
			else if (isSubButton)
			{
				outerBorder = DrawingUtilities.RoundedRectangle(false, outerRectangle, 0, ROUNDING, ROUNDING, 0);
				innerBorder = DrawingUtilities.RoundedRectangle(false, innerRectangle, 0, ROUNDING - 1, ROUNDING - 1, 0);
			}
			else
			{
				outerBorder = DrawingUtilities.RoundedRectangle(false, outerRectangle, ROUNDING, ROUNDING, ROUNDING, ROUNDING);
				innerBorder = DrawingUtilities.RoundedRectangle(false, innerRectangle, ROUNDING - 1, ROUNDING - 1, ROUNDING - 1, ROUNDING - 1);
			}

			// Draw borders
			graphics.DrawPath(outerBorderPen, outerBorder);
			graphics.DrawPath(innerBorderPen, innerBorder);

			// Finally dispose of all drawing tools before we exit
			backgroundBrush.Dispose();
			outerBorderPen.Dispose();
			innerBorderPen.Dispose();
		}

		/// <summary>
		/// Creates the drawing tools.
		/// </summary>
		/// <param name="bounds">The bounds.</param>
		/// <param name="color">The color.</param>
		/// <param name="backgroundBrush">The background brush.</param>
		/// <param name="outerBorderPen">The outer border pen.</param>
		/// <param name="innerBorderPen">The inner border pen.</param>
		private void CreateDrawingTools(Rectangle bounds, ControlSurfaceItemColor color, out Brush backgroundBrush, out Pen outerBorderPen, out Pen innerBorderPen)
		{
			bool depressed = color.IsDepressed;

			Rectangle brushBounds;

			if (pButtonBar.ButtonBarPosition == ButtonBarPosition.Left || pButtonBar.ButtonBarPosition == ButtonBarPosition.Right)
				brushBounds = bounds;
			else
				brushBounds = Rectangle.FromLTRB(bounds.Left, pButtonBar.ButtonBarBounds.Top, bounds.Right, pButtonBar.ButtonBarBounds.Bottom);

			// The white highlight fades with CurrentOpacity, while the base colour is used as it
			// is.
			Color topEndColor = Color.FromArgb(color.CurrentOpacity, Color.White);
			Color botEndColor = color.CurrentColor;

			backgroundBrush = this.CreateBrush(false, depressed, brushBounds, topEndColor, botEndColor);

			Color borderColor = ColorManagement.ModifyIntensity(color.CurrentColor, 0.75f);

			outerBorderPen = new Pen(Color.FromArgb(color.CurrentOpacity, borderColor));
			innerBorderPen = new Pen(Color.FromArgb(color.CurrentOpacity, Color.White));
		}

		/// <summary>
		/// Creates the brush.
		/// </summary>
		/// <param name="background">if set to <c>true</c> the brush is for the bar background.</param>
		/// <param name="depressed">if set to <c>true</c> [depressed].</param>
		/// <param name="bounds">The bounds.</param>
		/// <param name="topColor">The top color.</param>
		/// <param name="bottomColor">The bottom color.</param>
		/// <returns></returns>
		private Brush CreateBrush(bool background, bool depressed, Rectangle bounds, Color topColor, Color bottomColor)
		{
			float angle = 0f;

			switch (pButtonBar.ButtonBarPosition)
			{
				case ButtonBarPosition.Top:
					angle = 90f;
					break;

				case ButtonBarPosition.Bottom:
					angle = 270f;
					break;

				case ButtonBarPosition.Left:
					// Vertical bars shade the background across the bar, 0 degrees for Left and
					// 180 for Right. Their buttons still shade top to bottom at 90 degrees.
					angle = background ? 0f : 90f;
					break;

				case ButtonBarPosition.Right:
					angle = background ? 180f : 90f;
					break;
			}	

			LinearGradientBrush brush = new LinearGradientBrush(bounds, topColor, bottomColor, angle);
			Blend blend = new Blend();

			if (depressed)
			{
				// The close pair 0.23 and 0.24 makes a sharp step in the gradient. The final
				// factor of 0 brings the bottom back to the top colour.
				blend.Factors = new float[] { 1f, 0.5f, 0.7f, 1f, 0.7f, 0f };
				blend.Positions = new float[] { 0f, 0.12f, 0.23f, 0.24f, 0.8f, 1f };
			}
			else
			{
				blend.Factors = new float[] { 0.3f, 0.7f, 1f, 0f };
				// Factor 1 at 0.2 dropping to 0 at 0.21 gives the hard gloss line about a fifth of
				// the way down.
				blend.Positions = new float[] { 0f, 0.2f, 0.21f, 1f };
			}

			brush.Blend = blend;

			return brush;
		}
		#endregion
	}
}
