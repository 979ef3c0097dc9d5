using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
	#region ButtonBarVisualiserFunky

	/// <summary>
	/// Draws the bar with a white-to-back-color gradient, rounded button corners on the side away
	/// from the docked edge, and a white glow on hot or pressed buttons.
	/// </summary>
	internal class ButtonBarVisualiserFunky : IButtonBarVisualiser
	{
		#region Constants

		/// <summary>
		/// Corner radius of the outer border; the inner border uses one less and the fill two less,
		/// so the three curves stay nested.
		/// </summary>
		private const int ROUNDING = 8;

		#endregion

		#region Fields

		private ButtonBar pButtonBar;
		private Brush pBackgroundBrush;
		private Rectangle pChevronRectangle;

		#endregion

		#region Properties

		public int TopGutter
		{
			get
			{
				// The rounded side of the bar gets the full rounding as gutter so buttons clear
				// the curve; the docked side needs only one pixel for the bar line.
				if (this.pButtonBar.ButtonBarPosition == ButtonBarPosition.Top ||
					this.pButtonBar.ButtonBarPosition == ButtonBarPosition.Left)
					return ROUNDING;
				else
					return 1;
			}
		}
		public int BottomGutter
		{
			get
			{
				if (this.pButtonBar.ButtonBarPosition == ButtonBarPosition.Top ||
					this.pButtonBar.ButtonBarPosition == ButtonBarPosition.Left)
					return 1;
				else
					return ROUNDING;
			}
		}
		public int ButtonGutter
		{
			get
			{
				// Animated bars reserve one extra pixel of gutter compared with static ones.
				if (this.pButtonBar.Animate)
					return 8;
				else
					return 7;
			}
		}
		public int ButtonSpacing
		{
			get { return 0; }
		}
		public int SeparatorDimension
		{
			get { return 9; }
		}
		public int ButtonOverflowIndicatorDimension
		{
			get { return 19; }
		}
		public bool OverflowIndicatorAtEnd
		{
			get { return true; }
		}

		#endregion

		#region Visualiser Methods

		public void AttachButtonBar(ButtonBar buttonBar)
		{
			this.pButtonBar = buttonBar;
		}

		public void Initialise()
		{
			#region Create brush

			// Background
			Color topColor = Color.White;
			// The gradient runs from white into the bar's own back color, so a transparent back
			// color leaves nothing drawn in DrawBackground.
			Color bottomColor = this.pButtonBar.BackColor;

			// Dispose of brush
			if (this.pBackgroundBrush != null)
				this.pBackgroundBrush.Dispose();

			// Create brush
			this.pBackgroundBrush = this.CreateBrush(
				false,
				false,
				this.pButtonBar.ButtonBarBounds,
				topColor,
				bottomColor);

			#endregion

			#region Overflow indicator bounds

			// Reset first so a bar with no overflow indicator keeps an empty chevron rectangle
			// instead of a stale one from a previous layout.
			this.pChevronRectangle = Rectangle.Empty;

			// Locate the indicator
			foreach (IGraphicsItem graphicsItem in this.pButtonBar.GraphicsItems)
			{
				// Is this the overflow indicator?
				ButtonBarOverflowIndicatorGraphicsItem indicator = graphicsItem as ButtonBarOverflowIndicatorGraphicsItem;
				if (indicator != null)
				{
					// We use the unselected indicator just to establish the chevron rectangle
					this.pChevronRectangle =
						LayoutUtility.LayoutItem(
						ContentAlignment.MiddleCenter,
						new Size(6, 6),
						indicator.Bounds);
					// Only the first overflow indicator sets the chevron rectangle.
					break;
				}
			}

			#endregion
		}

		public void DrawBackground(Graphics graphics, ButtonBar buttonBar)
		{
			// Is the background visible?
			if (buttonBar.BackColor != Color.Transparent && this.pBackgroundBrush != null)
			{
				// Make sure we don't smooth out our edges just to be safe
				graphics.SmoothingMode = SmoothingMode.None;

				// Fill the background
				graphics.FillRectangle(this.pBackgroundBrush, buttonBar.ButtonBarBounds);

				// Draw a line
				DrawingUtilities.DrawButtonBarLine(graphics, Pens.Black, buttonBar);
			}
		}
		public void DrawButton(Graphics graphics, ButtonBarButton button)
		{
			// Get the color
			ButtonBarButtonGraphicsItem graphicsItem = (ButtonBarButtonGraphicsItem)button.GraphicsItems[0];

			// Draw the button
			DrawGraphicsItem(graphics, button.SubButton, false, graphicsItem, graphicsItem.BackColor);
		}
		public void DrawSubButton(Graphics graphics, ButtonBarButton button)
		{
			// Get the color
			ButtonBarSubButtonGraphicsItem graphicsItem = (ButtonBarSubButtonGraphicsItem)button.GraphicsItems[1];

			// Draw the button
			this.DrawGraphicsItem(graphics, false, true, graphicsItem, graphicsItem.BackColor);
		}
		public void DrawSeparator(Graphics graphics, ButtonBarSeparator separator)
		{
			// Only draw design mode
			if (this.pButtonBar.IsDesignMode)
			{
				// Get the graphics item
				ButtonBarSeparatorGraphicsItem graphicsItem = (ButtonBarSeparatorGraphicsItem)separator.GraphicsItems[0];

				// Get the points
				Point firstPoint = graphicsItem.StartPoint;
				Point secondPoint = graphicsItem.EndPoint;

				// The points are on the edge so we need to offset the points to the left or up
				if (this.pButtonBar.Orientation == ButtonBarOrientation.Horizontal)
				{
					// Horizontal bars get a dark line one pixel left of the white line and another
					// one pixel right, giving an etched look three pixels wide.
					firstPoint.Offset(-1, 0);
					secondPoint.Offset(-1, 0);
				}
				else
				{
					firstPoint.Offset(0, -1);
					secondPoint.Offset(0, -1);
				}

				// Third set of points offset to the right or down
				Point thirdPoint = graphicsItem.StartPoint;
				Point fourthPoint = graphicsItem.EndPoint;

				// The points are on the edge so we need to offset the points to the right or down
				if (this.pButtonBar.Orientation == ButtonBarOrientation.Horizontal)
				{
					thirdPoint.Offset(1, 0);
					fourthPoint.Offset(1, 0);
				}
				else
				{
					thirdPoint.Offset(0, 1);
					fourthPoint.Offset(0, 1);
				}

				// Go nice and fast
				graphics.SmoothingMode = SmoothingMode.None;
				// Without a pixel offset the one-pixel lines fall exactly on the integer columns
				// computed above.
				graphics.PixelOffsetMode = PixelOffsetMode.None;

				// Draw line
				graphics.DrawLine(Pens.Black, firstPoint, secondPoint);
				graphics.DrawLine(Pens.White, graphicsItem.StartPoint, graphicsItem.EndPoint);
				graphics.DrawLine(Pens.Black, thirdPoint, fourthPoint);
			}
		}
		public void DrawOverflowIndicator(Graphics graphics, ButtonBarOverflowIndicatorGraphicsItem graphicsItem)
		{
			// Draw the button
			DrawGraphicsItem(graphics, false, false, graphicsItem, graphicsItem.BackColor);

			// Draw chevron
			DrawingUtilities.DrawChevron(
				graphics,
				this.pChevronRectangle,
				graphicsItem.ForeColor.CurrentColor,
				this.pButtonBar.Orientation == ButtonBarOrientation.Horizontal ? Orientation.Bottom : Orientation.Right);
		}

		#endregion

		#region Drawing Methods

		private void DrawGraphicsItem(
			Graphics graphics,
			bool hasSubButton,
			bool isSubButton,
			IGraphicsItem graphicsItem,
			ControlSurfaceItemColor color)
		{
			// Create the brushes and pens
			Brush backgroundBrush;
			Pen outerBorderPen;
			Pen innerBorderPen;

			// Create brushes
			this.CreateDrawingTools(
				graphicsItem.Bounds,
				color,
				out backgroundBrush,
				out outerBorderPen,
				out innerBorderPen);

			// Draw the background
			DrawBackground(graphics, hasSubButton, isSubButton, graphicsItem, backgroundBrush);

			// Is the button hot or depressed?
			if (color.IsHot || color.IsDepressed)
			{
				// We only draw background on buttons
				if (!isSubButton)
					DrawButtonGlow(graphics, graphicsItem, color.IsDepressed);
			}

			// Draw either the sub button or button separator
			DrawButtonSeparator(graphics, hasSubButton, isSubButton, graphicsItem);

			// Draw the border
			DrawBorder(graphics, hasSubButton, isSubButton, graphicsItem, outerBorderPen, innerBorderPen);

			// Dispose of pens and brush
			backgroundBrush.Dispose();
			outerBorderPen.Dispose();
			innerBorderPen.Dispose();
		}
		private void DrawButtonGlow(Graphics graphics, IGraphicsItem graphicsItem, bool depressed)
		{
			GraphicsPath path = new GraphicsPath();

			// Are we at the bottom?
			PathGradientBrush brush = null;
			// At the bottom the glow hangs from the top edge by sweeping the arc -180 degrees;
			// elsewhere it sits in the lower half and sweeps up from the bottom edge.
			if (this.pButtonBar.ButtonBarPosition == ButtonBarPosition.Bottom)
			{
				// Add ellipse way above the button
				path.AddArc(
					new Rectangle(graphicsItem.Bounds.Left, graphicsItem.Bounds.Top - (graphicsItem.Bounds.Height / 2), graphicsItem.Bounds.Width, graphicsItem.Bounds.Height - 1),
					180,
					-180);

				// Create brush
				brush = new PathGradientBrush(path);

				// Set center color
				brush.CenterColor = Color.FromArgb(depressed ? 150 : 255, Color.White);

				// Set center point
				brush.CenterPoint = new Point((graphicsItem.Bounds.Left + graphicsItem.Bounds.Right) / 2, graphicsItem.Bounds.Top);

				// Set surround color
				brush.SurroundColors = new Color[] { Color.Transparent, Color.Transparent };
			}
			else
			{
				// Add ellipse in the lower half of the button
				path.AddArc(
					new Rectangle(graphicsItem.Bounds.Left, graphicsItem.Bounds.Top + (graphicsItem.Bounds.Height / 2), graphicsItem.Bounds.Width, graphicsItem.Bounds.Height - 1),
					180,
					180);

				// Create brush
				brush = new PathGradientBrush(path);

				// Set center color
				brush.CenterColor = Color.FromArgb(depressed ? 150 : 255, Color.White);

				// Set center point
				brush.CenterPoint = new Point((graphicsItem.Bounds.Left + graphicsItem.Bounds.Right) / 2, graphicsItem.Bounds.Bottom - 1);

				// Set surround color
				brush.SurroundColors = new Color[] { Color.Transparent, Color.Transparent };
			}

			// Draw the ellipse
			graphics.FillPath(brush, path);

			// Dispose of brush
			brush.Dispose();
		}
		private void DrawBorder(Graphics graphics, bool hasSubButton, bool isSubButton, IGraphicsItem graphicsItem, Pen outerBorderPen, Pen innerBorderPen)
		{
			// Temporary rectangle
			Rectangle rectangle;

			// Create temp buttons    
			bool mainButtonPressed = false;
			bool subButtonPressed = false;

			// Check for subbutton
			if (isSubButton)
			{
				// Cast the button
				ButtonBarButton button = graphicsItem.Item as ButtonBarButton;

				// Get graphics items
				ButtonBarButtonGraphicsItem buttonGI = button.GraphicsItems[0] as ButtonBarButtonGraphicsItem;
				ButtonBarSubButtonGraphicsItem subButtonGI = button.GraphicsItems[1] as ButtonBarSubButtonGraphicsItem;

				// Create status
				mainButtonPressed =
					buttonGI.BackColor.State == ControlSurfaceState.Checked ||
					buttonGI.BackColor.State == ControlSurfaceState.Pressed;
				subButtonPressed =
					subButtonGI.BackColor.State == ControlSurfaceState.Checked ||
					subButtonGI.BackColor.State == ControlSurfaceState.Pressed;
			}

			// Offset the rectangle
			if (this.pButtonBar.Orientation == ButtonBarOrientation.Horizontal)
			{
				// Include top and bottom borders
				if (isSubButton)
					rectangle = new Rectangle(graphicsItem.Bounds.Left, graphicsItem.Bounds.Top, graphicsItem.Bounds.Width - 1, graphicsItem.Bounds.Height);
				else
					rectangle = new Rectangle(graphicsItem.Bounds.Left + 1, graphicsItem.Bounds.Top, graphicsItem.Bounds.Width - 1, graphicsItem.Bounds.Height);
			}
			else
			{
				// Include left and right borders
				if (isSubButton)
					rectangle = new Rectangle(graphicsItem.Bounds.Left, graphicsItem.Bounds.Top + 1, graphicsItem.Bounds.Width, graphicsItem.Bounds.Height - 2);
				else
					rectangle = new Rectangle(graphicsItem.Bounds.Left, graphicsItem.Bounds.Top + 1, graphicsItem.Bounds.Width, graphicsItem.Bounds.Height - 2);
			}

			// Intialise
			Rectangle rectangle2 = Rectangle.Empty;

			// Inset the second rectangle
			if (isSubButton)
				rectangle2 = new Rectangle(rectangle.Left, rectangle.Top + 1, rectangle.Width - 1, rectangle.Height - 2);
			else
			{
				// Initialise
				rectangle2 = rectangle;

				// Inset
				rectangle2.Inflate(-1, -1);
			}

			// Create paths
			GraphicsPath path1 = null;
			GraphicsPath path2 = null;

			// Based on location create rectangle paths
			switch (this.pButtonBar.ButtonBarPosition)
			{
				// hasSubButton rounds only the outer corner, a sub button rounds only its own far
				// corner, and a lone button rounds both corners on the side away from the dock.
				case ButtonBarPosition.Top:
					// We need to check three cases top is different
					if (hasSubButton)
					{
						// Rectangle with rounding on top
						path1 = DrawingUtilities.RoundedRectangle(
							false, rectangle, ROUNDING, 0, 0, 0);
						path2 = DrawingUtilities.RoundedRectangle(
							false, rectangle2, ROUNDING - 1, 0, 0, 0);
					}
					else if (isSubButton)
					{
						// Three sided rectangle with rounding on top
						path1 = DrawingUtilities.ThreeSidedRoundedRectangle(
							false, rectangle, 0, ROUNDING, 0, 0, RectangleEdge.Left);
						path2 = DrawingUtilities.ThreeSidedRoundedRectangle(
							false, rectangle2, 0, ROUNDING - 1, 0, 0, RectangleEdge.Left);

						// Draw the left inner border when only the sub button is pressed
						if (subButtonPressed && mainButtonPressed == false)
							graphics.DrawLine(innerBorderPen, rectangle2.Left, rectangle2.Top + 1, rectangle2.Left, rectangle2.Bottom);
					}
					else
					{
						// By elimination we must be the middle button!
						path1 = DrawingUtilities.RoundedRectangle(
							false, rectangle, ROUNDING, ROUNDING, 0, 0);
						path2 = DrawingUtilities.RoundedRectangle(
							false, rectangle2, ROUNDING - 1, ROUNDING - 1, 0, 0);
					}
					break;
				case ButtonBarPosition.Bottom:
					// We need to check three cases top is different
					if (hasSubButton)
					{
						// Rectangle with rounding on bottom
						path1 = DrawingUtilities.RoundedRectangle(
							false, rectangle, 0, 0, 0, ROUNDING);
						path2 = DrawingUtilities.RoundedRectangle(
							false, rectangle2, 0, 0, 0, ROUNDING - 1);
					}
					else if (isSubButton)
					{
						// Three sided rectangle with rounding on bottom
						path1 = DrawingUtilities.ThreeSidedRoundedRectangle(
							false, rectangle, 0, 0, ROUNDING, 0, RectangleEdge.Left);
						path2 = DrawingUtilities.ThreeSidedRoundedRectangle(
							false, rectangle2, 0, 0, ROUNDING - 1, 0, RectangleEdge.Left);

						// Draw the left inner border when only the sub button is pressed
						if (subButtonPressed && mainButtonPressed == false)
							graphics.DrawLine(innerBorderPen, rectangle2.Left, rectangle2.Top + 1, rectangle2.Left, rectangle2.Bottom);
					}
					else
					{
						// By elimination we must be the middle button!
						path1 = DrawingUtilities.RoundedRectangle(
							false, rectangle, 0, 0, ROUNDING, ROUNDING);
						path2 = DrawingUtilities.RoundedRectangle(
							false, rectangle2, 0, 0, ROUNDING - 1, ROUNDING - 1);
					}
					break;
				case ButtonBarPosition.Unknown:
				case ButtonBarPosition.Left:
					// We need to check three cases top is different
					if (hasSubButton)
					{
						// Rectangle with rounding on left
						path1 = DrawingUtilities.RoundedRectangle(
							false, rectangle, ROUNDING, 0, 0, ROUNDING);
						path2 = DrawingUtilities.RoundedRectangle(
							false, rectangle2, ROUNDING - 1, 0, 0, ROUNDING - 1);
					}
					else if (isSubButton)
					{
						// Rectangle with no rounding
						path1 = DrawingUtilities.ThreeSidedRoundedRectangle(
							false, rectangle, 0, 0, 0, 0, RectangleEdge.Left);
						path2 = DrawingUtilities.ThreeSidedRoundedRectangle(
							false, rectangle2, 0, 0, 0, 0, RectangleEdge.Left);

						// Draw the left inner border when only the sub button is pressed
						if (subButtonPressed && mainButtonPressed == false)
							graphics.DrawLine(innerBorderPen, rectangle2.Left, rectangle2.Top + 1, rectangle2.Left, rectangle2.Bottom);
					}
					else
					{
						// By elimination we must be the middle button!
						path1 = DrawingUtilities.RoundedRectangle(
							false, rectangle, ROUNDING, 0, 0, ROUNDING);
						path2 = DrawingUtilities.RoundedRectangle(
							false, rectangle2, ROUNDING - 1, 0, 0, ROUNDING - 1);
					}
					break;
				case ButtonBarPosition.Right:
					// We need to check three cases top is different
					if (hasSubButton)
					{
						// Rectangle with no rounding
						path1 = DrawingUtilities.RoundedRectangle(
							false, rectangle, 0, 0, 0, 0);
						path2 = DrawingUtilities.RoundedRectangle(
							false, rectangle2, 0, 0, 0, 0);
					}
					else if (isSubButton)
					{
						// Three sided rectangle with rounding on right
						path1 = DrawingUtilities.ThreeSidedRoundedRectangle(
							false, rectangle, 0, ROUNDING, ROUNDING, 0, RectangleEdge.Left);
						path2 = DrawingUtilities.ThreeSidedRoundedRectangle(
							false, rectangle2, 0, ROUNDING - 1, ROUNDING - 1, 0, RectangleEdge.Left);

						// Draw the left inner border when only the sub button is pressed
						if (subButtonPressed && mainButtonPressed == false)
							graphics.DrawLine(innerBorderPen, rectangle2.Left, rectangle2.Top + 1, rectangle2.Left, rectangle2.Bottom);
					}
					else
					{
						// By elimination we must be the middle button!
						path1 = DrawingUtilities.RoundedRectangle(
							false, rectangle, 0, ROUNDING, ROUNDING, 0);
						path2 = DrawingUtilities.RoundedRectangle(
							false, rectangle2, 0, ROUNDING - 1, ROUNDING - 1, 0);
					}
					break;
			}

			// Anti alias this bad boy
			graphics.SmoothingMode = SmoothingMode.AntiAlias;
			graphics.PixelOffsetMode = PixelOffsetMode.None;

			// Draw border
			graphics.DrawPath(outerBorderPen, path1);
			graphics.DrawPath(innerBorderPen, path2);
		}
		private void DrawBackground(
			Graphics graphics,
			bool hasSubButton,
			bool isSubButton,
			IGraphicsItem graphicsItem,
			Brush backgroundBrush)
		{
			// Make the rectangle smaller so we dont paint over borders
			Rectangle rectangle;

			// Offset the rectangle
			if (this.pButtonBar.Orientation == ButtonBarOrientation.Horizontal)
			{
				// Include top and bottom borders
				if (isSubButton)
					rectangle = new Rectangle(graphicsItem.Bounds.Left, graphicsItem.Bounds.Top + 2, graphicsItem.Bounds.Width - 3, graphicsItem.Bounds.Height - 4);
				else if (hasSubButton)
					rectangle = new Rectangle(graphicsItem.Bounds.Left + 3, graphicsItem.Bounds.Top + 2, graphicsItem.Bounds.Width - 5, graphicsItem.Bounds.Height - 4);
				else
					rectangle = new Rectangle(graphicsItem.Bounds.Left + 3, graphicsItem.Bounds.Top + 2, graphicsItem.Bounds.Width - 5, graphicsItem.Bounds.Height - 4);
			}
			else
			{
				// Include left and right borders
				if (isSubButton)
					rectangle = new Rectangle(graphicsItem.Bounds.Left, graphicsItem.Bounds.Top + 2, graphicsItem.Bounds.Width - 2, graphicsItem.Bounds.Height - 4);
				else
					rectangle = new Rectangle(graphicsItem.Bounds.Left + 2, graphicsItem.Bounds.Top + 2, graphicsItem.Bounds.Width - 4, graphicsItem.Bounds.Height - 4);
			}

			// Create path
			GraphicsPath path = null;

			// Based on location create rectangle paths
			switch (this.pButtonBar.ButtonBarPosition)
			{
				case ButtonBarPosition.Top:
					// We need to check three cases top is different
					if (hasSubButton)
					{
						// Rectangle with rounding on top
						path = DrawingUtilities.RoundedRectangle(
							true, rectangle, ROUNDING - 2, 0, 0, 0);
					}
					else if (isSubButton)
					{
						// Rectangle with rounding on top
						path = DrawingUtilities.RoundedRectangle(
							true, rectangle, 0, ROUNDING - 2, 0, 0);
					}
					else
					{
						// By elimination we must be the middle button!
						path = DrawingUtilities.RoundedRectangle(
							true, rectangle, ROUNDING - 2, ROUNDING - 2, 0, 0);
					}
					break;
				case ButtonBarPosition.Bottom:
					// We need to check three cases top is different
					if (hasSubButton)
					{
						// Rectangle with rounding on bottom
						path = DrawingUtilities.RoundedRectangle(
							true, rectangle, 0, 0, 0, ROUNDING - 2);
					}
					else if (isSubButton)
					{
						// Rectangle with rounding on bottom
						path = DrawingUtilities.RoundedRectangle(
							true, rectangle, 0, 0, ROUNDING - 2, 0);
					}
					else
					{
						// By elimination we must be the middle button!
						path = DrawingUtilities.RoundedRectangle(
							true, rectangle, 0, 0, ROUNDING - 2, ROUNDING - 2);
					}
					break;
				case ButtonBarPosition.Unknown:
				case ButtonBarPosition.Left:
					// We need to check three cases top is different
					if (isSubButton)
					{
						// Rectangle with no rounding
						path = DrawingUtilities.RoundedRectangle(
							true, rectangle, 0, 0, 0, 0);
					}
					else
					{
						// By elimination we must be the middle button!
						path = DrawingUtilities.RoundedRectangle(
							true, rectangle, ROUNDING - 2, 0, 0, ROUNDING - 2);
					}
					break;
				case ButtonBarPosition.Right:
					// We need to check three cases top is different
					if (hasSubButton)
					{
						// Rectangle with no rounding
						path = DrawingUtilities.RoundedRectangle(
							true, rectangle, 0, 0, 0, 0);
					}
					else
					{
						// By elimination we must be the middle button!
						path = DrawingUtilities.RoundedRectangle(
							true, rectangle, 0, ROUNDING - 2, ROUNDING - 2, 0);
					}
					break;
			}

			// Dont bother smoothing this
			graphics.SmoothingMode = SmoothingMode.None;
			// Half pixel offset aligns the unsmoothed fill with the anti-aliased borders drawn
			// later.
			graphics.PixelOffsetMode = PixelOffsetMode.Half;

			// Fill in rectangle
			graphics.FillPath(backgroundBrush, path);
		}
		private void DrawButtonSeparator(Graphics graphics, bool hasSubButton, bool isSubButton, IGraphicsItem graphicsItem)
		{
			// Create pen
			Pen separatorPen = new Pen(Color.FromArgb(25, Color.Black));

			// For simplicity
			graphics.PixelOffsetMode = PixelOffsetMode.None;

			// Draw the appropriate border based on docking location
			if (this.pButtonBar.Orientation == ButtonBarOrientation.Horizontal)
			{
				// Work out points
				int leftHandPoint = graphicsItem.Bounds.Left;
				int rightHandPoint = graphicsItem.Bounds.Right - 1;
				// Separators span the middle half of the bar; for a bar 40 high they run from Top
				// + 10 to Bottom - 10.
				int topPoint = this.pButtonBar.ButtonBarBounds.Top + (this.pButtonBar.ButtonBarBounds.Height / 4);
				int bottomPoint = this.pButtonBar.ButtonBarBounds.Bottom - (this.pButtonBar.ButtonBarBounds.Height / 4);

				// Should we draw only one border?
				if (hasSubButton)
				{
					// Draw left border
					graphics.DrawLine(separatorPen, leftHandPoint, topPoint, leftHandPoint, bottomPoint);
				}
				else if (isSubButton)
				{
					// Draw right border
					graphics.DrawLine(separatorPen, rightHandPoint, topPoint, rightHandPoint, bottomPoint);
				}
				else
				{
					// Draw left border
					graphics.DrawLine(separatorPen, leftHandPoint, topPoint, leftHandPoint, bottomPoint);

					// Draw right border
					graphics.DrawLine(separatorPen, rightHandPoint, topPoint, rightHandPoint, bottomPoint);
				}
			}
			else
			{
				// Work out points
				int leftPoint = this.pButtonBar.ButtonBarBounds.Left + (this.pButtonBar.ButtonBarBounds.Width / 4);
				int rightPoint = this.pButtonBar.ButtonBarBounds.Right - (this.pButtonBar.ButtonBarBounds.Width / 4);
				int topPoint = graphicsItem.Bounds.Top;
				int bottomPoint = graphicsItem.Bounds.Bottom - 1;

				// Draw top border
				graphics.DrawLine(separatorPen, leftPoint, topPoint, rightPoint, topPoint);

				// Draw bottom border
				graphics.DrawLine(separatorPen, leftPoint, bottomPoint, rightPoint, bottomPoint);
			}

			// Dispose of pen
			separatorPen.Dispose();
		}

		private void CreateDrawingTools(Rectangle buttonBounds, ControlSurfaceItemColor color, out Brush backgroundBrush, out Pen outerBorderPen, out Pen innerBorderPen)
		{
			// Calculate opacities
			int outerBorderOpacity = color.IsDepressed ? (color.CurrentOpacity * 2 / 3) : ((color.CurrentOpacity * 2 / 3));
			// Pressed items get a stronger inner border: 255 / 2 = 127 versus 255 / 3 = 85.
			int innerBorderPenOpacity = color.IsDepressed ? (color.CurrentOpacity / 2) : (color.CurrentOpacity / 3);

			// Button bounds
			Rectangle bounds = Rectangle.FromLTRB(buttonBounds.Left, this.pButtonBar.ButtonBarBounds.Top, buttonBounds.Right, this.pButtonBar.ButtonBarBounds.Bottom);

			// Create brushes and pens
			backgroundBrush = this.CreateBrush(
				color.IsHot,
				color.IsDepressed,
				bounds,
				Color.FromArgb(color.CurrentOpacity, Color.White),
				color.CurrentColor);

			// Border color
			Color borderColor = Color.FromArgb(160, 160, 160);

			// We use a white top border if we are not depressed
			Color pen1Color = color.IsDepressed ? borderColor : Color.White;

			// We use a normal border color if we are not depressed
			Color pen2Color = color.IsDepressed ? Color.Black : borderColor;

			// Create pens
			outerBorderPen = new Pen(Color.FromArgb(outerBorderOpacity, pen1Color));
			innerBorderPen = new Pen(Color.FromArgb(innerBorderPenOpacity, pen2Color));
		}
		private Brush CreateBrush(bool hot, bool depressed, Rectangle bounds, Color topColor, Color bottomColor)
		{
			// Calculate opacities
			float topPositionA = depressed ? (0.4f) : (0.0f);
			float topPositionB = depressed ? (0.85f) : (0.7f);

			// Calculate brush
			float brushAngle = 0f;
			// The angle makes the gradient run from the docked edge inward, so white sits on the
			// outer rounded side.
			switch (this.pButtonBar.ButtonBarPosition)
			{
				case ButtonBarPosition.Top:
					brushAngle = 90f;
					break;
				case ButtonBarPosition.Bottom:
					brushAngle = 270f;
					break;
				case ButtonBarPosition.Left:
					brushAngle = 0f;
					break;
				case ButtonBarPosition.Right:
					brushAngle = 180f;
					break;
			}

			// Create vertical brush
			LinearGradientBrush brush = new LinearGradientBrush(this.pButtonBar.ButtonBarBounds, topColor, bottomColor, brushAngle);

			// Create a unique blend
			Blend blend = new Blend();

			// For more info see,
			// http://msdn.microsoft.com/library/default.asp?url=/library/en-us/cpref/html/frlrfsystemdrawingdrawing2dblendclasspostopertopic.asp

			// Set the factors
			blend.Factors = new float[] 
			{
				topPositionA, // 0.0%
				topPositionB, // 45.0%
				1.0f, // 55.0%
				0.75f, // 80.0%
				topPositionA // 100.0%
			};
			// Factors and Positions must have the same length, with positions starting at 0 and
			// ending at 1.
			blend.Positions = new float[]
			{
				0.00f, 
				0.45f, 
				0.55f, 
				0.80f, 
				1.00f
			};

			// Set blend
			brush.Blend = blend;

			// Return the brush
			return brush;
		}

		#endregion
	}

	#endregion
}
