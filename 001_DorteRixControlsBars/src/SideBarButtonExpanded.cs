/*
 * Draws one side-bar item as an expanded button: a background from the side bar's visualiser, the
 * item image and a single line of text trimmed with an ellipsis, plus a focus rectangle when
 * focused or selected at design time. LayoutButton computes the text and image rectangles that the
 * constructor stores. The static DrawText and DrawImage are shared by Draw and by DrawDragButton,
 * which paints a semi-transparent copy while the item is dragged.
 */
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel.Design;

namespace DorteRix.Controls.Bars
{
	internal class SideBarButtonExpanded : SideBarButton
	{
		private Rectangle pTextBounds;
		private Rectangle pImageBounds;

		#region Instance Constructors

		public SideBarButtonExpanded(SideBar sideBar, SideBarItem item, Rectangle bounds, Rectangle textBounds, 
			Rectangle imageBounds, ControlSurfaceItemColor foreColor, ControlSurfaceItemColor backColor) : 
			base(sideBar, item, bounds, foreColor, backColor)
		{
			pTextBounds = textBounds;
			pImageBounds = imageBounds;
		}

		#endregion

		#region Public Methods

		/// <summary>
		/// Design mode keeps the default arrow, and at run time the hand cursor marks the button as
		/// clickable.
		/// </summary>
		public override Cursor GetCursor(Point mouseLocation)
		{
			if (this.Bar.IsDesignMode)
				return Cursors.Default;
			else
				return Cursors.Hand;
		}

		public override void Draw(Point mouseLocation, Rectangle clipRectangle, Graphics graphics)
		{
			SideBar sideBar = this.Bar as SideBar;
				
			// Nothing is painted unless the button overlaps the graphics clip. Each part is then
			// tested against clipRectangle on its own, so only the damaged parts are redrawn.
			if (graphics.ClipBounds.IntersectsWith(Bounds))
			{
            	graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None; 
					
				// Draw the background
				sideBar.SideBarVisualiser.PaintButtonBackground(
					sideBar, graphics, this.Bounds, this.BackColor); 

				if (clipRectangle.IntersectsWith(pImageBounds))
					SideBarButtonExpanded.DrawImage(graphics, clipRectangle, pImageBounds, 
						(SideBarItem)this.Item, 255);

				if (this.CommandItem.Text != "")
				{
					if (clipRectangle.IntersectsWith(pTextBounds) &&
						DrawingUtilities.Visible(pTextBounds))
					{
						// Draw the text
						Brush textBrush = null;
						// A disabled item uses the shared SystemBrushes.GrayText, which must not
						// be disposed. Only the brush created here for an enabled item is disposed
						// below.
						if (Item.Enabled)
							textBrush = new SolidBrush(ForeColor.CurrentColor);
						else
							textBrush = SystemBrushes.GrayText;
                    
						DrawText(graphics, textBrush, pTextBounds, sideBar, (SideBarItem)Item);

						if (Item.Enabled)
							textBrush.Dispose();
					}
				}

				// The text may not be visible, but, we should still indicate
				// that it is the current button by showing the focus rect
				if ((sideBar.ShowFocus && Focused ||
					sideBar.IsDesignMode && Item.DesignTimeSelected)) 
						ControlPaint.DrawFocusRectangle(graphics, pTextBounds);
			}
		}

		/// <summary>
		/// Alpha 180 of 255 makes the dragged text partly transparent, and the image is drawn with
		/// the same 180 opacity value.
		/// </summary>
		public static void DrawDragButton(Graphics graphics, Rectangle clipRectangle, SideBarItem item, 
			Rectangle textBounds, Rectangle imageBounds)
		{
			SideBar sideBar = (SideBar)item.Parent;
					
			// Create transparent brush
			Brush transBrush = new SolidBrush(Color.FromArgb(180, item.ButtonForeColor));

			// Draw the text portion of the button while dragging
			DrawText(graphics,  transBrush, textBounds, sideBar, item);
			DrawImage(graphics, clipRectangle, imageBounds, item, 180);
		}

		public static void DrawText(Graphics graphics, Brush brush, Rectangle textBounds,
			SideBar sideBar, SideBarItem item)
		{
			// GenericTypographic avoids the extra padding of the default format. NoWrap keeps the
			// text on one line, and EllipsisCharacter trims it with an ellipsis when it overflows
			// textBounds.
			StringFormat stringFormat = new StringFormat(StringFormat.GenericTypographic);
			stringFormat.Trimming = StringTrimming.EllipsisCharacter;
			stringFormat.FormatFlags = StringFormatFlags.NoWrap;
				
			graphics.DrawString(item.Text , item.Font, brush, textBounds, stringFormat);
		}

		public static void DrawImage(Graphics graphics, Rectangle clipRectangle, 
			Rectangle imageBounds, SideBarItem item, int opacity)
		{
			if (item.ItemImage != null)
			{
				if (item.Enabled)
					DrawingUtilities.DrawTransparentImage(opacity, imageBounds, 
						graphics, imageBounds, item.ItemImage);
				else
					DrawingUtilities.DrawDisabledImage(opacity, clipRectangle, 
						graphics, imageBounds, item.ItemImage);
			}
		}

		public static void LayoutButton(Rectangle bounds, SideBar sideBar, SideBarItem item,
			out Rectangle textRectangle, out Rectangle imageRectangle)
		{
			textRectangle = Rectangle.Empty;
			imageRectangle = Rectangle.Empty;
			Rectangle imageOutputRect = Rectangle.Empty;
			Rectangle textOutputRect = Rectangle.Empty;
			// The bounds are shrunk by 5 pixels on each side before layout, so bounds (0, 0, 100,
			// 40) give an input rectangle of (5, 5, 90, 30). An item with no text or no image
			// keeps Rectangle.Empty for that part.
			Rectangle inputRect = bounds;

			// Pad the bounds so text is not right at edge
			inputRect = new Rectangle(bounds.Left + 5, bounds.Top + 5, 
				bounds.Width - 10, bounds.Height - 10);

			// Find out size of image
			Size imageSize = Size.Empty;
			if (item.ItemImage != null)
				imageSize = item.ItemImage.Size;

			// Get size of text
			Size textSize = LayoutUtility.GetTextSize(item.Font, item.Text, sideBar);
                
			// Calculate image and text bounds
			LayoutUtility.CalculateImageAndTextBounds(inputRect,
				sideBar.TextImageRelation, sideBar.ImageAlign, imageSize, 
				sideBar.TextAlign, textSize, 5, out textOutputRect, out imageOutputRect);
            
			// Size and position the text
			if (item.Text != "")
				textRectangle = LayoutUtility.LayoutItem(sideBar.TextAlign, textSize, textOutputRect);
                
			// Size and position the image
			if (item.ItemImage != null)
				imageRectangle = LayoutUtility.LayoutItem(sideBar.ImageAlign, item.ItemImage.Size, imageOutputRect);
		}

		#endregion
	}
}
