/*
 * Draws and handles the small button that expands or collapses a task bar. Draw picks one of eight
 * painting routines from the bar's style, falling back from VisualStyle to Windows when themes are
 * off. Most routines draw two stacked chevrons from four ArrowHead objects built once from the
 * button's bounds, pointing up while expanded and down while collapsed. OnMouseMove tracks whether
 * the pointer is over the title so the hot look of the Windows and VisualStyle styles gets
 * repainted. A click reaches Perform through GetOperation and toggles Collapsed outside design
 * mode.
 */
using System;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
	internal class TaskBarExpandCollapseButton : GraphicsItemBase, IClickOperation
	{
		#region Class ArrowHead

		/// <summary>
		/// A chevron made of two line segments meeting at pMiddle. The points are fixed at
		/// construction, so arrows built from old bounds keep their old position.
		/// </summary>
		private class ArrowHead
		{
			private Point pLeft;
			private Point pMiddle;
			private Point pRight;

			public ArrowHead(Point left, Point middle, Point right)
			{
				pLeft = left;
				pMiddle = middle;
				pRight = right;
			}

			public void Draw(Pen pen, Graphics graphics)
			{
				graphics.DrawLine(pen, pLeft, pMiddle);
				graphics.DrawLine(pen, pMiddle, pRight);
			}

			/// <summary>
			/// Left and right points sit 5 pixels in from the sides at half height. The middle
			/// point is centred and 5 pixels from the top for an up arrow or from the bottom for a
			/// down arrow, and verticalOffset shifts all three. For a 16 by 16 rectangle at the
			/// origin, offset -1 and up give (5, 7), (8, 4), (11, 7).
			/// </summary>
			public static ArrowHead CreateFromRectangle(Rectangle rectangle, 
				int verticalOffset, bool up)
			{
				Point left = new Point(
					rectangle.Left + 5, 
					rectangle.Top + (rectangle.Height / 2) + verticalOffset);

				Point middle = new Point(
					rectangle.Left + (rectangle.Width / 2), 
					(up ? rectangle.Top + 5 : rectangle.Bottom - 5) + verticalOffset);

				Point right = new Point(
					rectangle.Right - 5, 
					rectangle.Top + (rectangle.Height / 2) + verticalOffset);
			
				return new ArrowHead(left, middle, right);
			}
		}


		#endregion

		#region Fields

		private ArrowHead pTopUpArrow;
		private ArrowHead pBottomUpArrow;
		private ArrowHead pTopDownArrow;
		private ArrowHead pBottomDownArrow;
		private bool      pTitleHot = false;

		#endregion

		#region Instance constructors

		public TaskBarExpandCollapseButton(TaskBar taskBar, BarItem item, Rectangle bounds)
			: base(taskBar, item, bounds)
		{
			// Each pair of chevrons is 4 pixels apart. For 16 by 16 bounds at the origin the up
			// pair has apexes at y 4 and 8, and the down pair at y 8 and 12.
			pTopUpArrow = ArrowHead.CreateFromRectangle(bounds, -1, true);
			pBottomUpArrow = ArrowHead.CreateFromRectangle(bounds, +3, true);
			pTopDownArrow = ArrowHead.CreateFromRectangle(bounds, -3, false);
			pBottomDownArrow = ArrowHead.CreateFromRectangle(bounds, +1, false);
		}

		#endregion

		#region Public methods

		public override bool Focusable
		{
			get { return false; }
		}

		public override bool Selectable
		{
			get { return false; }
		}

		public override object GetOperation(Type requiredOperationType)
		{
			// Click handling is the only operation offered; any other requested type gets null.
			if(requiredOperationType == typeof(IClickOperation))
				return this;
			else
				return null;
		}

		public override void Draw(Point MouseLocation, Rectangle clipRectangle, Graphics graphics)
		{
			TaskBar taskBar;

			if (clipRectangle.IntersectsWith(Bounds))
			{
				taskBar = (TaskBar)Bar;
				// VisualStyleRenderer cannot be created when visual styles are unavailable, so
				// with themes off the VisualStyle style is drawn as Windows. A style matching none
				// of the branches draws nothing.
				TaskBarStyle style = taskBar.Style;

				// Must check visual style is enabled
				if (!Win32API.AreThemesEnabled() && style == TaskBarStyle.VisualStyle)
					style = TaskBarStyle.Windows;

				if (style == TaskBarStyle.Funky)
					DrawFunkyButton(graphics);
				else if (style == TaskBarStyle.Windows)
					DrawWindowsButton(graphics);
				else if (style == TaskBarStyle.Classic)
					DrawClassicButton(graphics);
				else if (style == TaskBarStyle.VisualStyle)
					DrawVisualStyleButton(graphics);
				else if (style == TaskBarStyle.WindowsXP)
					DrawXPStyleButton(graphics);
				else if (style == TaskBarStyle.Publisher)
					DrawPublisherButton(graphics);
				else if (style == TaskBarStyle.Mac)
					DrawMacButton(graphics);
				else if (style == TaskBarStyle.Modern)
					DrawModernButton(graphics);
			}
		}
		
		public void OnMouseMove(TaskBar taskBar, Point mouseLocation)
		{
			// Only the Windows and VisualStyle styles look different while the pointer is over the
			// title, so other styles skip the tracking.
			if ((taskBar.Style == TaskBarStyle.Windows) ||
				(taskBar.Style == TaskBarStyle.VisualStyle))
			{
				// Is mouse over title bar
				bool titleHot = taskBar.TitleBounds.Contains(mouseLocation);
				
				// If hot status has changed for title
				if (pTitleHot != titleHot)
				{
					// The button is invalidated only when the hot state flips, not on every move.
					// The drawing routines read the cursor position themselves, and pTitleHot only
					// detects the change.
					pTitleHot = titleHot;
					
					// Need to redraw the button
					Rectangle inflatedRect = Bounds;
					// Inflating by one pixel covers the edge lines that DrawWindowsButton draws at
					// Bounds.Right and Bounds.Bottom, which lie just outside the rectangle's area.
					inflatedRect.Inflate(1, 1);
					taskBar.Invalidate(inflatedRect);
				}
			}
		}

		public override System.Windows.Forms.Cursor GetCursor(Point mouseLocation)
		{
			if (this.Bar.IsDesignMode)
				return Cursors.Default;
			else
				return Cursors.Hand;
		}

		#endregion

		#region Private methods

		private void DrawFunkyButton(Graphics graphics)
		{
			TaskBar bar = (TaskBar)Bar;
			Color armColor = (bar.Enabled ? ColorManagement.DarkenColor(bar.CurrentTitleBackColor) : Color.DimGray);
			Color handleColor = (bar.Enabled ? Color.White : Color.LightGray);
			
			// The fill shades diagonally from a darkened title colour to white. The blend factor
			// of 0.8 at the midpoint means 80 percent of the way from armColor to handleColor
			// there.
			LinearGradientBrush fillBrush = new LinearGradientBrush(Bounds, armColor, handleColor, 45);
			Blend blend = new Blend();
			Brush outlineBrush = new LinearGradientBrush(Bounds, 
				Color.FromArgb(150, 0, 0, 0), Color.FromArgb(30, 0, 0, 0), 45);
			Pen outlinePen = new Pen(outlineBrush, 2);
			Pen arrowPen = (bar.Enabled ? Pens.Navy : Pens.DimGray);
			
			blend.Positions = new float[3]{0, 0.5f, 1};
			blend.Factors = new float[3]{0.2f, 0.8f, 1.0f};
			fillBrush.Blend = blend;

			// Draw the outern fill
			graphics.FillEllipse(fillBrush, Bounds);
						
			// Draw the outer cirlce
			graphics.SmoothingMode = SmoothingMode.AntiAlias;
			graphics.DrawEllipse(outlinePen, Bounds);

			// Draw up/down arrows
			if (bar.Collapsed)
			{
				pTopDownArrow.Draw(arrowPen, graphics);
				pBottomDownArrow.Draw(arrowPen, graphics);
			}
			else
			{
				pTopUpArrow.Draw(arrowPen, graphics);
				pBottomUpArrow.Draw(arrowPen, graphics);
			}

			// Clean up
			fillBrush.Dispose();
			// Every brush and pen created here is disposed. Pens.Navy and Pens.DimGray are shared
			// stock pens and are left alone.
			outlinePen.Dispose();
			outlineBrush.Dispose();
		}

		private void DrawWindowsButton(Graphics graphics)
		{
			TaskBar bar = (TaskBar)Bar;
			Pen arrowPen = (bar.Enabled ? Pens.Navy : Pens.DimGray);

			// Draw 3D border if mouse is over the control
			Rectangle titleRect = bar.TitleBounds;
			// The raised 3D edge shows while the pointer is inside the title bounds;
			// Cursor.Position is in screen coordinates, hence PointToClient.
			bool drawEdge = titleRect.Contains(bar.PointToClient(Cursor.Position));

			if (drawEdge && bar.Enabled)
			{
				Pen pen3DDark = new Pen(SystemColors.ControlDarkDark, 1);
				Pen pen3DLight = new Pen(SystemColors.ControlLightLight, 1);

				graphics.DrawLine(pen3DLight, Bounds.Left, Bounds.Bottom, Bounds.Left, Bounds.Top);
				graphics.DrawLine(pen3DLight, Bounds.Left, Bounds.Top, Bounds.Right, Bounds.Top);
				graphics.DrawLine(pen3DDark, Bounds.Right, Bounds.Top, Bounds.Right, Bounds.Bottom);
				graphics.DrawLine(pen3DDark, Bounds.Right, Bounds.Bottom, Bounds.Left, Bounds.Bottom);

				pen3DDark.Dispose();
				pen3DLight.Dispose();
			}

			// Draw up/down arrows
			graphics.SmoothingMode = SmoothingMode.AntiAlias;
			if (bar.Collapsed)
			{
				pTopDownArrow.Draw(arrowPen, graphics);
				pBottomDownArrow.Draw(arrowPen, graphics);
			}
			else
			{
				pTopUpArrow.Draw(arrowPen, graphics);
				pBottomUpArrow.Draw(arrowPen, graphics);
			}
		}

		private void DrawClassicButton(Graphics graphics)
		{
			TaskBar bar = (TaskBar)Bar;
			Brush fillBrush = (bar.Enabled ? Brushes.White : Brushes.LightGray);
			// A new 2-pixel border pen from the title colour at 0.9 intensity is made only when
			// enabled, and the shared DimGray pen is used otherwise. That is why disposal below is
			// limited to the enabled case.
			Pen borderPen = (bar.Enabled ? new Pen(ColorManagement.ModifyIntensity(bar.TitleBackColor, 0.9f), 2) : Pens.DimGray);
			Pen arrowPen = (bar.Enabled ? Pens.Navy : Pens.DimGray);

			// Draw the outern fill
			graphics.FillEllipse(fillBrush, Bounds);
						
			// Draw the outer cirlce
			graphics.SmoothingMode = SmoothingMode.AntiAlias;
			graphics.DrawEllipse(borderPen, Bounds);

			// Draw up/down arrows
			if (bar.Collapsed)
			{
				pTopDownArrow.Draw(arrowPen, graphics);
				pBottomDownArrow.Draw(arrowPen, graphics);
			}
			else
			{
				pTopUpArrow.Draw(arrowPen, graphics);
				pBottomUpArrow.Draw(arrowPen, graphics);
			}

			// Clean up
			if (bar.Enabled)
				borderPen.Dispose();
		}

		private void DrawVisualStyleButton(Graphics graphics)
		{
			// Get access to the taskbar
			TaskBar bar = (TaskBar)Bar;

			// Is mouse over the artefact
			bool mouseOver = bar.TitleBounds.Contains(
				bar.PointToClient(Cursor.Position));

			// Do we need to use collapse or expand bitmaps?
			VisualStyleRenderer vsr = null;
			// Expand elements are used while collapsed and collapse elements while expanded, each
			// in its Hot variant when the pointer is over the title.
			if (bar.Collapsed)
			{
				if (mouseOver)
					vsr = new VisualStyleRenderer(
						VisualStyleElement.ExplorerBar.NormalGroupExpand.Hot);				
				else
					vsr = new VisualStyleRenderer(
						VisualStyleElement.ExplorerBar.NormalGroupExpand.Normal);
			}
			else
			{
				if (mouseOver)
					vsr = new VisualStyleRenderer(
						VisualStyleElement.ExplorerBar.NormalGroupCollapse.Hot);				
				else
					vsr = new VisualStyleRenderer(
						VisualStyleElement.ExplorerBar.NormalGroupCollapse.Normal);				
			}

			// Draw at correct position
			vsr.DrawBackground(graphics, Bounds);
		}

		private void DrawXPStyleButton(Graphics graphics)
		{
			TaskBar bar = (TaskBar)Bar;
			Brush fillBrush = (bar.Enabled ? Brushes.White : Brushes.LightGray);
			Pen borderPen = (bar.Enabled ? new Pen(ColorManagement.ModifyIntensity(bar.TitleBackColor, 0.9f), 2) : Pens.DimGray);
			Pen arrowPen = (bar.Enabled ? Pens.Navy : Pens.DimGray);

			// Draw the outern fill
			graphics.FillEllipse(fillBrush, Bounds);
						
			// Draw the outer cirlce
			graphics.SmoothingMode = SmoothingMode.AntiAlias;
			graphics.DrawEllipse(borderPen, Bounds);

			// Draw up/down arrows
			if (bar.Collapsed)
			{
				pTopDownArrow.Draw(arrowPen, graphics);
				pBottomDownArrow.Draw(arrowPen, graphics);
			}
			else
			{
				pTopUpArrow.Draw(arrowPen, graphics);
				pBottomUpArrow.Draw(arrowPen, graphics);
			}

			// Clean up
			if (bar.Enabled)
				borderPen.Dispose();
		}

		private void DrawPublisherButton(Graphics graphics)
		{
			TaskBar bar = (TaskBar)Bar;
			// Alpha 100 of 255 gives a translucent black arrow. This style draws no button shape,
			// only the chevrons.
			Pen arrowPen = (bar.Enabled ? new Pen(Color.FromArgb(100, 0, 0, 0)) : Pens.DimGray);

			// Draw up/down arrows
			graphics.SmoothingMode = SmoothingMode.AntiAlias;
			if (bar.Collapsed)
			{
				pTopDownArrow.Draw(arrowPen, graphics);
				pBottomDownArrow.Draw(arrowPen, graphics);
			}
			else
			{
				pTopUpArrow.Draw(arrowPen, graphics);
				pBottomUpArrow.Draw(arrowPen, graphics);
			}
				
			if (bar.Enabled)
				arrowPen.Dispose();
		}

		private void DrawMacButton(Graphics graphics)
		{
			TaskBar bar = (TaskBar)Bar;
			Color outsideColor = (bar.Enabled ? ColorManagement.ModifyIntensity(bar.CurrentTitleBackColor, 1.3f) : Color.Gray);
			// The fill runs diagonally from white to the title colour at 1.3 intensity. The blend
			// factors 0, 0.7, 1.0 and 0.3 make it reach the full outside colour at 70 percent of
			// the way, then fall back toward white at the far end.
			LinearGradientBrush fillBrush = new LinearGradientBrush(Bounds, Color.White, outsideColor, 45);
			Blend blend = new Blend();
			Pen outlinePen = (bar.Enabled ? new Pen(ColorManagement.ModifyIntensity(bar.CurrentTitleBackColor, 0.6f), 1) : Pens.DimGray);
			Pen arrowPen = (bar.Enabled ? Pens.Navy : Pens.DimGray);
			
			blend.Positions = new float[4]{0, 0.4f, 0.7f, 1};
			blend.Factors = new float[4]{0, 0.7f, 1.0f, 0.3f};
			fillBrush.Blend = blend;

			// Draw the outer fill
			graphics.FillEllipse(fillBrush, Bounds);
						
			// Draw the outer cirlce
			graphics.SmoothingMode = SmoothingMode.AntiAlias;
			graphics.DrawEllipse(outlinePen, Bounds);

			// Draw up/down arrows
			if (bar.Collapsed)
			{
				pTopDownArrow.Draw(arrowPen, graphics);
				pBottomDownArrow.Draw(arrowPen, graphics);
			}
			else
			{
				pTopUpArrow.Draw(arrowPen, graphics);
				pBottomUpArrow.Draw(arrowPen, graphics);
			}

			// Clean up
			fillBrush.Dispose();
			if (bar.Enabled)
				outlinePen.Dispose();
		}

		private void DrawModernButton(Graphics graphics)
		{
			TaskBar bar = (TaskBar)Bar;
			Pen arrowPen = (bar.Enabled ? new Pen(bar.CurrentTitleForeColor) : Pens.DimGray);

			// Draw up/down arrows
			graphics.SmoothingMode = SmoothingMode.AntiAlias;
			if (bar.Collapsed)
			{
				pTopDownArrow.Draw(arrowPen, graphics);
				pBottomDownArrow.Draw(arrowPen, graphics);
			}
			else
			{
				pTopUpArrow.Draw(arrowPen, graphics);
				pBottomUpArrow.Draw(arrowPen, graphics);
			}
				
			if (bar.Enabled)
				arrowPen.Dispose();
		}

		public void Perform(Bar bar)
		{
			TaskBar taskBar = (TaskBar)bar;

			// Do not change state at designtime
			if (!taskBar.IsDesignMode)
				// Negate the collapsed state
				taskBar.Collapsed = !taskBar.Collapsed;
		}

		#endregion
	}
}
