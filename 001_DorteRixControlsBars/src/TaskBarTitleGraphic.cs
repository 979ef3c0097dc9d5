/*
 * Draws a task bar's title text and turns clicks and keys on it into collapse and expand actions.
 * Whether the title takes focus, shows a hand cursor and returns itself from GetOperation all
 * depend on the owning TaskBar's Collapsible flag. When the bar is collapsible, the Perform
 * methods change the bar's collapsed state. Text uses the bar's title font, colour and alignment,
 * or grey when the bar is disabled.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace DorteRix.Controls.Bars
{
	class TaskBarTitleGraphic : GraphicsItemBase, IKeyPressOperation, IClickOperation
	{
		public override bool Focusable
		{
			get
			{
				TaskBar taskBar = (TaskBar)this.Bar;
				return taskBar.Collapsible;
			}
		}

		public override bool Selectable
		{
			get
			{
				return false;
			}
		}

		public override string Tip
		{
			get
			{
				return ((TaskBar)this.Bar).Tip;
			}
		}

		public TaskBarTitleGraphic(TaskBar taskBar, BarItem item, Rectangle bounds)
			: base(taskBar, item, bounds)
		{
		}

		public override void Draw(Point MouseLocation, Rectangle clipRectangle, System.Drawing.Graphics graphics)
		{
			// Get the task bar.
			TaskBar taskBar = (TaskBar)Bar;

			// Brush to hold text color or grey if the panel is disabled.
			Brush brush = null;
			// Brushes.Gray is a shared system brush, so only the brush created here for an enabled
			// bar is disposed at the end.
			if (taskBar.Enabled)
				brush = new SolidBrush(taskBar.CurrentTitleForeColor);
			else
				brush = Brushes.Gray;

			// Get the string format for the text.
			StringFormat stringFormat = new StringFormat(StringFormat.GenericTypographic);
			stringFormat.Alignment = ConversionUtilities.StringAlignmentFromHorizontalAlignment(taskBar.TitleTextAlign);
			stringFormat.LineAlignment = StringAlignment.Center;

			// Draw the text.
			graphics.DrawString(taskBar.Text, taskBar.TitleFont, brush, Bounds, stringFormat);

			// Draw the focus rectangle if necessary.
			if (Focused)
				ControlPaint.DrawFocusRectangle(graphics, Bounds);

			// Dispose of the brush if necessary.
			if (taskBar.Enabled)
				brush.Dispose();
		}

		public override object GetOperation(Type requiredOperationType)
		{
			TaskBar taskBar = (TaskBar)this.Bar;
			
			object operation = null;
			// A non-collapsible bar gets null for every operation type, so its title reacts to
			// neither keys nor clicks.
			if (taskBar.Collapsible)
			{
				if (requiredOperationType == typeof(IKeyPressOperation))
					operation = this;
				else if (requiredOperationType == typeof(IClickOperation))
					operation = this;
			}
			return operation;
		}

		public override Cursor GetCursor(Point mouseLocation)
		{
			// Get the task bar
			TaskBar taskBar = (TaskBar)this.Bar;
			if (!taskBar.Collapsible)
				return taskBar.CursorBase;
			else
				return Cursors.Hand;
		}

		public void Perform(Keys modifiers, Keys key)
		{
			TaskBar taskBar = (TaskBar)this.Bar;
			// Ctrl+Up always collapses and Ctrl+Down always expands. Space or Return toggles
			// whatever the modifiers are, so Ctrl+Space also toggles.
			if (((modifiers & Keys.Control) == Keys.Control) && (key == Keys.Up))
			{
				taskBar.Collapse();
			}
			else if (((modifiers & Keys.Control) == Keys.Control) && (key == Keys.Down))
			{
				taskBar.Expand();
			}
			else if ((key == Keys.Space) || (key == Keys.Return))
				taskBar.Collapsed = !taskBar.Collapsed;
		}

		public void Perform(Bar bar)
		{
			TaskBar taskBar = (TaskBar)bar;
			// In design mode, clicks leave the collapsed state unchanged.
			if (!taskBar.IsDesignMode)
				taskBar.Collapsed = !taskBar.Collapsed;
		}
	}
}
