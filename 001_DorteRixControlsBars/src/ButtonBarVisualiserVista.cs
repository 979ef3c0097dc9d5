/*
 * Paints a button bar in a glossy gradient style: the bar background with highlight and dark edge
 * lines, buttons, split subbuttons and an overflow chevron. It also reports gutter and spacing
 * sizes, some of which depend on the bar's position or animation setting. AttachButtonBar must run
 * first, since every property and method reads the attached bar. Initialise then builds the shared
 * background brush and line pen and locates the chevron, so those cached values reflect the bar as
 * it was at that call. Buttons, subbuttons and the overflow indicator all go through
 * DrawGraphicsItem, which gets a per-item gradient brush and three border pens from
 * CreateDrawingTools and CreateBrush.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
	/// <summary>
	/// Holds one bar reference plus drawing resources cached for that bar, so an instance serves a
	/// single bar at a time.
	/// </summary>
	internal class ButtonBarVisualiserVista : IButtonBarVisualiser
	{


		#region Private Member Variables ---------------------------------------

		/// <summary>
		/// Reference to the ButtonBar this visualiser is visualising.
		/// </summary>
		ButtonBar pButtonBar;

		/// <summary>
		/// Brush that paints the ButtonBar background.
		/// </summary>
		Brush pBackgroundBrush;

		/// <summary>
		/// Pen that paints the translucent line added to the unthemed background.
		/// </summary>
		Pen pLinePen;

		/// <summary>
		/// Hardcoded value that rounds the corners of buttons and subbuttons.
		/// </summary>
		int ROUNDING = 5;

		/// <summary>
		/// Where to draw the chevron.
		/// </summary>
		Rectangle pChevronRectangle;

		#endregion -------------------------------------------------------------
		/// <summary>
		/// Returns 3 for Top or Left bars and 4 for Bottom or Right; BottomGutter mirrors this, so
		/// the two always sum to 7.
		/// </summary>
		public int TopGutter
		{
			get { return (pButtonBar.ButtonBarPosition == ButtonBarPosition.Top || pButtonBar.ButtonBarPosition == ButtonBarPosition.Left)
						 ? 3
						 : 4; }
		}
		public int BottomGutter
		{
			get { return (pButtonBar.ButtonBarPosition == ButtonBarPosition.Top || pButtonBar.ButtonBarPosition == ButtonBarPosition.Left)
						 ? 4
						 : 3; }
		}
		public int ButtonGutter
		{
			// Adds one pixel of gutter when the bar animates.
			get { return (pButtonBar.Animate) ? 6 : 5; }
		}
		public int ButtonSpacing
		{
			get { return 4; }
		}
		public int SeparatorDimension
		{
			get { return 8; }
		}
		public int ButtonOverflowIndicatorDimension
		{
			get { return 19; }
		}
		public bool OverflowIndicatorAtEnd
		{
			get { return false; }
		}

		#region Public Methods -------------------------------------------------

		public void AttachButtonBar(ButtonBar buttonBar)
		{
			pButtonBar = buttonBar;
		}

		/// <summary>
		/// Reads pButtonBar throughout, so AttachButtonBar must already have been called. The old
		/// brush and pen are disposed before being replaced, so repeated calls do not pile up GDI
		/// objects.
		/// </summary>
		public void Initialise()
		{
			Color startColor = Color.White;
			Color endColor = pButtonBar.BackColor;
			if (pBackgroundBrush != null)
				pBackgroundBrush.Dispose();
			// Passing background=true makes the gradient angle follow the bar position; the
			// gradient runs from white to the bar's BackColor across ButtonBarBounds.
			pBackgroundBrush = CreateBrush(true, false, false, pButtonBar.ButtonBarBounds, startColor, endColor);
			// White at alpha 100 of 255, so the highlight lines are roughly 39% opaque.
			Color penColor = Color.FromArgb(100, Color.White);
			if (pLinePen != null)
				pLinePen.Dispose();
			pLinePen = new Pen(penColor);

			// Find the position of the chevron (the one overflow indicator).
			pChevronRectangle = Rectangle.Empty;
			// Only the first overflow indicator found is used; with none, the chevron rectangle
			// stays Empty.
			foreach (IGraphicsItem graphicsItem in pButtonBar.GraphicsItems)
			{
				ButtonBarOverflowIndicatorGraphicsItem gi =
					graphicsItem as ButtonBarOverflowIndicatorGraphicsItem;
				if (gi != null)
				{
					// Centres a 6x6 square in the indicator; e.g. bounds (100,2,19,24) give left
					// 100+(19-6)/2=106 and top 2+(24-6)/2=11.
					pChevronRectangle = LayoutUtility.LayoutItem(
										ContentAlignment.MiddleCenter,
										new Size(6, 6),
										gi.Bounds);
					break;
				}
			}
		}

		/// <summary>
		/// A Transparent back colour skips all painting. Relies on the brush and pen built by
		/// Initialise.
		/// </summary>
		public void DrawBackground(Graphics graphics, ButtonBar buttonBar)
		{
			if (buttonBar.BackColor != Color.Transparent)
			{
				// Paint the background and the line.
				graphics.SmoothingMode = SmoothingMode.None;
				graphics.FillRectangle(pBackgroundBrush, buttonBar.ButtonBarBounds);
				
				// Position comes from the attached bar while bounds come from the argument. For
				// Top, the translucent lines sit on the top row and two rows above the bottom, and
				// the black line on the last row. The other cases move the same three lines to
				// match their edge. Right-1 and Bottom-1 are used because Right and Bottom lie one
				// pixel outside the rectangle.
				switch (pButtonBar.ButtonBarPosition)
				{
					case ButtonBarPosition.Top:
						graphics.DrawLine(pLinePen, 
							buttonBar.ButtonBarBounds.Left,
							buttonBar.ButtonBarBounds.Top, 
							buttonBar.ButtonBarBounds.Right - 1, 
							buttonBar.ButtonBarBounds.Top);
						graphics.DrawLine(pLinePen, 
							buttonBar.ButtonBarBounds.Left,
							buttonBar.ButtonBarBounds.Bottom - 2, 
							buttonBar.ButtonBarBounds.Right - 1, 
							buttonBar.ButtonBarBounds.Bottom - 2);
						graphics.DrawLine(Pens.Black, 
							buttonBar.ButtonBarBounds.Left,
							buttonBar.ButtonBarBounds.Bottom - 1, 
							buttonBar.ButtonBarBounds.Right - 1, 
							buttonBar.ButtonBarBounds.Bottom - 1);
						break;
					case ButtonBarPosition.Bottom:
						graphics.DrawLine(pLinePen, 
							buttonBar.ButtonBarBounds.Left,
							buttonBar.ButtonBarBounds.Bottom - 1, 
							buttonBar.ButtonBarBounds.Right - 1, 
							buttonBar.ButtonBarBounds.Bottom - 1);
						graphics.DrawLine(pLinePen, 
							buttonBar.ButtonBarBounds.Left,
							buttonBar.ButtonBarBounds.Top + 1, 
							buttonBar.ButtonBarBounds.Right - 1, 
							buttonBar.ButtonBarBounds.Top + 1);
						graphics.DrawLine(Pens.Black, 
							buttonBar.ButtonBarBounds.Left,
							buttonBar.ButtonBarBounds.Top, 
							buttonBar.ButtonBarBounds.Right - 1, 
							buttonBar.ButtonBarBounds.Top);
						break;
					case ButtonBarPosition.Left:
						graphics.DrawLine(pLinePen,
							buttonBar.ButtonBarBounds.Left,
							buttonBar.ButtonBarBounds.Top,
							buttonBar.ButtonBarBounds.Left,
							buttonBar.ButtonBarBounds.Bottom - 1);
						graphics.DrawLine(pLinePen, 
							buttonBar.ButtonBarBounds.Right - 2,
							buttonBar.ButtonBarBounds.Top, 
							buttonBar.ButtonBarBounds.Right - 2, 
							buttonBar.ButtonBarBounds.Bottom - 1);
						graphics.DrawLine(Pens.Black, 
							buttonBar.ButtonBarBounds.Right - 1,
							buttonBar.ButtonBarBounds.Top, 
							buttonBar.ButtonBarBounds.Right - 1, 
							buttonBar.ButtonBarBounds.Bottom - 1);
						break;
					case ButtonBarPosition.Right:
						graphics.DrawLine(pLinePen,
							buttonBar.ButtonBarBounds.Right - 1,
							buttonBar.ButtonBarBounds.Top,
							buttonBar.ButtonBarBounds.Right - 1,
							buttonBar.ButtonBarBounds.Bottom - 1);
						graphics.DrawLine(pLinePen, 
							buttonBar.ButtonBarBounds.Left + 1,
							buttonBar.ButtonBarBounds.Top, 
							buttonBar.ButtonBarBounds.Left + 1, 
							buttonBar.ButtonBarBounds.Bottom - 1);
						graphics.DrawLine(Pens.Black, 
							buttonBar.ButtonBarBounds.Left,
							buttonBar.ButtonBarBounds.Top, 
							buttonBar.ButtonBarBounds.Left, 
							buttonBar.ButtonBarBounds.Bottom - 1);
						break;
				}
			}
		}

		public void DrawButton(Graphics graphics, ButtonBarButton button)
		{
			// Assumes item 0 is the button's graphics item; any other type makes the cast throw.
			// SubButton squares off the button's far corners so it can meet its subbutton.
			ButtonBarButtonGraphicsItem graphicsItem = 
				(ButtonBarButtonGraphicsItem)button.GraphicsItems[0];
			DrawGraphicsItem(graphics, button.SubButton, false, 
				graphicsItem.BackColor, graphicsItem);
		}

		public void DrawSubButton(Graphics graphics, ButtonBarButton button)
		{
			// Assumes item 1 is the subbutton's graphics item.
			ButtonBarSubButtonGraphicsItem graphicsItem =
				(ButtonBarSubButtonGraphicsItem)button.GraphicsItems[1];
			DrawGraphicsItem(graphics, false, true, 
				graphicsItem.BackColor, graphicsItem);
		}

		public void DrawSeparator(Graphics graphics, ButtonBarSeparator separator)
		{
			ButtonBarSeparatorGraphicsItem graphicsItem = 
				(ButtonBarSeparatorGraphicsItem)separator.GraphicsItems[0];
			// Outside design mode a separator paints nothing.
			if (pButtonBar.IsDesignMode)
				DrawingUtilities.DrawDesignTimeSeparator(graphics, 
					pButtonBar.ButtonBarPosition,
					graphicsItem.StartPoint, graphicsItem.EndPoint);
		}

		public void DrawOverflowIndicator(
			Graphics graphics, 
			ButtonBarOverflowIndicatorGraphicsItem graphicsItem)
		{
			// Draws the plain rounded frame first, then the chevron on top, at the rectangle
			// cached by Initialise.
			DrawGraphicsItem(graphics, false, false, graphicsItem.BackColor, graphicsItem);

			// The chevron points down on horizontal bars and right on vertical ones.
			Orientation chevronOrientation = (pButtonBar.Orientation == ButtonBarOrientation.Horizontal)
				? Orientation.Bottom
				: Orientation.Right;
			DrawingUtilities.DrawChevron(
				graphics,
				pChevronRectangle,
				graphicsItem.ForeColor.CurrentColor,
				chevronOrientation);
		}

		#endregion -------------------------------------------------------------

		/// <summary>
		/// Paint an abstract graphics item using the specified state and colors.
		/// </summary>
		/// <param name="graphics"></param>
		/// <param name="hasSubButton"></param>
		/// <param name="isSubButton"></param>
		/// <param name="color"></param>
		/// <param name="graphicsItem"></param>
		private void DrawGraphicsItem(
			Graphics graphics,
			bool hasSubButton,
			bool isSubButton,
			ControlSurfaceItemColor color,
			IGraphicsItem graphicsItem)
		{
			// Create the border pens and background brush.
			Brush backgroundBrush;
			Pen outerBorderPen;
			Pen middleBorderPen;
			Pen innerBorderPen;
			// The brush and pens are created for this one item and disposed at the end of the
			// call.
			CreateDrawingTools(graphicsItem.Bounds, color, out backgroundBrush, 
				out outerBorderPen, out middleBorderPen, out innerBorderPen);

			// Prepare the graphics object.
			graphics.SmoothingMode = SmoothingMode.None;
			// Half pixel offset applies to the background fill only; it is set back to None before
			// the borders are stroked.
			graphics.PixelOffsetMode = PixelOffsetMode.Half;

			// Create paths for the backgrounds and borders.
			Rectangle backgroundRectangle;
			GraphicsPath backgroundPath;
			// A subbutton's fill starts one pixel left of its bounds and keeps the full width,
			// overlapping the shared edge with the main button. Other items are inset one pixel on
			// every side; e.g. bounds (10,0,20,24) give a subbutton fill of (9,1,20,22) and a
			// normal fill of (11,1,18,22).
			if (isSubButton)
				backgroundRectangle = new Rectangle(graphicsItem.Bounds.Left - 1, 
					graphicsItem.Bounds.Top + 1,
					graphicsItem.Bounds.Width, graphicsItem.Bounds.Height - 2);
			else
				backgroundRectangle = new Rectangle(graphicsItem.Bounds.Left + 1, 
					graphicsItem.Bounds.Top + 1,
					graphicsItem.Bounds.Width - 2, graphicsItem.Bounds.Height - 2);
			// The fill uses a radius of ROUNDING-1=4, one less than the outer border. A button
			// with a subbutton rounds only the first and last corner arguments, a subbutton only
			// the middle two, and a plain item all four.
			if (hasSubButton)
				backgroundPath = DrawingUtilities.RoundedRectangle(true, backgroundRectangle, 
					ROUNDING - 1, 0, 0, ROUNDING - 1);
			else if (isSubButton)
				backgroundPath = DrawingUtilities.RoundedRectangle(true, backgroundRectangle, 
					0, ROUNDING - 1, ROUNDING - 1, 0);
			else
				backgroundPath = DrawingUtilities.RoundedRectangle(true, backgroundRectangle, 
					ROUNDING - 1, ROUNDING - 1, ROUNDING - 1, ROUNDING - 1);
			graphics.FillPath(backgroundBrush, backgroundPath);

			// Prepare the border paths.
			Rectangle outerRectangle;
			if (isSubButton)
				outerRectangle = new Rectangle(graphicsItem.Bounds.Left,
					graphicsItem.Bounds.Top,
					graphicsItem.Bounds.Width, graphicsItem.Bounds.Height);
			else
				outerRectangle = graphicsItem.Bounds;
			Rectangle middleRectangle;
			Rectangle innerRectangle;
			// Subbutton middle and inner rectangles also start one pixel left of the bounds; the
			// inner one is one pixel narrower than the middle.
			if (isSubButton)
			{
				middleRectangle = new Rectangle(graphicsItem.Bounds.Left - 1,
						outerRectangle.Top + 1,
						outerRectangle.Width, outerRectangle.Height - 2);
				innerRectangle = new Rectangle(graphicsItem.Bounds.Left - 1,
						middleRectangle.Top + 1,
						middleRectangle.Width - 1, middleRectangle.Height - 2);
			}
			else
			{
				// Each Inflate(-1,-1) shrinks the rectangle by one pixel on every side:
				// (10,0,20,24) becomes middle (11,1,18,22) and inner (12,2,16,20).
				middleRectangle = outerRectangle;
				middleRectangle.Inflate(-1, -1);
				innerRectangle = middleRectangle;
				innerRectangle.Inflate(-1, -1);
			}
			GraphicsPath outerBorderPath;
			GraphicsPath middleBorderPath;
			GraphicsPath innerBorderPath;
			// Border radii step down from 5 to 3 to 2 as the rectangles shrink inward, with the
			// same corner pattern as the fill.
			if (hasSubButton)
			{
				outerBorderPath = DrawingUtilities.RoundedRectangle(false,
						outerRectangle, ROUNDING, 0, 0, ROUNDING);
				middleBorderPath = DrawingUtilities.RoundedRectangle(false,
						middleRectangle, ROUNDING - 2, 0, 0, ROUNDING - 2);
				innerBorderPath = DrawingUtilities.RoundedRectangle(false,
						innerRectangle, ROUNDING - 3, 0, 0, ROUNDING - 3);
			}
			else if (isSubButton)
			{
				outerBorderPath = DrawingUtilities.ThreeSidedRoundedRectangle(false,
						outerRectangle, 0, ROUNDING, ROUNDING, 0, RectangleEdge.Left);
				middleBorderPath = DrawingUtilities.ThreeSidedRoundedRectangle(false,
						middleRectangle, 0, ROUNDING - 2, ROUNDING - 2, 0, RectangleEdge.Left);
				innerBorderPath = DrawingUtilities.ThreeSidedRoundedRectangle(false,
						innerRectangle, 0, ROUNDING - 3, ROUNDING - 3, 0, RectangleEdge.Left);
			}
			else
			{
				outerBorderPath = DrawingUtilities.RoundedRectangle(false,
						outerRectangle, ROUNDING, ROUNDING, ROUNDING, ROUNDING);
				middleBorderPath = DrawingUtilities.RoundedRectangle(false,
						middleRectangle, ROUNDING - 2, ROUNDING - 2, ROUNDING - 2, ROUNDING - 2);
				innerBorderPath = DrawingUtilities.RoundedRectangle(false,
						innerRectangle, ROUNDING - 3, ROUNDING - 3, ROUNDING - 3, ROUNDING - 3);
			}
			graphics.PixelOffsetMode = PixelOffsetMode.None;
			// Outer, middle and inner paths are stroked in that order, so where they touch the
			// inner line is painted last.
			graphics.DrawPath(outerBorderPen, outerBorderPath);
			graphics.DrawPath(middleBorderPen, middleBorderPath);
			graphics.DrawPath(innerBorderPen, innerBorderPath);

			// Tidy up.
			backgroundBrush.Dispose();
			outerBorderPen.Dispose();
			middleBorderPen.Dispose();
			innerBorderPen.Dispose();
		}

		private void CreateDrawingTools(
			Rectangle buttonBounds,
			ControlSurfaceItemColor color,
			out Brush backgroundBrush,
			out Pen outerBorderPen,
			out Pen middleBorderPen,
			out Pen innerBorderPen)
		{
			// Make sure that the button uses a colouring like the toolbar if it is horizontal.
			Rectangle bounds;
			// Horizontal bars take their vertical extent from the bar bounds instead of the button
			// bounds, so button gradients line up with the bar's gradient.
			if (pButtonBar.Orientation == ButtonBarOrientation.Horizontal)
				bounds = new Rectangle(buttonBounds.Left, pButtonBar.ButtonBarBounds.Top,
					buttonBounds.Right, pButtonBar.ButtonBarBounds.Bottom);
			else
				bounds = buttonBounds;

			// Create the brushes and pens.
			backgroundBrush = CreateBrush(false, color.IsHot, color.IsDepressed, bounds,
				Color.FromArgb(color.CurrentOpacity, Color.White), color.CurrentColor);
			// The background gradient runs from white at CurrentOpacity alpha to CurrentColor. A
			// depressed item gets a grey inner border instead of white.
			Color innerColor;
			if (color.IsDepressed)
				innerColor = Color.FromArgb(100, 100, 100);
			else
				innerColor = Color.White;
			// Outer white and middle black use half of CurrentOpacity, and the inner line uses two
			// thirds; e.g. 255 gives 127, 127 and 170. Color.FromArgb throws outside 0 to 255, so
			// CurrentOpacity must stay in that range.
			outerBorderPen = new Pen(Color.FromArgb(color.CurrentOpacity / 2, Color.White));
			middleBorderPen = new Pen(Color.FromArgb(color.CurrentOpacity / 2, Color.Black));
			innerBorderPen = new Pen(Color.FromArgb(color.CurrentOpacity * 2 / 3, innerColor));
		}

		/// <summary>
		/// Builds a two-tone gradient with a sharp band at its midpoint. Blend factors give the
		/// share of bottomColor at each position. For a normal item that share is 50% at the start,
		/// 70% at 0.49, 100% from 0.51 to 0.75, and back to 50% at the end. The caller owns the
		/// returned brush and must dispose it.
		/// </summary>
		private Brush CreateBrush(
			bool background,
			bool hot,
			bool depressed,
			Rectangle bounds,
			Color topColor,
			Color bottomColor)
		{
			// Hardcoded percentages for toolbar and button backgrounds.
			float topPercentage = (hot ? 0.2f : (depressed ? 0.5f : 0.5f));
			// Hot takes precedence over depressed for the top value (0.2); otherwise it is 0.5.
			// Depressed raises the bottom value to 0.85 from 0.7.
			float bottomPercentage = (depressed ? 0.85f : 0.7f);

			// Build up the brush according to the latest parameters.
			float backgroundAngle = GetBackgroundAngle(background);
			LinearGradientBrush brush =
				new LinearGradientBrush(bounds, topColor, bottomColor, backgroundAngle);
			Blend blend = new Blend();
			// GDI+ needs Factors and Positions of equal length, with Positions starting at 0.0 and
			// ending at 1.0.
			blend.Factors = new float[] { topPercentage, bottomPercentage, 1.0f, 1.0f, topPercentage };
			blend.Positions = new float[] { 0.0f, 0.49f, 0.51f, 0.75f, 1.0f };
			brush.Blend = blend;

			// Return the newly constructed brush.
			return brush;
		}

		/// <summary>
		/// LinearGradientBrush angles run clockwise from the x axis, so the start colour sits on
		/// the top edge at 90, bottom at 270, left at 0 and right at 180. The bar background turns
		/// to face its position. Items flip only for Bottom, so buttons on side bars still shade
		/// top to bottom. Any unlisted position keeps 90.
		/// </summary>
		private float GetBackgroundAngle(bool background)
		{
			float angle = 90.0f;
			if (background)
			{
				switch (pButtonBar.ButtonBarPosition)
				{
					case ButtonBarPosition.Top:
						angle = 90.0f;
						break;
					case ButtonBarPosition.Bottom:
						angle = 270.0f;
						break;
					case ButtonBarPosition.Left:
						angle = 0.0f;
						break;
					case ButtonBarPosition.Right:
						angle = 180.0f;
						break;
				}
			}
			else
			{
				if (pButtonBar.ButtonBarPosition == ButtonBarPosition.Bottom)
					angle = 270.0f;
				else
					angle = 90.0f;
			}
			return angle;
		}
	}
}
