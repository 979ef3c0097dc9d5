/*
 * Paints the background of a button that may be split into a main part and a sub-button, working
 * out each part's fill area, corner rounding and border from where the sub-button sits.
 * DrawVistaButtonBackground drives the work. It splits the button's client rectangle into top and
 * bottom halves and clips the item bounds to each half. It then asks the private helpers for fill
 * rectangles, corner radii, the inset border rectangle and state-dependent brushes, and draws
 * fills, outer border, separator and highlight in that order. All members are static and share no
 * state. GetFillRectangle is a separate public helper that DrawVistaButtonBackground does not
 * call.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
	internal class ButtonVisualiserDrawingTools
	{
		#region Methods
		/// <summary>
		/// Shrinks bounds by margin on every side except the side the part shares with its partner,
		/// which stays flush. Example: Position.Top, main part, bounds (0,0,40,20), margin 2 gives
		/// (2,0,36,18), flush at the top where the sub-button sits and inset at the bottom.
		/// Positions not handled by the switch return Rectangle.Empty.
		/// </summary>
		public static Rectangle GetFillRectangle(Position subButtonPosition, bool subButton, Rectangle bounds, int margin)
		{
			Rectangle rectangle = Rectangle.Empty;

			switch(subButtonPosition)
			{
				// With no sub-button only the main part gets an area; a request for the sub-button
				// area falls through and returns Rectangle.Empty.
				case Position.None:
					if (!subButton)
						rectangle = new Rectangle(bounds.Left + margin, bounds.Top + margin, bounds.Width - 2 * margin, bounds.Height - 2 * margin);
					break;

				case Position.Top:
					if (subButton)
						rectangle = new Rectangle(bounds.Left + margin, bounds.Top + margin, bounds.Width - 2 * margin, bounds.Height - margin);
					else
						rectangle = new Rectangle(bounds.Left + margin, bounds.Top, bounds.Width - 2 * margin, bounds.Height - margin);
					break;

				case Position.Bottom:
					if (subButton)
						rectangle = new Rectangle(bounds.Left + margin, bounds.Top, bounds.Width - 2 * margin, bounds.Height - margin);
					else
						rectangle = new Rectangle(bounds.Left + margin, bounds.Top + margin, bounds.Width - 2 * margin, bounds.Height - margin);
					break;

				case Position.Left:
					// Sub-button on the left keeps its right edge flush, while the main part keeps
					// its left edge flush, so the two fills meet without a gap.
					if (subButton)
						rectangle = new Rectangle(bounds.Left + margin, bounds.Top + margin, bounds.Width - margin, bounds.Height - 2 * margin);
					else
						rectangle = new Rectangle(bounds.Left, bounds.Top + margin, bounds.Width - margin, bounds.Height - 2 * margin);
					break;

				case Position.Right:
					if (subButton)
						rectangle = new Rectangle(bounds.Left, bounds.Top + margin, bounds.Width - margin, bounds.Height - 2 * margin);
					else
						rectangle = new Rectangle(bounds.Left + margin, bounds.Top + margin, bounds.Width - margin, bounds.Height - 2 * margin);
					break;
			}

			return rectangle;
		}

		/// <summary>
		/// Both parts are split at the same line because the halves come from the whole button's
		/// client rectangle rather than from itemBounds. The top and bottom halves are filled
		/// separately so each can use its own brush.
		/// </summary>
		public static void DrawVistaButtonBackground(bool office2007Style, Graphics graphics, bool subButton, CommandButton commandButton, Rectangle itemBounds, Color mainBackColor, Color mainBackColorStart, Color mainBackColorEnd, CommandItemState state, Color backColor, Color lightBackColor, Color darkBackColor)
		{
			Rectangle topHalf, bottomHalf;
			Rectangle topHalfFillRectangle = Rectangle.Empty, bottomHalfFillRectangle = Rectangle.Empty;
			int rounding = 3;
			Rectangle outerBorderBounds = Rectangle.Empty;
			Rectangle clientRectangle = commandButton.ItemClientRectangle;

			Rectangle topClientHalf, bottomClientHalf;
			DrawingUtilities.SplitRectangleNorthSouth(clientRectangle, out topClientHalf, out bottomClientHalf);

			// If itemBounds lies entirely within one half, the other intersection is
			// Rectangle.Empty and its fill path is skipped below.
			topHalf = Rectangle.Intersect(itemBounds, topClientHalf);
			bottomHalf = Rectangle.Intersect(itemBounds, bottomClientHalf);

			GetFillRectangles(commandButton, subButton, topHalf, bottomHalf, out topHalfFillRectangle, out bottomHalfFillRectangle);

			int topLeftRounding, topRightRounding, bottomRightRounding, bottomLeftRounding;
			// The top fill path takes only the top radii and the bottom path only the bottom
			// radii, so the halves join along a straight edge.
			CalculateRounding(subButton, commandButton, rounding, out topLeftRounding, out topRightRounding, out bottomRightRounding, out bottomLeftRounding);

			GraphicsPath topHalfFill = null, bottomHalfFill = null;
			if (topHalf != Rectangle.Empty)
				topHalfFill = DrawingUtilities.RoundedRectangle(true, topHalfFillRectangle, topLeftRounding, topRightRounding, 0, 0);

			if (bottomHalf != Rectangle.Empty)
				bottomHalfFill = DrawingUtilities.RoundedRectangle(true, bottomHalfFillRectangle, 0, 0, bottomRightRounding, bottomLeftRounding);

			outerBorderBounds = itemBounds;

			Rectangle innerBorderRectangle = CreateInlineRectangle(subButton, commandButton, itemBounds);

			// A sub-button drops the border side opposite its position, which is the side facing
			// the main part. The main part drops the side named by the position.
			int excludedSide = RectangleEdge.UndefinedSide;
			if (subButton)
				excludedSide = RectangleEdge.SubItemPositionToOppositeSide(commandButton.SubButtonPosition);
			else
				excludedSide = RectangleEdge.SubItemPositionToSide(commandButton.SubButtonPosition);

			GraphicsPath outerBorder = DrawingUtilities.ThreeSidedRoundedRectangle(false, outerBorderBounds, rounding, excludedSide);
			// The inner border uses a radius one smaller than the outer one so it follows the
			// outer curve one pixel inside it.
			GraphicsPath innerBorder = DrawingUtilities.ThreeSidedRoundedRectangle(false, innerBorderRectangle, rounding - 1, excludedSide);
			Brush topBrush = null, bottomBrush = null;
			Pen mainBackgroundPen = new Pen(mainBackColorEnd);
			Pen borderPen = null;

			bool drawWhiteBorder;

			// Brushes span the full client halves, not the item halves, so gradients line up
			// across the main part and the sub-button.
			CreateBrushes(commandButton, state, office2007Style, backColor, lightBackColor, darkBackColor, topClientHalf, bottomClientHalf, out topBrush, out bottomBrush, out drawWhiteBorder);

			// Create background colour fill
			graphics.SmoothingMode = SmoothingMode.None;
			graphics.PixelOffsetMode = PixelOffsetMode.Half;

			if (topHalfFill != null)
				graphics.FillPath(topBrush, topHalfFill);

			if (bottomHalfFill != null)
				graphics.FillPath(bottomBrush, bottomHalfFill);

			graphics.PixelOffsetMode = PixelOffsetMode.None;

			graphics.DrawPath(mainBackgroundPen, outerBorder);

			// Drawn after the outer border, so the separator line overlays the border on the
			// shared edge.
			DrawSeparator(graphics, mainBackgroundPen, subButton, commandButton, itemBounds, state);

			// The highlight is drawn for Active, Hot, Pressed and Checked states, and always in
			// the Office 2007 style.
			if (drawWhiteBorder || office2007Style)
			{
				// A sub-button also counts as pressed when only its own part is pressed
				// (SubPressed).
				bool isPressed = commandButton.Pressed || commandButton.Checked || (subButton && commandButton.SubPressed);
				if (!isPressed)
				{
					borderPen = new Pen(lightBackColor);
					graphics.DrawPath(borderPen, innerBorder);
				}
				else
				{
					// Pressed parts get an edge light effect instead of a flat light inner border.
					DrawingUtilities.DrawEdgeLightEffect(graphics, commandButton.CurrentOpacity, true, outerBorderBounds, rounding - 1, excludedSide);
				}
			}

			// Dispose of everything
			topBrush.Dispose();
			bottomBrush.Dispose();
			mainBackgroundPen.Dispose();
			// borderPen is created only in the unpressed branch, so it may still be null here.
			if (borderPen != null)
				borderPen.Dispose();
		}



		/// <summary>
		/// Insets each half one pixel inside the outer border. The top half loses its top row and
		/// the bottom half its bottom row, while the sides facing the other part stay flush.
		/// Example: sub-button on the left, topHalf (10,0,20,8) gives (11,1,19,7), inset on the
		/// left and flush on the right.
		/// </summary>
		private static void GetFillRectangles(CommandButton commandButton, bool subButton, Rectangle topHalf, Rectangle bottomHalf, out Rectangle topHalfFillRectangle, out Rectangle bottomHalfFillRectangle)
		{
			topHalfFillRectangle = Rectangle.Empty;
			bottomHalfFillRectangle = Rectangle.Empty;

			if (subButton)
			{
				if (commandButton.SubButtonPosition == Position.Left)
				{
					topHalfFillRectangle = new Rectangle(topHalf.Left + 1, topHalf.Top + 1, topHalf.Width - 1, topHalf.Height - 1);
					bottomHalfFillRectangle = new Rectangle(bottomHalf.Left + 1, bottomHalf.Top, bottomHalf.Width - 1, bottomHalf.Height - 1);
				}
				else if (commandButton.SubButtonPosition == Position.Right)
				{
					topHalfFillRectangle = new Rectangle(topHalf.Left, topHalf.Top + 1, topHalf.Width - 1, topHalf.Height - 1);
					bottomHalfFillRectangle = new Rectangle(bottomHalf.Left, bottomHalf.Top, bottomHalf.Width - 1, bottomHalf.Height - 1);
				}
				else
				{
					// Any other sub-button position is inset on both horizontal sides.
					topHalfFillRectangle = new Rectangle(topHalf.Left + 1, topHalf.Top + 1, topHalf.Width - 2, topHalf.Height - 1);
					bottomHalfFillRectangle = new Rectangle(bottomHalf.Left + 1, bottomHalf.Top, bottomHalf.Width - 2, bottomHalf.Height - 1);
				}
			}
			else
			{
				if (commandButton.SubButtonPosition == Position.Top)
				{
					// Main part below a top sub-button keeps its full top half height, so its fill
					// reaches the shared top edge.
					topHalfFillRectangle = new Rectangle(topHalf.Left + 1, topHalf.Top, topHalf.Width - 2, topHalf.Height);
					bottomHalfFillRectangle = new Rectangle(bottomHalf.Left + 1, bottomHalf.Top, bottomHalf.Width - 2, bottomHalf.Height - 1);
				}
				else if (commandButton.SubButtonPosition == Position.Bottom)
				{
					topHalfFillRectangle = new Rectangle(topHalf.Left + 1, topHalf.Top + 1, topHalf.Width - 2, topHalf.Height - 1);
					bottomHalfFillRectangle = new Rectangle(bottomHalf.Left + 1, bottomHalf.Top, bottomHalf.Width - 2, bottomHalf.Height);
				}
				else if (commandButton.SubButtonPosition == Position.Left)
				{
					topHalfFillRectangle = new Rectangle(topHalf.Left, topHalf.Top + 1, topHalf.Width - 1, topHalf.Height - 1);
					bottomHalfFillRectangle = new Rectangle(bottomHalf.Left, bottomHalf.Top, bottomHalf.Width - 1, bottomHalf.Height - 1);
				}
				else if (commandButton.SubButtonPosition == Position.Right)
				{
					topHalfFillRectangle = new Rectangle(topHalf.Left + 1, topHalf.Top + 1, topHalf.Width - 1, topHalf.Height - 1);
					bottomHalfFillRectangle = new Rectangle(bottomHalf.Left + 1, bottomHalf.Top, bottomHalf.Width - 1, bottomHalf.Height - 1);
				}
				else
				{
					topHalfFillRectangle = new Rectangle(topHalf.Left + 1, topHalf.Top + 1, topHalf.Width - 2, topHalf.Height - 1);
					bottomHalfFillRectangle = new Rectangle(bottomHalf.Left + 1, bottomHalf.Top, bottomHalf.Width - 2, bottomHalf.Height - 1);
				}
			}
		}

		/// <summary>
		/// A sub-button rounds only the corners on its own side, and the main part rounds every
		/// corner except those. Example: Position.Right with rounding 3 gives the sub-button TL 0,
		/// TR 3, BR 3, BL 0 and the main part TL 3, TR 0, BR 0, BL 3. With Position.None the
		/// sub-button gets all zeros and the main part all 3.
		/// </summary>
		private static void CalculateRounding(bool subButton, CommandButton commandButton, int rounding, out int topLeftRounding, out int topRightRounding, out int bottomRightRounding, out int bottomLeftRounding)
		{
			if (subButton)
			{
				topLeftRounding = commandButton.SubButtonPosition == Position.Top || commandButton.SubButtonPosition == Position.Left ? rounding : 0;
				topRightRounding = commandButton.SubButtonPosition == Position.Top || commandButton.SubButtonPosition == Position.Right ? rounding : 0;
				bottomRightRounding = commandButton.SubButtonPosition == Position.Bottom || commandButton.SubButtonPosition == Position.Right ? rounding : 0;
				bottomLeftRounding = commandButton.SubButtonPosition == Position.Bottom || commandButton.SubButtonPosition == Position.Left ? rounding : 0;
			}
			else
			{
				topLeftRounding = commandButton.SubButtonPosition == Position.Top || commandButton.SubButtonPosition == Position.Left ? 0 : rounding;
				topRightRounding = commandButton.SubButtonPosition == Position.Top || commandButton.SubButtonPosition == Position.Right ? 0 : rounding;
				bottomRightRounding = commandButton.SubButtonPosition == Position.Bottom || commandButton.SubButtonPosition == Position.Right ? 0 : rounding;
				bottomLeftRounding = commandButton.SubButtonPosition == Position.Bottom || commandButton.SubButtonPosition == Position.Left ? 0 : rounding;
			}
		}

		/// <summary>
		/// Builds the inner border rectangle one pixel inside itemBounds, except on the side shared
		/// with the other part. Positions not handled by the switch return Rectangle.Empty.
		/// </summary>
		private static Rectangle CreateInlineRectangle(bool subButton, CommandButton commandButton, Rectangle itemBounds)	
		{
			Rectangle innerBorderRectangle = Rectangle.Empty;

			switch (commandButton.SubButtonPosition)
			{
				case Position.None:
					innerBorderRectangle = itemBounds;
					// Inflate(-1,-1) moves every edge in by one, so width and height each shrink
					// by 2.
					innerBorderRectangle.Inflate(-1, -1);
					break;

				case Position.Top:
					if (subButton)
						innerBorderRectangle = new Rectangle(itemBounds.Left + 1, itemBounds.Top + 1, itemBounds.Width - 2, itemBounds.Height);
					else
						innerBorderRectangle = new Rectangle(itemBounds.Left + 1, itemBounds.Top, itemBounds.Width - 2, itemBounds.Height - 1);
					break;

				case Position.Bottom:
					if (subButton)
						innerBorderRectangle = new Rectangle(itemBounds.Left + 1, itemBounds.Top, itemBounds.Width - 2, itemBounds.Height - 1);
					else
						innerBorderRectangle = new Rectangle(itemBounds.Left + 1, itemBounds.Top + 1, itemBounds.Width - 2, itemBounds.Height - 1);
					break;

				case Position.Left:
					if (subButton)
						innerBorderRectangle = new Rectangle(itemBounds.Left + 1, itemBounds.Top + 1, itemBounds.Width - 1, itemBounds.Height - 2);
					else
						innerBorderRectangle = new Rectangle(itemBounds.Left, itemBounds.Top + 1, itemBounds.Width - 1, itemBounds.Height - 2);
					break;

				case Position.Right:
					if (subButton)
						innerBorderRectangle = new Rectangle(itemBounds.Left, itemBounds.Top + 1, itemBounds.Width - 1, itemBounds.Height - 2);
					else
						innerBorderRectangle = new Rectangle(itemBounds.Left + 1, itemBounds.Top + 1, itemBounds.Width - 1, itemBounds.Height - 2);
					break;
			}
			
			return innerBorderRectangle;
		}

		/// <summary>
		/// Draws a line along the main part's edge that faces the sub-button. This happens only
		/// while the button is hovered or active, and not when it is checked or pressed.
		/// Position.None draws nothing.
		/// </summary>
		private static void DrawSeparator(Graphics graphics, Pen pen, bool subButton, CommandButton commandButton, Rectangle itemBounds, CommandItemState state)
		{
			bool drawSeparator = !commandButton.Checked && !commandButton.Pressed && !subButton && state != CommandItemState.Normal;
			if (drawSeparator)
			{
				switch (commandButton.SubButtonPosition)
				{
					case Position.Top:
						// Right and Bottom are exclusive in Rectangle, hence the -1 to stay on the
						// last pixel row or column.
						graphics.DrawLine(pen, itemBounds.Left, itemBounds.Top, itemBounds.Right - 1, itemBounds.Top);
						break;

					case Position.Bottom:
						graphics.DrawLine(pen, itemBounds.Left, itemBounds.Bottom - 1, itemBounds.Right - 1, itemBounds.Bottom - 1);
						break;

					case Position.Left:
						graphics.DrawLine(pen, itemBounds.Left, itemBounds.Top, itemBounds.Left, itemBounds.Bottom - 1);
						break;

					case Position.Right:
						graphics.DrawLine(pen, itemBounds.Right - 1, itemBounds.Top, itemBounds.Right - 1, itemBounds.Bottom - 1);
						break;
				}
			}
		}

		/// <summary>
		/// Chooses top and bottom brushes for the button state and reports whether a light
		/// highlight border should follow. At angle 90 each linear gradient runs from the top edge
		/// of its bounds to the bottom. A Blend factor of 0 gives the start colour and 1 gives the
		/// end colour.
		/// </summary>
		private static void CreateBrushes(CommandButton commandButton, CommandItemState state, bool office2007Style, Color backColor, Color lightBackColor, Color darkBackColor, Rectangle topHalfBrushBounds, Rectangle bottomHalfBrushBounds, out Brush topBrush, out Brush bottomBrush, out bool drawWhiteBorder)
		{
			topBrush = null;
			bottomBrush = null;
			drawWhiteBorder = false;

			switch (state)
			{
				case CommandItemState.Normal:
					// Office 2007 style paints a normal button as one flat colour with no
					// gradient.
					if (office2007Style)
					{
						topBrush = new SolidBrush(backColor);
						bottomBrush = new SolidBrush(backColor);
					}
					else
					{
						LinearGradientBrush topBackgroundBrush = null;
						topBackgroundBrush = new LinearGradientBrush(topHalfBrushBounds, lightBackColor, darkBackColor, 90);
						Blend topBlend = new Blend();
						// Position 0.6 appears twice, so the colour jumps there from 40% to 55% of
						// the way toward the dark colour, giving a sharp band rather than a smooth
						// ramp.
						topBlend.Positions = new float[] { 0f, 0.6f, 0.6f, 0.9f, 1f };
						topBlend.Factors = new float[] { 0f, 0.4f, 0.55f, 0.55f, 1f };
						topBackgroundBrush.Blend = topBlend;
						topBrush = topBackgroundBrush;

						LinearGradientBrush bottomBackgroundBrush = null;
						// The bottom half runs dark to light, the reverse of the top, so the
						// button brightens again toward its lower edge.
						bottomBackgroundBrush = new LinearGradientBrush(bottomHalfBrushBounds, darkBackColor, lightBackColor, 90);
						Blend bottomBlend = new Blend();
						bottomBlend.Positions = new float[] { 0f, 0.8f, 1f };
						bottomBlend.Factors = new float[] { 0f, 0.5f, 1f };
						bottomBackgroundBrush.Blend = bottomBlend;
						bottomBrush = bottomBackgroundBrush;
					}
					break;

				case CommandItemState.Active:
				case CommandItemState.Hot:
					LinearGradientBrush topActiveBackgroundBrush = new LinearGradientBrush(topHalfBrushBounds, lightBackColor, darkBackColor, 90);
					Blend topActiveBlend = new Blend();
					topActiveBlend.Positions = new float[] { 0f, 0.6f, 0.6f, 0.9f, 1f };
					topActiveBlend.Factors = new float[] { 0f, 0.6f, 0.75f, 0.75f, 1f };
					topActiveBackgroundBrush.Blend = topActiveBlend;
					topBrush = topActiveBackgroundBrush;

					// An empty rectangle cannot form a gradient path, so the bottom brush is built
					// only when the bottom half has an area.
					if (bottomHalfBrushBounds != Rectangle.Empty)
					{
						GraphicsPath gradientPath = new GraphicsPath();
						gradientPath.AddRectangle(bottomHalfBrushBounds);

						PathGradientBrush bottomActiveBackgroundBrush = new PathGradientBrush(gradientPath);
						bottomActiveBackgroundBrush.CenterColor = lightBackColor;
						// The centre sits at the middle of the client rectangle's bottom edge, so
						// the light colour glows upward from there and fades to dark toward the
						// surrounding path edges.
						bottomActiveBackgroundBrush.CenterPoint = new Point((commandButton.ItemClientRectangle.Left + commandButton.ItemClientRectangle.Right) / 2, commandButton.ItemClientRectangle.Bottom);
						bottomActiveBackgroundBrush.SurroundColors = new Color[] { darkBackColor, darkBackColor };
						bottomBrush = bottomActiveBackgroundBrush;
					}

					drawWhiteBorder = true;
					break;

				case CommandItemState.Pressed:
				case CommandItemState.Checked:
					LinearGradientBrush topPressedBackgroundBrush = new LinearGradientBrush(topHalfBrushBounds, lightBackColor, darkBackColor, 90);
					Blend topPressedBlend = new Blend();
					topPressedBlend.Positions = new float[] { 0f, 0.6f, 1f };
					// Factors 1, 0.6, 1 keep both ends of the top half at the dark colour and
					// lighten it toward 0.6, giving a recessed look.
					topPressedBlend.Factors = new float[] { 1f, 0.6f, 1f };
					topPressedBackgroundBrush.Blend = topPressedBlend;
					topBrush = topPressedBackgroundBrush;

					if (bottomHalfBrushBounds != Rectangle.Empty)
					{
						GraphicsPath gradientPath = new GraphicsPath();
						gradientPath.AddRectangle(bottomHalfBrushBounds);

						PathGradientBrush bottomActiveBackgroundBrush = new PathGradientBrush(gradientPath);
						bottomActiveBackgroundBrush.CenterColor = lightBackColor;
						bottomActiveBackgroundBrush.CenterPoint = new Point((commandButton.ItemClientRectangle.Left + commandButton.ItemClientRectangle.Right) / 2, commandButton.ItemClientRectangle.Bottom);
						bottomActiveBackgroundBrush.SurroundColors = new Color[] { darkBackColor, darkBackColor };
						bottomBrush = bottomActiveBackgroundBrush;
					}

					drawWhiteBorder = true;

					break;
			}
		}
		#endregion
	}
}
