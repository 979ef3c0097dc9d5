/*
 * Paints the parts of a SideBar in the Office 2003 style. Fills are gradients from
 * PredefinedBrushes.GetOutlook2003Brush running from white to the bar's or item's colour, with
 * black outlines, separators and glyphs. The class keeps no state: each method reads what it needs
 * from the SideBar and bounds it is given. Each method disposes the brushes it creates before
 * returning. Several methods set SmoothingMode on the shared Graphics and leave it that way.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
    #region SideBarVisualiserOffice2003

    internal class SideBarVisualiserOffice2003 :
        ISideBarVisualiser
    {
        #region ISideBarVisualiser Members

        public Color GetFooterBackColor(SideBar sideBar)
        {
            return sideBar.Color;
        }

        public void PaintExpandCollapseButton(SideBar sideBar, Graphics graphics, Rectangle bounds, ControlSurfaceItemColor color, Orientation orientation)
        {                       
            Rectangle arrow = bounds;
            // The chevron is inset 5 pixels from the left and 6 from the top, and shrinks by 12 in
            // each dimension. For example, bounds (0,0,24,24) give (5,6,12,12).
            arrow = new Rectangle(bounds.Left + 5, bounds.Top + 6, bounds.Width - 12, bounds.Height - 12);
            // A fully transparent colour (opacity 0) skips the background, but the chevron is
            // still drawn.
            if (color.CurrentOpacity > 0)
            {                
                graphics.SmoothingMode = SmoothingMode.None;
                Color background = color.CurrentColor;
                Color gradient = Color.FromArgb(color.CurrentOpacity, Color.White);
                Brush b = PredefinedBrushes.GetOutlook2003Brush(gradient, background, bounds, false);
                graphics.FillRectangle(b, bounds);
                b.Dispose();
            }
            DrawingUtilities.DrawChevron(graphics, arrow, Color.Black, orientation);
        }

        public void PaintBorder(SideBar sideBar, Graphics graphics, Rectangle bounds)
        {
            graphics.DrawRectangle(Pens.Black, bounds);
        }

        public void PaintHeader(SideBar sideBar, Graphics graphics)
        {
            Rectangle borderRectangle = sideBar.TitleBounds;
            // Width and height are reduced by one because DrawRectangle covers Width+1 by Height+1
            // pixels. This keeps the outline inside TitleBounds.
            borderRectangle = new Rectangle(borderRectangle.Left, sideBar.TitleBounds.Top, sideBar.TitleBounds.Width - 1, sideBar.TitleBounds.Height - 1);
            Brush backgroundBrush = PredefinedBrushes.GetOutlook2003Brush(Color.White, sideBar.Color, sideBar.TitleBounds, false);

            graphics.SmoothingMode = SmoothingMode.None;
            graphics.FillRectangle(backgroundBrush, sideBar.TitleBounds);
            graphics.DrawRectangle(Pens.Black, borderRectangle);
            // The title text appears only when the bar is expanded and has a selected item. It is
            // kept to one line, cut with an ellipsis, and aligned according to TitleTextAlign.
            if (!sideBar.Collapsed && sideBar.SelectedItem != null)
            {
                Brush textBrush = new SolidBrush(sideBar.TitleForeColor);
                StringFormat format = new StringFormat(StringFormat.GenericTypographic);
                format.Alignment = ConversionUtilities.StringAlignmentFromHorizontalAlignment(sideBar.TitleTextAlign);
                format.Trimming = StringTrimming.EllipsisCharacter;
                format.FormatFlags = StringFormatFlags.NoWrap;
                graphics.DrawString(sideBar.SelectedItem.Text, sideBar.TitleFont, textBrush, sideBar.TitleTextBounds, format);
                textBrush.Dispose();
            }
            backgroundBrush.Dispose();
        }

        public void PaintFooter(SideBar sideBar, Graphics graphics)
        {
            Brush backgroundBrush = PredefinedBrushes.GetOutlook2003Brush(Color.White, sideBar.Color, sideBar.FooterBounds, false);
            graphics.FillRectangle(backgroundBrush, sideBar.FooterBounds);
            // Only the top edge of the footer gets a line, to separate it from the content above.
            graphics.DrawLine(Pens.Black, new Point(sideBar.FooterBounds.Left, sideBar.FooterBounds.Top),
                new Point(sideBar.FooterBounds.Right, sideBar.FooterBounds.Top));
            backgroundBrush.Dispose();
        }

        public void PaintButtonBackground(SideBar sideBar, Graphics graphics, Rectangle bounds, ControlSurfaceItemColor color)
        {
            Brush background = null;
            
            // Normal and Hot share one gradient. Every other state, such as pressed, uses the
            // variant chosen by passing true.
            if (color.State == ControlSurfaceState.Normal || color.State == ControlSurfaceState.Hot)
            {
                background = PredefinedBrushes.GetOutlook2003Brush(Color.White, color.CurrentColor, bounds, false);
            }
            else
            {
                background = PredefinedBrushes.GetOutlook2003Brush(Color.White, color.CurrentColor, bounds, true);
            }
            graphics.FillRectangle(background, bounds);
            background.Dispose();
        }

        public void PaintSeparator(SideBar sideBar, Graphics graphics, Point start, Point end)
        {
            graphics.DrawLine(Pens.Black, start, end);
        }

        public void PaintMenuButtonGlyph(SideBar sideBar, Graphics graphics, Rectangle bounds)
        {            
            // Antialiasing is switched on for the glyph and left on afterwards. The other painting
            // methods set SmoothingMode themselves where they depend on it.
            graphics.SmoothingMode = SmoothingMode.AntiAlias;
            // The chevron is a fixed 6x6 square offset 7 right and 10 down, and the arrow head
            // fills the lower half. For example, bounds (0,0,20,30) give chevron (7,10,6,6) and
            // arrow (0,15,20,15).
            Rectangle chevron = new Rectangle(bounds.Left + 7, bounds.Top + 10, 6, 6);
            Rectangle arrow = new Rectangle(bounds.Left, (bounds.Height / 2) + bounds.Top, bounds.Width, bounds.Height / 2);
            DrawingUtilities.DrawChevron(graphics, chevron, Color.Black, Orientation.Right);
            DrawingUtilities.DrawArrowHead(graphics, arrow, Color.Black, Position.Bottom, Size.Empty);
        }

        #endregion
    }
    #endregion
}
