/*
 * Supplies button drawing metrics and backgrounds: a 4-pixel border and 18-pixel sub-buttons with
 * no offset. Every background is drawn by ButtonVisualiserDrawingTools.DrawVistaButtonBackground
 * with its first argument true.
 */
using System.Drawing;

namespace DorteRix.Controls.Bars
{
    internal class ButtonVisualiserOffice2007 : IButtonVisualiser
    {
        #region Private Constants

        private const int PixelBorderWidth = 4;
        private const int SubButtonSize = 18;

        #endregion

        #region IButtonVisualiser Interface Methods

        public int BorderWidth
        {
            get { return PixelBorderWidth; }
        }

        /// <summary>
        /// The position is ignored, so every sub-button has the same size and an empty offset.
        /// </summary>
        public int GetSubButtonSize(Position subButtonPosition, out Size offset)
        {
            offset = Size.Empty;

            return SubButtonSize;
        }

        public void DrawBackground(Rectangle clipRectangle, Graphics graphics, CommandButton commandButton, CommandItemState state, Color backColor, Color lightBackColor, Color darkBackColor)
        {
            // Paints the whole item client rectangle, passing the one colour set twice and the
            // sub-button flag false.
            ButtonVisualiserDrawingTools.DrawVistaButtonBackground(true, graphics, false, commandButton, commandButton.ItemClientRectangle, backColor, lightBackColor, darkBackColor, state, backColor, lightBackColor, darkBackColor);
        }

        public void DrawMainButtonBackground(Rectangle clipRectangle, Graphics graphics, CommandButton commandButton, Rectangle itemBounds, CommandItemState state, Color backColor, Color lightBackColor, Color darkBackColor)
        {
            ButtonVisualiserDrawingTools.DrawVistaButtonBackground(true, graphics, false, commandButton, itemBounds, backColor, lightBackColor, darkBackColor, state, backColor, lightBackColor, darkBackColor);
        }

        /// <summary>
        /// This is the only call here with the third argument true; it passes the main button's
        /// colours first and then the sub-button's own.
        /// </summary>
        public void DrawSubButtonBackground(Rectangle clipRectangle, Graphics graphics, CommandButton commandButton, Rectangle itemBounds, Color mainBackColor, Color mainBackColorStart, Color mainBackColorEnd, CommandItemState state, Color backColor, Color lightBackColor, Color darkBackColor)
        {
            ButtonVisualiserDrawingTools.DrawVistaButtonBackground(true, graphics, true, commandButton, itemBounds, mainBackColor, mainBackColorStart, mainBackColorEnd, state, backColor, lightBackColor, darkBackColor);
        }

        /// <summary>
        /// No adornments are drawn.
        /// </summary>
        public void DrawAdornments(Rectangle clipRectangle, Graphics graphics, CommandButton commandButton)
        {
        }

        #endregion
    }
}
