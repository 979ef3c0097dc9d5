/*
 * Paints command buttons with rounded corners for the IButtonVisualiser contract. A plain button
 * gets one rounded path, while a split button is drawn as a main part and a sub part, each rounded
 * on three sides and open on the edge they share. Each background is filled with antialiasing,
 * outlined with a translucent black pen, and then given an edge light effect. A separator line
 * marks the shared edge unless the part is pressed. Smoothing is always set back to None before
 * the edge effect and separator are drawn.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
	internal class ButtonVisualiserRounded : IButtonVisualiser
	{
		#region Private Consts (2)

		/// <summary>
		/// Width of the lit edge band, also used to pull separator lines in from the rounded
		/// corners.
		/// </summary>
		const int PixelBorderWidth = 4;
		const int SubButtonSize = 20;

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

		public int GetSubButtonSize(Position subButtonPosition, out Size offset)
		{
			// Shifts the sub-button one pixel along its axis, for example (1,0) when it sits on
			// the left and (0,-1) when it sits at the bottom; any other position gives no shift.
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
			
			// The size is 20 whatever the position.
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
			// Black at alpha 100 lets the back color show through the outline.
			Color color = Color.FromArgb(100,Color.Black);
			Pen borderPen = new Pen(color);
			// A checked button is treated like a pressed one, so both get the pressed light
			// effect.
			bool pressed = commandButton.Pressed || commandButton.Checked;
			Brush brush = new SolidBrush(backColor);

			GraphicsPath borderPath;
			
			// Corner radius 6; the same radius is used for the outline of the split parts.
			borderPath = DrawingUtilities.RoundedRectangle(false,commandButton.ItemClientRectangle, 6 );
				
			
			// Antialiasing is needed only for the curved path and is turned off again before the
			// edge effect.
			graphics.SmoothingMode = SmoothingMode.AntiAlias;
			graphics.FillPath(brush,borderPath);
			graphics.DrawPath(borderPen,borderPath);
			graphics.SmoothingMode = SmoothingMode.None;
			
			// UndefinedSide is passed because a whole button has no side shared with a sub-button.
			DrawingUtilities.DrawEdgeLightEffect(graphics,commandButton.CurrentOpacity,pressed,commandButton.ItemClientRectangle,PixelBorderWidth,RectangleEdge.UndefinedSide);
			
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
			Color color = Color.FromArgb(100,Color.Black);
			Pen borderPen = new Pen(color);
			
			// The outline is first stroked in the solid back color, so the translucent border
			// drawn over it blends with the button color rather than with what lies beneath.
			Pen backPen = new Pen(backColor);
			bool pressed = commandButton.Pressed || commandButton.Checked;
			Brush brush = new SolidBrush(backColor);

			GraphicsPath borderPath;

			// SubItemPositionToSide picks the edge toward the sub-button as the open side of the
			// three-sided path.
			borderPath = DrawingUtilities.ThreeSidedRoundedRectangle(false,
				itemBounds, 
				6,RectangleEdge.SubItemPositionToSide(commandButton.SubButtonPosition)  );
			
			Rectangle fillRect = ButtonVisualiserDrawingTools.GetFillRectangle(commandButton.SubButtonPosition,false,itemBounds,1);

			// The fill uses radius 5 on a rectangle from GetFillRectangle, one less than the
			// outline's 6, so the fill stays inside the rounded border.
			GraphicsPath fillPath = DrawingUtilities.ThreeSidedRoundedRectangle(true,
				fillRect, 5,RectangleEdge.SubItemPositionToSide(commandButton.SubButtonPosition)  );

			graphics.SmoothingMode = SmoothingMode.AntiAlias;
			// Half pixel offset applies to the fill only and is reset before the outline is
			// stroked.
			graphics.PixelOffsetMode = PixelOffsetMode.Half;
			graphics.FillPath(brush,fillPath);
			graphics.PixelOffsetMode = PixelOffsetMode.None;
			
			graphics.DrawPath(backPen,borderPath);
			graphics.DrawPath(borderPen,borderPath);
			
			graphics.SmoothingMode = SmoothingMode.None;
			
			DrawingUtilities.DrawEdgeLightEffect(graphics,commandButton.CurrentOpacity,pressed,itemBounds,PixelBorderWidth,RectangleEdge.SubItemPositionToSide(commandButton.SubButtonPosition));

			// The separator is skipped while pressed so the sunken look is not broken by a
			// highlight line.
			if(!pressed)
				DrawSeperator(graphics,false,commandButton,itemBounds );
			
			backPen.Dispose();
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
			Color color = Color.FromArgb(100,Color.Black);
			Pen borderPen = new Pen(color);
			Pen mainPen = new Pen(mainBackColor);
			Brush brush = new SolidBrush(backColor);

			GraphicsPath borderPath;
			// Unlike the main part, the sub part also counts as pressed when its own state is
			// Pressed, so it can look sunken on its own.
			bool pressedItem = commandButton.Pressed || commandButton.Checked || state == CommandItemState.Pressed;

			// The open side is the opposite side, so the sub part is open toward the main part.
			borderPath = DrawingUtilities.ThreeSidedRoundedRectangle(false,
				itemBounds, 
				6,RectangleEdge.SubItemPositionToOppositeSide(commandButton.SubButtonPosition)  );
			
			Rectangle fillRect = ButtonVisualiserDrawingTools.GetFillRectangle(commandButton.SubButtonPosition,true,itemBounds,1);

			GraphicsPath fillPath = DrawingUtilities.ThreeSidedRoundedRectangle(true,
				fillRect, 5,RectangleEdge.SubItemPositionToOppositeSide(commandButton.SubButtonPosition)  );

			graphics.SmoothingMode = SmoothingMode.AntiAlias;
			graphics.PixelOffsetMode = PixelOffsetMode.Half;
			graphics.FillPath(brush,fillPath);
			graphics.PixelOffsetMode = PixelOffsetMode.None;
		
			graphics.DrawPath(mainPen,borderPath);
			graphics.DrawPath(borderPen,borderPath);
			
			graphics.SmoothingMode = SmoothingMode.None;
			
			DrawingUtilities.DrawEdgeLightEffect(graphics,commandButton.CurrentOpacity,pressedItem,itemBounds,PixelBorderWidth,RectangleEdge.SubItemPositionToOppositeSide(commandButton.SubButtonPosition));

			if(!pressedItem)
				DrawSeperator(graphics,true,commandButton,itemBounds );
			
			mainPen.Dispose();
			borderPen.Dispose();
			brush.Dispose();
		}

		
		public void DrawAdornments(Rectangle clipRectangle, 
			Graphics graphics,
			CommandButton commandButton)
		{
		
		}

		#endregion Public Methods

		#region Private Methods (1)

		/// <summary>
		/// Draws the line on the edge shared by the main and sub parts: a light line on one part
		/// and a dark line on the other. For example, with the sub-button on top and bounds Left 0,
		/// Right 100, the sub part gets a dark line at Bottom-1 from x 4 to x 94, and the main part
		/// gets a light line at Top from x 5 to x 95.
		/// </summary>
		private static void DrawSeperator(Graphics graphics, bool subButton, CommandButton commandButton, Rectangle itemBounds)
		{
			// White at alpha 180 and black at alpha 80 give a soft highlight and shadow.
			Pen lightPen = new Pen(Color.FromArgb(180,Color.White));
			Pen darkPen = new Pen(Color.FromArgb(80,Color.Black));
			graphics.SmoothingMode = SmoothingMode.None;

			switch(commandButton.SubButtonPosition)
			{
				case Position.Top :
					if (subButton)
					{
						graphics.DrawLine(darkPen,itemBounds.Left + PixelBorderWidth,itemBounds.Bottom - 1,itemBounds.Right - (PixelBorderWidth + 2),itemBounds.Bottom-1);
					}
					else
					{
						graphics.DrawLine(lightPen,itemBounds.Left + PixelBorderWidth + 1,itemBounds.Top,itemBounds.Right - (PixelBorderWidth+1),itemBounds.Top);
					}
					break;
				case Position.Bottom :
					if (subButton)
					{
						graphics.DrawLine(lightPen,itemBounds.Left + PixelBorderWidth + 1,itemBounds.Top,itemBounds.Right - (PixelBorderWidth +1),itemBounds.Top);
					}
					else
					{
						graphics.DrawLine(darkPen,itemBounds.Left + PixelBorderWidth,itemBounds.Bottom - 1,itemBounds.Right - (PixelBorderWidth + 2),itemBounds.Bottom-1);
					}
					break;
				case Position.Left :
					if (subButton)
					{
						graphics.DrawLine(darkPen,itemBounds.Right - 1,itemBounds.Top + PixelBorderWidth,itemBounds.Right-1,itemBounds.Bottom - (PixelBorderWidth + 2));
					}
					else
					{
						graphics.DrawLine(lightPen,itemBounds.Left,itemBounds.Top + PixelBorderWidth+1,itemBounds.Left,itemBounds.Bottom - (PixelBorderWidth+1));
					}
					break;
				case Position.Right :
					if (subButton)
					{
						graphics.DrawLine(lightPen,itemBounds.Left,itemBounds.Top + PixelBorderWidth + 1,itemBounds.Left,itemBounds.Bottom - (PixelBorderWidth+1));
					}
					else
					{
						graphics.DrawLine(darkPen,itemBounds.Right - 1,itemBounds.Top + PixelBorderWidth,itemBounds.Right-1,itemBounds.Bottom - (PixelBorderWidth + 2));
					}
					break;
			}

			lightPen.Dispose();
			darkPen.Dispose();
		}

		#endregion Private Methods
	}

}
