using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
	/// <summary>
	/// Flat visualiser, as in simple toolbars: a plain fill in the current back colour, with a
	/// one-pixel outline only while the button is active, hot, pressed or checked.
	/// </summary>
	internal class ButtonVisualiserFlat : IButtonVisualiser
	{
		#region Private Consts (2)

		const int PixelBorderWidth = 2;
		const int SubButtonSize = 14;

		#endregion Private Consts

		#region Public Properties (1)

		public int BorderWidth
		{
			get 
			{
				return PixelBorderWidth;
			}
		}

		#endregion Public Properties

		#region Public Methods (5)

		/// <summary>
		/// The position is ignored; every sub-button is 14 pixels with no offset, so it sits beside
		/// the main button.
		/// </summary>
		public int GetSubButtonSize(Position subButtonPosition, out Size offset)
		{
			offset = Size.Empty;
			return SubButtonSize;
		}

		public void DrawBackground(Rectangle clipRectangle,
			Graphics graphics,
			CommandButton commandButton,
			CommandItemState state,
			Color backColor,
			Color lightBackColor,
			Color darkBackColor)
		{
			graphics.SmoothingMode = SmoothingMode.None;
			Brush brush = new SolidBrush(backColor);
			DrawingUtilities.FillRectangle(graphics, brush, commandButton.ItemClientRectangle);

			if (ShowBorder(state, commandButton))
			{
				Pen borderPen = CreateBorderPen(backColor);
				DrawingUtilities.DrawRectangle(graphics, borderPen, commandButton.ItemClientRectangle);
				borderPen.Dispose();
			}

			brush.Dispose();
		}

		public void DrawMainButtonBackground(Rectangle clipRectangle,
			Graphics graphics,
			CommandButton commandButton,
			Rectangle itemBounds,
			CommandItemState state,
			Color backColor,
			Color lightBackColor,
			Color darkBackColor)
		{
			graphics.SmoothingMode = SmoothingMode.None;
			Brush brush = new SolidBrush(backColor);
			DrawingUtilities.FillRectangle(graphics, brush, itemBounds);

			if (ShowBorder(state, commandButton))
			{
				// The side facing the sub-button is left open; the sub-button draws the divider.
				Pen borderPen = CreateBorderPen(backColor);
				DrawingUtilities.DrawThreeSidesOfRectangle(graphics, borderPen, itemBounds, RectangleEdge.SubItemPositionToSide(commandButton.SubButtonPosition));
				borderPen.Dispose();
			}

			brush.Dispose();
		}

		public void DrawSubButtonBackground(Rectangle clipRectangle,
			Graphics graphics,
			CommandButton commandButton,
			Rectangle itemBounds,
			Color mainBackColor,
			Color mainLightBackColor,
			Color mainDarkBackColor,
			CommandItemState state,
			Color backColor,
			Color lightBackColor,
			Color darkBackColor)
		{
			graphics.SmoothingMode = SmoothingMode.None;
			Brush brush = new SolidBrush(backColor);
			DrawingUtilities.FillRectangle(graphics, brush, itemBounds);

			// The sub-button is outlined while either part shows a border, so the pair always looks
			// like one button.
			if (ShowBorder(state, commandButton) || commandButton.Hot)
			{
				Pen borderPen = CreateBorderPen(mainBackColor);
				DrawingUtilities.DrawRectangle(graphics, borderPen, itemBounds);
				borderPen.Dispose();
			}

			brush.Dispose();
		}

		public void DrawAdornments(Rectangle clipRectangle,
			Graphics graphics,
			CommandButton commandButton)
		{

		}

		#endregion Public Methods

		#region Private Methods (2)

		/// <summary>
		/// Normal and undefined buttons stay borderless; every other state, and a pressed or checked
		/// button, is outlined.
		/// </summary>
		private static bool ShowBorder(CommandItemState state, CommandButton commandButton)
		{
			return (state != CommandItemState.Normal && state != CommandItemState.Undefined)
				|| commandButton.Pressed || commandButton.Checked;
		}

		/// <summary>
		/// The outline is the back colour at half intensity, keeping its alpha.
		/// </summary>
		private static Pen CreateBorderPen(Color backColor)
		{
			Color borderColor = ColorManagement.ModifyIntensity(backColor, 0.5f);
			return new Pen(Color.FromArgb(backColor.A, borderColor));
		}

		#endregion Private Methods
	}
}
