/*
 * Draws a side-bar button in its collapsed form, which shows only the item image centred in its
 * bounds. The button draws its background through the side bar's visualiser and then the image. It
 * adds a focus rectangle when it has keyboard focus or is selected in the designer. The static
 * helpers lay out and draw the image, and also serve drag feedback.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;


namespace DorteRix.Controls.Bars
{
	internal class SideBarButtonCollapsed : SideBarButton
	{
		
		private Rectangle pCollapsedImageBounds;

		#region Constructors

		public SideBarButtonCollapsed(SideBar sideBar, SideBarItem item, Rectangle bounds, Rectangle collapsedImageBounds, ControlSurfaceItemColor foreColor, ControlSurfaceItemColor backColor): base(sideBar, item, bounds, foreColor, backColor)
		{
			pCollapsedImageBounds = collapsedImageBounds;
		}

		#endregion

		#region Function GetCursor(Point) As Cursor

		/// <summary>
		/// Shows the hand cursor only at run time; the designer keeps the default cursor.
		/// </summary>
		public override Cursor GetCursor(Point mouseLocation)
		{
			if (Bar.IsDesignMode)
			{
				return Cursors.Default;
			}
			else
			{
				return Cursors.Hand;
			}
		}

		#endregion

		#region Function Draw(Point, Rectangle, Graphics)

		/// <summary>
		/// Nothing is painted unless the clip area touches the button. The image is drawn only if
		/// its own bounds are in the clip area.
		/// </summary>
		public override void Draw (Point mouseLocation, Rectangle clipRectangle, Graphics graphics)
		{
			SideBar sideBar = Bar as SideBar;

			if (clipRectangle.IntersectsWith(Bounds))
			{
				graphics.SmoothingMode = SmoothingMode.None;
				sideBar.SideBarVisualiser.PaintButtonBackground(sideBar, graphics, Bounds, BackColor);
				
				if (clipRectangle.IntersectsWith(pCollapsedImageBounds))
				{
					DrawImage(graphics, clipRectangle, pCollapsedImageBounds, (SideBarItem) Item, 255);
				}

				// && binds tighter than ||, so focus is drawn either when ShowFocus is on and the
				// button has focus, or when the item is selected in the designer.
				if (sideBar.ShowFocus && Focused  || (sideBar.IsDesignMode && Item.DesignTimeSelected))
				{
					Rectangle focusRectangle = pCollapsedImageBounds;
					// Grows the image bounds by 2 pixels so the dotted rectangle does not cover
					// the image.
					focusRectangle.Inflate(2, 2);

					ControlPaint.DrawFocusRectangle(graphics, focusRectangle);
				}
			}
		}

		/// <summary>
		/// Items without an image draw nothing. Disabled items get the disabled rendering at the
		/// same opacity.
		/// </summary>
		public static void DrawImage(Graphics graphics, Rectangle clipRectangle, Rectangle imageBounds, SideBarItem item, int opacity)
		{
			if (item.ItemImage!=null)
			{
				if (item.Enabled)
				{
					DrawingUtilities.DrawTransparentImage(opacity, clipRectangle, graphics, imageBounds, item.ItemImage);
				}
				else
				{
					DrawingUtilities.DrawDisabledImage(opacity, clipRectangle, graphics, imageBounds, item.ItemImage);
				}
			}
		}


		public static void LayoutButton(Rectangle bounds, SideBarItem item, out Rectangle imageRectangle)
		{
			Rectangle titleBounds = bounds;
			titleBounds.Inflate(-5, -5);


			// Centres the full-size item image in bounds, so item.ItemImage must not be null here.
			imageRectangle = LayoutUtility.LayoutItem(ContentAlignment.MiddleCenter, item.ItemImage.Size, bounds);
		}


		public static void DrawDragButton(Graphics graphics, Rectangle clipRectangle, SideBarItem item, Rectangle imageBounds)
		{
			// Uses opacity 180 so the dragged button shows fainter than a normal one at 255.
			DrawImage(graphics, clipRectangle, imageBounds, item, 180);
		}


		#endregion
	}
}
