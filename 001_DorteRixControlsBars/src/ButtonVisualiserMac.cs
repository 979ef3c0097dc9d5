/*
 * Paints command buttons as rounded, vertically shaded shapes with a gloss highlight over the
 * upper half. A button can be split into a main part and a sub part. Each drawing method builds
 * its own brush and pens from the colours it is given and disposes them before returning. Fills
 * are drawn with smoothing off and a half-pixel offset; outlines are drawn anti-aliased. The
 * shared gradient comes from CreateBrush.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{

	internal class ButtonVisualiserMac : IButtonVisualiser
	{
		private const int PixelBorderWidth = 4;

		#region Function GetSubButtonSize() As Integer

		public int BorderWidth
		{
			get
			{
				return PixelBorderWidth;
			}
		}

		/// <summary>
		/// Every sub-button is 20 pixels with a zero offset, whatever its position.
		/// </summary>
		public int GetSubButtonSize(Position subButtonPosition, out Size offset)
		{
			offset = new Size(0, 0);
			return 20;
		}

		#endregion

		#region Function DrawBackground(Rectangle, Graphics, CommandButton, CommandItemState, Color)

		/// <summary>
		/// The fill is inset by one pixel with a radius of 4, and the outline uses the full
		/// rectangle with a radius of 5. This keeps the anti-aliased border over the fill's edge.
		/// The brush spans ItemClientRectangle, not clipRectangle.
		/// </summary>
		public void DrawBackground(Rectangle clipRectangle, Graphics graphics, CommandButton commandButton, CommandItemState state, Color backColor, Color backColorStart, Color backColorEnd)
		{
			LinearGradientBrush backgroundBrush = CreateBrush(commandButton.ItemClientRectangle, backColorStart, backColorEnd);
			Pen borderPen = new Pen(Color.FromArgb(100, Color.Black));

			GraphicsPath fillPath = DrawingUtilities.RoundedRectangle(true, new Rectangle(commandButton.ItemClientRectangle.Left + 1, commandButton.ItemClientRectangle.Top + 1, commandButton.ItemClientRectangle.Width - 2, commandButton.ItemClientRectangle.Height - 2), 4);
			GraphicsPath drawPath = DrawingUtilities.RoundedRectangle(false, commandButton.ItemClientRectangle, 5);

			graphics.SmoothingMode = SmoothingMode.None;
			// Smoothing off with a half-pixel offset keeps the fill edges crisp. The outline then
			// switches to anti-aliasing, and the order matters because these are settings on the
			// shared Graphics.
			graphics.PixelOffsetMode = PixelOffsetMode.Half;
			graphics.FillPath(backgroundBrush, fillPath);

			graphics.SmoothingMode = SmoothingMode.AntiAlias;
			graphics.PixelOffsetMode = PixelOffsetMode.None;
			graphics.DrawPath(borderPen, drawPath);

			borderPen.Dispose();
			backgroundBrush.Dispose();
		}

		#endregion

		#region Function DrawMainButtonBackground(Rectangle, Graphics, CommandButton, Rectangle, CommandItemState, Color)

		public void DrawMainButtonBackground(Rectangle clipRectangle, Graphics graphics, CommandButton commandButton, Rectangle itemBounds, CommandItemState state, Color backColor, Color backColorStart, Color backColorEnd)
		{
			Brush backgroundBrush = CreateBrush(commandButton.ItemClientRectangle, backColorStart, backColorEnd);
			Pen borderPen = new Pen(Color.FromArgb(100, Color.Black));
			// The flag false asks GetFillRectangle for the main part's fill area, inset by 1.
			Rectangle fillBounds = ButtonVisualiserDrawingTools.GetFillRectangle(commandButton.SubButtonPosition, false, itemBounds, 1);

			// The main part's edge comes from SubItemPositionToSide. DrawSubButtonBackground
			// passes the opposite side, so the two three-sided shapes mirror each other where they
			// meet.
			GraphicsPath fillPath = DrawingUtilities.ThreeSidedRoundedRectangle(true, fillBounds, 4, RectangleEdge.SubItemPositionToSide(commandButton.SubButtonPosition));
			GraphicsPath drawPath = DrawingUtilities.ThreeSidedRoundedRectangle(false, itemBounds, 5, RectangleEdge.SubItemPositionToSide(commandButton.SubButtonPosition));


			graphics.SmoothingMode = SmoothingMode.None;
			graphics.PixelOffsetMode = PixelOffsetMode.Half;
			graphics.FillPath(backgroundBrush, fillPath);

			graphics.SmoothingMode = SmoothingMode.AntiAlias;
			graphics.PixelOffsetMode = PixelOffsetMode.None;
			graphics.DrawPath(borderPen, drawPath);

			borderPen.Dispose();
			backgroundBrush.Dispose();
		}

		#endregion

		#region Function DrawSubButtonBackground(Rectangle, Graphics, CommandButton, Rectangle, Color, CommandItemState, Color)

		public void DrawSubButtonBackground(Rectangle clipRectangle, Graphics graphics, CommandButton commandButton, Rectangle itemBounds, Color mainBackColor, Color mainBackColorStart, Color mainBackColorEnd, CommandItemState state, Color backColor, Color backColorStart, Color backColorEnd)
		{
			Brush borderBackgroundBrush = CreateBrush(commandButton.ItemClientRectangle, backColorStart, backColorEnd);
			Pen borderPen = new Pen(Color.FromArgb(100, Color.Black));
			Pen separatorPen = new Pen(mainBackColorEnd, 1);
			Rectangle fillBounds = ButtonVisualiserDrawingTools.GetFillRectangle(commandButton.SubButtonPosition, true, itemBounds, 1);

			GraphicsPath borderFillPath = DrawingUtilities.ThreeSidedRoundedRectangle(true, fillBounds, 4, RectangleEdge.SubItemPositionToOppositeSide(commandButton.SubButtonPosition));
			GraphicsPath borderDrawPath = DrawingUtilities.ThreeSidedRoundedRectangle(false, itemBounds, 5, RectangleEdge.SubItemPositionToOppositeSide(commandButton.SubButtonPosition));


			separatorPen.DashStyle = DashStyle.Dot;

			graphics.SmoothingMode = SmoothingMode.None;
			graphics.PixelOffsetMode = PixelOffsetMode.Half;
			graphics.FillPath(borderBackgroundBrush, borderFillPath);
			graphics.SmoothingMode = SmoothingMode.AntiAlias;
			graphics.PixelOffsetMode = PixelOffsetMode.None;
			graphics.DrawPath(borderPen, borderDrawPath);

			borderBackgroundBrush.Dispose();
			borderPen.Dispose();
			separatorPen.Dispose();
		}

		#endregion

		#region Function DrawAdornments(Rectangle, Graphics, CommandButton)

		public void DrawAdornments(Rectangle clipRectangle, Graphics graphics, CommandButton commandButton)
		{
			if (commandButton.Width > PixelBorderWidth && commandButton.Height > PixelBorderWidth / 2)
			{

				// The highlight starts 2 pixels in (half of PixelBorderWidth) and is
				// PixelBorderWidth + 1 narrower than the client area. It covers half the height,
				// moved by the press effect's vertical offset.
				Rectangle headerRectangle = new Rectangle(commandButton.ItemClientRectangle.Left + PixelBorderWidth / 2, commandButton.ItemClientRectangle.Top + PixelBorderWidth / 2, commandButton.ItemClientRectangle.Width - PixelBorderWidth - 1, commandButton.ItemClientRectangle.Height / 2 + commandButton.MoveEffect.Offset.Y);

				Rectangle adjustedHeader = headerRectangle;
				// The brush rectangle is grown by one pixel so the path lies fully inside the
				// gradient's span.
				adjustedHeader.Inflate(1, 1);
				// Both white alphas are scaled by the button opacity with integer maths. At
				// opacity 255 they are 150 and 80; at 128 they are 150*128/255 = 75 and 80*128/255
				// = 40.
				Brush headerBrush = new LinearGradientBrush(adjustedHeader, Color.FromArgb(150 * commandButton.Opacity / 255, Color.White), Color.FromArgb(80 * commandButton.Opacity / 255, Color.White), 90);
				// Passes corner radii 5, 5, 10 and 10 to this RoundedRectangle overload.
				GraphicsPath headerPath = DrawingUtilities.RoundedRectangle(true, headerRectangle, PixelBorderWidth + 1, PixelBorderWidth + 1, 10, 10);
				graphics.SmoothingMode = SmoothingMode.AntiAlias;
				graphics.FillPath(headerBrush, headerPath);

				headerBrush.Dispose();
			}
		}

		#endregion

		/// <summary>
		/// Builds a top-to-bottom gradient (angle 90). Each blend factor is the share of the end
		/// colour at a position. It starts 30% toward the end colour, falls back to the pure start
		/// colour at 30% of the height, and reaches 90% at the bottom.
		/// </summary>
		private static LinearGradientBrush CreateBrush(Rectangle bounds, Color backColorStart, Color backColorEnd)
		{
			LinearGradientBrush backgroundBrush = new LinearGradientBrush(bounds, backColorStart, backColorEnd, 90);
			Blend blend = new Blend();
			blend.Factors = new float[] {0.3f, 0, 0.2f, 0.9f};
			blend.Positions = new float[] {0, 0.3f, 0.5f, 1};
			backgroundBrush.Blend = blend;
			return backgroundBrush;
		}
	}
}
