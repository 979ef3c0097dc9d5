/*
 * Paints a side bar in a flat style. It uses solid fills in the side bar's colour or the item's
 * current colour, lines drawn with the side bar's border pen, and soft white or black gradient
 * bands, called glows, along the top or bottom of an area. The class has no fields, and each paint
 * method creates and disposes its own brushes.
 */
namespace DorteRix.Controls.Bars
{
    using System.Drawing;
    using System.Drawing.Drawing2D;

    internal class SideBarVisualiserModern : ISideBarVisualiser
    {
        /// <summary>
        /// This is the same colour that PaintFooter fills the footer with.
        /// </summary>
        public Color GetFooterBackColor(SideBar sideBar)
        {
            return sideBar.Color;
        }

        public void PaintExpandCollapseButton(SideBar sideBar, Graphics graphics, Rectangle bounds, ControlSurfaceItemColor color, Orientation orientation)
        {
            Rectangle arrowBounds = bounds;
            // The chevron is inset 5 pixels from the left and 6 from the top, and is 12 pixels
            // narrower and shorter. For example, 24 by 24 bounds give a 12 by 12 arrow placed at
            // (5, 6) from the corner.
            arrowBounds = new Rectangle(bounds.Left + 5, bounds.Top + 6, bounds.Width - 12, bounds.Height - 12);
            // A fully transparent colour skips the fill, leaving only the black chevron.
            if (color.CurrentOpacity > 0)
            {
                Brush backgroundBrush = new SolidBrush(color.CurrentColor);
                graphics.FillRectangle(backgroundBrush, bounds);
                backgroundBrush.Dispose();
            }

            DrawingUtilities.DrawChevron(graphics, arrowBounds, Color.Black, orientation);
        }

        public void PaintBorder(SideBar sideBar, Graphics graphics, Rectangle bounds)
        {
            graphics.DrawRectangle(sideBar.BorderPen, bounds);
        }

        public void PaintHeader(SideBar sideBar, Graphics graphics)
        {
            // The fill sits 1 pixel inside the title bounds. The dark glow and a border line on
            // the title's last row are then drawn over it.
            Rectangle headerBounds = new Rectangle(sideBar.TitleBounds.Left + 1, sideBar.TitleBounds.Top + 1, sideBar.TitleBounds.Width - 2, sideBar.TitleBounds.Height - 2);
            Brush backgroundBrush = new SolidBrush(sideBar.Color);
            
            graphics.SmoothingMode = SmoothingMode.None;
            graphics.FillRectangle(backgroundBrush, headerBounds);
            backgroundBrush.Dispose();
            DrawDarkGlow(graphics, headerBounds);
            graphics.DrawLine(sideBar.BorderPen, sideBar.TitleBounds.Left, sideBar.TitleBounds.Bottom - 1, sideBar.TitleBounds.Right, sideBar.TitleBounds.Bottom - 1);

            // The title shows the selected item's text on one line with an ellipsis. It is drawn
            // only when the bar is expanded and an item is selected.
            if (!sideBar.Collapsed && sideBar.SelectedItem != null)
            {
                Brush foreBrush = new SolidBrush(sideBar.TitleForeColor);
                StringFormat format = new StringFormat(StringFormat.GenericTypographic);
                format.Alignment = ConversionUtilities.StringAlignmentFromHorizontalAlignment(sideBar.TitleTextAlign);
                format.Trimming = StringTrimming.EllipsisCharacter;
                format.FormatFlags = StringFormatFlags.NoWrap;
                graphics.DrawString(sideBar.SelectedItem.Text, sideBar.TitleFont, foreBrush, sideBar.TitleTextBounds, format);
                foreBrush.Dispose();
            }
        }

        public void PaintFooter(SideBar sideBar, Graphics graphics)
        {
            Brush backgroundBrush = new SolidBrush(sideBar.Color);
            graphics.FillRectangle(backgroundBrush, sideBar.FooterBounds);
            graphics.DrawLine(sideBar.BorderPen, sideBar.FooterBounds.Left, sideBar.FooterBounds.Top, sideBar.FooterBounds.Right, sideBar.FooterBounds.Top);
            DrawLightGlow(graphics, sideBar.FooterBounds);
            backgroundBrush.Dispose();
        }

        public void PaintButtonBackground(SideBar sideBar, Graphics graphics, Rectangle bounds, ControlSurfaceItemColor color)
        {
            Brush backgroundBrush = new SolidBrush(color.CurrentColor);
            graphics.FillRectangle(backgroundBrush, bounds);
            // Checked and pressed buttons are left flat, and buttons in every other state get both
            // glows.
            if (color.State != ControlSurfaceState.Checked && color.State != ControlSurfaceState.Pressed)
            {
                DrawLightGlow(graphics, bounds);
                DrawDarkGlow(graphics, bounds);
            }

            backgroundBrush.Dispose();
        }

        public void PaintSeparator(SideBar sideBar, Graphics graphics, Point start, Point end)
        {
            graphics.DrawLine(sideBar.BorderPen, start, end);
        }

        public void PaintMenuButtonGlyph(SideBar sideBar, Graphics graphics, Rectangle bounds)
        {
            // The glyph uses the side bar colour at half intensity and is drawn with
            // anti-aliasing.
            Color penColor = ColorManagement.ModifyIntensity(sideBar.Color, 0.5f);
            graphics.SmoothingMode = SmoothingMode.AntiAlias;
            DrawingUtilities.DrawArrowHead(graphics, bounds, penColor, Position.Bottom, Size.Empty);
        }

        //
        // INSTANCE METHODS
        //
        #region Instance Methods

        private void DrawLightGlow(Graphics graphics, Rectangle bounds)
        {
            // The glow covers the top eighth of the area, which is 5 pixels for a 40-pixel height;
            // an area under 8 pixels tall gets no glow. The brush rectangle is 1 pixel larger all
            // round, so the gradient runs slightly past the filled band. It fades from white at
            // alpha 200 to transparent, at 90 degrees.
            Rectangle glowBounds = new Rectangle(bounds.Left, bounds.Top, bounds.Width, bounds.Height/8);
            Rectangle glowBrushBounds = glowBounds;
            glowBrushBounds.Inflate(1, 1);

            Brush glowBrush = new LinearGradientBrush(glowBrushBounds, Color.FromArgb(200, 255, 255, 255), Color.Transparent, 90.0f);
            graphics.FillRectangle(glowBrush, glowBounds);
            glowBrush.Dispose();
        }

        private void DrawDarkGlow(Graphics graphics, Rectangle bounds)
        {
            // Mirror of the light glow: the bottom eighth fades from transparent to black at alpha
            // 150.
            Rectangle glowBounds = new Rectangle(bounds.Left, bounds.Bottom - bounds.Height/8, bounds.Width, bounds.Height/8);
            Rectangle glowBrushBounds = glowBounds;
            glowBrushBounds.Inflate(1, 1);

            Brush glowBrush = new LinearGradientBrush(glowBrushBounds, Color.Transparent, Color.FromArgb(150, 0, 0, 0), 90.0f);
            graphics.FillRectangle(glowBrush, glowBounds);
            glowBrush.Dispose();
        }
        #endregion
    }
}
