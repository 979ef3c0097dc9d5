/*
 * Paints a side bar in a flat style for the ISideBarVisualiser contract. Header, footer and
 * buttons are filled with solid colors taken from the SideBar or from the ControlSurfaceItemColor
 * passed in. White and black lines give sunken borders and pressed buttons. Chevrons and arrow
 * heads are drawn through DrawingUtilities. Brushes and pens created in most methods are disposed
 * before return.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
	internal class SideBarVisualiserFlat : ISideBarVisualiser
	{		
		#region Public Methods (8)

		public Color GetFooterBackColor(SideBar sideBar)
		{
			// The footer uses the same color as the buttons, matching PaintFooter.
			return sideBar.ButtonBackColor ;
		}
		
		public void PaintExpandCollapseButton(SideBar sideBar,
			Graphics graphics,
			Rectangle bounds,
			ControlSurfaceItemColor color,
			Orientation orientation)
		{
			Rectangle chevronRect = bounds;

			// Insets the chevron 5 px left and 6 px top and shrinks it by 12 each way, so 24x24
			// bounds at the origin give a 12x12 chevron at (5,6).
			chevronRect = new Rectangle(bounds.Left + 5, bounds.Top + 6 , bounds.Width - 12, bounds.Height - 12);

			// A fully transparent state skips the fill, so only the chevron is drawn.
			if (color.CurrentOpacity > 0)
			{
				SolidBrush brush = new SolidBrush(color.CurrentColor);
				graphics.FillRectangle(brush,bounds);
				brush.Dispose();
			}
			
			DrawingUtilities.DrawChevron(graphics,chevronRect,Color.Black,orientation);
		}

		public void PaintBorder(SideBar sideBar,
			Graphics graphics,
			Rectangle bounds)
		{
			// White bottom and right edges with black left and top edges give a sunken frame.
			graphics.DrawLine(Pens.White,bounds.Left,bounds.Bottom,bounds.Right,bounds.Bottom);
			graphics.DrawLine(Pens.White,bounds.Right,bounds.Bottom,bounds.Right,bounds.Top);
			graphics.DrawLine(Pens.Black,bounds.Left,bounds.Bottom,bounds.Left,bounds.Top);
			graphics.DrawLine(Pens.Black,bounds.Left,bounds.Top,bounds.Right,bounds.Top);
		}

		public void PaintHeader(SideBar sideBar,
			Graphics graphics)
		{
			Rectangle titleFillRect = sideBar.TitleBounds;
			
			// Insets the fill by one pixel on the left, top and right, and by two at the bottom
			// when expanded, leaving Bottom-1 free for the white line drawn below.
			titleFillRect = 
				new Rectangle(titleFillRect.Left+1,
				sideBar.TitleBounds.Top+1,
				sideBar.TitleBounds.Width-2,
				sideBar.TitleBounds.Height-(sideBar.Collapsed ? 1 : 2));

			SolidBrush titleBackgroundBrush = new SolidBrush(sideBar.Color);
			graphics.SmoothingMode = SmoothingMode.None;
			graphics.FillRectangle(titleBackgroundBrush,titleFillRect);

			if (!sideBar.Collapsed)
				graphics.DrawLine(Pens.White,sideBar.TitleBounds.Left+1,sideBar.TitleBounds.Bottom-1,sideBar.TitleBounds.Right-1,sideBar.TitleBounds.Bottom-1);
			
			// The title shows the selected item's text only when the bar is expanded and an item
			// is selected.
			if (!sideBar.Collapsed && sideBar.SelectedItem != null)
			{
				SolidBrush fontBrush = new SolidBrush(sideBar.TitleForeColor);
				
				StringFormat format = new StringFormat(StringFormat.GenericTypographic);
				format.Alignment = ConversionUtilities.StringAlignmentFromHorizontalAlignment(sideBar.TitleTextAlign);
				// One line, trimmed with an ellipsis when the text is wider than TitleTextBounds.
				format.Trimming = StringTrimming.EllipsisCharacter;
				format.FormatFlags = StringFormatFlags.NoWrap;

				graphics.DrawString(sideBar.SelectedItem.Text,sideBar.TitleFont,fontBrush,sideBar.TitleTextBounds,format);
				fontBrush.Dispose();
			}

			titleBackgroundBrush.Dispose();
				
		}

		public void PaintFooter(SideBar sideBar,
			Graphics graphics)
		{
			Brush backBrush = new SolidBrush(sideBar.ButtonBackColor);
			graphics.FillRectangle(backBrush,sideBar.FooterBounds);

			backBrush.Dispose();
		}

		public void PaintButtonBackground(SideBar sideBar,
			Graphics graphics,
			Rectangle bounds,
			ControlSurfaceItemColor color)
		{
			Brush backgroundBrush = null;
			
			backgroundBrush = new SolidBrush(color.CurrentColor);

			graphics.FillRectangle(backgroundBrush,bounds);

			Pen backPenLight = new Pen(Color.FromArgb(175,Color.White));
			Pen backPenDark = new Pen(Color.FromArgb(125,Color.Black));

			// Only pressed or checked buttons get the inset frame; other states are a plain fill.
			if (color.State == ControlSurfaceState.Pressed || color.State == ControlSurfaceState.Checked)
			{
				graphics.DrawLine(backPenLight,bounds.Left+1,bounds.Bottom-1,bounds.Right-1,bounds.Bottom-1);
				graphics.DrawLine(backPenLight,bounds.Right-1,bounds.Bottom-2,bounds.Right-1,bounds.Top+1);
				graphics.DrawLine(backPenDark,bounds.Left,bounds.Bottom-1,bounds.Left,bounds.Top);
				graphics.DrawLine(backPenDark,bounds.Left+1,bounds.Top,bounds.Right-1,bounds.Top);
			}

			backgroundBrush.Dispose();
			backPenLight.Dispose();
			backPenDark.Dispose();
		}

		public void PaintSeparator(SideBar sideBar,
			Graphics graphics,
			Point start,
			Point end)
		{
			graphics.DrawLine(new Pen(sideBar.ButtonBackColor),start,end);
		}

		public void PaintMenuButtonGlyph(SideBar sideBar, Graphics graphics, Rectangle bounds)
		{
			graphics.SmoothingMode = SmoothingMode.AntiAlias;
			
			Rectangle chevronRect;
			Rectangle triangleRect;
			// A fixed 6x6 chevron placed 7 px in and 10 px down, whatever the size of the bounds.
			chevronRect= new Rectangle(bounds.Left + 7, bounds.Top + 10  , 6,6);
		
			// Lower half of the bounds: bounds (0,0,20,30) give a triangle area of (0,15,20,15).
			triangleRect = new Rectangle(bounds.Left, bounds.Height/2 + bounds.Top, bounds.Width, bounds.Height / 2);

			DrawingUtilities.DrawChevron(graphics,chevronRect,Color.Black,Orientation.Right);
			DrawingUtilities.DrawArrowHead(graphics,triangleRect,Color.Black,Position.Bottom,Size.Empty);
		}

		#endregion Public Methods
	}

}
