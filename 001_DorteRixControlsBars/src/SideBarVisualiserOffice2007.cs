using System.Drawing;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars {

    /// <summary>
    /// Outlook 2007 visualiser.
    /// </summary>
    internal class SideBarVisualiserOffice2007 : ISideBarVisualiser {

        #region Public Implementation

        /// <summary>
        /// Gets the footer background color.
        /// </summary>
        /// <param name="sideBar">The sidebar.</param>
        /// <returns></returns>
        public Color GetFooterBackColor(SideBar sideBar) {
            return sideBar.Color;
        }

        #endregion

        #region Public Implementation (Drawing surface)

        /// <summary>
        /// Draws the expand and collapse button.
        /// </summary>
        /// <param name="sideBar">The sidebar.</param>
        /// <param name="graphics">The graphics.</param>
        /// <param name="bounds">The bounds.</param>
        /// <param name="color">The color state.</param>
        /// <param name="orientation">The orientation.</param>
        public void PaintExpandCollapseButton(SideBar sideBar, Graphics graphics, Rectangle bounds, ControlSurfaceItemColor color, Orientation orientation) {
            // The first assignment is overwritten at once; the chevron sits inset 5 from the left
            // and 6 from the top, and is 12 smaller in each dimension, so a 24x24 button gives a
            // 12x12 chevron at (5,6).
            Rectangle chevronBounds = bounds;
            chevronBounds = new Rectangle(bounds.Left + 5, bounds.Top + 6, bounds.Width - 12, bounds.Height - 12);

            // Background

            if (color.CurrentOpacity > 0) {
                // Smoothing is turned off so the filled rectangle keeps crisp pixel edges; the
                // setting stays on the Graphics for later drawing.
                graphics.SmoothingMode = SmoothingMode.None;

                Color fillColor = color.CurrentColor;
                // The white end carries the animated opacity, so the gradient fades in and out
                // with the hover state.
                Color highlightColor = Color.FromArgb(color.CurrentOpacity, Color.White);
                Brush brush = PredefinedBrushes.GetOutlook2007Brush(highlightColor, fillColor, bounds);
                graphics.FillRectangle(brush, bounds);
                brush.Dispose();
            }

            // The chevron and the menu glyph both use the bar colour at half intensity, so they
            // follow any change to the bar colour.
            Color colour = ColorManagement.ModifyIntensity(sideBar.Color, .5f);
            DrawingUtilities.DrawChevron(graphics, chevronBounds, colour, orientation);
        }

        /// <summary>
        /// Draws the border.
        /// </summary>
        /// <param name="sideBar">The sidebar.</param>
        /// <param name="graphics">The graphics.</param>
        /// <param name="bounds">The bounds.</param>
        public void PaintBorder(SideBar sideBar, Graphics graphics, Rectangle bounds) {
            graphics.DrawRectangle(sideBar.BorderPen, bounds);
        }

        /// <summary>
        /// Draws the header.
        /// </summary>
        /// <param name="sideBar">The sidebar.</param>
        /// <param name="graphics">The graphics.</param>
        public void PaintHeader(SideBar sideBar, Graphics graphics) {
            // DrawRectangle draws one pixel past Width and Height, so the border rectangle is one
            // smaller to stay inside the title area.
            Rectangle borderBounds = new Rectangle(sideBar.TitleBounds.Left, sideBar.TitleBounds.Top, sideBar.TitleBounds.Width - 1, sideBar.TitleBounds.Height - 1);

            // Background
            LinearGradientBrush brush = new LinearGradientBrush(sideBar.TitleBounds, Color.White, sideBar.Color, 90.0f);

            // With factors 0.25 to 1.0 the fill starts a quarter of the way from white towards the
            // bar colour and reaches the full colour at the bottom.
            Blend blend = new Blend();
            blend.Positions = new float[] { 0.0f, 1.0f };
            blend.Factors = new float[] { 0.25f, 1.0f };
            brush.Blend = blend;

            graphics.SmoothingMode = SmoothingMode.None;
            graphics.FillRectangle(brush, sideBar.TitleBounds);
            // The border is drawn after the fill so the gradient does not cover it.
            graphics.DrawRectangle(sideBar.BorderPen, borderBounds);

            // Draw a white highlight along the left and top edges
            graphics.DrawLine(Pens.White, new Point(borderBounds.Left + 1, borderBounds.Bottom - 1), new Point(borderBounds.Left + 1, borderBounds.Top + 1));
            // The highlight is inset one pixel so it sits inside the border instead of over it.
            graphics.DrawLine(Pens.White, new Point(borderBounds.Left + 1, borderBounds.Top + 1), new Point(borderBounds.Right - 1, borderBounds.Top + 1));

            // Text
            if (!sideBar.Collapsed && sideBar.SelectedItem != null) {
                Brush textBrush = new SolidBrush(sideBar.TitleForeColor);

                // Typographic format avoids GDI+ padding, and no-wrap with ellipsis trimming keeps
                // long item text on one line within the title text bounds.
                StringFormat format = new StringFormat(StringFormat.GenericTypographic);
                format.Alignment = ConversionUtilities.StringAlignmentFromHorizontalAlignment(sideBar.TitleTextAlign);
                format.Trimming = StringTrimming.EllipsisCharacter;
                format.FormatFlags = StringFormatFlags.NoWrap;

                graphics.DrawString(sideBar.SelectedItem.Text, sideBar.TitleFont, textBrush, sideBar.TitleTextBounds, format);

                textBrush.Dispose();
            }
        }

        /// <summary>
        /// Draws the footer.
        /// </summary>
        /// <param name="sideBar">The sidebar.</param>
        /// <param name="graphics">The graphics.</param>
        public void PaintFooter(SideBar sideBar, Graphics graphics) {
            Brush brush = PredefinedBrushes.GetOutlook2007Brush(Color.White, sideBar.Color, sideBar.FooterBounds);
            graphics.FillRectangle(brush, sideBar.FooterBounds);
            // Only the top edge of the footer is drawn, which separates it from the area above.
            graphics.DrawLine(sideBar.BorderPen, new Point(sideBar.FooterBounds.Left, sideBar.FooterBounds.Top), new Point(sideBar.FooterBounds.Right, sideBar.FooterBounds.Top));
            brush.Dispose();
        }

        /// <summary>
        /// Draws the button background.
        /// </summary>
        /// <param name="sideBar">The sidebar.</param>
        /// <param name="graphics">The graphics.</param>
        /// <param name="bounds">The bounds.</param>
        /// <param name="color">The color state.</param>
        public void PaintButtonBackground(SideBar sideBar, Graphics graphics, Rectangle bounds, ControlSurfaceItemColor color) {
            Brush brush = PredefinedBrushes.GetOutlook2007Brush(Color.White, color.CurrentColor, bounds);
            graphics.FillRectangle(brush, bounds);
            brush.Dispose();
        }
        /// <summary>
        /// Draws the separator.
        /// </summary>
        /// <param name="sideBar">The side bar.</param>
        /// <param name="graphics">The graphics.</param>
        /// <param name="start">The start.</param>
        /// <param name="end">The end.</param>
        public void PaintSeparator(SideBar sideBar, Graphics graphics, Point start, Point end) {
            graphics.DrawLine(sideBar.BorderPen, start, end);
        }

        /// <summary>
        /// Draws the menu button.
        /// </summary>
        /// <param name="sideBar">The sidebar.</param>
        /// <param name="graphics">The graphics.</param>
        /// <param name="bounds">The bounds.</param>
        public void PaintMenuButtonGlyph(SideBar sideBar, Graphics graphics, Rectangle bounds) {
            Color glyphColor = ColorManagement.ModifyIntensity(sideBar.Color, .5f);

            graphics.SmoothingMode = SmoothingMode.AntiAlias;
            // An empty size is passed on, so the arrow-head size is left to DrawArrowHead.
            DrawingUtilities.DrawArrowHead(graphics, bounds, glyphColor, Position.Bottom, Size.Empty);
        }

        #endregion

    }

}
