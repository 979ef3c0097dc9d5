/*
 * Provides a button visualiser with a 4-pixel border and 18-pixel sub-buttons. Each background is
 * drawn through ButtonVisualiserDrawingTools.DrawVistaButtonBackground with its first argument
 * false.
 */
using System.Drawing;

namespace DorteRix.Controls.Bars
{
    internal class ButtonVisualiserVista : IButtonVisualiser
    {
        #region Private Constants

        private const int SubButtonSize = 18;
        private const int PixelBorderWidth = 4;

        #endregion

        #region IButtonVisualiser Interface Methods

        public int BorderWidth
        {
            get { return PixelBorderWidth; }
        }

        /// <summary>
        /// Every sub-button position gets the same size and an empty offset.
        /// </summary>
        public int GetSubButtonSize(Position subButtonPosition, out Size offset)
        {
            offset = Size.Empty;

            return SubButtonSize;
        }

        public void DrawBackground(Rectangle clipRectangle, Graphics graphics, CommandButton commandButton, CommandItemState state, Color backColor, Color lightBackColor, Color darkBackColor)
        {
            ButtonVisualiserDrawingTools.DrawVistaButtonBackground(false, graphics, false, commandButton, commandButton.ItemClientRectangle, backColor, lightBackColor, darkBackColor, state, backColor, lightBackColor, darkBackColor);
        }

        /// <summary>
        /// Paints the given bounds rather than the client rectangle and reuses one colour set for
        /// both colour groups.
        /// </summary>
        public void DrawMainButtonBackground(Rectangle clipRectangle, Graphics graphics, CommandButton commandButton, Rectangle itemBounds, CommandItemState state, Color backColor, Color lightBackColor, Color darkBackColor)
        {
            ButtonVisualiserDrawingTools.DrawVistaButtonBackground(false, graphics, false, commandButton, itemBounds, backColor, lightBackColor, darkBackColor, state, backColor, lightBackColor, darkBackColor);
        }

        /// <summary>
        /// Sets the third argument true and supplies the main button's three colours alongside the
        /// sub-button's three.
        /// </summary>
        public void DrawSubButtonBackground(Rectangle clipRectangle, Graphics graphics, CommandButton commandButton, Rectangle itemBounds, Color mainBackColor, Color mainLightBackColor, Color mainDarkBackColor, CommandItemState state, Color backColor, Color lightBackColor, Color darkBackColor)
        {
            ButtonVisualiserDrawingTools.DrawVistaButtonBackground(false, graphics, true, commandButton, itemBounds, mainBackColor, mainLightBackColor, mainDarkBackColor, state, backColor, lightBackColor, darkBackColor);
        }

        /// <summary>
        /// Draws nothing.
        /// </summary>
        public void DrawAdornments(Rectangle clipRectangle, Graphics graphics, CommandButton commandButton)
        {
        }

        #endregion
    }
}
