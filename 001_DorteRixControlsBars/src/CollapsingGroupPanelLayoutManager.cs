/*
 * Works out where each part of a collapsing group panel sits, in pixels: header, header line,
 * body, footer line, footer, outer border and the expand/collapse control. It also works out the
 * size the panel takes when collapsed. CalculateCollapseDimensions measures header and footer
 * against the expanded size and writes CollapsedHeight and CollapsedWidth back to the panel.
 * LayoutCollapsingGroupPanel fills the rectangle fields from the panel's current Width and Height,
 * and callers read them through the read-only properties. In normal layout the header is stacked
 * down from the top and the footer up from the bottom. The body then fills the gap between them
 * and the border wraps both, so later steps read rectangles that earlier steps set.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;


namespace DorteRix.Controls.Bars {
    internal class CollapsingGroupPanelLayoutManager {

        #region Rectangles

        /// <summary>
        /// Area inside the panel's Padding, recomputed on every layout call; no other code in this
        /// class reads it.
        /// </summary>
        private Rectangle pPanelBounds;
        /// <summary>
        /// Outer border path, inset by half the border width and shrunk by one full width, so it
        /// runs along the middle of the border band.
        /// </summary>
        private Rectangle pBorderRectangle;

        /// <summary>
        /// Full header area inside the outer border; the three rectangles below are derived from it
        /// by stepping inward past the header border.
        /// </summary>
        private Rectangle pHeaderBounds;
        private Rectangle pHeaderBodyBounds;
        private Rectangle pHeaderBorderRectangle;
        private Rectangle pHeaderTextBounds;
        private Rectangle pHeaderImageBounds;
        private Rectangle pHeaderLineBounds;

        /// <summary>
        /// Body area between the header line and the footer line; BodyBodyBounds is the part inside
        /// the body border and is the rectangle reported through the panel's body-bounds event.
        /// </summary>
        private Rectangle pBodyBounds;
        private Rectangle pBodyBorderRectangle;
        private Rectangle pBodyBodyBounds;

        /// <summary>
        /// Footer rectangles mirror the header ones but are laid out upward from the bottom of the
        /// panel.
        /// </summary>
        private Rectangle pFooterLineBounds;
        private Rectangle pFooterBounds;
        private Rectangle pFooterBodyBounds;
        private Rectangle pFooterBorderRectangle;
        private Rectangle pFooterImageBounds;
        private Rectangle pFooterTextBounds;

        /// <summary>
        /// Square for the expand/collapse or pin control; when neither is shown it is a zero-width
        /// rectangle at the header's right edge rather than Empty.
        /// </summary>
        private Rectangle pControlBounds;



        #endregion

        #region Properties

        public Rectangle PanelBounds {
            get {
                return pPanelBounds;
            }
        }

        public Rectangle BorderRectangle {
            get {
                return pBorderRectangle;
            }
        }

        public Rectangle HeaderBounds {
            get {
                return pHeaderBounds;
            }
        }

        public Rectangle HeaderBodyBounds {
            get {
                return pHeaderBodyBounds;
            }
        }

        public Rectangle HeaderBorderRectangle {
            get {
                return pHeaderBorderRectangle;
            }
        }

        public Rectangle HeaderTextBounds {
            get {
                return pHeaderTextBounds;
            }
        }

        public Rectangle HeaderImageBounds {
            get {
                return pHeaderImageBounds;
            }
        }

        public Rectangle HeaderLineBounds {
            get {
                return pHeaderLineBounds;
            }
        }

        public Rectangle BodyBounds {
            get {
                return pBodyBounds;
            }
        }

        public Rectangle BodyBorderRectangle {
            get {
                return pBodyBorderRectangle;
            }
        }

        public Rectangle BodyBodyBounds {
            get {
                return pBodyBodyBounds;
            }
        }

        public Rectangle FooterLineBounds {
            get {
                return pFooterLineBounds;
            }
        }

        public Rectangle FooterBounds {
            get {
                return pFooterBounds;
            }
        }

        public Rectangle FooterBodyBounds {
            get {
                return pFooterBodyBounds;
            }
        }

        public Rectangle FooterBorderRectangle {
            get {
                return pFooterBorderRectangle;
            }
        }

        public Rectangle FooterImageBounds {
            get {
                return pFooterImageBounds;
            }
        }

        public Rectangle FooterTextBounds {
            get {
                return pFooterTextBounds;
            }
        }

        public Rectangle ControlBounds {
            get {
                return pControlBounds;
            }
        }

        /// <summary>
        /// Distance from the top of the expanded panel to the lowest of header line bottom and
        /// header image bottom; valid only after CalculateCollapseDimensions.
        /// </summary>
        public int TotalHeaderLength {
            get {
                return pTotalHeaderLength;
            }
        }

        /// <summary>
        /// Distance from the bottom of the expanded panel to the highest of footer line top and
        /// footer image top; valid only after CalculateCollapseDimensions.
        /// </summary>
        public int TotalFooterLength {
            get {
                return pTotalFooterLength;
            }
        }

        #endregion

        #region Margins

        /// <summary>
        /// Gap between a header or footer border and its content, applied on both sides, so each
        /// section grows by twice this value.
        /// </summary>
        private int pBorderMargin = 4;
        /// <summary>
        /// Gap placed between neighbouring items such as control and image, or image and text, but
        /// only when both items take up space.
        /// </summary>
        private int pInternalMargin = 2;

        #endregion

        #region Other fields

        /// <summary>
        /// Side of the control square; it is also the minimum content height of the header and the
        /// minimum inner width of a sideways-collapsed header.
        /// </summary>
        private int pControlDimension = 12;
        private int pTotalHeaderLength;
        private int pTotalFooterLength;

        /// <summary>
        /// Panel whose properties drive every calculation and whose CollapsedHeight and
        /// CollapsedWidth this class writes.
        /// </summary>
        private CollapsingGroupPanel pPanel;
        #endregion

        /// <summary>
        /// Only stores the panel; all rectangles stay Empty until LayoutCollapsingGroupPanel runs.
        /// </summary>
        public CollapsingGroupPanelLayoutManager(CollapsingGroupPanel panel) {
            pPanel = panel;
        }

        /// <summary>
        /// Example for a vertical collapse with the footer hidden when collapsed: Padding 0,
        /// BorderWidth 1, header height 23, HeaderLineHeight 1, no image. Leading space clamps to
        /// 0, headerLength is 0+0+1+23+1 = 25 and the image bottom is 12. Since 12 is not above
        /// 25+1, the collapsed height is 26: the header plus one more border width for the bottom
        /// edge.
        /// </summary>
        public void CalculateCollapseDimensions() {
            // Retrieve the preferred header height
            int headerHeight = CalculateHeaderHeight();
            // Extra room above and below the outer border so an image that overhangs the header or
            // footer still fits inside the padding.
            int headerLeadingSpace = CalculateHeaderLeadingSpace();
            int footerTrailingSpace = CalculateFooterTrailingSpace();

            // Calculate the actual height required for the (raw) header
            int topAndBorderLength = pPanel.Padding.Top + headerLeadingSpace + pPanel.BorderWidth;
            // Y offset from the panel top to the bottom of the header line, with the leading space
            // and the top border included.
            int headerLength = topAndBorderLength + headerHeight + pPanel.HeaderLineHeight;

            // Calculate the length from the top (including margins) at which the header image is displayed
            int headerImageLength = CalculateBottomOfHeaderImage(headerLeadingSpace, headerHeight);

            // Retrieve the preferred footer height
            int footerHeight = CalculateFooterHeight();

            // Calculate the length from the top (including margins) at which the footer image is displayed
            int footerImageLength = CalculateTopOfFooterImage(footerTrailingSpace, footerHeight);

            // Calculate the actual height required for the (raw) footer
            int bottomBorderAndFooterLength = pPanel.ExpandedHeight - pPanel.Padding.Bottom - footerTrailingSpace - pPanel.BorderWidth - footerHeight - pPanel.FooterLineHeight;

            // Store these values for future use
            pTotalHeaderLength = Math.Max(headerLength, headerImageLength);
            // ExpandedHeight minus the smaller y gives the length from the bottom to whichever of
            // footer line or footer image reaches higher.
            pTotalFooterLength = pPanel.ExpandedHeight - Math.Min(footerImageLength, bottomBorderAndFooterLength);

            // Calculate collapse height
            if (pPanel.CollapseDirection == CollapseDirection.Vertical) {
                // The collapsed panel keeps both header and footer, so its height is simply the
                // total header length plus the total footer length.
                if (pPanel.ShowFooter && pPanel.ShowFooterWhenCollapsed) {
                    pPanel.CollapsedHeight = Math.Max(headerLength, headerImageLength) + pPanel.ExpandedHeight - Math.Min(footerImageLength, bottomBorderAndFooterLength);
                } else {
                    
                    int collapsedBottomLength;

                    // headerLength counts only the top border, so adding BorderWidth adds the
                    // bottom border; an image reaching lower than that sets the height instead.
                    if (headerImageLength > headerLength + pPanel.BorderWidth) {
                        collapsedBottomLength = headerImageLength;
                    } else {
                        collapsedBottomLength = headerLength + pPanel.BorderWidth;
                    }

                    pPanel.CollapsedHeight = collapsedBottomLength + pPanel.Padding.Bottom;
                }

                pPanel.CollapsedWidth = pPanel.ExpandedWidth;
            } else {
                // Sideways collapse keeps the full height and shrinks the width to the rotated
                // header.
                pPanel.CollapsedWidth = CalculateCollapsedPanelWidth();
                pPanel.CollapsedHeight = pPanel.ExpandedHeight;
            }
        }

        public void LayoutCollapsingGroupPanel() {
            // Do not calculate the footer and header trailing/leading lengths when collapsing in horizontal direction
            int headerLeading = 0;
            int footerTrailing = 0;

            pPanelBounds = new Rectangle(pPanel.Padding.Left, pPanel.Padding.Top, pPanel.Width - pPanel.Padding.Horizontal, pPanel.Height - pPanel.Padding.Vertical);

            // A horizontally collapsed panel draws only a rotated header filling the whole area.
            // Header line, footer and body rectangles keep their previous values.
            if (pPanel.Collapsed && pPanel.CollapseDirection == CollapseDirection.Horizontal) {

                LayoutVerticalCollapsedHeader();

            } else {
                CalculateLeadings(out headerLeading, out footerTrailing);

                // Order matters: the header line needs pHeaderBounds, the footer line needs
                // FooterBounds, the body needs both lines, and the border needs header top and
                // footer bottom.
                LayoutHeader(headerLeading);
                LayoutHeaderLine();
                LayoutFooter(footerTrailing);
                LayoutFooterLine();
                LayoutBody();
                LayoutBorder();
            }
        }

        /// <summary>
        /// Returns the y of the header image's bottom edge in expanded-panel coordinates, following
        /// the same placement rules as LayoutHeaderImage; an unknown layout returns 0. Central
        /// example: leading space 4, BorderWidth 1, header height 23, image 32 gives midY 0+4+1+11
        /// = 16 and a bottom of 16+16 = 32. That puts the image top exactly at the padding edge.
        /// </summary>
        private int CalculateBottomOfHeaderImage(int headerLeadingSpace, int headerHeight) {
            int height = pPanel.HeaderImage == null ? 0 : pPanel.HeaderImage.Height;
            int midY = pPanel.Padding.Top + headerLeadingSpace + pPanel.BorderWidth + headerHeight / 2;
            int layoutY = 0;

            switch (pPanel.HeaderImageLayout) {

                case CollapsingGroupPanelImageLayout.Central:
                    layoutY = midY + (height + 1) / 2;
                    break;

                case CollapsingGroupPanelImageLayout.ExtendAbove:
                    // ExtendAbove aligns the image bottom with the bottom of the header client
                    // area, i.e. header bottom less header border and margin.
                    layoutY = pPanel.Padding.Top + headerLeadingSpace + pPanel.BorderWidth + headerHeight - pPanel.HeaderBorderWidth - pBorderMargin;
                    break;

                case CollapsingGroupPanelImageLayout.ExtendBelow:
                    // ExtendBelow puts the image top at the top of the header client area, so its
                    // bottom is that y plus the image height.
                    layoutY = pPanel.Padding.Top + headerLeadingSpace + pPanel.BorderWidth + pPanel.HeaderBorderWidth + pBorderMargin + height;
                    break;

                case CollapsingGroupPanelImageLayout.SizeToImage:
                    layoutY = midY + (height + 1) / 2;
                    break;
            }

            return layoutY;
        }

        /// <summary>
        /// Returns the y of the footer image's top edge, measured from the top of the panel, for
        /// the footer's image layout; an unknown layout returns 0.
        /// </summary>
        private int CalculateTopOfFooterImage(int footerTrailingSpace, int footerHeight) {
            int height = pPanel.FooterImage == null ? 0 : pPanel.FooterImage.Height;
            // The footer centre is measured up from the bottom, with half the footer height
            // rounded up, so an odd footer height puts the centre on the upper of the two middle
            // pixels.
            int midY = pPanel.ExpandedHeight - (pPanel.Padding.Bottom + footerTrailingSpace + pPanel.BorderWidth + (footerHeight + 1) / 2);
            int layoutY = 0;

            switch (pPanel.FooterImageLayout) {

                case CollapsingGroupPanelImageLayout.Central:
                    layoutY = midY - height / 2;
                    break;

                case CollapsingGroupPanelImageLayout.ExtendAbove:
                    layoutY = pPanel.Height - (pPanel.Padding.Bottom + footerTrailingSpace + pPanel.BorderWidth + pPanel.FooterBorderWidth + pBorderMargin + height);
                    break;

                case CollapsingGroupPanelImageLayout.ExtendBelow:
                    layoutY = pPanel.Height - (pPanel.Padding.Bottom + footerTrailingSpace + pPanel.BorderWidth + footerHeight - pPanel.FooterBorderWidth - pBorderMargin);
                    break;

                case CollapsingGroupPanelImageLayout.SizeToImage:
                    layoutY = midY - height / 2;
                    break;
            }

            return layoutY;
        }

        /// <summary>
        /// Adds up the header's horizontal needs: left padding, border, header border and margin,
        /// then the content, then the same on the right. Example with BorderWidth 1,
        /// HeaderBorderWidth 1, left-aligned 16-pixel image, 50-pixel text and a visible control: 6
        /// + 16+50+12 + 2 + 2 + 6 = 94.
        /// </summary>
        public int GetMinimumWidth() {
            int imageLength = pPanel.HeaderImage == null ? 0 : pPanel.HeaderImage.Size.Width;
            int textLength = LayoutUtility.GetTextSize(pPanel.HeaderFont, pPanel.HeaderText, pPanel).Width;
            bool controlsVisible = pPanel.ShowExpandCollapseButton || pPanel.ShowPin;
            int minimumWidth = 0;

            minimumWidth += pPanel.Padding.Left + pPanel.BorderWidth + pPanel.HeaderBorderWidth + pBorderMargin;

            // A centred image shares its horizontal space with the text, so only the wider of the
            // two counts.
            if (pPanel.HeaderImageAlign == HorizontalAlignment.Center) {
                int maxlength = Math.Max(imageLength, textLength);

                minimumWidth += maxlength + (controlsVisible ? pControlDimension : 0);

                if (maxlength > 0) {
                    // The margin before the control is added only when there is content for it to
                    // separate from.
                    if (controlsVisible) minimumWidth += pInternalMargin;
                }
            } else {
                minimumWidth += imageLength + textLength + (controlsVisible ? pControlDimension : 0);

                if (imageLength > 0 && textLength > 0) minimumWidth += pInternalMargin;
                if (imageLength > 0 || textLength > 0) {
                    if (controlsVisible) minimumWidth += pInternalMargin;
                }
            }

            minimumWidth += pBorderMargin + pPanel.HeaderBorderWidth + pPanel.BorderWidth + pPanel.Padding.Right;

            return minimumWidth;
        }

        /// <summary>
        /// Both outputs start at 0, which is what a sideways-collapsed panel needs.
        /// </summary>
        private void CalculateLeadings(out int headerLeading, out int footerTrailing) {
            headerLeading = 0;
            footerTrailing = 0;

            // Leading and trailing space are skipped only for a horizontally collapsed panel, which
            // LayoutCollapsingGroupPanel lays out as a rotated header without coming here.
            if (!pPanel.Collapsed || pPanel.CollapseDirection == CollapseDirection.Vertical) {
                headerLeading = CalculateHeaderLeadingSpace();
                footerTrailing = CalculateFooterTrailingSpace();
            }
        }

        /// <summary>
        /// Lays out a sideways-collapsed panel as one header filling everything inside padding and
        /// border. The control, image and text are stacked top to bottom, each centred
        /// horizontally. The text takes whatever height is left below. Image and text bounds are
        /// assigned only when an image or text exists.
        /// </summary>
        private void LayoutVerticalCollapsedHeader() {
            int textY = 0;
            int availableX = pPanel.Padding.Left;
            int availableY = pPanel.Padding.Top;
            int availableWidth = pPanel.Width - pPanel.Padding.Horizontal;
            int availableHeight = pPanel.Height - pPanel.Padding.Vertical;

            // Calculate border rectangles
            pBorderRectangle = new Rectangle(availableX + pPanel.BorderWidth / 2, availableY + pPanel.BorderWidth / 2, availableWidth - pPanel.BorderWidth, availableHeight - pPanel.BorderWidth);

            // Calculate header bounds and associated rectangles
            pHeaderBounds = new Rectangle(availableX + pPanel.BorderWidth, availableY + pPanel.BorderWidth, availableWidth - 2 * pPanel.BorderWidth, availableHeight - 2 * pPanel.BorderWidth);
            // Same half-width inset as the outer border, so the header border line runs along the
            // middle of its band.
            pHeaderBorderRectangle = new Rectangle(HeaderBounds.Left + pPanel.HeaderBorderWidth / 2, HeaderBounds.Top + pPanel.HeaderBorderWidth / 2, HeaderBounds.Width - pPanel.HeaderBorderWidth, HeaderBounds.Height - pPanel.HeaderBorderWidth);
            pHeaderBodyBounds = new Rectangle(HeaderBounds.Left + pPanel.HeaderBorderWidth, HeaderBounds.Top + pPanel.HeaderBorderWidth, HeaderBounds.Width - 2 * pPanel.HeaderBorderWidth, HeaderBounds.Height - 2 * pPanel.HeaderBorderWidth);

            // Calculate client bounds
            Rectangle headerClientBounds = new Rectangle(HeaderBodyBounds.Left + pBorderMargin, HeaderBodyBounds.Top + pBorderMargin, HeaderBodyBounds.Width - 2 * pBorderMargin, HeaderBodyBounds.Height - 2 * pBorderMargin);

            // textY is a running cursor; each placed item moves it down by its height plus the
            // internal margin.
            textY = headerClientBounds.Top;

            if (pPanel.ShowExpandCollapseButton || pPanel.ShowPin) {
                // Centred horizontally: with a client width of 20 and a control of 12, the control
                // starts 4 pixels in.
                pControlBounds = new Rectangle(headerClientBounds.Left + (headerClientBounds.Width - pControlDimension) / 2, textY, pControlDimension, pControlDimension);
                textY += pControlDimension + pInternalMargin;
            } else {
                pControlBounds = Rectangle.Empty;
            }

            if (pPanel.HeaderImage != null) {
                pHeaderImageBounds = new Rectangle(headerClientBounds.Left + (headerClientBounds.Width - pPanel.HeaderImage.Width) / 2, textY, pPanel.HeaderImage.Width, pPanel.HeaderImage.Height);
                textY += pPanel.HeaderImage.Height + pInternalMargin;
            }

            if (pPanel.HeaderText != "") {
                // Text gets the full client width and the height remaining below the cursor, which
                // is the area the vertical string format draws into.
                pHeaderTextBounds = new Rectangle(headerClientBounds.Left, textY, headerClientBounds.Width, headerClientBounds.Height - (textY - headerClientBounds.Top));
            }
        }

        /// <summary>
        /// Panel width when collapsed sideways: both horizontal paddings, two outer borders and the
        /// rotated header's width.
        /// </summary>
        private int CalculateCollapsedPanelWidth() {
            return pPanel.Padding.Left + pPanel.BorderWidth + CalculateVerticalCollapsedHeaderWidth() + pPanel.BorderWidth + pPanel.Padding.Right;
        }

        /// <summary>
        /// The width of a sideways header is its header borders and margins plus the widest of
        /// image width, measured text width and the control size. Example: a 16-pixel image and
        /// text measuring 14.3 (rounded up to 15) give an inner 16, and with HeaderBorderWidth 1
        /// the header is 1+4+16+4+1 = 26 pixels.
        /// </summary>
        private int CalculateVerticalCollapsedHeaderWidth() {
            int imageLength = pPanel.HeaderImage == null ? 0 : pPanel.HeaderImage.Width;
            int textLength = 0;

            if (pPanel.HeaderText != "") {
                int allowedY;
                int allowedHeight;

                // The text height limit must match the space left below the control and image, or
                // the measured column width would not fit what is drawn.
                CalculateVerticallyCollapsedHeaderTextTopAndHeight(out allowedY, out allowedHeight);

                Graphics graph = Graphics.FromHwnd(pPanel.Handle);
                StringFormat format = CollapsingGroupPanel.GetVerticallyCollapsedHeaderTextStringFormat();

                // Measuring with the panel's vertical string format and the limited height wraps
                // the text into columns; the measured width is how wide the collapsed header must
                // be.
                textLength = (int)Math.Ceiling(graph.MeasureString(pPanel.HeaderText, pPanel.HeaderFont, allowedHeight, format).Width);

                graph.Dispose();
            }

            int innerLength = Math.Max(imageLength, textLength);

            if (innerLength < pControlDimension) innerLength = pControlDimension;

            return pPanel.HeaderBorderWidth + pBorderMargin + innerLength + pBorderMargin + pPanel.HeaderBorderWidth;
        }

        /// <summary>
        /// Mirrors the stacking order of LayoutVerticalCollapsedHeader: the text top is moved down
        /// past the control slot and the image slot. The height runs from there to the bottom of
        /// the client area of the expanded panel.
        /// </summary>
        private void CalculateVerticallyCollapsedHeaderTextTopAndHeight(out int top, out int height) {
            top = 0;
            height = 0;

            int imageHeight = pPanel.HeaderImage == null ? 0 : pPanel.HeaderImage.Height;

            top = pPanel.Padding.Top + pPanel.BorderWidth + pPanel.HeaderBorderWidth + pBorderMargin;

            if (pPanel.ShowExpandCollapseButton || pPanel.ShowPin) top += pControlDimension + pInternalMargin;
            if (imageHeight > 0) top += imageHeight + pInternalMargin;

            height = pPanel.ExpandedHeight - (pPanel.Padding.Bottom + pPanel.BorderWidth + pPanel.HeaderBorderWidth + pBorderMargin) - top;
        }

        /// <summary>
        /// With no image and no text the header holds only the control: with HeaderBorderWidth 1
        /// that is 1+4+12+4+1 = 22. Otherwise the text height, wrapped at the maximum text width,
        /// sets the content height, which is at least the control size.
        /// </summary>
        private int CalculateHeaderHeight() {
            int height = pPanel.HeaderBorderWidth + pBorderMargin + pControlDimension + pBorderMargin + pPanel.HeaderBorderWidth;

            if (pPanel.HeaderImage != null || pPanel.HeaderText != "") {

                int maxTextWidth = CalculateHeaderMaximumTextWidth();
                int imageHeight = pPanel.HeaderImage == null ? 0 : pPanel.HeaderImage.Height;
                int textHeight = LayoutUtility.GetTextHeight(pPanel.HeaderFont, maxTextWidth, pPanel.HeaderText, pPanel);

                if (textHeight < pControlDimension) textHeight = pControlDimension;
                // Only SizeToImage grows the header to the image; the other layouts let the image
                // overhang, and the leading space makes room for it.
                if (pPanel.HeaderImageLayout == CollapsingGroupPanelImageLayout.SizeToImage) textHeight = Math.Max(imageHeight, textHeight);

                height = pPanel.HeaderBorderWidth + pBorderMargin + textHeight + pBorderMargin + pPanel.HeaderBorderWidth;
            }

            return height;
        }

        /// <summary>
        /// Returns 0 when the footer is not visible or has neither image nor text from any source;
        /// the recursive text scan covers footer texts of nested controls too.
        /// </summary>
        private int CalculateFooterHeight() {
            int footerLength = 0;

            if (pPanel.FooterVisible) {
                int maxTextWidth = CalculateFooterMaximumTextWidth();
                int textHeight = CalculateFooterTextHeight(1, 0, maxTextWidth, pPanel);

                if (pPanel.FooterImage != null || textHeight > 0) {
                    int imageHeight = pPanel.FooterImage == null ? 0 : pPanel.FooterImage.Height;
                    int innerHeight = textHeight;

                    // With an image but no text the content height is half the image height, so
                    // the image overhangs the footer and trailing space or image-top calculations
                    // absorb the rest.
                    if (innerHeight == 0) innerHeight = imageHeight / 2;
                    if (pPanel.FooterImageLayout == CollapsingGroupPanelImageLayout.SizeToImage) innerHeight = Math.Max(imageHeight, textHeight);

                    footerLength = pPanel.FooterBorderWidth + pBorderMargin + innerHeight + pBorderMargin + pPanel.FooterBorderWidth;
                }
            }

            return footerLength;
        }

        /// <summary>
        /// Walks the control tree from the panel and returns the tallest footer text, carrying the
        /// running maximum down each call. At level 1 the panel's own FooterText counts. A nested
        /// panel that shows its own footer is skipped along with its children. Nested panels
        /// without a footer give their FooterTexts entries, and other controls are only descended
        /// into. All text is measured with this panel's footer font and width.
        /// </summary>
        private int CalculateFooterTextHeight(int level, int maximumHeight, int maximumTextWidth, Control control) {
            CollapsingGroupPanel asCollapsePanel = control as CollapsingGroupPanel;

            if (asCollapsePanel != null) {
                if (level == 1 || !asCollapsePanel.ShowFooter) {

                    // Calculate the height of the main footer text
                    Graphics graph = Graphics.FromHwnd(control.Handle);

                    if (level == 1 && pPanel.FooterText != "") {
                        maximumHeight = Math.Max(maximumHeight, LayoutUtility.GetTextHeight(pPanel.FooterFont, maximumTextWidth, pPanel.FooterText, pPanel));
                    }

                    // Calculate the height of the augmented footer texts
                    int textHeight;

                    // Each entry's value is cast to string, so a value of another type throws
                    // InvalidCastException during layout.
                    foreach (DictionaryEntry entry in asCollapsePanel.FooterTexts) {
                        textHeight = LayoutUtility.GetTextHeight(pPanel.FooterFont, maximumTextWidth, (string)entry.Value, pPanel);
                        maximumHeight = Math.Max(maximumHeight, textHeight);
                    }

                    // Free any resources used
                    graph.Dispose();
                }
            }

            // Compute the footer texts of all child controls
            if (asCollapsePanel == null || level == 1 || !asCollapsePanel.ShowFooter) {
                foreach (Control child in control.Controls) {
                    // Children are measured one level deeper, so only the top panel's FooterText
                    // is ever included.
                    maximumHeight = Math.Max(maximumHeight, CalculateFooterTextHeight(level + 1, maximumHeight, maximumTextWidth, child));
                }
            }

            // Yield the maximum height
            return maximumHeight;
        }

        /// <summary>
        /// Space added above the outer border when the header image reaches above the header top; 0
        /// for ExtendBelow, SizeToImage, or when there is no image or text.
        /// </summary>
        private int CalculateHeaderLeadingSpace() {
            int leadingSpace = 0;

            if (pPanel.HeaderImage != null || pPanel.HeaderText != "") {
                int height = CalculateHeaderHeight();
                int imageHeight = pPanel.HeaderImage == null ? 0 : pPanel.HeaderImage.Height;

                if (pPanel.HeaderImageLayout == CollapsingGroupPanelImageLayout.ExtendAbove) {
                    // ExtendAbove example: image 40, header height 22, HeaderBorderWidth 1,
                    // BorderWidth 1 gives 40-1-(22-1-4) = 22. The header top is then 23 and its
                    // client bottom 40, so the image spans 0 to 40. The outer border width is
                    // subtracted because it already lies above the header.
                    leadingSpace = imageHeight - pPanel.BorderWidth - (height - pPanel.HeaderBorderWidth - pBorderMargin);
                } else if (pPanel.HeaderImageLayout == CollapsingGroupPanelImageLayout.Central) {
                    // Central example: image 32, header height 23, BorderWidth 1 gives
                    // (32-23+1)/2-1 = 4; an image shorter than the header goes negative and is
                    // clamped below.
                    leadingSpace = (imageHeight - height + 1) / 2 - pPanel.BorderWidth;
                }

                if (leadingSpace < 0) leadingSpace = 0;
            }

            return leadingSpace;
        }

        /// <summary>
        /// Space added below the outer border when the footer image reaches below the footer
        /// bottom; it is computed only when ShowFooter is set and there is a footer image or text.
        /// </summary>
        private int CalculateFooterTrailingSpace() {
            int trailingSpace = 0;

            if (pPanel.ShowFooter) {
                if (pPanel.FooterImage != null || pPanel.FooterText != "") {
                    int height = CalculateFooterHeight();
                    int imageHeight = pPanel.FooterImage == null ? 0 : pPanel.FooterImage.Height;

                    if (pPanel.FooterImageLayout == CollapsingGroupPanelImageLayout.ExtendBelow) {
                        trailingSpace = imageHeight - pPanel.BorderWidth - (height - pPanel.FooterBorderWidth - pBorderMargin);
                    } else if (pPanel.FooterImageLayout == CollapsingGroupPanelImageLayout.Central) {
                        trailingSpace = (imageHeight - height) / 2 - pPanel.BorderWidth;
                    }

                    if (trailingSpace < 0) trailingSpace = 0;
                }
            }

            return trailingSpace;
        }

        /// <summary>
        /// Places the header below top padding, leading space and outer border, spanning the width
        /// between the borders. The control is placed before the image because right-aligned images
        /// are positioned against pControlBounds.Left. The image is placed before the text because
        /// the text starts after a left-aligned image.
        /// </summary>
        private void LayoutHeader(int headerLeading) {
            int headerHeight = CalculateHeaderHeight();
            int availableY = pPanel.Padding.Top + headerLeading + pPanel.BorderWidth;
            int availableX = pPanel.Padding.Left + pPanel.BorderWidth;

            int halfHeaderBorder = pPanel.HeaderBorderWidth / 2;
            int doubleHeaderBorder = 2 * pPanel.HeaderBorderWidth;
            int singleHeaderBorder = pPanel.HeaderBorderWidth;

            // define the bounds of the header
            pHeaderBounds = new Rectangle(availableX, availableY, pPanel.Width - pPanel.Padding.Horizontal - 2 * pPanel.BorderWidth, headerHeight);
            
            pHeaderBorderRectangle = new Rectangle(HeaderBounds.Left + halfHeaderBorder, HeaderBounds.Top + halfHeaderBorder, HeaderBounds.Width - singleHeaderBorder, HeaderBounds.Height - singleHeaderBorder);
            pHeaderBodyBounds = new Rectangle(HeaderBounds.Left + singleHeaderBorder, HeaderBounds.Top + singleHeaderBorder, HeaderBounds.Width - doubleHeaderBorder, HeaderBounds.Height - doubleHeaderBorder);

            // define the rectangles to which the image, text and control are fitted
            Rectangle headerClientBounds = new Rectangle(HeaderBounds.Left + pPanel.HeaderBorderWidth + pBorderMargin, HeaderBounds.Top + pPanel.HeaderBorderWidth + pBorderMargin, HeaderBounds.Width - 2 * pPanel.HeaderBorderWidth - 2 * pBorderMargin, HeaderBounds.Height - 2 * pPanel.HeaderBorderWidth - 2 * pBorderMargin);

            // place the expand/collapse control
            int controlY = headerClientBounds.Top + (headerClientBounds.Height - pControlDimension) / 2;

            if (pPanel.ShowExpandCollapseButton || pPanel.ShowPin) {
                pControlBounds = new Rectangle(headerClientBounds.Right - pControlDimension, controlY, pControlDimension, pControlDimension);
            } else {
                // A hidden control still gets a zero-width rectangle at the client's right edge,
                // so right alignment has an edge to use and its width of 0 suppresses the extra
                // margin.
                pControlBounds = new Rectangle(headerClientBounds.Right, controlY, 0, pControlDimension);
            }

            // place the header image
            LayoutHeaderImage(headerClientBounds);

            // place the header text
            LayoutHeaderText(headerClientBounds);
        }

        /// <summary>
        /// Vertical position depends on the image layout and horizontal position on alignment; a
        /// null image yields a zero-size rectangle at the computed spot, which later code treats as
        /// no image.
        /// </summary>
        private void LayoutHeaderImage(Rectangle headerClientBounds) {
            int imageWidth = pPanel.HeaderImage == null ? 0 : pPanel.HeaderImage.Width;
            int imageHeight = pPanel.HeaderImage == null ? 0 : pPanel.HeaderImage.Height;
            int imageY = 0;

            switch (pPanel.HeaderImageLayout) {
                case CollapsingGroupPanelImageLayout.ExtendAbove:
                    // ExtendAbove keeps the image bottom on the client bottom, so a tall image
                    // reaches upward past the header top into the leading space.
                    imageY = headerClientBounds.Bottom - imageHeight;
                    break;
                case CollapsingGroupPanelImageLayout.Central:
                    // Centres on the midpoint of the client area, using integer halves of both the
                    // bounds and the image height.
                    imageY = (headerClientBounds.Top + headerClientBounds.Bottom) / 2 - imageHeight / 2;
                    break;
                case CollapsingGroupPanelImageLayout.ExtendBelow:
                    imageY = headerClientBounds.Top;
                    break;
                case CollapsingGroupPanelImageLayout.SizeToImage:
                    imageY = headerClientBounds.Top + (headerClientBounds.Height - imageHeight) / 2;
                    break;
            }

            switch (pPanel.HeaderImageAlign) {

                case HorizontalAlignment.Left:
                    pHeaderImageBounds = new Rectangle(headerClientBounds.Left, imageY, imageWidth, imageHeight);
                    break;

                case HorizontalAlignment.Center:
                    pHeaderImageBounds = new Rectangle(headerClientBounds.Left + (headerClientBounds.Width - imageWidth) / 2, imageY, imageWidth, imageHeight);
                    break;

                case HorizontalAlignment.Right:
                    // Right-aligned images sit left of the control, with one internal margin only
                    // when the control has width.
                    int imageX = pControlBounds.Left - imageWidth;

                    if (pControlBounds.Width > 0) imageX -= pInternalMargin;

                    pHeaderImageBounds = new Rectangle(imageX, imageY, imageWidth, imageHeight);
                    break;
            }
        }

        /// <summary>
        /// Runs only for non-empty text, so for empty text pHeaderTextBounds keeps its last value.
        /// The width comes from ExpandedWidth, not from the current width.
        /// </summary>
        private void LayoutHeaderText(Rectangle headerClientBounds) {
            if (pPanel.HeaderText != "") {
                int textX = headerClientBounds.Left;
                int maxTextWidth = CalculateHeaderMaximumTextWidth();

                if (pPanel.HeaderImageAlign == HorizontalAlignment.Left) {
                    // Only a left-aligned image pushes the text right; centred and right-aligned
                    // images leave the text at the client's left edge.
                    if (HeaderImageBounds.Width > 0) textX += HeaderImageBounds.Width + pInternalMargin;
                }

                pHeaderTextBounds = new Rectangle(textX, headerClientBounds.Top, maxTextWidth, headerClientBounds.Height);
            }
        }

        /// <summary>
        /// The header line lies directly under the header, so it needs pHeaderBounds from
        /// LayoutHeader first.
        /// </summary>
        private void LayoutHeaderLine() {
            int padding = pPanel.Padding.Left + pPanel.BorderWidth;
            int width = pPanel.Width - pPanel.Padding.Horizontal - 2 * pPanel.BorderWidth;

            pHeaderLineBounds = new Rectangle(padding, pHeaderBounds.Bottom, width, pPanel.HeaderLineHeight);
        }

        /// <summary>
        /// Places the footer up from the panel's current bottom, above bottom padding, trailing
        /// space and outer border. When the footer height is 0, its border and body heights are
        /// held at 0 instead of going negative.
        /// </summary>
        private void LayoutFooter(int footerTrailing) {
            int footerHeight = CalculateFooterHeight();
            int halfFooterBorder = pPanel.FooterBorderWidth / 2;
            int singleFooterBorder = pPanel.FooterBorderWidth;
            int doubleFooterBorder = 2 * pPanel.FooterBorderWidth;
            int width = pPanel.Width - pPanel.Padding.Horizontal - 2 * pPanel.BorderWidth;
            int x = pPanel.Padding.Left + pPanel.BorderWidth;
            int y = pPanel.Height - (pPanel.Padding.Bottom + footerTrailing + pPanel.BorderWidth + footerHeight);

            pFooterBounds = new Rectangle(x, y, width, footerHeight);
            pFooterBorderRectangle = new Rectangle(x + halfFooterBorder, y + halfFooterBorder, width - singleFooterBorder, footerHeight > 0 ? footerHeight - singleFooterBorder : 0);
            pFooterBodyBounds = new Rectangle(x + singleFooterBorder, y + singleFooterBorder, width - doubleFooterBorder, footerHeight > 0 ? footerHeight - doubleFooterBorder : 0);

            // define the rectangles to which the image, text and control are fitted
            Rectangle footerClientBounds = new Rectangle(FooterBodyBounds.Left + pBorderMargin, FooterBodyBounds.Top + pBorderMargin, FooterBodyBounds.Width - 2 * pBorderMargin, FooterBodyBounds.Height > 0 ? FooterBodyBounds.Height - 2 * pBorderMargin : 0);

            // place the footer image
            LayoutFooterImage(footerClientBounds);

            // place the footer text
            LayoutFooterText(footerClientBounds);
        }

        /// <summary>
        /// Same vertical rules as the header image; a right-aligned image goes against the client's
        /// right edge, since the footer has no control.
        /// </summary>
        private void LayoutFooterImage(Rectangle footerClientBounds) {
            int imageWidth = pPanel.FooterImage == null ? 0 : pPanel.FooterImage.Width;
            int imageHeight = pPanel.FooterImage == null ? 0 : pPanel.FooterImage.Height;
            int imageY = 0;

            switch (pPanel.FooterImageLayout) {
                case CollapsingGroupPanelImageLayout.ExtendAbove:
                    imageY = footerClientBounds.Bottom - imageHeight;
                    break;
                case CollapsingGroupPanelImageLayout.Central:
                    imageY = (footerClientBounds.Top + footerClientBounds.Bottom) / 2 - imageHeight / 2;
                    break;
                case CollapsingGroupPanelImageLayout.ExtendBelow:
                    imageY = footerClientBounds.Top;
                    break;
                case CollapsingGroupPanelImageLayout.SizeToImage:
                    imageY = footerClientBounds.Top + (footerClientBounds.Height - imageHeight) / 2;
                    break;
            }

            switch (pPanel.FooterImageAlign) {

                case HorizontalAlignment.Left:
                    pFooterImageBounds = new Rectangle(footerClientBounds.Left, imageY, imageWidth, imageHeight);
                    break;

                case HorizontalAlignment.Center:
                    pFooterImageBounds = new Rectangle(footerClientBounds.Left + (footerClientBounds.Width - imageWidth) / 2, imageY, imageWidth, imageHeight);
                    break;

                case HorizontalAlignment.Right:
                    pFooterImageBounds = new Rectangle(footerClientBounds.Right - imageWidth, imageY, imageWidth, imageHeight);
                    break;
            }
        }

        /// <summary>
        /// Unlike the header text, footer text bounds are set even when FooterText is empty,
        /// because the panel may also show texts gathered from child controls.
        /// </summary>
        private void LayoutFooterText(Rectangle footerClientBounds) {
            int maxTextWidth = CalculateFooterMaximumTextWidth();
            int textX = footerClientBounds.Left;

            if (pPanel.FooterImageAlign == HorizontalAlignment.Left) {
                // FooterImageBounds.Right equals footerClientBounds.Left when there is no image, so
                // the text starts at the client edge.
                textX = FooterImageBounds.Right;

                if (FooterImageBounds.Width > 0) textX += pInternalMargin;
            }

            pFooterTextBounds = new Rectangle(textX, footerClientBounds.Top, maxTextWidth, footerClientBounds.Height);
        }

        /// <summary>
        /// The footer line lies directly above the footer, so LayoutFooter must run first.
        /// </summary>
        private void LayoutFooterLine() {
            int padding = pPanel.Padding.Left + pPanel.BorderWidth;
            int width = pPanel.Width - pPanel.Padding.Horizontal - 2 * pPanel.BorderWidth;

            pFooterLineBounds = new Rectangle(padding, FooterBounds.Top - pPanel.FooterLineHeight, width, pPanel.FooterLineHeight);
        }

        /// <summary>
        /// The body fills the gap between the header line bottom and the footer line top, with
        /// height clamped at 0. Example: header line bottom 26, footer line top 126,
        /// BodyBorderWidth 1 gives a body of height 100 and an inner area starting at 27 with
        /// height 98.
        /// </summary>
        private void LayoutBody() {
            int padding = pPanel.Padding.Left + pPanel.BorderWidth;
            int width = pPanel.Width - pPanel.Padding.Horizontal - 2 * pPanel.BorderWidth;
            int y = HeaderLineBounds.Bottom;
            int height = FooterLineBounds.Top - HeaderLineBounds.Bottom;
            int halfBodyBorder = pPanel.BodyBorderWidth / 2;
            int singleBodyBorder = pPanel.BodyBorderWidth;
            int doubleBodyBorder = 2 * pPanel.BodyBorderWidth;

            if (height < 0) height = 0;

            pBodyBounds = new Rectangle(padding, y, width, height);
            pBodyBorderRectangle = new Rectangle(padding + halfBodyBorder, y + halfBodyBorder, width - singleBodyBorder, height > singleBodyBorder ? height - singleBodyBorder : 0);

            Rectangle newRectangle = new Rectangle(padding + singleBodyBorder, y + singleBodyBorder, width - doubleBodyBorder, height > doubleBodyBorder ? height - doubleBodyBorder : 0);

            // The body-bounds event fires only when the inner rectangle differs from the last one,
            // so repeated layouts of the same size send no notification.
            if (newRectangle != pBodyBodyBounds) {
                pBodyBodyBounds = newRectangle;

                pPanel.RaiseBodyBoundsChangedEvent(newRectangle);
            }
        }

        /// <summary>
        /// The border spans from the header top to the footer bottom. Leading and trailing space
        /// therefore lie outside it, where overhanging images sit. Example: BorderWidth 3 and
        /// header top 10 give y = 10-2 = 8, and the height adds one full border width.
        /// </summary>
        private void LayoutBorder() {
            int x = pPanel.Padding.Left + pPanel.BorderWidth / 2;
            int width = pPanel.Width - pPanel.Padding.Horizontal - pPanel.BorderWidth;
            int y = HeaderBounds.Top - (pPanel.BorderWidth + 1) / 2;
            int height = FooterBounds.Bottom - HeaderBounds.Top + pPanel.BorderWidth;

            pBorderRectangle = new Rectangle(x, y, width, height);
        }

        /// <summary>
        /// Width left for header text in the expanded panel: padding, both outer and header
        /// borders, both margins, then a side image and the control with their margins. Example:
        /// ExpandedWidth 200, borders 1, a 16-pixel left image and the control give 200-44 = 156. A
        /// centred image takes no width here.
        /// </summary>
        private int CalculateHeaderMaximumTextWidth() {
            int imageWidth = pPanel.HeaderImage == null || pPanel.HeaderImageAlign == HorizontalAlignment.Center ? 0 : pPanel.HeaderImage.Width;
            int controlWidth = (pPanel.ShowExpandCollapseButton || pPanel.ShowPin) ? pControlDimension : 0;
            int maximumWidth = pPanel.ExpandedWidth - pPanel.Padding.Horizontal -
                (pPanel.BorderWidth + pPanel.HeaderBorderWidth + pBorderMargin + imageWidth + (imageWidth > 0 ? pInternalMargin : 0) +
                (controlWidth > 0 ? pInternalMargin : 0) + controlWidth + pBorderMargin + pPanel.HeaderBorderWidth + pPanel.BorderWidth);

            return maximumWidth;
        }

        /// <summary>
        /// Same sum as the header text width but without a control, since the footer has none.
        /// </summary>
        private int CalculateFooterMaximumTextWidth() {
            int imageWidth = pPanel.FooterImage == null || pPanel.FooterImageAlign == HorizontalAlignment.Center ? 0 : pPanel.FooterImage.Width;
            int maximumWidth = pPanel.ExpandedWidth - pPanel.Padding.Horizontal -
                (pPanel.BorderWidth + pPanel.FooterBorderWidth + pBorderMargin + imageWidth + (imageWidth > 0 ? pInternalMargin : 0) +
                pPanel.FooterBorderWidth + pPanel.BorderWidth + pBorderMargin);

            return maximumWidth;
        }
    }
}
