/*
 * Computes the geometry of a TaskBar's title area. LayoutPanelHeadingItems fills a
 * TaskBarTitleBase with bounds for the title band, image, text and expand/collapse button.
 * CreateTitleGraphics then adds graphics items placed on those bounds, so it must run after
 * layout. CalculateTitleHeight measures the vertical span, including any part of the image that
 * rises above the band.
 */
using System;
using System.Drawing;

namespace DorteRix.Controls.Bars
{
  internal class TaskBarLayoutUtilities
  {
    public static void LayoutPanelHeadingItems(Rectangle bounds, Graphics graphics, TaskBar taskBar, int margin, int rounding, 
                                               int expandCollapseButtonDimension, TaskBarTitleBase taskBarTitle)
    {
      int imageWidth = (taskBar.TitleImage == null ? 0 : taskBar.TitleImage.Width);
      // The text gets whatever width remains: bounds width 200, rounding 10, margin 4, image 16,
      // button 18 gives 200-5-4-16-4-4-18-4 = 145.
      int textWidth = bounds.Width - rounding / 2 - margin - imageWidth - (imageWidth > 0 ? margin : 0) - margin - expandCollapseButtonDimension - margin;
      int imageHeight = (taskBar.TitleImage == null ? 0 : taskBar.TitleImage.Height);
      int textHeight = LayoutUtility.GetTextHeight(taskBar.TitleFont, textWidth, taskBar.Text, taskBar);
      int titleOffset = 0;
      int imageOffset = 0;
      int textLeft = 0;
      int buttonOffset = 0;

      // The text height is raised to at least the button size so the button fits inside the band.
      if (textHeight < expandCollapseButtonDimension)
      {
        textHeight = expandCollapseButtonDimension;
      }

      textLeft = rounding / 2 + margin + imageWidth + (imageWidth > 0 ? margin : 0);

      // For a tall image (32, text 18, margin 4), titleOffset is 10. The band spans 10..36 and the
      // image 0..32, so the image rises above the band. Otherwise the image is centred in the
      // band: with image 16, (4+18+4-16)/2 = 5.
      if (imageHeight >= textHeight + margin)
      {
        titleOffset = imageHeight - textHeight - margin;
        imageOffset = 0;
      }
      else
      {
        titleOffset = 0;
        imageOffset = (margin + textHeight + margin - imageHeight) / 2;
      }

      // Centres the button on the text row: with titleOffset 10, margin 4, text 18 and button 18,
      // the offset is 14.
      buttonOffset = titleOffset + margin + (textHeight - expandCollapseButtonDimension) / 2;

      taskBarTitle.Bounds = new Rectangle(bounds.Left, bounds.Top + titleOffset, bounds.Width, textHeight + 2 * margin);

      if (taskBar.TitleImage != null)
      {
        taskBarTitle.ImageBounds = new Rectangle(bounds.Left + margin + rounding / 2, bounds.Top + imageOffset, imageWidth, imageHeight);
      }
      else
      {
        taskBarTitle.ImageBounds = Rectangle.Empty;
      }

      taskBarTitle.TextBounds = new Rectangle(bounds.Left + textLeft, bounds.Top + titleOffset + margin, textWidth, textHeight);
      // The button is right-aligned, one margin inside the band's right edge.
      taskBarTitle.ExpandCollapseButtonBounds = new Rectangle(taskBarTitle.Bounds.Right - expandCollapseButtonDimension - margin, bounds.Top + buttonOffset, 
                                                              expandCollapseButtonDimension, expandCollapseButtonDimension);
    }

    public static void CreateTitleGraphics(TaskBar taskBar, TaskBarTitleBase taskBarTitle)
    {
      TaskBarTitleGraphic titleGraphic = new TaskBarTitleGraphic(taskBar, null, taskBarTitle.TextBounds);
      taskBar.GraphicsItems.Add(titleGraphic);

      // A button graphic is added only when the bar is collapsible, although its bounds are always
      // computed.
      if (taskBar.Collapsible)
      {
        TaskBarExpandCollapseButton expandCollapseButton = new TaskBarExpandCollapseButton(taskBar, null, taskBarTitle.ExpandCollapseButtonBounds);
        taskBar.GraphicsItems.Add(expandCollapseButton);
      }
    }

    public static Size CalculateTitleHeight(TaskBarTitleBase taskBarTitle)
    {
      int top = 0;
      int bottom = 0;

      // An empty ImageBounds means there is no image. Otherwise the image may start above the
      // band, so the smaller top is used; with band 10..36 and image 0..32 the height is 36.
      if (taskBarTitle.ImageBounds != Rectangle.Empty)
      {
        top = Math.Min(taskBarTitle.Bounds.Top, taskBarTitle.ImageBounds.Top);
      }
      else
      {
        top = taskBarTitle.Bounds.Top;
      }

      bottom = taskBarTitle.Bounds.Bottom;

      return new Size(taskBarTitle.Bounds.Width, bottom - top);
    }
  }
}
