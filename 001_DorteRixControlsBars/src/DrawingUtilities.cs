/*
 * Static GDI+ helpers that the bar controls call while painting: visibility tests, outline and
 * fill paths for fully or three-sided rounded rectangles, dimmed and translucent image drawing,
 * border and fill rectangle conversions, small glyphs such as an arrow head, pin and chevron,
 * drag-and-drop and separator markers, tooltip backgrounds and a three-pixel bevel. No state is
 * kept between calls, and the path builders hand their new GraphicsPath to the caller to use and
 * dispose. A recurring convention is that a rectangle used for filling covers Width by Height
 * pixels. A rectangle used for outlining is first shrunk by one, so that Right and Bottom land on
 * the last pixel column and row inside it.
 */
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;

namespace DorteRix.Controls.Bars
{
	/// <summary>
	/// Holds only static members, so nothing here is created per instance.
	/// </summary>
	internal class DrawingUtilities
	{
		#region Visible
		/// <summary>
		/// Zero or negative width or height counts as invisible, whatever the location.
		/// </summary>
		public static bool Visible( Rectangle itemRectangle )
		{
			return itemRectangle.Width > 0 && itemRectangle.Height > 0;
		}

		/// <summary>
		/// True only when the item has positive size and also overlaps the clip rectangle, which
		/// lets callers skip items outside the area being painted.
		/// </summary>
		public static bool Visible( Rectangle clipRectangle, Rectangle itemRectangle )
		{
			return Visible( itemRectangle ) && clipRectangle.IntersectsWith( itemRectangle );
		}

		/// <summary>
		/// A color counts as visible only when it is not Color.Empty and its alpha is above zero,
		/// so a fully transparent color still returns false.
		/// </summary>
		public static bool Visible( Color color )
		{
			return color != Color.Empty && color.A != 0;
		}
		#endregion

		#region RoundedRectangle
		/// <summary>
		/// Shorthand that applies the same corner radius to all four corners.
		/// </summary>
		public static GraphicsPath RoundedRectangle( bool forFilling, Rectangle bounds, int rounding )
		{
			return RoundedRectangle( forFilling, bounds, rounding, rounding, rounding, rounding );
		}

		/// <summary>
		/// Builds a closed figure that starts at the bottom of the left edge and runs clockwise on
		/// screen: left edge up, top-left arc, top edge, top-right arc, right edge down,
		/// bottom-right arc, bottom edge, bottom-left arc. Each rounding is a corner radius, so its
		/// arc sits in a square of side twice the rounding, and a rounding of zero gives a square
		/// corner. Roundings are not clamped to the bounds.
		/// </summary>
		public static GraphicsPath RoundedRectangle( bool forFilling, Rectangle bounds, int topLeftRounding, int topRightRounding, int bottomRightRounding, int bottomLeftRounding )
		{
			GraphicsPath path = new GraphicsPath();

			// An outline drawn with a one-pixel pen on Right or Bottom would fall outside the
			// Width by Height area, so outline paths are built on a rectangle one pixel smaller.
			// Example: bounds 0,0,20,10 with rounding 3 becomes Right 19, Bottom 9; the left edge
			// then runs from (0,6) to (0,3), and the top-left arc fills the box 0,0,6,6.
			if ( !forFilling )
			{
				bounds = new Rectangle( bounds.Left, bounds.Top, bounds.Width - 1, bounds.Height - 1 );
			}

			path.AddLine( new Point( bounds.Left, bounds.Bottom - bottomLeftRounding ), new Point( bounds.Left, bounds.Top + topLeftRounding ) );
			// Within one figure, GraphicsPath joins each added segment to the end of the previous
			// one, so the straight edges and the arcs meet without gaps.
			if ( topLeftRounding > 0 )
			{
				path.AddArc( bounds.Left, bounds.Top, 2 * topLeftRounding, 2 * topLeftRounding, 180, 90 );
			}
			path.AddLine( new Point( bounds.Left + topLeftRounding, bounds.Top ), new Point( bounds.Right - topRightRounding, bounds.Top ) );
			if ( topRightRounding > 0 )
			{
				path.AddArc( bounds.Right - 2 * topRightRounding, bounds.Top, 2 * topRightRounding, 2 * topRightRounding, 270, 90 );
			}
			path.AddLine( new Point( bounds.Right, bounds.Top + topRightRounding ), new Point( bounds.Right, bounds.Bottom - bottomRightRounding ) );
			if ( bottomRightRounding > 0 )
			{
				path.AddArc( bounds.Right - 2 * bottomRightRounding, bounds.Bottom - 2 * bottomRightRounding, 2 * bottomRightRounding, 2 * bottomRightRounding, 0, 90 );
			}
			path.AddLine( new Point( bounds.Right - bottomRightRounding, bounds.Bottom ), new Point( bounds.Left + bottomLeftRounding, bounds.Bottom ) );
			if ( bottomLeftRounding > 0 )
			{
				path.AddArc( bounds.Left, bounds.Bottom - 2 * bottomLeftRounding, 2 * bottomLeftRounding, 2 * bottomLeftRounding, 90, 90 );
			}
			// Closing the figure makes the outline one closed shape, so a stroke joins the last
			// arc to the starting point on the left edge.
			path.CloseFigure();

			return path;
		}

		/// <summary>
		/// Shorthand that applies one radius to every corner; excludedSide is a RectangleEdge side
		/// value.
		/// </summary>
		public static GraphicsPath ThreeSidedRoundedRectangle( bool forFilling, Rectangle bounds, int rounding, int excludedSide )
		{
			return ThreeSidedRoundedRectangle( forFilling, bounds, rounding, rounding, rounding, rounding, excludedSide );
		}

		/// <summary>
		/// Builds an open outline of three sides, leaving out the side named by excludedSide. The
		/// two corners touching that side stay square, and the neighbouring edges run all the way
		/// to the open side. UndefinedSide falls back to the full closed RoundedRectangle, and any
		/// other value leaves the path empty. The three-sided cases never call CloseFigure, so a
		/// pen leaves the excluded side undrawn, while FillPath closes the figure implicitly.
		/// </summary>
		public static GraphicsPath ThreeSidedRoundedRectangle( bool forFilling, Rectangle bounds, int topLeftRounding, int topRightRounding, int bottomRightRounding, int bottomLeftRounding, int excludedSide )
		{
			GraphicsPath path = new GraphicsPath();

			// UndefinedSide is left unshrunk here because RoundedRectangle does its own one-pixel
			// shrink; shrinking in both places would make the outline two pixels too small.
			if ( !forFilling && excludedSide != RectangleEdge.UndefinedSide )
			{
				bounds = new Rectangle( bounds.Left, bounds.Top, bounds.Width - 1, bounds.Height - 1 );
			}

			switch ( excludedSide )
			{
				case RectangleEdge.UndefinedSide:
					path = RoundedRectangle( forFilling, bounds, topLeftRounding, topRightRounding, bottomRightRounding, bottomLeftRounding );
					break;
				// Starts at the top-right corner and runs down, across the bottom and up to the
				// top-left corner, rounding only the two bottom corners.
				case RectangleEdge.Top: // exclude top
					path.AddLine( new Point( bounds.Right, bounds.Top ), new Point( bounds.Right, bounds.Bottom - bottomRightRounding ) );
					if ( bottomRightRounding > 0 )
					{
						path.AddArc( bounds.Right - 2 * bottomRightRounding, bounds.Bottom - 2 * bottomRightRounding, 2 * bottomRightRounding, 2 * bottomRightRounding, 0, 90 );
					}
					path.AddLine( new Point( bounds.Right - bottomRightRounding, bounds.Bottom ), new Point( bounds.Left + bottomLeftRounding, bounds.Bottom ) );
					if ( bottomLeftRounding > 0 )
					{
						path.AddArc( bounds.Left, bounds.Bottom - 2 * bottomLeftRounding, 2 * bottomLeftRounding, 2 * bottomLeftRounding, 90, 90 );
					}
					path.AddLine( new Point( bounds.Left, bounds.Bottom - bottomLeftRounding ), new Point( bounds.Left, bounds.Top ) );
					break;
				// Starts at the bottom-left corner and runs up, across the top and down to the
				// bottom-right corner, rounding only the top corners.
				case RectangleEdge.Bottom: // exclude bottom
					path.AddLine( new Point( bounds.Left, bounds.Bottom ), new Point( bounds.Left, bounds.Top + topLeftRounding ) );
					if ( topLeftRounding > 0 )
					{
						path.AddArc( bounds.Left, bounds.Top, 2 * topLeftRounding, 2 * topLeftRounding, 180, 90 );
					}
					path.AddLine( new Point( bounds.Left + topLeftRounding, bounds.Top ), new Point( bounds.Right - topRightRounding, bounds.Top ) );
					if ( topRightRounding > 0 )
					{
						path.AddArc( bounds.Right - 2 * topRightRounding, bounds.Top, 2 * topRightRounding, 2 * topRightRounding, 270, 90 );
					}
					path.AddLine( new Point( bounds.Right, bounds.Top + topRightRounding ), new Point( bounds.Right, bounds.Bottom ) );
					break;
				// Starts at the top-left corner and runs right, down and back left to the
				// bottom-left corner, rounding only the right-hand corners.
				case RectangleEdge.Left: // exclude left
					path.AddLine( new Point( bounds.Left, bounds.Top ), new Point( bounds.Right - topRightRounding, bounds.Top ) );
					if ( topRightRounding > 0 )
					{
						path.AddArc( bounds.Right - 2 * topRightRounding, bounds.Top, 2 * topRightRounding, 2 * topRightRounding, 270, 90 );
					}
					path.AddLine( new Point( bounds.Right, bounds.Top + topRightRounding ), new Point( bounds.Right, bounds.Bottom - bottomRightRounding ) );
					if ( bottomRightRounding > 0 )
					{
						path.AddArc( bounds.Right - 2 * bottomRightRounding, bounds.Bottom - 2 * bottomRightRounding, 2 * bottomRightRounding, 2 * bottomRightRounding, 0, 90 );
					}
					path.AddLine( new Point( bounds.Right - bottomRightRounding, bounds.Bottom ), new Point( bounds.Left, bounds.Bottom ) );
					break;
				// Starts at the bottom-right corner and runs left, up and across to the top-right
				// corner, rounding only the left-hand corners.
				case RectangleEdge.Right: // exclude right
					path.AddLine( new Point( bounds.Right, bounds.Bottom ), new Point( bounds.Left + bottomLeftRounding, bounds.Bottom ) );
					if ( bottomLeftRounding > 0 )
					{
						path.AddArc( bounds.Left, bounds.Bottom - 2 * bottomLeftRounding, 2 * bottomLeftRounding, 2 * bottomLeftRounding, 90, 90 );
					}
					path.AddLine( new Point( bounds.Left, bounds.Bottom - bottomLeftRounding ), new Point( bounds.Left, bounds.Top + topLeftRounding ) );
					if ( topLeftRounding > 0 )
					{
						path.AddArc( bounds.Left, bounds.Top, 2 * topLeftRounding, 2 * topLeftRounding, 180, 90 );
					}
					path.AddLine( new Point( bounds.Left + topLeftRounding, bounds.Top ), new Point( bounds.Right, bounds.Top ) );
					break;
			}

			return path;
		}
		#endregion

		#region Image Drawing
		/// <summary>
		/// Skipped entirely when the image lies outside the clip rectangle; otherwise the whole
		/// source image is scaled into imageBounds.
		/// </summary>
		public static void DrawDisabledImage( int opacity, Rectangle clipRectangle, Graphics graphics, Rectangle imageBounds, Image image )
		{
			if ( clipRectangle.IntersectsWith( imageBounds ) )
			{
				ImageAttributes attributes = new ImageAttributes();
				// Each output red, green and blue value is 0.28 times the sum of the three input
				// channels, which gives gray: a pixel of 100,150,200 becomes about 126 in every
				// channel. Alpha is multiplied by opacity/255, so an opacity of 128 roughly halves
				// it.
				attributes.SetColorMatrix( new ColorMatrix( new float[][] {
					new float[] { .28f, .28f, .28f, 0, 0 },
					new float[] { .28f, .28f, .28f, 0, 0 },
					new float[] { .28f, .28f, .28f, 0, 0 },
					new float[] { 0   , 0   , 0   , opacity / 255f, 0 },
					new float[] { 0   , 0   , 0   , 0, 1 } } ) );
				graphics.DrawImage( image, imageBounds, 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, attributes );
			}
		}

		/// <summary>
		/// Draws the image with its alpha scaled by opacity/255, and skips it when it lies outside
		/// the clip rectangle.
		/// </summary>
		public static void DrawTransparentImage( int opacity, Rectangle clipRectangle, Graphics graphics, Rectangle imageBounds, Image image )
		{
			if ( clipRectangle.IntersectsWith( imageBounds ) )
			{
				// Full opacity takes a plain DrawImage call with no color matrix; that overload
				// also scales the image into imageBounds.
				if ( opacity == 255 )
				{
					graphics.DrawImage( image, imageBounds );
				}
				else
				{
					// Identity matrix except for the alpha diagonal, so an opacity of 51 keeps the
					// colors unchanged and multiplies each pixel's alpha by 0.2.
					ColorMatrix colorMatrix = new ColorMatrix( new float[][] {
						new float[] {1,	 0  ,  0  , 0, 0},
						new float[] {0,	 1  ,  0  , 0, 0},
						new float[] {0,	 0  ,  1  , 0, 0},
						new float[] {0,	 0  ,  0  , opacity / 255f, 0},
						new float[] {0,	 0  ,  0  , 0, 1} } );
					ImageAttributes imageAttributes = new ImageAttributes();
					imageAttributes.SetColorMatrix( colorMatrix, ColorMatrixFlag.Default, ColorAdjustType.Bitmap );
					graphics.DrawImage( image, imageBounds, 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, imageAttributes );
				}
			}
		}
		#endregion

		/// <summary>
		/// Thin pass-through with no one-pixel adjustment, unlike DrawRectangle below, because a
		/// fill already covers exactly Width by Height pixels.
		/// </summary>
		public static void FillRectangle( Graphics graphics, Brush brush, Rectangle rectangle )
		{
			graphics.FillRectangle( brush, rectangle );
		}

		public static void DrawRectangle( Graphics graphics, Pen pen, Rectangle rectangle )
		{
			// Adjust Right and Bottom because Right - Left and Bottom - Top are the actual pixel dimensions (i.e. Rectangle.Width - 1 and Rectangle.Height - 1)
			Rectangle adjusted = new Rectangle( rectangle.Left, rectangle.Top, rectangle.Width - 1, rectangle.Height - 1 );
			graphics.DrawRectangle( pen, adjusted );
		}

		/// <summary>
		/// Strokes every side except excludedSide, using the same line order and pixel adjustment
		/// as DrawSidesOfRectangle.
		/// </summary>
		public static void DrawThreeSidesOfRectangle( Graphics graphics, Pen pen, Rectangle rectangle, int excludedSide )
		{
			// Adjust Right and Bottom because Right - Left and Bottom - Top are the actual pixel dimensions (i.e. Rectangle.Width - 1 and Rectangle.Height - 1)
			Rectangle adjusted = new Rectangle( rectangle.Left, rectangle.Top, rectangle.Width - 1, rectangle.Height - 1 );

			// RectangleEdge.ExcludeSide maps the single excluded side to a value that is then
			// tested bit by bit against the RectangleEdge side values.
			int sides = RectangleEdge.ExcludeSide( excludedSide );
			if ( ( sides & RectangleEdge.Top ) != 0 )
			{
				graphics.DrawLine( pen, adjusted.Left, adjusted.Top, adjusted.Right, adjusted.Top );
			}
			if ( ( sides & RectangleEdge.Right ) != 0 )
			{
				graphics.DrawLine( pen, adjusted.Right, adjusted.Top, adjusted.Right, adjusted.Bottom );
			}
			if ( ( sides & RectangleEdge.Bottom ) != 0 )
			{
				graphics.DrawLine( pen, adjusted.Right, adjusted.Bottom, adjusted.Left, adjusted.Bottom );
			}
			if ( ( sides & RectangleEdge.Left ) != 0 )
			{
				graphics.DrawLine( pen, adjusted.Left, adjusted.Bottom, adjusted.Left, adjusted.Top );
			}
		}

		/// <summary>
		/// sides is a bit mask of RectangleEdge values, and each set bit strokes one side: all four
		/// bits outline the whole rectangle, and zero draws nothing. Corner pixels are shared by
		/// adjacent lines and are drawn twice.
		/// </summary>
		public static void DrawSidesOfRectangle( Graphics graphics, Pen pen, Rectangle rectangle, int sides )
		{
			// Adjust Right and Bottom because Right - Left and Bottom - Top are the actual pixel dimensions (i.e. Rectangle.Width - 1 and Rectangle.Height - 1)
			Rectangle adjusted = new Rectangle( rectangle.Left, rectangle.Top, rectangle.Width - 1, rectangle.Height - 1 );

			if ( ( sides & RectangleEdge.Top ) != 0 )
			{
				graphics.DrawLine( pen, adjusted.Left, adjusted.Top, adjusted.Right, adjusted.Top );
			}
			if ( ( sides & RectangleEdge.Right ) != 0 )
			{
				graphics.DrawLine( pen, adjusted.Right, adjusted.Top, adjusted.Right, adjusted.Bottom );
			}
			if ( ( sides & RectangleEdge.Bottom ) != 0 )
			{
				graphics.DrawLine( pen, adjusted.Right, adjusted.Bottom, adjusted.Left, adjusted.Bottom );
			}
			if ( ( sides & RectangleEdge.Left ) != 0 )
			{
				graphics.DrawLine( pen, adjusted.Left, adjusted.Bottom, adjusted.Left, adjusted.Top );
			}
		}

		/// <summary>
		/// Splits a rectangle into two stacked parts that share no row and together cover every
		/// row.
		/// </summary>
		public static void SplitRectangleNorthSouth( Rectangle rectangle, out Rectangle topRectangle, out Rectangle bottomRectangle )
		{
			// Rounding up gives the top part the extra row when the height is odd. A height of 7
			// yields a top of 4 rows and a bottom of 3 rows starting at Top + 4. A height of 1
			// gives the top one row and the bottom an empty rectangle.
			int splitPoint = ( rectangle.Height + 1 ) / 2;

			topRectangle = new Rectangle( rectangle.Left, rectangle.Top, rectangle.Width, splitPoint );
			bottomRectangle = new Rectangle( rectangle.Left, rectangle.Top + splitPoint, rectangle.Width, rectangle.Height / 2 );
		}

		/// <summary>
		/// Inverse of FillToBorderRectangle: grows width and height by one, so a rectangle prepared
		/// for outlining covers the same pixels when it is filled.
		/// </summary>
		public static Rectangle BorderToFillRectangle( Rectangle rectangle )
		{
			return new Rectangle( rectangle.Left, rectangle.Top, rectangle.Width + 1, rectangle.Height + 1 );
		}

		/// <summary>
		/// Shrinks width and height by one so that Right and Bottom become the last pixel column
		/// and row, matching how DrawRectangle outlines an area.
		/// </summary>
		public static Rectangle FillToBorderRectangle( Rectangle rectangle )
		{
			return new Rectangle( rectangle.Left, rectangle.Top, rectangle.Width - 1, rectangle.Height - 1 );
		}

		/// <summary>
		/// Total thickness in pixels of the marker drawn by DrawDropLocationIndicator. A horizontal
		/// marker covers rows start.Y - 1 to start.Y + 2, and a vertical one covers columns start.X
		/// - 1 to end.X + 2 when start.X equals end.X.
		/// </summary>
		public static int DropLocationIndicatorWidth
		{
			get
			{
				return 4;
			}
		}

		/// <summary>
		/// Draws a 4-pixel-thick bar between start and end, with a white outline on the top and
		/// left and a black one on the bottom and right. Inside it sit two lines in the back color
		/// passed through ColorManagement.ModifyIntensity with factor .85. The inner lines run from
		/// start + 1 to end - 1, so start is expected to be the left or upper end.
		/// </summary>
		public static void DrawDropLocationIndicator( Graphics graphics, Color backColor, Point start, Point end )
		{
			Pen pen = new Pen( ColorManagement.ModifyIntensity( backColor, .85f ) );

			// Equal Y values select the horizontal form; anything else is drawn as vertical, with
			// start.Y as the top and end.Y as the bottom.
			if ( start.Y == end.Y )
			{
				// The indicator is a horizontal line.
				graphics.DrawLine( Pens.Black, start.X, start.Y + 2, end.X, start.Y + 2 );
				graphics.DrawLine( Pens.Black, end.X, start.Y + 2, end.X, start.Y - 1 );
				graphics.DrawLine( Pens.White, start.X, start.Y + 2, start.X, start.Y - 1 );
				graphics.DrawLine( Pens.White, start.X, start.Y - 1, end.X, start.Y - 1 );
				graphics.DrawLine( pen, start.X + 1, start.Y, end.X - 1, start.Y );
				graphics.DrawLine( pen, start.X + 1, start.Y + 1, end.X - 1, start.Y + 1 );
			}
			else
			{
				// The indicator is a vertical line.
				graphics.DrawLine( Pens.Black, start.X - 1, end.Y, end.X + 2, end.Y );
				graphics.DrawLine( Pens.Black, end.X + 2, end.Y, end.X + 2, start.Y );
				graphics.DrawLine( Pens.White, start.X - 1, end.Y, start.X - 1, start.Y );
				graphics.DrawLine( Pens.White, start.X - 1, start.Y, end.X + 2, start.Y );
				graphics.DrawLine( pen, start.X, start.Y + 1, start.X, end.Y - 1 );
				graphics.DrawLine( pen, start.X + 1, start.Y + 1, start.X + 1, end.Y - 1 );
			}

			pen.Dispose();
		}

		/// <summary>
		/// Draws a small filled triangle pointing toward position, centred in bounds and moved by
		/// offset. It returns a rectangle that leaves two pixels of margin around the triangle on
		/// every side. Example: bounds 0,0,16,16 with Top and no offset gives width 6, height 3,
		/// left 5 and top 6. The triangle's corners are (5,9), (8,6) and (11,9), clearRegion is
		/// 2,3,13,10, and the result is 3,4,11,8.
		/// </summary>
		public static Rectangle DrawArrowHead( Graphics graphics, Rectangle bounds, Color color, Position position, Size offset )
		{
			GraphicsPath path = new GraphicsPath();
			const int half = 3;
			// Top and Bottom arrows are twice as wide as they are tall, Left and Right arrows
			// twice as tall as they are wide, both built from half = 3.
			int width = ( position == Position.Left || position == Position.Right ) ? half : 2 * half;
			int height = ( position == Position.Top || position == Position.Bottom ) ? half : 2 * half;
			// Centring uses integer division, so when the leftover space is odd the extra pixel
			// goes after the glyph.
			int left = ( bounds.Left + bounds.Right - width ) / 2 + offset.Width;
			int top = ( bounds.Top + bounds.Bottom - height ) / 2 + offset.Height;
			// Stays Empty for any position other than the four sides; the path is then empty,
			// nothing is drawn, and the returned rectangle has a width and height of -2.
			Rectangle clearRegion = Rectangle.Empty;

			switch ( position )
			{
				case Position.Top:
					path.AddLine( left, top + half, left + half, top );
					path.AddLine( left + half, top, left + 2 * half, top + half );
					path.AddLine( left + 2 * half, top + half, left, top + half );
					clearRegion = new Rectangle( left - half, top - half, 4 * half + 1, 3 * half + 1 );
					break;
				case Position.Bottom:
					path.AddLine( left, top, left + 2 * half, top );
					path.AddLine( left + 2 * half, top, left + half, top + half );
					path.AddLine( left + half, top + half, left, top );
					clearRegion = new Rectangle( left - half, top - half, 4 * half + 1, 3 * half + 1 );
					break;
				case Position.Left:
					path.AddLine( left + half, top, left, top + half );
					path.AddLine( left, top + half, left + half, top + 2 * half );
					path.AddLine( left + half, top + 2 * half, left + half, top );
					clearRegion = new Rectangle( left - half, top - half, 3 * half + 1, 4 * half + 1 );
					break;
				case Position.Right:
					path.AddLine( left, top, left + half, top + half );
					path.AddLine( left + half, top + half, left, top + 2 * half );
					path.AddLine( left, top + 2 * half, left, top );
					clearRegion = new Rectangle( left - half, top - half, 3 * half + 1, 4 * half + 1 );
					break;
			}

			Pen pen = new Pen( color );
			Brush brush = new SolidBrush( color );
			// Stroking the path as well as filling it makes the triangle's edge pixels part of the
			// glyph, not only its interior.
			graphics.DrawPath( pen, path );
			graphics.FillPath( brush, path );
			pen.Dispose();
			brush.Dispose();

			// Adjust the clearRegion by one because Right - Left equals Width - 1 and Bottom - Top equals Height - 1
			return new Rectangle( clearRegion.Left + 1, clearRegion.Top + 1, clearRegion.Width - 2, clearRegion.Height - 2 );
		}

		/// <summary>
		/// Draws a pin shape on a grid of thirds and halves of bounds. With down set it stands
		/// upright with its needle at the bottom; otherwise it lies on its side with the needle on
		/// the left. Example with bounds 0,0,12,12: the thirds fall at 4 and 8 and the half at 6.
		/// The upright body then spans x 4 to 8 and y 0 to 8, and its needle runs down x = 6 from y
		/// 8 to 12.
		/// </summary>
		public static void DrawPin( Graphics graphics, Rectangle bounds, Color color, bool down )
		{
			Pen pen = new Pen( color );
			int top0 = bounds.Top;
			int left0 = bounds.Left;
			int left1 = bounds.Left + bounds.Width / 3;
			int top1 = bounds.Top + bounds.Height / 3;
			int left2 = bounds.Left + bounds.Width / 2;
			int top2 = bounds.Top + bounds.Height / 2;
			int left3 = bounds.Left + bounds.Width * 2 / 3;
			int top3 = bounds.Top + bounds.Height * 2 / 3;
			int top4 = bounds.Top + bounds.Height;
			int left4 = bounds.Left + bounds.Width;


			if ( down )
			{
				graphics.DrawRectangle( pen, new Rectangle( left1, top0, bounds.Width / 3, top3 - top0 ) );
				// A second line one pixel inside the right side doubles that side, and the
				// crossbar at the body's bottom extends one pixel past the body on each side.
				graphics.DrawLine( pen, left3 - 1, top0, left3 - 1, top3 );
				graphics.DrawLine( pen, left1 - 1, top3, left3 + 1, top3 );
				graphics.DrawLine( pen, left2, top3, left2, top4 );
			}
			else
			{
				graphics.DrawLine( pen, left0, top2, left1, top2 );
				graphics.DrawLine( pen, left1, top1 - 1, left1, top3 + 1 );
				graphics.DrawRectangle( pen, new Rectangle( left1, top1, bounds.Width * 2 / 3, top3 - top1 ) );
				// The line one pixel above the body's bottom doubles that side and runs on to the
				// right edge of bounds.
				graphics.DrawLine( pen, left1, top3 - 1, left4, top3 - 1 );
			}

			pen.Dispose();
		}

		/// <summary>
		/// Draws two parallel V shapes, one in each half of bounds, pointing toward orientation.
		/// For Top, the first runs from the left middle up to the top centre and back down to the
		/// right middle. The second is the same shape lowered so that it ends at the bottom.
		/// </summary>
		public static void DrawChevron( Graphics graphics, Rectangle bounds, Color color, Orientation orientation )
		{
			int left0 = bounds.Left;
			int top0 = bounds.Top;
			int left1 = bounds.Left + bounds.Width / 2;
			int top1 = bounds.Top + bounds.Height / 2;
			int left2 = bounds.Right;
			int top2 = bounds.Bottom;

			Pen pen = new Pen( color, 1 );
			// Antialiasing is switched on and left on, so the caller's Graphics keeps that mode
			// after this method returns.
			graphics.SmoothingMode = SmoothingMode.AntiAlias;
			switch ( orientation )
			{
				case Orientation.Top:
					graphics.DrawLine( pen, left0, top1, left1, top0 );
					graphics.DrawLine( pen, left1, top0, left2, top1 );
					graphics.DrawLine( pen, left0, top2, left1, top1 );
					graphics.DrawLine( pen, left1, top1, left2, top2 );
					break;
				case Orientation.Bottom:
					graphics.DrawLine( pen, left0, top0, left1, top1 );
					graphics.DrawLine( pen, left1, top1, left2, top0 );
					graphics.DrawLine( pen, left0, top1, left1, top2 );
					graphics.DrawLine( pen, left1, top2, left2, top1 );
					break;
				case Orientation.Left:
					graphics.DrawLine( pen, left1, top0, left0, top1 );
					graphics.DrawLine( pen, left0, top1, left1, top2 );
					graphics.DrawLine( pen, left2, top0, left1, top1 );
					graphics.DrawLine( pen, left1, top1, left2, top2 );
					break;
				case Orientation.Right:
					graphics.DrawLine( pen, left0, top0, left1, top1 );
					graphics.DrawLine( pen, left1, top1, left0, top2 );
					graphics.DrawLine( pen, left1, top0, left2, top1 );
					graphics.DrawLine( pen, left2, top1, left1, top2 );
					break;
			}
			pen.Dispose();
		}

		/// <summary>
		/// Paints a tooltip in layers that each cover the whole tip: the solid color, then a
		/// vertical gradient from translucent white to translucent black, then the border. The text
		/// is drawn last so it sits above all of them. borderPen stays with the caller and is not
		/// disposed here.
		/// </summary>
		public static void DrawGradientTip( DrawToolTipEventArgs e, Pen borderPen, Color color )
		{
			// An angle of 90 makes the gradient run downward, so the tip is lighter at the top and
			// darker at the bottom.
			Brush gradientBrush = new LinearGradientBrush( e.Bounds, Color.FromArgb( 150, Color.White ), Color.FromArgb( 80, Color.Black ), 90 );
			Brush backgroundBrush = new SolidBrush( color );
			// Both rectangles start at 0,0 and take only the size of e.Bounds. The border
			// rectangle is one pixel smaller so that its right and bottom lines stay inside the
			// tip.
			Rectangle borderRectangle = new Rectangle( 0, 0, e.Bounds.Width - 1, e.Bounds.Height - 1 );
			Rectangle fillRectangle = new Rectangle( 0, 0, e.Bounds.Width, e.Bounds.Height );
			e.Graphics.FillRectangle( backgroundBrush, fillRectangle );
			e.Graphics.FillRectangle( gradientBrush, fillRectangle );
			e.Graphics.DrawRectangle( borderPen, borderRectangle );
			e.DrawText();
			gradientBrush.Dispose();
			backgroundBrush.Dispose();
		}

		/// <summary>
		/// Marks a separator at design time as three adjacent one-pixel lines: black, then white on
		/// the given line, then black. For Top and Bottom bars the copies are shifted along X, and
		/// for Left and Right bars along Y.
		/// </summary>
		public static void DrawDesignTimeSeparator( Graphics graphics, ButtonBarPosition position, Point start, Point end )
		{
			Point outer0 = start;
			Point outer1 = end;
			Point inner0 = start;
			Point inner1 = end;
			if ( position == ButtonBarPosition.Top || position == ButtonBarPosition.Bottom )
			{
				outer0.Offset( 1, 0 );
				outer1.Offset( 1, 0 );
				inner0.Offset( -1, 0 );
				inner1.Offset( -1, 0 );
			}
			else
			{
				outer0.Offset( 0, 1 );
				outer1.Offset( 0, 1 );
				inner0.Offset( 0, -1 );
				inner1.Offset( 0, -1 );
			}

			// Turning off smoothing and pixel offset keeps each line on a single whole-pixel row
			// or column; both settings stay changed on the caller's Graphics.
			graphics.SmoothingMode = SmoothingMode.None;
			graphics.PixelOffsetMode = PixelOffsetMode.None;
			graphics.DrawLine( Pens.Black, inner0, inner1 );
			graphics.DrawLine( Pens.White, start, end );
			graphics.DrawLine( Pens.Black, outer0, outer1 );
		}

		/// <summary>
		/// Draws one line along the edge of ButtonBarBounds opposite the bar's position; a Top bar,
		/// for example, gets its line on row Bottom - 1. The - 1 on Right and Bottom keeps the line
		/// on the last pixel inside the bounds, and any other position draws nothing.
		/// </summary>
		public static void DrawButtonBarLine( Graphics graphics, Pen linePen, ButtonBar buttonBar )
		{
			switch ( buttonBar.ButtonBarPosition )
			{
				case ButtonBarPosition.Top:
					graphics.DrawLine( linePen, buttonBar.ButtonBarBounds.Left, buttonBar.ButtonBarBounds.Bottom - 1, buttonBar.ButtonBarBounds.Right - 1, buttonBar.ButtonBarBounds.Bottom - 1 );
					break;
				case ButtonBarPosition.Bottom:
					graphics.DrawLine( linePen, buttonBar.ButtonBarBounds.Left, buttonBar.ButtonBarBounds.Top, buttonBar.ButtonBarBounds.Right - 1, buttonBar.ButtonBarBounds.Top );
					break;
				case ButtonBarPosition.Left:
					graphics.DrawLine( linePen, buttonBar.ButtonBarBounds.Right - 1, buttonBar.ButtonBarBounds.Top, buttonBar.ButtonBarBounds.Right - 1, buttonBar.ButtonBarBounds.Bottom - 1 );
					break;
				case ButtonBarPosition.Right:
					graphics.DrawLine( linePen, buttonBar.ButtonBarBounds.Left, buttonBar.ButtonBarBounds.Top, buttonBar.ButtonBarBounds.Left, buttonBar.ButtonBarBounds.Bottom - 1 );
					break;
			}
		}

		/// <summary>
		/// Paints a three-pixel bevel just inside bounds. The top and left edges use the 'Left'
		/// pens and the bottom and right edges the 'Right' pens: white above and left, black below
		/// and right, swapped when depressed is set. The excluded side gets no bands, and the edge
		/// helpers run their bands out to that side instead of insetting them for a rounded corner.
		/// </summary>
		public static void DrawEdgeLightEffect( Graphics graphics, int opacity, bool depressed, Rectangle bounds, int rounding, int excludedSide )
		{
			Pen veryLeftPen;
			Pen leftPen;
			Pen slightlyLeftPen;
			Pen veryRightPen;
			Pen rightPen;
			Pen slightlyRightPen;
			// GetPens creates six new pens, and all six are disposed at the end of this method.
			GetPens( opacity, depressed, out veryLeftPen, out leftPen, out slightlyLeftPen, out veryRightPen, out rightPen, out slightlyRightPen );

			// Shrunk by one so that Right and Bottom are the last pixel column and row; the bands
			// then sit one to three pixels inside the edge.
			Rectangle adjusted = new Rectangle( bounds.Left, bounds.Top, bounds.Width - 1, bounds.Height - 1 );
			if ( excludedSide != RectangleEdge.Top )
			{
				DrawTopEdge( graphics, rounding, veryLeftPen, leftPen, slightlyLeftPen, adjusted, excludedSide );
			}
			if ( excludedSide != RectangleEdge.Bottom )
			{
				DrawBottomEdge( graphics, rounding, veryRightPen, rightPen, slightlyRightPen, adjusted, excludedSide );
			}
			if ( excludedSide != RectangleEdge.Left )
			{
				DrawLeftEdge( graphics, rounding, veryLeftPen, leftPen, slightlyLeftPen, adjusted, excludedSide );
			}
			if ( excludedSide != RectangleEdge.Right )
			{
				DrawRightEdge( graphics, rounding, veryRightPen, rightPen, slightlyRightPen, adjusted, excludedSide );
			}

			veryLeftPen.Dispose();
			leftPen.Dispose();
			slightlyLeftPen.Dispose();
			veryRightPen.Dispose();
			rightPen.Dispose();
			slightlyRightPen.Dispose();
		}

		/// <summary>
		/// Draws three rows at Top + 1, + 2 and + 3, each inset from the corners by its own amount
		/// so the bands stay inside a rounded corner. Example with rounding 3 and Right 19: row 1
		/// runs from x 3 to 16, row 2 from x 2 to 17, and row 3 from x 3 to 18. extendedSide
		/// carries the excluded side passed in from DrawEdgeLightEffect.
		/// </summary>
		private static void DrawTopEdge( Graphics graphics, int rounding, Pen veryTopPen, Pen topPen, Pen slightlyTopPen, Rectangle bounds, int extendedSide )
		{
			int veryTopXStart = rounding;
			int topXStart = 2;
			int slightlyTopXStart = 3;
			int veryTopXEnd = rounding;
			int topXEnd = rounding - 1;
			int slightlyTopXEnd = 1;

			// When the left or right side is excluded there is no corner at that end, so the three
			// starts or ends drop to zero and the rows reach that side.
			if ( extendedSide == RectangleEdge.Left )
			{
				veryTopXStart = 0;
				topXStart = 0;
				slightlyTopXStart = 0;
			}
			else if ( extendedSide == RectangleEdge.Right )
			{
				veryTopXEnd = 0;
				topXEnd = 0;
				slightlyTopXEnd = 0;
			}

			graphics.DrawLine( veryTopPen, bounds.Left + veryTopXStart, bounds.Top + 1, bounds.Right - veryTopXEnd, bounds.Top + 1 );
			graphics.DrawLine( topPen, bounds.Left + topXStart, bounds.Top + 2, bounds.Right - topXEnd, bounds.Top + 2 );
			graphics.DrawLine( slightlyTopPen, bounds.Left + slightlyTopXStart, bounds.Top + 3, bounds.Right - slightlyTopXEnd, bounds.Top + 3 );
		}

		/// <summary>
		/// Mirror of DrawTopEdge for rows Bottom - 1 to Bottom - 3, with the start and end insets
		/// swapped between the two ends.
		/// </summary>
		private static void DrawBottomEdge( Graphics graphics, int rounding, Pen veryBottomPen, Pen bottomPen, Pen slightlyBottomPen, Rectangle bounds, int extendedSide )
		{
			int veryBottomXStart = rounding;
			int bottomXStart = rounding - 1;
			int slightlyBottomXStart = 1;
			int veryBottomXEnd = rounding;
			int bottomXEnd = 2;
			int slightlyBottomXEnd = 3;

			if ( extendedSide == RectangleEdge.Left )
			{
				veryBottomXStart = 0;
				bottomXStart = 0;
				slightlyBottomXStart = 0;
			}
			else if ( extendedSide == RectangleEdge.Right )
			{
				veryBottomXEnd = 0;
				bottomXEnd = 0;
				slightlyBottomXEnd = 0;
			}

			graphics.DrawLine( veryBottomPen, bounds.Left + veryBottomXStart, bounds.Bottom - 1, bounds.Right - veryBottomXEnd, bounds.Bottom - 1 );
			graphics.DrawLine( bottomPen, bounds.Left + bottomXStart, bounds.Bottom - 2, bounds.Right - bottomXEnd, bounds.Bottom - 2 );
			graphics.DrawLine( slightlyBottomPen, bounds.Left + slightlyBottomXStart, bounds.Bottom - 3, bounds.Right - slightlyBottomXEnd, bounds.Bottom - 3 );
		}

		/// <summary>
		/// Counterpart of DrawTopEdge for columns Left + 1 to Left + 3, insetting from the top and
		/// bottom; an excluded top or bottom side removes the inset at that end.
		/// </summary>
		private static void DrawLeftEdge( Graphics graphics, int rounding, Pen veryLeftPen, Pen leftPen, Pen slightlyLeftPen, Rectangle bounds, int extendedSide )
		{
			int veryLeftYStart = rounding;
			int leftYStart = 3;
			int slightlyLeftYStart = 4;
			int veryLeftYEnd = rounding;
			int leftYEnd = rounding - 1;
			int slightlyLeftYEnd = 1;

			if ( extendedSide == RectangleEdge.Top )
			{
				veryLeftYStart = 0;
				leftYStart = 0;
				slightlyLeftYStart = 0;
			}
			else if ( extendedSide == RectangleEdge.Bottom )
			{
				veryLeftYEnd = 0;
				leftYEnd = 0;
				slightlyLeftYEnd = 0;
			}

			graphics.DrawLine( veryLeftPen, bounds.Left + 1, bounds.Top + veryLeftYStart, bounds.Left + 1, bounds.Bottom - veryLeftYEnd );
			graphics.DrawLine( leftPen, bounds.Left + 2, bounds.Top + leftYStart, bounds.Left + 2, bounds.Bottom - leftYEnd );
			graphics.DrawLine( slightlyLeftPen, bounds.Left + 3, bounds.Top + slightlyLeftYStart, bounds.Left + 3, bounds.Bottom - slightlyLeftYEnd );
		}

		/// <summary>
		/// Mirror of DrawLeftEdge for columns Right - 1 to Right - 3, with the top and bottom
		/// insets swapped.
		/// </summary>
		private static void DrawRightEdge( Graphics graphics, int rounding, Pen veryRightPen, Pen rightPen, Pen slightlyRightPen, Rectangle bounds, int extendedSide )
		{
			int veryRightYStart = rounding;
			int rightYStart = rounding - 1;
			int slightlyRightYStart = 1;
			int veryRightYEnd = rounding;
			int rightYEnd = 3;
			int slightlyRightYEnd = 4;

			if ( extendedSide == RectangleEdge.Top )
			{
				veryRightYStart = 0;
				rightYStart = 0;
				slightlyRightYStart = 0;
			}
			else if ( extendedSide == RectangleEdge.Bottom )
			{
				veryRightYEnd = 0;
				rightYEnd = 0;
				slightlyRightYEnd = 0;
			}

			graphics.DrawLine( veryRightPen, bounds.Right - 1, bounds.Top + veryRightYStart, bounds.Right - 1, bounds.Bottom - veryRightYEnd );
			graphics.DrawLine( rightPen, bounds.Right - 2, bounds.Top + rightYStart, bounds.Right - 2, bounds.Bottom - rightYEnd );
			graphics.DrawLine( slightlyRightPen, bounds.Right - 3, bounds.Top + slightlyRightYStart, bounds.Right - 3, bounds.Bottom - slightlyRightYEnd );
		}

		/// <summary>
		/// Creates six pens, three white and three black, each with its alpha scaled by opacity/255
		/// in integer arithmetic. Opacity 255 gives 140, 100 and 60 for white and 75, 50 and 25 for
		/// black; opacity 128 gives 70, 50, 30 and 37, 25, 12. depressed decides which color goes
		/// to the 'Left' outputs and which to the 'Right' ones. Every created pen is returned
		/// exactly once, so the caller owns all six.
		/// </summary>
		private static void GetPens( int opacity, bool depressed, out Pen veryLeftPen, out Pen leftPen, out Pen slightlyLeftPen, out Pen veryRightPen, out Pen rightPen, out Pen slightlyRightPen )
		{
			// A negative opacity makes the alpha negative and Color.FromArgb throws; so does an
			// opacity large enough to push 140 * opacity / 255 past 255.
			Pen whiteVeryVisiblePen2 = new Pen( Color.FromArgb( 140 * opacity / 255, Color.White ) );
			Pen whiteVisiblePen2 = new Pen( Color.FromArgb( 100 * opacity / 255, Color.White ) );
			Pen whiteSlightlyVisiblePen2 = new Pen( Color.FromArgb( 60 * opacity / 255, Color.White ) );
			Pen blackVeryVisiblePen2 = new Pen( Color.FromArgb( 75 * opacity / 255, Color.Black ) );
			Pen blackVisiblePen2 = new Pen( Color.FromArgb( 50 * opacity / 255, Color.Black ) );
			Pen blackSlightlyVisiblePen2 = new Pen( Color.FromArgb( 25 * opacity / 255, Color.Black ) );

			veryLeftPen = depressed ? blackVeryVisiblePen2 : whiteVeryVisiblePen2;
			leftPen = depressed ? blackVisiblePen2 : whiteVisiblePen2;
			slightlyLeftPen = depressed ? blackSlightlyVisiblePen2 : whiteSlightlyVisiblePen2;
			veryRightPen = depressed ? whiteVeryVisiblePen2 : blackVeryVisiblePen2;
			rightPen = depressed ? whiteVisiblePen2 : blackVisiblePen2;
			slightlyRightPen = depressed ? whiteSlightlyVisiblePen2 : blackSlightlyVisiblePen2;
		}

		/// <summary>
		/// Fills bounds with horizontal one-pixel lines in a repeating four-row pattern from Top:
		/// white, gray, black, gray, where gray uses half the black alpha. Each width serves both
		/// as a pen width and as a row step, so changing one changes both.
		/// </summary>
		public static void DrawStripes( Graphics graphics, int whiteOpacity, int blackOpacity, Rectangle bounds )
		{
			int widthWhite = 1;
			int widthGrayNoRepeat = 1;
			int widthBlack = 1;

			Pen whiteVisiblePen = new Pen( Color.FromArgb( whiteOpacity, Color.White ), widthWhite );
			Pen blackVisiblePen = new Pen( Color.FromArgb( blackOpacity, Color.Black ), widthBlack );
			Pen grayVisiblePen = new Pen( Color.FromArgb( blackOpacity / 2, Color.Black ), widthGrayNoRepeat );

			bool white = true;
			// The bound is tested only before each group, so a gray-black-gray group that starts
			// near the bottom still draws all three rows. With Top 0 and Bottom 6, the last group
			// covers rows 5 to 7.
			for ( int i = bounds.Top; i < bounds.Bottom; )
			{
				if ( white )
				{
					graphics.DrawLine( whiteVisiblePen, bounds.Left, i, bounds.Right, i );
					i += widthWhite;
				}
				else
				{
					graphics.DrawLine( grayVisiblePen, bounds.Left, i, bounds.Right, i );
					i += widthGrayNoRepeat;
					graphics.DrawLine( blackVisiblePen, bounds.Left, i, bounds.Right, i );
					i += widthBlack;
					graphics.DrawLine( grayVisiblePen, bounds.Left, i, bounds.Right, i );
					i += widthGrayNoRepeat;
				}

				white = !white;
			}

			whiteVisiblePen.Dispose();
			blackVisiblePen.Dispose();
			grayVisiblePen.Dispose();
		}
	}
}
