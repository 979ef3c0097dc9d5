/*
 * Static helpers for measuring text with GDI+ and for placing rectangles: aligning an item inside
 * bounds, splitting bounds into main and sub item areas, and dividing bounds between text and
 * image according to a TextImageRelation. The measuring methods open a Graphics on the given
 * control's window handle and dispose it after one MeasureString call. CalculateTextHeight works
 * out an available width and then calls the width-limited measuring overloads. LayoutItem and
 * CalculateImageAndTextBounds read alignment through the private ContentAlignment row and column
 * tests at the end. No state is held between calls.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
	internal class LayoutUtility
	{
		#region Public Static Methods ------------------------------------------

		/// <summary>
		/// Measures without a width limit, so text wraps only at explicit line breaks.
		/// </summary>
		public static int GetTextHeight(Font font, string text, Control control)
		{
			return GetTextSize(font, text, control).Height;
		}

		// Has certain edge conditions which should not be too often seen when 
		// using this, but if did occur may cause error - which is why it is
		// not used by VistaBar.
		public static int GetTextHeight(Font font, int width, string text, Control control)
		{
			return GetTextSize(font, width, text, control).Height;
		}

		// Logic taken from a private Graphics extension method in .Net.
		// Determines the pixel size of the specified text.
		public static Size GetTextSize(Font font, string text, Control control)
		{
			// Needs a created window handle, and the Graphics is disposed after measuring.
			Graphics graphics = Graphics.FromHwnd(control.Handle);
			// The AntiAlias hint and GenericTypographic format measure the glyphs without the
			// default padding GDI+ adds.
			graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias;
			SizeF sizeF = graphics.MeasureString(text, font,
				new PointF(0, 0), StringFormat.GenericTypographic);
			graphics.Dispose();
			// Rounds up, so a measured width of 52.3 becomes 53.
			int textWidth = (int)Math.Ceiling(sizeF.Width);

			// On simple label controls in .Net there is an artifical pixel added on to text
			// width for italic text, I am making my own logic based on this .Net control.
			if (font.Italic)
				textWidth += (int)(font.SizeInPoints / 5);

			return new Size(
				textWidth,
				(int)Math.Ceiling(sizeF.Height));
		}

		// Logic taken from a private Graphics extension method in .Net.
		// Determines the pixel size of the specified text.
		public static Size GetTextSize(Font font, int width, string text, Control control)
		{
			Graphics graphics = Graphics.FromHwnd(control.Handle);
			graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias;
			// Wraps the text at the given width.
			SizeF sizeF = graphics.MeasureString(text, font, width, StringFormat.GenericTypographic);
			graphics.Dispose();
			int textWidth = (int)Math.Ceiling(sizeF.Width);

			// On simple label controls in .Net there is an artifical pixel added on to text
			// width for italic text, I am making my own logic based on this .Net control.
			// Additionally, should normally make sure the calculated width does not
			// exceed the specific width you passed in.
			if (font.Italic)
				textWidth += (int)(font.SizeInPoints / 5);
			// Only the width is clamped to the limit; the height still covers every wrapped line.
			if (textWidth > width)
				textWidth = width;

			return new Size(
				textWidth,
				(int)Math.Ceiling(sizeF.Height));
		}

		/// <summary>
		/// Treats Empty as "nothing" rather than as a rectangle at the origin. Rectangle.Union of
		/// Empty and (10,10,5,5) would give (0,0,15,15), whereas this returns (10,10,5,5).
		/// </summary>
		public static Rectangle Union(Rectangle rectangle1, Rectangle rectangle2)
		{
			Rectangle union = Rectangle.Empty;
			if (rectangle1 == Rectangle.Empty && rectangle2 == Rectangle.Empty)
				union = Rectangle.Empty;
			else if (rectangle1 == Rectangle.Empty)
				union = rectangle2;
			else if (rectangle2 == Rectangle.Empty)
				union = rectangle1;
			else
				union = Rectangle.Union(rectangle1, rectangle2);
			return union;
		}

		public static int Distance(Point point1, Point point2)
		{
			int x = point1.X - point2.X;
			int y = point1.Y - point2.Y;
			// Truncates toward zero: (0,0) to (3,4) gives 5, and (0,0) to (1,1) gives 1.
			return (int)Math.Sqrt(x*x + y*y);
		}

		public static bool AreEqual(Rectangle rectangle1, Rectangle rectangle2)
		{
			// Compares position and size field by field.
			return (rectangle1.Top == rectangle2.Top && rectangle1.Left == rectangle2.Left
				 && rectangle1.Width == rectangle2.Width && rectangle1.Height == rectangle2.Height);
		}

		// Description: Calculates the bounds of the control minus padding.
		public static Rectangle GetDrawingBounds(Control control)
		{
			Padding padding = control.Padding;
			// The result is in client coordinates; e.g. a 200x100 client area with padding 5 all
			// round gives (5,5,190,90).
			return new Rectangle(
							padding.Left,
							control.Padding.Top,
							control.ClientRectangle.Width - control.Padding.Horizontal,
							control.ClientRectangle.Height - control.Padding.Vertical);
		}

		// Description: Aligns an item inside specified bounds and returns the bounds of the item.
		public static Rectangle LayoutItem(ContentAlignment alignment, Size size, Rectangle bounds)
		{
			int top = 0;
			int left = 0;
			int width = size.Width;
			int height = size.Height;
			// The vertical and horizontal placement are chosen independently; a Middle row or
			// Center column falls through to centring.
			if (IsAtTop(alignment))
			{
				top = bounds.Top;
			}
			else if (IsAtBottom(alignment))
			{
				top = bounds.Bottom - height;
			}
			else
			{
				top = bounds.Top + (bounds.Height - height)/2;
			}

			if (IsAtLeft(alignment))
			{
				left = bounds.Left;
			}
			else if (IsAtRight(alignment))
			{
				left = bounds.Right - width;
			}
			else
			{
				left = bounds.Left + (bounds.Width - width)/2;
				// Centring never moves left of bounds when the item is wider than them; vertical
				// centring has no such guard.
				if (left < bounds.Left)
				{
					left = bounds.Left;
				}
			}
			// These clamps are against absolute zero, not against bounds. The size is then cut to
			// fit bounds without moving the position.
			if (left < 0)
			{
				left = 0;
			}
			if (top < 0)
			{
				top = 0;
			}
			if (bounds.Width < width)
			{
				width = bounds.Width;
			}
			if (bounds.Height < height)
			{
				height = bounds.Height;
			}

			return new Rectangle(left, top, width, height);
		}

		public static void GetItemBounds(
			Rectangle clientAreaBounds,
			Position itemPosition,
			int subItemSize,
			out Rectangle mainItemBounds,
			out Rectangle subItemBounds)
		{
			mainItemBounds = Rectangle.Empty;
			subItemBounds = Rectangle.Empty;
			// Carves subItemSize off the named side and gives the rest to the main item. E.g.
			// client (0,0,100,30), Right, 16 gives main (0,0,84,30) and sub (84,0,16,30). With
			// None the sub item stays Empty and the main item takes the whole area; an unlisted
			// value leaves both Empty.
			switch (itemPosition)
			{
				case Position.Top:
					mainItemBounds = new Rectangle(
						clientAreaBounds.Left,
						clientAreaBounds.Top + subItemSize,
						clientAreaBounds.Width,
						clientAreaBounds.Height - subItemSize);
					subItemBounds = new Rectangle(
						clientAreaBounds.Left,
						clientAreaBounds.Top,
						clientAreaBounds.Width,
						subItemSize);
					break;
				case Position.Right:
					mainItemBounds = new Rectangle(
						clientAreaBounds.Left,
						clientAreaBounds.Top,
						clientAreaBounds.Width - subItemSize,
						clientAreaBounds.Height);
					subItemBounds = new Rectangle(
						clientAreaBounds.Right - subItemSize,
						clientAreaBounds.Top,
						subItemSize,
						clientAreaBounds.Height);
					break;
				case Position.Bottom:
					mainItemBounds = new Rectangle(
						clientAreaBounds.Left,
						clientAreaBounds.Top,
						clientAreaBounds.Width,
						clientAreaBounds.Height - subItemSize);
					subItemBounds = new Rectangle(
						clientAreaBounds.Left,
						clientAreaBounds.Bottom - subItemSize,
						clientAreaBounds.Width,
						subItemSize);
					break;
				case Position.Left:
					mainItemBounds = new Rectangle(
						clientAreaBounds.Left + subItemSize,
						clientAreaBounds.Top,
						clientAreaBounds.Width - subItemSize,
						clientAreaBounds.Height);
					subItemBounds = new Rectangle(
						clientAreaBounds.Left,
						clientAreaBounds.Top,
						subItemSize,
						clientAreaBounds.Height);
					break;
				case Position.None:
					mainItemBounds = new Rectangle(
						clientAreaBounds.Left,
						clientAreaBounds.Top,
						clientAreaBounds.Width,
						clientAreaBounds.Height);
					break;
			}
		}

		// Note: this method is designed to work with a text + image grouping
		// where text and image cannot be stretched.
		public static int CalculateTextHeight(
			Control control,
			TextImageRelation textImageRelation,
			bool multilineText,
			int width,
			int margin,
			Font font,
			Size imageSize,
			string text)
		{
			int availableWidth;
			// Stacked layouts lose both paddings and two margins: width 100, padding 2 each side,
			// margin 3 gives 90. Side-by-side layouts also lose the image width plus a margin when
			// there is an image: with a 16-pixel image this gives 100-5-19-5=71.
			if (textImageRelation == TextImageRelation.ImageAboveText ||
				textImageRelation == TextImageRelation.TextAboveImage)
			{
				availableWidth = ((-control.Padding.Left - margin) + width - margin) - control.Padding.Right;
			}
			else
			{
				int imageSpace = imageSize.Width;
				availableWidth = width;
				availableWidth -= (control.Padding.Left + margin);
				availableWidth -= (imageSpace + (imageSpace > 0 ? margin : 0));
				availableWidth -= (control.Padding.Right + margin);
			}

			int textHeight = 0;
			// A non-positive available width returns 0 without measuring.
			if (availableWidth > 0)
			{
				// For single-line text any non-empty string is measured as "X", so the result is
				// one line's height whatever the content.
				if (multilineText)
					textHeight = GetTextSize(font, availableWidth, text, control).Height;
				else
					textHeight = GetTextHeight(font, availableWidth, (text != "" ? "X" : ""), control);
			}

			return textHeight;
		}

		// Given bounds, determines the relative bounds of the text and image.
		public static void CalculateImageAndTextBounds(
			Rectangle bounds,
			TextImageRelation textImageRelation,
			ContentAlignment imageAlign,
			Size imageSize,
			ContentAlignment textAlign,
			Size textSize,
			int internalMargin,
			out Rectangle textBounds,
			out Rectangle imageBounds)
		{
			textBounds = Rectangle.Empty;
			imageBounds = Rectangle.Empty;

			// Determines the gap between the text and image if rendered side by side.
			int InternalGap = ((textSize != Size.Empty) && (imageSize != Size.Empty)) ? internalMargin : 0;

			// Handle cases where text or image size is zero.
			if ((textSize == Size.Empty) || (imageSize == Size.Empty))
			{
				if (textSize != Size.Empty)
					textBounds = bounds;
				else if (imageSize != Size.Empty)
					imageBounds = bounds;
			}
			else
			{
				int textHeight = textSize.Height;
				int imageHeight = imageSize.Height;

				switch (textImageRelation)
				{
					case TextImageRelation.Overlay:
						textBounds = bounds;
						imageBounds = bounds;
						break;
					case TextImageRelation.TextAboveImage:
						if (IsAtTop(textAlign))
						{
							textBounds = new Rectangle(bounds.Left, bounds.Top, bounds.Width, textHeight);
							imageBounds = new Rectangle(bounds.Left,
								textBounds.Bottom + internalMargin,
								bounds.Width,
								Math.Max(0, bounds.Height - textBounds.Height - internalMargin));
						}
						else if (IsAtBottom(imageAlign))
						{
							textBounds = new Rectangle(bounds.Left, bounds.Top,
								bounds.Width, Math.Max(0, bounds.Height - internalMargin - imageHeight));
							imageBounds = new Rectangle(bounds.Left,
								textBounds.Bottom + internalMargin,
								bounds.Width, imageHeight);
						}
						else
						{
							// Splits the height minus the margin in proportion to natural heights.
							// E.g. text 20, image 60, bounds height 104, margin 4 gives text
							// round(0.25*100)=25 and image 104-4-25=75.
							float textPercentage = (float)textHeight/(float)(textHeight + imageHeight);
							int textBoundsHeight = (int)Math.Round(textPercentage*(bounds.Height - internalMargin));
							int imageBoundsHeight = bounds.Height - internalMargin - textBoundsHeight;
							textBounds = new Rectangle(bounds.Left, bounds.Top, bounds.Width, textBoundsHeight);
							imageBounds = new Rectangle(bounds.Left,
								textBounds.Bottom + internalMargin,
								bounds.Width, imageBoundsHeight);
						}
						break;
					case TextImageRelation.ImageAboveText:
						if (IsAtTop(imageAlign))
						{
							imageBounds = new Rectangle(bounds.Left, bounds.Top, bounds.Width, imageHeight);
							textBounds = new Rectangle(bounds.Left,
								imageBounds.Bottom + internalMargin,
								bounds.Width,
								Math.Max(0, bounds.Height - imageBounds.Height - internalMargin));
						}
						else if (IsAtBottom(textAlign))
						{
							imageBounds = new Rectangle(bounds.Left, bounds.Top,
									bounds.Width, Math.Max(0, bounds.Height - internalMargin - textHeight));
							textBounds = new Rectangle(bounds.Left,
									imageBounds.Bottom + internalMargin,
									bounds.Width, textHeight);
						}
						else
						{
							float imagePercentage = (float)imageHeight/(float)(textHeight + imageHeight);
							int imageBoundsHeight = (int)Math.Round(imagePercentage*(bounds.Height - internalMargin));
							int textBoundsHeight = bounds.Height - internalMargin - imageBoundsHeight;
							imageBounds = new Rectangle(bounds.Left, bounds.Top, bounds.Width, imageBoundsHeight);
							textBounds = new Rectangle(bounds.Left, imageBounds.Bottom + internalMargin,
								bounds.Width, textBoundsHeight);
						}
						break;

					// Only these two accounted for in current usage of this method in VistaBar.
					case TextImageRelation.TextBeforeImage:
						// The image keeps its natural width at the right and the text takes what
						// remains after the gap. E.g. bounds (0,0,100,20), image width 16, gap 4
						// give text (0,0,80,20) and image (84,0,16,20).
						textBounds = new Rectangle(bounds.Left, bounds.Top,
								Math.Max(0, bounds.Width - imageSize.Width - InternalGap), bounds.Height);
						imageBounds = new Rectangle(bounds.Left + textBounds.Width + InternalGap,
								bounds.Top,
								imageSize.Width,
								bounds.Height);
						break;
					case TextImageRelation.ImageBeforeText:
						imageBounds = new Rectangle(bounds.Left, bounds.Top, imageSize.Width, bounds.Height);
						textBounds = new Rectangle(bounds.Left + imageBounds.Width + internalMargin,
								bounds.Top,
								Math.Max(0, bounds.Width - imageBounds.Width - InternalGap),
								bounds.Height);
						break;
				}
			}
		}

		#endregion -------------------------------------------------------------

		#region Private Static Methods -----------------------------------------

		/// <summary>
		/// Each of these predicates tests one row or column of the 3x3 ContentAlignment grid; only
		/// those nine single values match.
		/// </summary>
		private static bool IsAtTop(ContentAlignment position)
		{
			return (position == ContentAlignment.TopLeft) ||
							(position == ContentAlignment.TopCenter) ||
							(position == ContentAlignment.TopRight);
		}

		private static bool IsAtMiddle(ContentAlignment position)
		{
			return (position == ContentAlignment.MiddleLeft) ||
							(position == ContentAlignment.MiddleCenter) ||
							(position == ContentAlignment.MiddleRight);
		}

		private static bool IsAtBottom(ContentAlignment position)
		{
			return (position == ContentAlignment.BottomLeft) ||
							(position == ContentAlignment.BottomCenter) ||
							(position == ContentAlignment.BottomRight);
		}

		private static bool IsAtLeft(ContentAlignment position)
		{
			return (position == ContentAlignment.TopLeft) ||
							(position == ContentAlignment.MiddleLeft) ||
							(position == ContentAlignment.BottomLeft);
		}

		private static bool IsAtCentre(ContentAlignment position)
		{
			return (position == ContentAlignment.TopCenter) ||
							(position == ContentAlignment.MiddleCenter) ||
							(position == ContentAlignment.BottomCenter);
		}

		private static bool IsAtRight(ContentAlignment position)
		{
			return (position == ContentAlignment.TopRight) ||
							(position == ContentAlignment.MiddleRight) ||
							(position == ContentAlignment.BottomRight);
		}

		#endregion -------------------------------------------------------------
	}
}
