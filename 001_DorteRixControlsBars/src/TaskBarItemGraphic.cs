using System;
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
	#region TaskBarItemGraphic

	/// <summary>
	/// Helper class that adds functionality to a <b>TaskBarItem</b> graphic.
	/// </summary>
	internal class TaskBarItemGraphic : GraphicsItemBase, IControlSurfaceItemContainer, IKeyPressOperation
	{
		#region Instance fields

		/// <summary>
		/// The <b>TaskBarItem</b> object.
		/// </summary>
		private TaskBarItem pTaskBarItem;
		/// <summary>
		/// Bounds of the <b>Image</b>.
		/// </summary>
		private Rectangle pImageBounds;
		/// <summary>
		/// Bounds of the <b>Text</b>.
		/// </summary>
		private Rectangle pTextBounds;
		/// <summary>
		/// Control the colors of the subitem.
		/// </summary>
		private ControlSurfaceItemColor pForeColor;
		/// <summary>
		/// Control surface colors.
		/// </summary>
		private ControlSurfaceItemColor[] pControlSurfaceItemsColor;
		#endregion

		#region GraphicsItemBase implementation

		/// <summary>
		/// True if you are able to select the current item .
		/// </summary>
		public override Boolean Focusable
		{
			// Nothing in a collapsed task bar can take focus.
			get { TaskBar tbar = ((TaskBar)this.Bar); return Item.Enabled && Item.Visible && !tbar.Collapsed; }
		}

		/// <summary>
		/// True if you are able to select the current item .
		/// </summary>
		public override Boolean Selectable
		{
			get { return false; }
		}

		/// <summary>
		/// Returns the cursor for the selected operation.
		/// </summary>
		/// <returns>Set of traditional operation cursors</returns>
		public override Cursor GetCursor(Point mouseLocation)
		{
			if (this.Bar.IsDesignMode)
			{
				return Cursors.Default;
			}
			return Cursors.Hand;
		}
		#endregion

		#region IControlSurfaceItemContainer Members

		/// <summary>
		/// Control surface colors.
		/// </summary>
		public ControlSurfaceItemColor[] ControlSurfaceItemColors
		{
			get { return pControlSurfaceItemsColor; }
		}
		#endregion

		#region Constructor

		/// <summary>
		/// Initialize the <b>TaskBarItemGraphic</b> instance.
		/// </summary>
		/// <param name="taskBar">The <b>TaskBar</b> that owns the item.</param>
		/// <param name="item"><b>TaskBarItem</b> that has to be added.</param>
		/// <param name="bounds">Visual space in wich the <b>TaskBarItem</b> will appear.</param>
		/// <param name="imageBounds">Visual space in wich the image will appear.</param>
		/// <param name="textBounds">Visual space in wich the text will appear.</param>
		/// <param name="foreColor">Color of the text to be displayed</param>
		public TaskBarItemGraphic(TaskBar taskBar, BarItem item, Rectangle bounds, Rectangle imageBounds, Rectangle textBounds, ControlSurfaceItemColor foreColor)
			: base(taskBar, item, bounds)
		{
			pTaskBarItem = (TaskBarItem)item;
			pImageBounds = imageBounds;
			pTextBounds = textBounds;
			pForeColor = foreColor;
			pControlSurfaceItemsColor = new ControlSurfaceItemColor[] { pForeColor };
		}
		#endregion

		#region Draw

		/// <summary>
		/// Drawing of a <b>TaskBarItem</b>.
		/// </summary>
		/// <param name="MouseLocation">Position of the mouse.</param>
		/// <param name="clipRectangle">Area for the drawing operations.</param>
		/// <param name="graphics"><b>Graphics</b> that can be used to drawn a image.</param>
		public override void Draw(Point MouseLocation, Rectangle clipRectangle, Graphics graphics)
		{
			Rectangle imageBounds = pImageBounds;
			Rectangle textBounds = pTextBounds;

			TaskBar taskBar = ((TaskBar)this.Bar);

			// The content is scrolled by moving the bounds up by the offset. Empty bounds stay
			// empty so they never intersect the clip.
			if (taskBar.PanelContentOffset > 0)
			{
				if (imageBounds != Rectangle.Empty)
				{
					imageBounds.Offset(0, -taskBar.PanelContentOffset);
				}
				if (textBounds != Rectangle.Empty)
				{
					textBounds.Offset(0, -taskBar.PanelContentOffset);
				}
			}

			//Check if the entire text is  visible
			//if not we are not able to see everything (Visible property is not a solution)
			if (textBounds.Top >= taskBar.BodyBounds.Top + 2)
			{
				// Items whose text top is within 2 pixels below the body top are not drawn at all,
				// so partly hidden entries vanish as a whole.
				if (clipRectangle.IntersectsWith(imageBounds))
				{
					DrawImage(pTaskBarItem, graphics, clipRectangle, imageBounds, taskBar.PanelContentOpacity);
				}

				if (clipRectangle.IntersectsWith(textBounds))
				{

					Brush textBrush = null;

					if (Item.Enabled)
						textBrush = new SolidBrush(Color.FromArgb(taskBar.PanelContentOpacity * pForeColor.CurrentColor.A / 255, pForeColor.CurrentColor));
					else
						textBrush = new SolidBrush(Color.FromArgb(taskBar.PanelContentOpacity, SystemColors.GrayText));

					Font font = null;
					// The hover underline appears only outside design mode.
					if (!taskBar.IsDesignMode && Item.IsHot)
						font = new Font(this.CommandItem.Font, this.CommandItem.Font.Style | FontStyle.Underline);
					else font = this.CommandItem.Font;

					DrawText(pTaskBarItem, graphics, textBrush, font, textBounds);

					Boolean designSelected = taskBar.IsDesignMode && Item.DesignTimeSelected;
					Boolean showFocusEffects = taskBar.ShowFocus && taskBar.Focused && Focused;

					if (designSelected || showFocusEffects)
					{
						// The focus box covers the union of the text and image bounds.
						Rectangle rectangle = LayoutUtility.Union(textBounds, imageBounds);
						ControlPaint.DrawFocusRectangle(graphics, rectangle);
					}

					textBrush.Dispose();
				}
			}
		}
		#endregion

        public static void DrawDragButton(Graphics graphics, Rectangle clipRectangle, TaskBarItem item, Rectangle textBounds, Rectangle imageBounds)
		{
            // A drag image is drawn at a fixed alpha of 180 for both text and image.
            Brush textBrush = new SolidBrush(Color.FromArgb(180,item.ForeColor));

			DrawText(item, graphics, textBrush, item.Font, textBounds);           
            DrawImage(item, graphics, clipRectangle, imageBounds, 180);

			textBrush.Dispose();
		}

		#region IKeyPressOperation Members

		public override Object GetOperation(Type requiredOperationType)
		{
			// Only the key-press operation is offered; any other type yields null.
			if (requiredOperationType == typeof(IKeyPressOperation))
				return this;

			return null;
		}

		public void Perform(Keys modifiers, Keys key)
		{
			TaskBar taskbar = ((TaskBar)this.Bar);

			// Expand/collapse taskbar
			if (((Control.ModifierKeys & Keys.Control) == Keys.Control) && taskbar.Collapsible)
			{
				if (key == Keys.Up)
				{
					taskbar.Collapse();
				}
				else if (key == Keys.Down)
				{
					taskbar.Expand();
				}
			}

			// This is independent of the Ctrl block, so Ctrl+Return also activates. The selected
			// event fires before the click.
			if (key == Keys.Return || key == Keys.Space)
			{
                taskbar.FireItemSelectedEvent(pTaskBarItem);
                pTaskBarItem.FireClickEvent(this);
			}
		}
		#endregion

		#region Static drawing methodes
		/// <summary>
		/// Draw image of an item <b>TaskBarItemGraphic</b>.
		/// </summary>
		private static void DrawImage(TaskBarItem item, Graphics graphics, Rectangle clipRectangle, Rectangle imageBounds, int opacity)
		{
			if (item.ItemImage != null)
			{
				if (item.Enabled)
				{
					DrawingUtilities.DrawTransparentImage(opacity, clipRectangle, graphics, imageBounds, item.ItemImage);
				}
				else
				{
					DrawingUtilities.DrawDisabledImage(opacity, clipRectangle, graphics, imageBounds, item.ItemImage);
				}
			}
		}

		/// <summary>
		/// Draw text of an item <b>TaskBarItemGraphic</b>.
		/// </summary>
		private static Rectangle DrawText(TaskBarItem item, Graphics graphics, Brush textBrush, Font textFont, Rectangle textBounds)
		{
			// Empty text is skipped. The bounds are returned unchanged either way.
			if (item.Text != "")
			{
				// The typographic format adds no extra padding, so the text starts at the given
				// bounds.
				StringFormat format = new StringFormat(StringFormat.GenericTypographic);

				graphics.DrawString(item.Text, textFont, textBrush, textBounds, format);
			}
			return textBounds;
		}
		#endregion
	}
	#endregion
}
