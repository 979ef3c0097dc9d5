/*
 * Draws modern-style button backgrounds: a gradient fill inset by one pixel, a rounded outline in
 * the end color, and an edge light effect that depends on the pressed state. The same steps serve
 * a whole button, the main part of a split button and its subbutton part. The two split parts use
 * three-sided rounded rectangles, with the main part's square side facing the subbutton and the
 * subbutton's square side facing the main part. Each method creates its own pens and brush and
 * disposes them after drawing. Adornments draw nothing.
 */
using System;
using System.Drawing.Drawing2D;
using System.Drawing;

namespace DorteRix.Controls.Bars
{
	#region ButtonVisualiserModern

	/// <summary>
	/// Draw button visualisation.
	/// </summary>
	internal class ButtonVisualiserModern : IButtonVisualiser
	{
		#region Constants
		/// <summary>
		/// Fixed border width that the BorderWidth property reports.
		/// </summary>
		private const int PixelBorderWidth = 4;
		#endregion

		/// <summary>
		/// Border width of the commandbutton.
		/// </summary>
		public int BorderWidth
		{
			get
			{
				return PixelBorderWidth;
			}
		}

		/// <summary>
		/// The returned size is always 20, whatever the position. Only the offset varies: (-1, 0)
		/// for Left or Right, and zero for the other positions.
		/// </summary>
		public int GetSubButtonSize(Position subButtonPosition, out Size offset)
		{
			if (subButtonPosition == Position.Top)
			{
				offset = new Size(0, 0);
			}
			else if (subButtonPosition == Position.Bottom)
			{
				offset = new Size(0, 0);
			}
			else if (subButtonPosition == Position.Left)
			{
				offset = new Size(-1, 0);
			}
			else if (subButtonPosition == Position.Right)
			{
				offset = new Size(-1, 0);
			}
			else
			{
                offset = Size.Empty;
			}
			return 20;
		}

		public void DrawBackground(Rectangle clipRectangle, Graphics graphics, CommandButton commandButton, CommandItemState state, Color backColor, Color backColorStart, Color backColorEnd)
		{
			// The gradient spans the item's full client rectangle.
			Brush brush = PredefinedBrushes.GetModernBrush(backColorStart, backColorEnd, commandButton.ItemClientRectangle);
			Pen pen = new Pen(backColorEnd);

			// The fill is inset by one pixel with corner radius 4, and the outline uses the full
			// rectangle with radius 5, so the border lies just outside the fill.
			Rectangle fillRectangle = ButtonVisualiserDrawingTools.GetFillRectangle(Position.None, false, commandButton.ItemClientRectangle, 1);
			GraphicsPath fillPath = DrawingUtilities.RoundedRectangle(true, fillRectangle, 4);
			GraphicsPath backgroundPath = DrawingUtilities.RoundedRectangle(false, commandButton.ItemClientRectangle, 5);

			Boolean pressed = commandButton.Pressed || commandButton.Checked;

			// The fill is drawn first with half-pixel offset, then the outline without offset, so
			// the outline is painted over the fill's edge.
			graphics.PixelOffsetMode = PixelOffsetMode.Half;
			graphics.FillPath(brush, fillPath);

			graphics.PixelOffsetMode = PixelOffsetMode.None;
			graphics.DrawPath(pen, backgroundPath);

			// The light effect is drawn last, over fill and outline; a checked button is shown as
			// pressed.
			DrawingUtilities.DrawEdgeLightEffect(graphics, commandButton.CurrentOpacity, pressed, commandButton.ItemClientRectangle, 3, RectangleEdge.UndefinedSide);

			pen.Dispose();
			brush.Dispose();
		}

		/// <summary>
		/// Draw the background of a main button.
		/// </summary>
		public void DrawMainButtonBackground(Rectangle clipRectangle, Graphics graphics, CommandButton commandButton, Rectangle itemBounds, CommandItemState state, Color backColor, Color backColorStart, Color backColorEnd)
		{
			// The brush spans ItemClientRectangle rather than itemBounds, so the main and sub
			// parts share one continuous gradient.
			Brush brush = PredefinedBrushes.GetModernBrush(backColorStart, backColorEnd, commandButton.ItemClientRectangle);
			Pen pen = new Pen(backColorEnd);

			Rectangle fillRectangle = ButtonVisualiserDrawingTools.GetFillRectangle(commandButton.SubButtonPosition, false, itemBounds, 1);
			// SubItemPositionToSide picks the side facing the subbutton, which stays unrounded.
			GraphicsPath fillPath = DrawingUtilities.ThreeSidedRoundedRectangle(true, fillRectangle, 4, RectangleEdge.SubItemPositionToSide(commandButton.SubButtonPosition));
			GraphicsPath backgroundPath = DrawingUtilities.ThreeSidedRoundedRectangle(false, itemBounds, 5, RectangleEdge.SubItemPositionToSide(commandButton.SubButtonPosition));

			Boolean pressed = commandButton.Pressed || commandButton.Checked;

			graphics.PixelOffsetMode = PixelOffsetMode.Half;
			graphics.FillPath(brush, fillPath);

			graphics.PixelOffsetMode = PixelOffsetMode.None;
			graphics.DrawPath(pen, backgroundPath);

			DrawingUtilities.DrawEdgeLightEffect(graphics, commandButton.CurrentOpacity, pressed, itemBounds, 3, RectangleEdge.SubItemPositionToSide(commandButton.SubButtonPosition));

			pen.Dispose();
			brush.Dispose();
		}

		/// <summary>
		/// Draw the background of a subbutton.
		/// </summary>
		public void DrawSubButtonBackground(Rectangle clipRectangle, Graphics graphics, CommandButton commandButton, Rectangle itemBounds, Color mainBackColor, Color mainBackColorStart, Color mainBackColorEnd, CommandItemState state, Color backColor, Color backColorStart, Color backColorEnd)
		{
			Brush brush = PredefinedBrushes.GetModernBrush(backColorStart, backColorEnd, commandButton.ItemClientRectangle);
			Pen backgroundPen = new Pen(mainBackColorEnd);
			// One-pixel pen made dotted below, drawn in the main end color along the side facing
			// the main part.
			Pen dotPen = new Pen(mainBackColorEnd, 1);

			Rectangle fillRectangle = ButtonVisualiserDrawingTools.GetFillRectangle(commandButton.SubButtonPosition, true, itemBounds, 1);
			GraphicsPath fillPath = DrawingUtilities.ThreeSidedRoundedRectangle(true, fillRectangle, 4, RectangleEdge.SubItemPositionToOppositeSide(commandButton.SubButtonPosition));
			GraphicsPath backgroundPath = DrawingUtilities.ThreeSidedRoundedRectangle(false, itemBounds, 5, RectangleEdge.SubItemPositionToOppositeSide(commandButton.SubButtonPosition));

			dotPen.DashStyle = DashStyle.Dot;
            
			// The subbutton also looks pressed when only its own part is pressed.
			Boolean pressed = commandButton.Pressed || commandButton.Checked || commandButton.SubPressed;

			graphics.PixelOffsetMode = PixelOffsetMode.Half;
			graphics.FillPath(brush, fillPath);

			graphics.PixelOffsetMode = PixelOffsetMode.None;
			graphics.DrawPath(backgroundPen, backgroundPath);

			DrawingUtilities.DrawSidesOfRectangle(graphics, dotPen, itemBounds, RectangleEdge.SubItemPositionToOppositeSide(commandButton.SubButtonPosition));
			DrawingUtilities.DrawEdgeLightEffect(graphics, commandButton.CurrentOpacity, pressed, itemBounds, 3, RectangleEdge.SubItemPositionToOppositeSide(commandButton.SubButtonPosition));

			backgroundPen.Dispose();
			brush.Dispose();
			dotPen.Dispose();
		}

		/// <summary>
		/// The modern style has no adornments.
		/// </summary>
		public void DrawAdornments(Rectangle clipRectangle, Graphics graphics, CommandButton commandButton)
		{ }
	}
	#endregion
}
