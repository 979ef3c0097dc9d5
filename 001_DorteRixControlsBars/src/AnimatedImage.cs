using System;
using System.Drawing;
using System.Drawing.Imaging;

namespace DorteRix.Controls.Bars
{
  /// <summary>
  /// Contains an image which may optionally be animated
  /// </summary>
  internal class AnimatedImage
  {
      /// <summary>
      /// The actual image
      /// </summary>
      private Image pImage;
      /// <summary>
      /// Whether or not the image contains animation
      /// </summary>
      private Boolean pAnimated;
      //If your image is animated, this will hold the individual delays for each of the frames.
      private PropertyItem pFrameDelays;
      //The amount of frames in your animated Image.
      private int pFrameCount;
      //The current frame you are on while looping through the frames.
      private int pFrameIndex;
      //This array will hold the delays.
      private int[] pFrameDelayTime;
      //This array will hold all of the images. Read the comments in the function below to see why.
      private Bitmap[] pImages;

      public Boolean Animated
      {
          get {
              return pAnimated;
          }
      }

      /// <summary>
      /// When animated, returns the copied current frame, not the source image. Setting a new image
      /// rereads all frames and restarts the frame count.
      /// </summary>
      public Image Image
      {
          get
          {
              if (Animated)
                  return pImages[pFrameIndex];
              else
                  return pImage;
          }
          set
          {
              pImage = value;
              pFrameIndex = 0;
              InitialiseAnimation();
          }
      }

      public int Delay
      {
          get
          {
              if (Animated)
                  return pFrameDelayTime[pFrameIndex];
              else
                  return 0;
          }
      }

      /// <summary>
      /// Default constructor
      /// </summary>
      public AnimatedImage()
      {
          pAnimated = false;
          pFrameCount = 0;
          pFrameIndex = 0;
          pImage = null;
          pImages = null;
      }

      /// <summary>
      /// Moves to the next image in the image sequence
      /// </summary>
      public void NextFrame()
      {
          // Wraps to the first frame after the last; with 4 frames, index 3 becomes 0.
          if (pAnimated)
              pFrameIndex = ++pFrameIndex % pFrameCount;
      }

      /// <summary>
      /// Returns the delay to use when animating an image, given the required speed
      /// </summary>
      /// <param name="nSpeed">The desired speed of the animation</param>
      /// <returns>The delay in milliseconds, or 0 when the image is not animated</returns>
      public int GetDelay(AnimationSpeed nSpeed)
      {
          int nTime = 0;
          if (pAnimated)
          {
              // GIF frame delays are stored in hundredths of a second, so ×10 gives milliseconds.
              nTime = pFrameDelayTime[pFrameIndex] * 10;
              // Frames with no delay fall back to 50 ms.
              if (nTime == 0)
                  nTime = 50;
              // A delay of 10 gives 100 ms at Normal, 200 Delayed, 400 Slow and 800 VerySlow.
              // SlideShow is a fixed 5 s whatever the frame delay.
              switch (nSpeed)
              {
                  case AnimationSpeed.Normal:
                      break;
                  case AnimationSpeed.Delayed:
                      nTime *= 2;
                      break;
                  case AnimationSpeed.Slow:
                      nTime *= 4;
                      break;
                  case AnimationSpeed.VerySlow:
                      nTime *= 8;
                      break;
                  case AnimationSpeed.SlideShow:
                      nTime = 5000;
                      break;
                  default:
                      break;
              }
          }
          return nTime;
      }

      /// <summary>
      /// Internal function to set up animation
      /// </summary>
      private void InitialiseAnimation()
      {
          pAnimated = false;
          if (pImage != null)
          {
              foreach (Guid cGuid in pImage.FrameDimensionsList)
              {
                  if (cGuid == FrameDimension.Time.Guid)
                  {
                      pFrameCount = pImage.GetFrameCount(FrameDimension.Time);
                      // Only a time dimension with more than one frame counts as animated; a
                      // single-frame GIF is treated as static.
                      pAnimated = (pFrameCount > 1);
                      break;
                  }
              }
              if (pAnimated)
              {
                  //get all the frame delays for that animated GIF.
                  pFrameDelays = pImage.GetPropertyItem(0x5100);

                  //prepare the frames delay and active frame indexes.
                  pFrameDelayTime = new int[pFrameCount];
                  // Each delay is a little-endian 32-bit value, so the bytes 10, 0, 0, 0 give 10.
                  for (int j = 0; j < pFrameDelays.Len; j += 4)
                  {
                      // The delay for each frame is stored in 4 bytes, so it starts: 0, 4, 8, 12 and so on.
                      pFrameDelayTime[j / 4] = pFrameDelays.Value[j] + 256 * pFrameDelays.Value[j + 1] + 65536 * pFrameDelays.Value[j + 2] + 16777216 * pFrameDelays.Value[j + 3];
                  }

                  //Each frame is copied into its own bitmap so that frames can be returned without reselecting.

                  //initialize the images array with the number of frames we have.
                  pImages = new Bitmap[pFrameCount];

                  //loop through the frames.
                  for (int i = 0; i < pFrameCount; i++)
                  {
                      // Select the image frame
                      pImage.SelectActiveFrame(FrameDimension.Time, i);
                      //Copy the frame into its own bitmap.
                      pImages[i] = new Bitmap(pImage);
                      // Each frame copy is made transparent separately, since the copies are
                      // independent of the source.
                      pImages[i].MakeTransparent();
                  }
              }
              else
                  ((Bitmap)pImage).MakeTransparent();
          }
      }
  }
}
