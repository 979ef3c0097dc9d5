/*
 * Lays out a task bar: first the title, through the bar's first visualiser, then the visible items
 * in one column below it. Each item gets its image right-aligned in a column as wide as the widest
 * image of any item, followed by its text. CalculateHeight runs the same item layout in measuring
 * mode, which creates no graphics items, and adds padding, title height and item heights.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
	internal class TaskBarLayoutManager
	{
		#region Const

		/// <summary>
		/// Spacing in pixels. lineSpacing separates items. outerSpacing goes above the first item,
		/// below the last item and at the left and right edges. innerSpacing separates the image
		/// and text columns.
		/// </summary>
		private const int lineSpacing = 5;
		private const int leadingYOffset = 10;

		private const int outerSpacing = 10;
		private const int innerSpacing = 5;

		#endregion

		// Static methods...
		#region Static methods...

		public static int LayoutTitle(TaskBar taskBar)
		{
			// Setup state
			Graphics graphics = Graphics.FromHwnd(taskBar.Handle);
			Rectangle titleBounds = new Rectangle(taskBar.Padding.Left, taskBar.Padding.Top,
							taskBar.Width - taskBar.Padding.Horizontal,
							taskBar.ExpandedHeight - taskBar.Padding.Vertical);
			// Only the height of the size returned by the first visualiser is used.
			Size size = taskBar.CurrentVisualisers[0].PerformLayout(titleBounds, graphics, taskBar);
			graphics.Dispose();

			return size.Height;
		}

		public static int CalculateHeight(TaskBar taskBar)
		{
			// The operands are evaluated left to right, so the title is laid out before the items
			// are measured from TitleBounds.
			return taskBar.Padding.Top + LayoutTitle(taskBar) + LayoutItems(true, taskBar) + taskBar.Padding.Bottom;
		}

		public static void LayoutItems(TaskBar taskBar)
		{
			LayoutItems(false, taskBar);
		}

		#region Private methods...

		private static int LayoutItems(bool onlyCalculateHeight, TaskBar taskBar)
		{
			int currentY = taskBar.TitleBounds.Bottom + outerSpacing;

			int maximumImageWidth, maximumTextWidth;
			GetMaximumItemWidths(taskBar, out maximumImageWidth, out maximumTextWidth);

			// Go through the list of items
			taskBar.VisibleItems = 0;
			foreach (TaskBarItem item in taskBar.Items)
			{
				if (item.Visible)
				{
					Rectangle imageBounds, textBounds;
					int itemHeight = LayoutTaskBarItem(taskBar, item, maximumImageWidth, maximumTextWidth, currentY, out imageBounds, out textBounds);
					// With a fixed height, an item that would cross the bottom of the body ends
					// the loop. That item and all later ones are neither laid out nor counted in
					// VisibleItems.
					if (!taskBar.AutomaticHeight)
					{
						if (currentY + itemHeight > taskBar.BodyBounds.Bottom)
							break;
					}

					if (!onlyCalculateHeight)
					{
						// Setup
						item.ClearGraphicsItems();

						// The hot and pressed colours fall back to the bar's fore colour when
						// DrawingUtilities.Visible rejects them.
						Color hotColor = DrawingUtilities.Visible(taskBar.HotTrackForeColor) ? taskBar.HotTrackForeColor : taskBar.ForeColor;
						Color pressedColor = DrawingUtilities.Visible(taskBar.PressedForeColor) ? taskBar.PressedForeColor : taskBar.ForeColor;

						ControlSurfaceItemColor color = new ControlSurfaceItemColor(item.ForeColor, hotColor, pressedColor, pressedColor, ControlSurfaceState.Cold);

						// Create the item
						TaskBarItemGraphic taskBarItem = new TaskBarItemGraphic(taskBar, item, Rectangle.Union(imageBounds, textBounds), imageBounds, textBounds, color);

						taskBar.GraphicsItems.Add(taskBarItem);
						item.AddGraphicsItem(taskBarItem);
					}
					// The returned height drops the last line gap and adds the bottom margin. For
					// example, items 16 and 20 high move currentY from Bottom+10 to Bottom+31 and
					// then Bottom+56, giving 56-5+10 = 61. With no visible items the result is
					// 10-5+10 = 15.
					currentY += itemHeight + lineSpacing;
					taskBar.VisibleItems++;
				}
			}

			// Remember to remove spacing on last item
			return (currentY - lineSpacing + outerSpacing) - taskBar.TitleBounds.Bottom;
		}

		#region Helper functions...

		public static void GetMaximumItemWidths(TaskBar taskBar, out int maximumImageWidth, out int maximumTextWidth)
		{
			maximumImageWidth = GetMaximumImageWidth(taskBar.Items);
			// Text gets the part of the body left after both outer margins, the gap and the image
			// column. A 200-wide body with 16-wide images leaves 200-20-5-16 = 159.
			maximumTextWidth = taskBar.BodyBounds.Width - (outerSpacing * 2) - innerSpacing - maximumImageWidth;
		}

		public static int LayoutTaskBarItem(TaskBar taskBar, TaskBarItem item, int maximumImageWidth, int maximumTextWidth,
									int currentY, out Rectangle imageBounds, out Rectangle textBounds)
		{
			int imageHeight = (item.ItemImage != null) ? item.ItemImage.Height : 0;
			int imageWidth = (item.ItemImage != null) ? item.ItemImage.Width : 0;

			Size textSize = Size.Empty;
			// When there is no room for text, the text size stays empty and the text bounds have
			// zero size.
			if (maximumTextWidth > 0)
			{
				textSize = LayoutUtility.GetTextSize(item.Font, maximumTextWidth, item.Text, taskBar);
			}

			// Images are right-aligned in the image column. With a 32-wide column, a 16-wide image
			// starts 10+32-16 = 26 pixels in, and text always starts 10+32+5 = 47 pixels in.
			imageBounds = new Rectangle(taskBar.BodyBounds.Left + outerSpacing + maximumImageWidth - imageWidth,
											currentY, imageWidth, imageHeight);
			textBounds = new Rectangle(taskBar.BodyBounds.Left + outerSpacing + maximumImageWidth + innerSpacing,
											currentY, textSize.Width, textSize.Height);

			// Each row is as tall as the taller of its image and its text.
			return Math.Max(imageHeight, textSize.Height);
		}

		private static int GetMaximumImageWidth(BarItemCollection<TaskBarItem> items)
		{
			int maximumImageWidth = 0;
			foreach (TaskBarItem item in items)
			{
				// Hidden items count too, so showing or hiding an item does not shift the columns.
				if (item.ItemImage != null)
					maximumImageWidth = Math.Max(maximumImageWidth, item.ItemImage.Width);
			}
			return maximumImageWidth;
		}

		#endregion

		#endregion

		#endregion
	}
}
