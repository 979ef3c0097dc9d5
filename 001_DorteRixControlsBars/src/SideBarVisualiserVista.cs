using System.Drawing;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars {

    /// <summary>
    /// Vista visualiser: glassy two-tone fills whose light top half steps sharply into the darker
    /// bottom half, with a faint white inner line.
    /// </summary>
    internal class SideBarVisualiserVista : ISideBarVisualiser {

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
            // The chevron sits inset 5 from the left and 6 from the top and is 12 smaller in each
            // dimension, as in the other side bar styles.
            Rectangle chevronBounds = new Rectangle(bounds.Left + 5, bounds.Top + 6, bounds.Width - 12, bounds.Height - 12);

            // At zero opacity the button has no background and only the chevron is drawn.
            if (color.CurrentOpacity > 0) {
                graphics.SmoothingMode = SmoothingMode.None;
                Brush brush = CreateGlassBrush(bounds, Color.FromArgb(color.CurrentOpacity, Color.White), color.CurrentColor, false);
                graphics.FillRectangle(brush, bounds);
                brush.Dispose();
            }

            Color chevronColor = ColorManagement.ModifyIntensity(sideBar.Color, .5f);
            DrawingUtilities.DrawChevron(graphics, chevronBounds, chevronColor, orientation);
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

            Brush brush = CreateGlassBrush(sideBar.TitleBounds, Color.White, sideBar.Color, false);
            graphics.SmoothingMode = SmoothingMode.None;
            graphics.FillRectangle(brush, sideBar.TitleBounds);
            brush.Dispose();

            // The border is drawn after the fill so the gradient does not cover it, then a faint
            // white line inside it gives the glass edge.
            graphics.DrawRectangle(sideBar.BorderPen, borderBounds);
            DrawInnerHighlight(graphics, borderBounds);

            // Text
            if (!sideBar.Collapsed && sideBar.SelectedItem != null) {
                Brush textBrush = new SolidBrush(sideBar.TitleForeColor);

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
            Brush brush = CreateGlassBrush(sideBar.FooterBounds, Color.White, sideBar.Color, false);
            graphics.SmoothingMode = SmoothingMode.None;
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
            // Pressed and checked buttons keep more of the colour at the top, which looks sunken.
            bool depressed = color.State == ControlSurfaceState.Pressed || color.State == ControlSurfaceState.Checked;
            Brush brush = CreateGlassBrush(bounds, Color.White, color.CurrentColor, depressed);

            graphics.SmoothingMode = SmoothingMode.None;
            graphics.FillRectangle(brush, bounds);
            brush.Dispose();

            // The highlight needs at least a 3x3 button to have an inside.
            if (!depressed && bounds.Width > 2 && bounds.Height > 2) {
                DrawInnerHighlight(graphics, new Rectangle(bounds.Left, bounds.Top, bounds.Width - 1, bounds.Height - 1));
            }
        }

        /// <summary>
        /// Draws the separator.
        /// </summary>
        /// <param name="sideBar">The side bar.</param>
        /// <param name="graphics">The graphics.</param>
        /// <param name="start">The start.</param>
        /// <param name="end">The end.</param>
        public void PaintSeparator(SideBar sideBar, Graphics graphics, Point start, Point end) {
            graphics.SmoothingMode = SmoothingMode.None;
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
            // An empty size leaves the arrow-head size to DrawArrowHead.
            DrawingUtilities.DrawArrowHead(graphics, bounds, glyphColor, Position.Bottom, Size.Empty);
        }

        #endregion

        #region Private Implementation

        /// <summary>
        /// Builds a top-to-bottom gradient from the light colour to the colour with a sharp step at
        /// the middle (positions 0.49 to 0.51), which gives the glassy two-tone look. The brush
        /// rectangle is one pixel larger than the bounds so no wrapped line shows at the edges.
        /// </summary>
        private static Brush CreateGlassBrush(Rectangle bounds, Color lightColor, Color color, bool depressed) {
            Rectangle brushBounds = bounds;
            brushBounds.Inflate(1, 1);

            float topFactor = depressed ? 0.7f : 0.4f;
            float bottomFactor = depressed ? 0.9f : 0.7f;

            LinearGradientBrush brush = new LinearGradientBrush(brushBounds, lightColor, color, 90.0f);
            Blend blend = new Blend();
            blend.Factors = new float[] { topFactor, bottomFactor, 1.0f, 1.0f, topFactor + 0.2f };
            blend.Positions = new float[] { 0.0f, 0.49f, 0.51f, 0.85f, 1.0f };
            brush.Blend = blend;

            return brush;
        }

        /// <summary>
        /// Draws a half-transparent white line one pixel inside a border rectangle given in
        /// last-pixel-inclusive coordinates.
        /// </summary>
        private static void DrawInnerHighlight(Graphics graphics, Rectangle borderBounds) {
            Pen highlightPen = new Pen(Color.FromArgb(120, Color.White));
            graphics.DrawRectangle(highlightPen, new Rectangle(borderBounds.Left + 1, borderBounds.Top + 1, borderBounds.Width - 2, borderBounds.Height - 2));
            highlightPen.Dispose();
        }

        #endregion

    }

}
