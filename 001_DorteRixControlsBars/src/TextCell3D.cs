using System;
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Defines a rectangle with the look of a pushbutton that will contain some text.
    /// </summary>
    class TextCell3D
    {
        #region Defines

        /// <summary>
        /// The text rectangle is the innermost rectangle left after the title and edge widths are
        /// taken off both sides.
        /// </summary>
        private Rectangle   pTextRect;              // Rectangle that surounds text area
        private String      pText;                  // Text contents
        private Font        pTextFont;              // Text font
        private Brush       pTextBrush;             // Text brush
        private StringFormat pTextAlignment;        // Text alignment

        /// <summary>
        /// Each of the three rectangles is optional and stays null when its width is zero; Draw
        /// checks each one.
        /// </summary>
        private RoundRectangle3D    pRoundRectTextCell;     // Border around text area
        private RoundRectangle3D    pRoundRectTextCellEdge; // Edge around text area
        private RoundRectangle3D    pRoundRectTitle;        // Title around text area

        /// <summary>
        /// False when the length cannot hold the edges and title; the constructor then returns
        /// early and leaves all other fields unset.
        /// </summary>
        private bool            pCanDraw;           // True is has cell is valid

        #endregion

        #region Constructor

        /// <summary>
        /// Create a new TextCell3D instance.
        /// </summary>
        /// <param name="nName">Illumination Name.</param>
        /// <param name="nStart">Origin of cell from left.</param>
        /// <param name="nCentre">Centre of cell.</param>
        /// <param name="nLength">Overal length of cell.</param>
        /// <param name="nHeight">Depth of cell.</param>
        /// <param name="nDirection">Text Orientation.</param>
        /// <param name="nRounding">Rounding of corners.</param>
        /// <param name="nText">Text to display.</param>
        /// <param name="nTextDirection">Text direction.</param>
        /// <param name="nTextAlignment">Text alignment.</param>
        /// <param name="nTextColor">Text color.</param>
        /// <param name="nTextFont">Text font.</param>
        /// <param name="nTextCellBackground">Background style.</param>
        /// <param name="nTextCellColor">Start color for background.</param>
        /// <param name="nTextCellFadeColor">End color for background.</param>
        /// <param name="nTextCellFadeDirection">Direction to fade.</param>
        /// <param name="nGradientEndLocation">Location of the end of the gradient.</param>
        /// <param name="nFadeGradient">Selects between normal or 25% base fade to certain colors.</param>
        /// <param name="nTextCellEdgeStyle">Edge style.</param>
        /// <param name="nTextCellEdgeWidth">Edge width.</param>
        /// <param name="nTextCellEdgeColor">Edge color.</param>
        /// <param name="nTitleStyle">Title Edge style.</param>
        /// <param name="nTitleEdgeWidth">Title Edge width.</param>
        /// <param name="nTitleWidth">Title width.</param>
        /// <param name="nTitleColor">Title Edge color.</param>
        /// <param name="nOpacity">Opacity.</param>
        public TextCell3D(String nName, int nStart, int nCentre, int nLength, int nHeight, TextOrientation nDirection, int nRounding,
                          String nText, TextDirection nTextDirection,
                          System.Drawing.ContentAlignment nTextAlignment, Color nTextColor, Font nTextFont,
                          BackgroundType nTextCellBackground, Color nTextCellColor, Color nTextCellFadeColor, FadeDirection nTextCellFadeDirection, BackgroundFadeLocation nGradientEndLocation, BackgroundFadeGradient nFadeGradient, BorderType nTextCellEdgeStyle, int nTextCellEdgeWidth, Color nTextCellEdgeColor,
                          BorderType nTitleStyle, int nTitleEdgeWidth, int nTitleWidth, Color nTitleColor, int nOpacity)
        {
            // Local variables
            int         textPadding;
            // textOffset is how far inside the outer rectangle the next layer starts;
            // sizeReduction is how much narrower and shorter it is in total.
            int         textOffset;
            int         sizeReduction;
            int         textLeft;
            int         textTop;
            int         sizeHeight;
            int         sizeWidth;

            // Set constants
            textPadding = 0;
            // Everything starts at the outer edge and shrinks inward as each layer is added.
            textOffset = 0;
            sizeReduction = 0;

            // Calculate text cell
            sizeHeight = nHeight + 2 * (nTitleEdgeWidth + nTitleWidth + nTextCellEdgeWidth + textPadding);            

            textLeft = nStart;
            // The cell is centred on nCentre. For example nHeight 12, title edge 1, title width 2
            // and cell edge 1 give sizeHeight 12 + 2*(1+2+1) = 20, so with nCentre 50 the top is
            // 40.
            textTop = nCentre - sizeHeight / 2;                
            sizeWidth = nLength;

            // Check constraints
            if (sizeWidth <= (2 * (nTextCellEdgeWidth + nTitleEdgeWidth + nTitleWidth + textPadding)))
            {
                // No good
                pCanDraw = false;
                // Text, font, brush and all rectangles stay unset here, so Draw must check
                // pCanDraw before it touches them.
                return;
            };
            
            // Still here ?, all ok then
            pCanDraw = true;

            // The horizontal branch uses x = start and y = top; the other branch swaps the two
            // axes for every rectangle.
            if (nDirection == TextOrientation.Horizontal)
            {
                if ((nTitleEdgeWidth > 0) || (nTitleWidth > 0))
                {
                    // Create round rect for title edge
                    pRoundRectTitle = new RoundRectangle3D(nName + "TitleEdge", 
                                                           nTitleStyle, BackgroundType.Solid, FadeDirection.N, BackgroundFadeLocation.Edge, BackgroundFadeGradient.Normal, nTitleColor, Color.Transparent, nOpacity,
                                                           nTitleEdgeWidth,
                                                           textLeft + textOffset, textTop + textOffset,
                                                           sizeWidth - sizeReduction, sizeHeight - sizeReduction,
                                                           nRounding);
                    
                    // Later layers start inside both the title edge and the title fill; with 1 and
                    // 2 the offset becomes 3.
                    textOffset += nTitleEdgeWidth + nTitleWidth;

                    // Both sides shrink, so the reduction is twice the inset: 6 with the numbers
                    // above.
                    sizeReduction += 2 * (nTitleEdgeWidth + nTitleWidth);
                }
                else
                {
                    // No need for one
                    pRoundRectTitle = null;
                }

                // The edge ring has no fill (BackgroundType.None), and its rounding is cut by half
                // the title width so its corners follow the title's inner curve.
                if (nTextCellEdgeWidth > 0)
                {
                    // Create round rect for text cell
                    pRoundRectTextCellEdge = new RoundRectangle3D(nName + "TextCellEdge",
                                                                  nTextCellEdgeStyle, BackgroundType.None, FadeDirection.N, BackgroundFadeLocation.Edge, BackgroundFadeGradient.Normal, nTextCellEdgeColor, Color.Transparent, nOpacity,
                                                                  nTextCellEdgeWidth,
                                                                  textLeft + textOffset, textTop + textOffset,
                                                                  sizeWidth - sizeReduction, sizeHeight - sizeReduction,
                                                                  nRounding - (nTitleEdgeWidth + nTitleWidth + 1) / 2);
                    // With the example numbers the offset is now 4 and the reduction 8.
                    textOffset += nTextCellEdgeWidth;

                    sizeReduction += 2 * nTextCellEdgeWidth;
                }
                else
                {
                    // No need for one
                    pRoundRectTextCellEdge = null;
                }

                // Add some padding
                if (textOffset > 3)
                {
                    // Pulls the inner cell back one pixel to overlap the edge once the inset is
                    // past 3, so 4 becomes 3 in the example.
                    textOffset--;
                }

                // After this the example reduction is 6, so the text cell is 6 pixels smaller than
                // the outer rectangle while sitting 3 in, which covers the title fill.
                sizeReduction -= nTitleWidth;     // We still want the inner squared corner of the title edge fill to come through

                // Create round rect for text cell
                pRoundRectTextCell = new RoundRectangle3D(nName + "TextCell", 
                                                          BorderType.Flat, nTextCellBackground, nTextCellFadeDirection, nGradientEndLocation, nFadeGradient, nTextCellColor, nTextCellFadeColor, nOpacity,
                                                          0,
                                                          textLeft + textOffset, textTop + textOffset, 
                                                          sizeWidth - sizeReduction, sizeHeight - sizeReduction,
                                                          nRounding - (nTitleEdgeWidth + nTitleWidth + nTextCellEdgeWidth + 1) / 2,
                                                          nRounding - (nTitleEdgeWidth + nTitleWidth + nTextCellEdgeWidth + 1) / 2,
                                                          nRounding - (nTitleEdgeWidth + nTitleWidth + nTextCellEdgeWidth + 1) / 2,
                                                          nRounding - (nTitleEdgeWidth + nTitleWidth + nTextCellEdgeWidth + 1) / 2);
                
                
                // textPadding is 0, so the text rectangle here matches the text cell.
                textOffset += textPadding;
                sizeReduction += 2 * textPadding;

                // Create rect for text
                pTextRect = new Rectangle(textLeft + textOffset, textTop + textOffset, sizeWidth - sizeReduction, sizeHeight - sizeReduction);

                // Record text
                pText = nText;

                // Save font
                pTextFont = nTextFont;

                // Create brush based on text color
                pTextBrush = new SolidBrush(nTextColor);

                // Save alignment
                pTextAlignment = this.StringFormatFromContentAlignment(nTextAlignment);
            }
            else
            {
                // Vertical layout passes top as x and start as y, and swaps width and height, so
                // the cell lies turned by 90 degrees.
                if ((nTitleEdgeWidth > 0) || (nTitleWidth > 0))
                {
                    // Create round rect for title edge
                    pRoundRectTitle = new RoundRectangle3D(nName + "TitleEdge",
                                                           nTitleStyle, BackgroundType.Solid, FadeDirection.N, BackgroundFadeLocation.Edge, BackgroundFadeGradient.Normal, nTitleColor, Color.Transparent, nOpacity,
                                                           nTitleEdgeWidth,
                                                           textTop + textOffset, textLeft + textOffset,
                                                           sizeHeight - sizeReduction, sizeWidth - sizeReduction,
                                                           nRounding);

                    textOffset += nTitleEdgeWidth + nTitleWidth;

                    sizeReduction += 2 * (nTitleEdgeWidth + nTitleWidth);
                }
                else
                {
                    // No need for one
                    pRoundRectTitle = null;
                }

                if (nTextCellEdgeWidth > 0)
                {
                    // Create round rect for text cell
                    pRoundRectTextCellEdge = new RoundRectangle3D(nName + "TextCellEdge",
                                                                  nTextCellEdgeStyle, BackgroundType.Solid, FadeDirection.N, BackgroundFadeLocation.Edge, BackgroundFadeGradient.Normal, nTextCellEdgeColor, Color.Transparent, nOpacity,
                                                                  nTextCellEdgeWidth,
                                                                  textTop + textOffset, textLeft + textOffset,
                                                                  sizeHeight - sizeReduction, sizeWidth - sizeReduction,
                                                                  nRounding - (nTitleEdgeWidth + nTitleWidth + 1) / 2);
                    textOffset += nTextCellEdgeWidth;

                    sizeReduction += 2 * nTextCellEdgeWidth;
                }
                else
                {
                    // No need for one
                    pRoundRectTextCellEdge = null;
                }

                // Add some padding
                if (textOffset > 3)
                {
                    textOffset--;
                }

                // This has the same reason as the horizontal branch: the title fill's inner corner
                // still shows around the text cell.
                sizeReduction -= nTitleWidth;     // We still want the inner squared corner of the title edge fill to come through

                // Create round rect for text cell
                pRoundRectTextCell = new RoundRectangle3D(nName + "TextCell",
                                                          BorderType.Flat, nTextCellBackground, nTextCellFadeDirection, nGradientEndLocation, BackgroundFadeGradient.Normal, nTextCellColor, nTextCellFadeColor, nOpacity,
                                                          0,
                                                          textTop + textOffset, textLeft + textOffset, 
                                                          sizeHeight - sizeReduction, sizeWidth - sizeReduction,
                                                          nRounding - (nTitleEdgeWidth + nTitleWidth + nTextCellEdgeWidth + 1) / 2,
                                                          nRounding - (nTitleEdgeWidth + nTitleWidth + nTextCellEdgeWidth + 1) / 2,
                                                          nRounding - (nTitleEdgeWidth + nTitleWidth + nTextCellEdgeWidth + 1) / 2,
                                                          nRounding - (nTitleEdgeWidth + nTitleWidth + nTextCellEdgeWidth + 1) / 2);


                textOffset += textPadding;
                sizeReduction += 2 * textPadding;

                // Create rect for text
                pTextRect = new Rectangle(textTop + textOffset, textLeft + textOffset, sizeHeight - sizeReduction, sizeWidth - sizeReduction);

                // Record text
                pText = nText;

                // Save font
                pTextFont = nTextFont;

                // Create brush based on text color
                pTextBrush = new SolidBrush(nTextColor);

                // Save alignment
                pTextAlignment = this.StringFormatFromContentAlignment(nTextAlignment);

                // Special vertical formatting
                pTextAlignment.FormatFlags = StringFormatFlags.DirectionVertical;
            };
        }

        #endregion

        #region Text Cell Functions

        /// <summary>
        /// Checks if the passed point lies inside the text cell ?
        /// </summary>
        /// <param name="nX">x-coord.</param>
        /// <param name="nY">y-coord.</param>
        /// <returns>True if the point is inside the text area of the text cell, otherwise false.</returns>
        public bool IsOnTextCell(int nX, int nY)
        {
            // The hit test covers only the inner text rectangle, not the title or edge rings.
            return pTextRect.Contains(nX, nY);
        }

        #endregion

        #region Draw Functions

        /// <summary>
        /// Function to draw the text cell and its text.
        /// </summary>
        /// <param name="nEnabled">Enabled status of text cell.</param>
        /// <param name="nGraphics">Graphics control to draw on.</param>
        public void Draw(bool nEnabled, Graphics nGraphics)
        {
            // Validate
            if (pCanDraw == false)
                return;

            // Draw parts
            if (pRoundRectTitle != null)
            {
                // Drawn from the outside in, so each inner layer paints over the one before it.
                pRoundRectTitle.Draw(nGraphics);
            };
            if (pRoundRectTextCellEdge != null)
            {
                pRoundRectTextCellEdge.Draw(nGraphics);
            };

            if (pRoundRectTextCell != null)
            {
                pRoundRectTextCell.Draw(nGraphics);
            };            

            // Is there any text to draw ?
            if (pText.Length > 0)
            {
                // Draw the text
                if (nEnabled)
                {
                    // Draw text to screen buffer
                    nGraphics.DrawString(pText, pTextFont, pTextBrush, pTextRect, pTextAlignment);
                }
                else
                {
                    // Draw text to screen buffer
                    ControlPaint.DrawStringDisabled(nGraphics, pText, pTextFont, Color.Transparent, pTextRect, pTextAlignment);
                };
            };
        }

        /// <summary>
        /// Convert ContentAlignment into a StringFormat object.
        /// </summary>
        /// <param name="nAlignment">Content alignment.</param>
        /// <returns>String format object contained the converted ContentAlignment.</returns>
        private StringFormat StringFormatFromContentAlignment(ContentAlignment nAlignment)
        {
            // Convert ContentAlignment to StringFormat
            StringFormat ourFormat = new StringFormat(StringFormat.GenericTypographic);

            // Line alignment
            if ((nAlignment == ContentAlignment.TopLeft) ||
                 (nAlignment == ContentAlignment.TopCenter) ||
                 (nAlignment == ContentAlignment.TopRight))
            {
                // Any value that is not matched keeps the GenericTypographic defaults for line
                // alignment and alignment.
                ourFormat.LineAlignment = StringAlignment.Near;
            }
            else
            {
                if ((nAlignment == ContentAlignment.MiddleLeft) ||
                     (nAlignment == ContentAlignment.MiddleCenter) ||
                     (nAlignment == ContentAlignment.MiddleRight))
                {
                    ourFormat.LineAlignment = StringAlignment.Center;
                }
                else
                {
                    if ((nAlignment == ContentAlignment.BottomLeft) ||
                         (nAlignment == ContentAlignment.BottomCenter) ||
                         (nAlignment == ContentAlignment.BottomRight))
                    {
                        ourFormat.LineAlignment = StringAlignment.Far;
                    };
                };
            };

            // This sets the horizontal alignment from the column of the value, as the line
            // alignment above comes from its row.
            if ((nAlignment == ContentAlignment.TopLeft) ||
                 (nAlignment == ContentAlignment.MiddleLeft) ||
                 (nAlignment == ContentAlignment.BottomLeft))
            {
                ourFormat.Alignment = StringAlignment.Near;
            }
            else
            {
                if ((nAlignment == ContentAlignment.TopCenter) ||
                     (nAlignment == ContentAlignment.MiddleCenter) ||
                     (nAlignment == ContentAlignment.BottomCenter))
                {
                    ourFormat.Alignment = StringAlignment.Center;
                }
                else
                {
                    if ((nAlignment == ContentAlignment.TopRight) ||
                         (nAlignment == ContentAlignment.MiddleRight) ||
                         (nAlignment == ContentAlignment.BottomRight))
                    {
                        ourFormat.Alignment = StringAlignment.Far;
                    };
                };
            };

            // Finished
            return ourFormat;
        }
        #endregion
    }
}
