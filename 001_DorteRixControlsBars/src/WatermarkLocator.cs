/*
 * Places an image inside a display area and keeps it anchored when the area is resized.
 * CreateNewBounds gives a default placement, sized from the area's shorter side and cornered by
 * image type. InitialiseBounds records an image rectangle's distances from the area's edges.
 * CalculateNewBounds keeps the original size and holds the image to whichever edge is nearer on
 * each axis. UpdateControlWatermarkBounds writes that result into a named Rectangle property on a
 * control. While it does so, a flag makes calls to Reset and InitialiseBounds do nothing.
 */
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace DorteRix.Controls.Bars
{
    internal class WatermarkLocator
    {
        internal enum ImageType
        {
            Animation,
            Image,
            Watermark
        }
        /// <summary>
        /// Ratios set by InitialiseBounds: image width and height over display width and height,
        /// and image width over image height.
        /// </summary>
        private float pRelativeWidth, pRelativeHeight, pAspectRatio;
        /// <summary>
        /// Top and Left hold the image's own Top and Left. Right and Bottom are measured inward
        /// from the display area's right and bottom edges.
        /// </summary>
        private int pDistanceFromTop, pDistanceFromLeft, pDistanceFromRight, pDistanceFromBottom;
        private Rectangle pDisplayArea = Rectangle.Empty;
        /// <summary>
        /// pUpdatingWatermarkBounds is true only while UpdateControlWatermarkBounds runs.
        /// </summary>
        private bool pInitialised, pUpdatingWatermarkBounds;
        private Rectangle pOriginalImageBounds, pOriginalDisplayBounds;

        public Rectangle DisplayArea
        {
            get { return pDisplayArea; }
        }

        public bool Initialised
        {
            get { return pInitialised; }
        }

        public void Reset()
        {
            // Ignored while a bounds write is in progress, so the recorded anchoring survives it.
            if (!pUpdatingWatermarkBounds)
            {
                pInitialised = false;
            }
        }

        public Rectangle CreateNewBounds(Image image, Rectangle displayArea)
        {
            // Uses the Watermark placement.
            return CreateNewBounds(ImageType.Watermark, image, displayArea);
        }

        public Rectangle CreateNewBounds(ImageType imageType, Image image, Rectangle displayArea)
        {
            Rectangle newBounds = Rectangle.Empty;

            // A null image returns Rectangle.Empty and leaves DisplayArea as it was.
            if (image != null)
            {
                int width = 0;
                int height = 0;
                pDisplayArea = displayArea;
                float overallZoom;
                if (imageType == ImageType.Watermark)
                {
                    // A watermark is scaled to half the shorter side and set 10 px in from the
                    // bottom-right corner. Example: a 400x300 area with a 100x50 image gives zoom
                    // 150/50 = 3, so the image is 300x150 at (Right-310, Bottom-160).
                    if (displayArea.Height < displayArea.Width)
                    {
                        overallZoom = (displayArea.Height / 2f) / image.Height;
                    }
                    else
                    {
                        overallZoom = (displayArea.Width / 2f) / image.Width;
                    }
                    width = (int)(overallZoom * image.Width);
                    height = (int)(overallZoom * image.Height);
                    newBounds = new Rectangle(displayArea.Right - width - 10, displayArea.Bottom - height - 10, width, height);
                }
                else if (imageType == ImageType.Image)
                {
                    // An Image is scaled to a quarter of the shorter side and set 10 px in from
                    // the top-left corner.
                    if (displayArea.Height < displayArea.Width)
                    {
                        overallZoom = (displayArea.Height / 4f) / image.Height;
                    }
                    else
                    {
                        overallZoom = (displayArea.Width / 4f) / image.Width;
                    }
                    width = (int)(overallZoom * image.Width);
                    height = (int)(overallZoom * image.Height);
                    newBounds = new Rectangle(displayArea.Left + 10, displayArea.Top + 10, width, height);
                }
                else
                {
                    // Animation, or any other type, is scaled to a third of the shorter side and
                    // set 10 px in from the bottom-left corner.
                    if (displayArea.Height < displayArea.Width)
                    {
                        overallZoom = (displayArea.Height / 3f) / image.Height;
                    }
                    else
                    {
                        overallZoom = (displayArea.Width / 3f) / image.Width;
                    }
                    width = (int)(overallZoom * image.Width);
                    height = (int)(overallZoom * image.Height);
                    newBounds = new Rectangle(displayArea.Left + 10, displayArea.Bottom - 10 - height, width, height);
                }
            }

            return newBounds;
        }

        public void InitialiseBounds(Rectangle imageBounds, Rectangle displayArea)
        {
            // Only records when no write is in progress and DrawingUtilities.Visible accepts both
            // rectangles. Otherwise all earlier values, Initialised included, stay as they were.
            if (!pUpdatingWatermarkBounds && DrawingUtilities.Visible(imageBounds) && DrawingUtilities.Visible(displayArea))
            {
                pOriginalImageBounds = imageBounds;
                pOriginalDisplayBounds = displayArea;
                pDisplayArea = displayArea;
                pRelativeWidth = (float)imageBounds.Width / (float)displayArea.Width;
                pRelativeHeight = (float)imageBounds.Height / (float)displayArea.Height;
                pAspectRatio = (float)imageBounds.Width / (float)imageBounds.Height;
                pDistanceFromTop = imageBounds.Top;
                pDistanceFromLeft = imageBounds.Left;
                pDistanceFromRight = displayArea.Right - imageBounds.Right;
                pDistanceFromBottom = displayArea.Bottom - imageBounds.Bottom;
                pInitialised = true;
            }
        }

        /// <summary>
        /// Keeps the original image size and anchors each axis to the nearer recorded edge, with
        /// ties going to right or bottom. Example: an image 80 wide, 20 px from the right of a
        /// 400-wide area, moves to x 600-20-80 = 500 when the area widens to 600.
        /// </summary>
        public Rectangle CalculateNewBounds(Rectangle displayArea)
        {
            int newX;
            int newY;
            int width = pOriginalImageBounds.Width;
            int height = pOriginalImageBounds.Height;

            pDisplayArea = displayArea;

            if (pDistanceFromLeft < pDistanceFromRight)
            {
                newX = pDistanceFromLeft;
            }
            else
            {
                newX = displayArea.Right - pDistanceFromRight - width;
            }

            if (pDistanceFromTop < pDistanceFromBottom)
            {
                newY = pDistanceFromTop;
            }
            else
            {
                newY = displayArea.Bottom - pDistanceFromBottom - height;
            }
            return new Rectangle(newX, newY, width, height);
        }

        public void UpdateControlWatermarkBounds(bool designMode, Control control, string watermarkBoundsPropertyName, Rectangle displayArea)
        {
            // The finally block clears the flag even if reading or writing the property throws.
            try
            {
                pUpdatingWatermarkBounds = true;
                Rectangle newWatermarkBounds = CalculateNewBounds(displayArea);
                // Reads the control's current value, with Rectangle.Empty as the fallback.
                Rectangle oldWatermarkBounds = (Rectangle)PropertyUtilities.GetPropertyValue(control, watermarkBoundsPropertyName, Rectangle.Empty);

                // Writes only for a visible area and only when the bounds actually change.
                if (DrawingUtilities.Visible(displayArea) && newWatermarkBounds != oldWatermarkBounds)
                {
                    if (designMode)
                    {
                        PropertyUtilities.SetDesignTimePropertyValue(control, watermarkBoundsPropertyName, newWatermarkBounds);
                    }
                    else
                    {
                        PropertyUtilities.SetPropertyValue(control, watermarkBoundsPropertyName, newWatermarkBounds);
                    }
                }
            }
            finally
            {
                pUpdatingWatermarkBounds = false;
            }
        }
    }
}
