/*
 * Paints command buttons in a flat gradient style for the IButtonVisualiser contract. Each
 * background method builds a vertical gradient brush from the light and dark colors, fills the
 * given area and outlines it in black. A split button is drawn as a main part and a sub part, each
 * left open on the edge they share. Every brush and pen created here is disposed before the method
 * returns.
 */
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
	internal class ButtonVisualiserOutlook : IButtonVisualiser
	{
		#region Private Consts (1)

		const int PixelBorderWidth = 2;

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
		/// The offset is always empty, so sub-buttons in this style are never nudged from their
		/// computed position.
		/// </summary>
		public int GetSubButtonSize(Position subButtonPosition,out Size offset)
		{
			offset = Size.Empty;
			return CalculateSubButtonSize(subButtonPosition);
		}

		public void DrawBackground(Rectangle clipRectangle,
			Graphics graphics,
			CommandButton commandButton,
			CommandItemState state,
			Color backColor,
			Color lightColor,
			Color darkColor)
		{
			// Smoothing is switched off so the rectangle fill and outline land on whole pixels.
			graphics.SmoothingMode = SmoothingMode.None;
			Brush backgroundBrush = this.CreateBrush(lightColor,darkColor,commandButton);
			
			DrawingUtilities.FillRectangle(graphics,backgroundBrush,commandButton.ItemClientRectangle);
			DrawingUtilities.DrawRectangle(graphics,Pens.Black,commandButton.ItemClientRectangle);

			backgroundBrush.Dispose();
		}

		public void DrawMainButtonBackground(Rectangle clipRectangle,
			Graphics graphics,
			CommandButton commandButton,
			Rectangle itemBounds,
			CommandItemState state,
			Color backColor,
			Color lightColor,
			Color darkColor)
		{
			graphics.SmoothingMode = SmoothingMode.None;
			Brush backgroundBrush = this.CreateBrush(lightColor,darkColor,commandButton);

			DrawingUtilities.FillRectangle(graphics,backgroundBrush,itemBounds);
			// The edge facing the sub-button is left unstroked, so the main and sub parts read as
			// one joined button.
			DrawingUtilities.DrawThreeSidesOfRectangle(graphics,Pens.Black,itemBounds,RectangleEdge.SubItemPositionToSide(commandButton.SubButtonPosition));

			backgroundBrush.Dispose();
		}

		public void DrawSubButtonBackground(Rectangle clipRectangle,
			Graphics graphics,
			CommandButton commandButton,
			Rectangle itemBounds,
			Color mainBackColor,
			Color mainLigthColor,
			Color mainDarkColor,
			CommandItemState state,
			Color backColor,
			Color lightColor,
			Color darkColor)
		{
			graphics.SmoothingMode = SmoothingMode.None;
			Brush backgroundBrush = this.CreateBrush(lightColor,darkColor,commandButton);
			// Black at alpha 50 gives a faint line under the solid outline drawn next.
			Pen borderPen = new Pen(Color.FromArgb(50,Color.Black));

			DrawingUtilities.FillRectangle(graphics,backgroundBrush,itemBounds);
			DrawingUtilities.DrawSidesOfRectangle(graphics,borderPen,itemBounds,RectangleEdge.SubItemPositionToOppositeSide(commandButton.SubButtonPosition));
			DrawingUtilities.DrawThreeSidesOfRectangle(graphics,Pens.Black,itemBounds,RectangleEdge.SubItemPositionToOppositeSide(commandButton.SubButtonPosition));

			borderPen.Dispose();
			backgroundBrush.Dispose();
		}

		
		/// <summary>
		/// This style adds no adornments, so the graphics are left untouched.
		/// </summary>
		public void DrawAdornments(Rectangle clipRectangle, 
			Graphics graphics,
			CommandButton commandButton)
		{
		
		}

		#endregion Public Methods

		#region Private Methods (2)

		/// <summary>
		/// Every named position gives 16; any other value falls through and returns 0.
		/// </summary>
		private int CalculateSubButtonSize(Position subButtonPosition)
		{
			int size = 0;
			switch (subButtonPosition) 
			{
				case Position.Left :
				case Position.Right :
					size = 16;
					break;
				case Position.Top :
				case Position.Bottom :
					size = 16;
					break;
			}
			return size;
		}

		/// <summary>
		/// The gradient always spans the whole ItemClientRectangle, even when only the main or sub
		/// part is filled, so both parts share one continuous shade.
		/// </summary>
		private Brush CreateBrush(Color backLightColor,Color backDarkColor, CommandButton commandButton)
		{
			float angle = 90f;

			// Angle 90 runs light at the top to dark at the bottom; 270 reverses it, so pressed or
			// checked buttons look sunken.
			if (commandButton.Pressed || commandButton.Checked)
				angle = 270f;

			return new LinearGradientBrush(commandButton.ItemClientRectangle,backLightColor,backDarkColor,angle );
		}

		#endregion Private Methods
	}
}
