using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
	/// <summary>
	/// Standard visualiser, the default style of every CommandButton: a push button with slightly
	/// rounded corners, a light-to-dark gradient, a darkened outline and an edge light effect.
	/// </summary>
	internal class ButtonVisualiserStandard : IButtonVisualiser
	{
		#region Private Consts (3)

		const int PixelBorderWidth = 3;
		const int SubButtonSize = 16;
		const int Rounding = 3;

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
		/// Always 16 pixels; the offset moves the sub-button one pixel toward the main button so
		/// the two outlines share the joining line, e.g. Right gives (-1,0).
		/// </summary>
		public int GetSubButtonSize(Position subButtonPosition, out Size offset)
		{
			if (subButtonPosition == Position.Left)
				offset = new Size(1,0);
			else if (subButtonPosition == Position.Right)
				offset = new Size(-1,0);
			else if (subButtonPosition == Position.Top)
				offset = new Size(0,1);
			else if (subButtonPosition == Position.Bottom)
				offset = new Size(0,-1);
			else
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
			bool pressed = commandButton.Pressed || commandButton.Checked;
			Brush brush = CreateBrush(pressed, lightBackColor, darkBackColor, commandButton);
			Pen borderPen = CreateBorderPen(backColor);

			// The fill is inset by one pixel with a smaller radius, so the outline drawn afterwards
			// covers its edge.
			Rectangle fillRectangle = ButtonVisualiserDrawingTools.GetFillRectangle(Position.None, false, commandButton.ItemClientRectangle, 1);
			GraphicsPath fillPath = DrawingUtilities.RoundedRectangle(true, fillRectangle, Rounding - 1);
			GraphicsPath borderPath = DrawingUtilities.RoundedRectangle(false, commandButton.ItemClientRectangle, Rounding);

			graphics.SmoothingMode = SmoothingMode.None;
			graphics.PixelOffsetMode = PixelOffsetMode.Half;
			graphics.FillPath(brush, fillPath);
			graphics.PixelOffsetMode = PixelOffsetMode.None;

			graphics.SmoothingMode = SmoothingMode.AntiAlias;
			graphics.DrawPath(borderPen, borderPath);
			graphics.SmoothingMode = SmoothingMode.None;

			DrawingUtilities.DrawEdgeLightEffect(graphics, commandButton.CurrentOpacity, pressed, commandButton.ItemClientRectangle, Rounding, RectangleEdge.UndefinedSide);

			fillPath.Dispose();
			borderPath.Dispose();
			borderPen.Dispose();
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
			bool pressed = commandButton.Pressed || commandButton.Checked;
			int squareSide = RectangleEdge.SubItemPositionToSide(commandButton.SubButtonPosition);
			Brush brush = CreateBrush(pressed, lightBackColor, darkBackColor, commandButton);
			Pen borderPen = CreateBorderPen(backColor);

			// The side facing the sub-button is left square so the two parts join into one shape.
			Rectangle fillRectangle = ButtonVisualiserDrawingTools.GetFillRectangle(commandButton.SubButtonPosition, false, itemBounds, 1);
			GraphicsPath fillPath = DrawingUtilities.ThreeSidedRoundedRectangle(true, fillRectangle, Rounding - 1, squareSide);
			GraphicsPath borderPath = DrawingUtilities.ThreeSidedRoundedRectangle(false, itemBounds, Rounding, squareSide);

			graphics.SmoothingMode = SmoothingMode.None;
			graphics.PixelOffsetMode = PixelOffsetMode.Half;
			graphics.FillPath(brush, fillPath);
			graphics.PixelOffsetMode = PixelOffsetMode.None;

			graphics.SmoothingMode = SmoothingMode.AntiAlias;
			graphics.DrawPath(borderPen, borderPath);
			graphics.SmoothingMode = SmoothingMode.None;

			DrawingUtilities.DrawEdgeLightEffect(graphics, commandButton.CurrentOpacity, pressed, itemBounds, Rounding, squareSide);

			fillPath.Dispose();
			borderPath.Dispose();
			borderPen.Dispose();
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
			// The sub-button also looks sunken on its own while it is pressed.
			bool pressed = commandButton.Pressed || commandButton.Checked || commandButton.SubPressed;
			int squareSide = RectangleEdge.SubItemPositionToOppositeSide(commandButton.SubButtonPosition);
			Brush brush = CreateBrush(pressed, lightBackColor, darkBackColor, commandButton);
			// Both parts share the main button's outline colour.
			Pen borderPen = CreateBorderPen(mainBackColor);

			// The square side is the one touching the main button.
			Rectangle fillRectangle = ButtonVisualiserDrawingTools.GetFillRectangle(commandButton.SubButtonPosition, true, itemBounds, 1);
			GraphicsPath fillPath = DrawingUtilities.ThreeSidedRoundedRectangle(true, fillRectangle, Rounding - 1, squareSide);
			GraphicsPath borderPath = DrawingUtilities.ThreeSidedRoundedRectangle(false, itemBounds, Rounding, squareSide);

			graphics.SmoothingMode = SmoothingMode.None;
			graphics.PixelOffsetMode = PixelOffsetMode.Half;
			graphics.FillPath(brush, fillPath);
			graphics.PixelOffsetMode = PixelOffsetMode.None;

			graphics.SmoothingMode = SmoothingMode.AntiAlias;
			graphics.DrawPath(borderPen, borderPath);
			graphics.SmoothingMode = SmoothingMode.None;

			// The joining side gets a single line in the outline colour as the divider.
			DrawingUtilities.DrawSidesOfRectangle(graphics, borderPen, itemBounds, squareSide);
			DrawingUtilities.DrawEdgeLightEffect(graphics, commandButton.CurrentOpacity, pressed, itemBounds, Rounding, squareSide);

			fillPath.Dispose();
			borderPath.Dispose();
			borderPen.Dispose();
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
		/// The gradient always spans the whole button's client rectangle, so main and sub-button
		/// share one continuous gradient. Pressed or checked buttons turn it upside down.
		/// </summary>
		private static Brush CreateBrush(bool pressed, Color lightBackColor, Color darkBackColor, CommandButton commandButton)
		{
			float angle = pressed ? 270f : 90f;
			Rectangle bounds = commandButton.ItemClientRectangle;
			// The brush rectangle is one pixel larger than the button so the gradient does not
			// wrap a line of the end colour onto the first row.
			bounds.Inflate(1, 1);

			return new LinearGradientBrush(bounds, lightBackColor, darkBackColor, angle);
		}

		/// <summary>
		/// The outline is the back colour at 60% intensity, keeping its alpha, so it fades with
		/// the button's opacity.
		/// </summary>
		private static Pen CreateBorderPen(Color backColor)
		{
			Color borderColor = ColorManagement.ModifyIntensity(backColor, 0.6f);
			return new Pen(Color.FromArgb(backColor.A, borderColor));
		}

		#endregion Private Methods
	}
}
