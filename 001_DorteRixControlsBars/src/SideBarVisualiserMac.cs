/*
 * Paints the parts of a side bar: header, footer, border, separators, button backgrounds and the
 * expand/collapse and menu glyphs. The class holds no state; each method works only from the side
 * bar and the arguments it is given, taking colours from the side bar's Color, BorderPen and title
 * settings or from the passed item colour. Every method that creates a brush disposes it before
 * returning.
 */
#region Using Directives

using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

using DorteRix.Controls;

#endregion
namespace DorteRix.Controls.Bars
{
    internal class SideBarVisualiserMac : ISideBarVisualiser
    {
        #region Methods

        public Color GetFooterBackColor(SideBar sideBar)
        {
            return sideBar.Color;
        }

        public void PaintExpandCollapseButton(SideBar sideBar, Graphics graphics, Rectangle bounds, ControlSurfaceItemColor color, Orientation orientation)
        {
            Rectangle chevronRectangle = bounds;
            // The chevron sits 5 pixels in from the left and 6 from the top and is 12 pixels
            // narrower and shorter: bounds (0, 0, 30, 30) give (5, 6, 18, 18).
            chevronRectangle = new Rectangle(bounds.Left + 5, bounds.Top + 6, bounds.Width - 12, bounds.Height - 12);

            // The gradient fill appears only while the item has some opacity; at 0 only the
            // chevron is drawn.
            if (color.CurrentOpacity > 0)
            {
                graphics.SmoothingMode = SmoothingMode.None;
                Color bottomColor = Color.FromArgb(color.CurrentOpacity, color.CurrentColor);
                Color topColor = Color.FromArgb(color.CurrentOpacity, Color.White);
                Brush brush = PredefinedBrushes.GetOutlook2007Brush(topColor, bottomColor, bounds);
                graphics.FillRectangle(brush, bounds);
                brush.Dispose();
            }

            // The side bar colour is passed through ModifyIntensity with 0.5, the same colour
            // PaintMenuButtonGlyph uses.
            Color chevronColor = ColorManagement.ModifyIntensity(sideBar.Color, 0.5f);
            DrawingUtilities.DrawChevron(graphics, chevronRectangle, chevronColor, orientation);
        }

        public void PaintBorder(SideBar sideBar, Graphics graphics, Rectangle bounds)
        {
            graphics.DrawRectangle(sideBar.BorderPen, bounds);
        }

        public void PaintHeader(SideBar sideBar, Graphics graphics)
        {
            // One pixel narrower and shorter than TitleBounds because DrawRectangle outlines
            // Width+1 by Height+1 pixels; this keeps the border inside the title area.
            Rectangle titleRectangle = new Rectangle(sideBar.TitleBounds.Left, sideBar.TitleBounds.Top,
                sideBar.TitleBounds.Width - 1, sideBar.TitleBounds.Height - 1);

            Brush brush =  PredefinedBrushes.GetMacBrush(Color.White, sideBar.Color, sideBar.TitleBounds);
            graphics.SmoothingMode = SmoothingMode.None;
            graphics.FillRectangle(brush, sideBar.TitleBounds);
            graphics.DrawRectangle(sideBar.BorderPen, titleRectangle);

            // Two white lines just inside the border's left and top edges.
            graphics.DrawLine(Pens.White, new Point(titleRectangle.Left + 1, titleRectangle.Bottom - 1),
                new Point(titleRectangle.Left + 1, titleRectangle.Top + 1));
            graphics.DrawLine(Pens.White, new Point(titleRectangle.Left + 1, titleRectangle.Top + 1),
                new Point(titleRectangle.Right - 1, titleRectangle.Top + 1));

            // Title text is drawn only when the bar is expanded and an item is selected, on one
            // line, trimmed with an ellipsis when it does not fit.
            if (sideBar.Collapsed == false && sideBar.SelectedItem != null)
            {
                Brush textBrush = new SolidBrush(sideBar.TitleForeColor);
                StringFormat format = new StringFormat(StringFormat.GenericTypographic);
                format.Alignment = ConversionUtilities.StringAlignmentFromHorizontalAlignment(sideBar.TitleTextAlign);
                format.Trimming = StringTrimming.EllipsisCharacter;
                format.FormatFlags = StringFormatFlags.NoWrap;

                graphics.DrawString(sideBar.SelectedItem.Text, sideBar.TitleFont, textBrush,
                    sideBar.TitleTextBounds, format);

                textBrush.Dispose();
            }

            brush.Dispose();

        }

        public void PaintFooter(SideBar sideBar, Graphics graphics)
        {
            Brush brush = new SolidBrush(sideBar.Color);

            graphics.SmoothingMode = SmoothingMode.None;
            graphics.FillRectangle(brush, sideBar.FooterBounds);

            // Stripes go over the flat fill; the top border line is drawn after them so it stays
            // on top.
            DrawingUtilities.DrawStripes(graphics,5, 10, sideBar.FooterBounds);

            graphics.DrawLine(sideBar.BorderPen, new Point(sideBar.FooterBounds.Left, sideBar.FooterBounds.Top),
                new Point(sideBar.FooterBounds.Right, sideBar.FooterBounds.Top));

            brush.Dispose();
        }

        public void PaintButtonBackground(SideBar sideBar, Graphics graphics, Rectangle bounds, ControlSurfaceItemColor color)
        {
            SolidBrush brush = new SolidBrush(color.CurrentColor);


            // Only the top half gets the white overlay; a height of 25 gives 12 rows. The gradient
            // rectangle is one pixel larger on every side, so the filled half lies wholly inside
            // the gradient's span.
            Rectangle topRectangle = new Rectangle(bounds.Left, bounds.Top, bounds.Width, bounds.Height / 2);
            Rectangle gradientRectangle = topRectangle;
            gradientRectangle.Inflate(1, 1);

            LinearGradientBrush topBrush = new LinearGradientBrush(gradientRectangle,
                Color.FromArgb(255, 255, 255, 255), Color.FromArgb(0, 255, 255, 255), 90);
            Blend blend = new Blend();
            // Factors are shares of the transparent end colour: 1 at both ends, where the overlay
            // vanishes, and 0.5 a third of the way down, about alpha 128.
            blend.Positions = new float[3] { 0f, 0.33f, 1f };
            blend.Factors = new float[3] { 1, 0.5f, 1 };
            topBrush.Blend = blend;

            graphics.SmoothingMode = SmoothingMode.None;
            graphics.FillRectangle(brush, bounds);
            graphics.FillRectangle(topBrush, topRectangle);

            DrawingUtilities.DrawStripes(graphics, 15, 20, bounds);

            brush.Dispose();
            topBrush.Dispose();
        }

        public void PaintSeparator(SideBar sideBar, Graphics graphics, Point start, Point end)
        {
            graphics.SmoothingMode = SmoothingMode.None;
            graphics.DrawLine(sideBar.BorderPen, start, end);
        }

        public void PaintMenuButtonGlyph(SideBar sideBar, Graphics graphics, Rectangle bounds)
        {
            Color chevronColor = ColorManagement.ModifyIntensity(sideBar.Color, 0.5f);
            graphics.SmoothingMode = SmoothingMode.AntiAlias;
            DrawingUtilities.DrawArrowHead(graphics, bounds, chevronColor, Position.Bottom, Size.Empty);
        }
        #endregion
    }
}
