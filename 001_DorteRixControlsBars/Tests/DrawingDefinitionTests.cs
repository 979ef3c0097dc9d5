using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Xunit;

namespace DorteRix.Controls.Bars.Tests
{
   /// <summary>
   /// How brush and pen definitions turn their settings into GDI+ brushes and pens. Gradients are
   /// checked by painting them and reading pixels back.
   /// </summary>
   public class DrawingDefinitionTests
   {
      #region Helpers

      private static readonly Color Cold = Color.FromArgb(255, 200, 0, 0);
      private static readonly Color Fade = Color.FromArgb(255, 0, 0, 200);

      private static BrushDefinition Definition(BrushStyle style, FadeDirection direction)
      {
         return new BrushDefinition(style, Cold, 255, Fade, 255, direction, Color.Empty, 255, Color.Empty, 255);
      }

      /// <summary>
      /// Gives the definition an animator on a plain control, so Bounds can be set and GoHot and
      /// GoCold can queue their effects.
      /// </summary>
      private static BrushDefinition WithBounds(BrushDefinition definition, Rectangle bounds)
      {
         definition.InitialiseAnimationSupport(new Animator(new Control(), 25));
         definition.Bounds = bounds;
         return definition;
      }

      /// <summary>
      /// Paints the brush over its bounds on a white bitmap.
      /// </summary>
      private static Bitmap Paint(BrushDefinition definition, bool rotate)
      {
         Rectangle bounds = definition.Bounds;
         Bitmap bitmap = new Bitmap(bounds.Right, bounds.Bottom);
         using (Graphics g = Graphics.FromImage(bitmap))
         using (Brush brush = definition.ConstructBrush(rotate))
         {
            g.Clear(Color.White);
            g.FillRectangle(brush, bounds);
         }
         return bitmap;
      }

      /// <summary>
      /// How far a pixel has moved from Cold towards Fade: 0 is Cold, 1 is Fade.
      /// </summary>
      private static double FadeShare(Bitmap bitmap, int x, int y)
      {
         return bitmap.GetPixel(x, y).B / 200.0;
      }

      #endregion

      #region BrushDefinition

      [Fact]
      public void SolidBrushUsesColourAlphaScaledByOpacity()
      {
         BrushDefinition definition = new BrushDefinition(BrushStyle.Solid, Color.FromArgb(200, 10, 20, 30), 128,
            Fade, 255, FadeDirection.N, Color.Empty, 255, Color.Empty, 255);

         using (SolidBrush brush = (SolidBrush)definition.ConstructBrush(false))
            Assert.Equal(Color.FromArgb(128 * 200 / 255, 10, 20, 30), brush.Color);

         // The setters keep the brush in step: opacity is clipped to 255, so only the colour's own
         // alpha is left.
         definition.ColorOpacity = 400;
         using (SolidBrush brush = (SolidBrush)definition.ConstructBrush(false))
            Assert.Equal(Color.FromArgb(200, 10, 20, 30), brush.Color);

         definition.Color = Color.Green;
         using (SolidBrush brush = (SolidBrush)definition.ConstructBrush(false))
            Assert.Equal(Color.Green.ToArgb(), brush.Color.ToArgb());
      }

      [Fact]
      public void EveryStyleBuildsABrushAndAnUnknownStyleNone()
      {
         foreach (BrushStyle style in Enum.GetValues(typeof(BrushStyle)))
         {
            using (Brush brush = WithBounds(Definition(style, FadeDirection.S), new Rectangle(0, 0, 100, 40)).ConstructBrush(false))
               Assert.True(brush != null, style + " built no brush");
         }

         Assert.Null(WithBounds(Definition((BrushStyle)99, FadeDirection.S), new Rectangle(0, 0, 100, 40)).ConstructBrush(false));
      }

      /// <summary>
      /// Linear runs from Color to FadeColor towards the fade direction; rotate turns it a
      /// quarter clockwise, so N becomes west to east.
      /// </summary>
      [Theory]
      [InlineData(FadeDirection.S, false, 50, 1, 50, 38)]
      [InlineData(FadeDirection.N, false, 50, 38, 50, 1)]
      [InlineData(FadeDirection.N, true, 1, 20, 98, 20)]
      public void LinearBrushFadesTowardsFadeDirection(FadeDirection direction, bool rotate, int coldX, int coldY, int fadeX, int fadeY)
      {
         BrushDefinition definition = WithBounds(Definition(BrushStyle.Linear, direction), new Rectangle(0, 0, 100, 40));

         using (Bitmap bitmap = Paint(definition, rotate))
         {
            Assert.InRange(FadeShare(bitmap, coldX, coldY), 0.0, 0.1);
            Assert.InRange(FadeShare(bitmap, fadeX, fadeY), 0.9, 1.0);
         }
      }

      /// <summary>
      /// Edge and Exterior fade over a band of about 8 pixels, measured along the gradient: the
      /// height for an unrotated N/S fade, the width once rotated.
      /// </summary>
      [Fact]
      public void EdgeBandsAreEightPixelsAlongTheGradient()
      {
         Rectangle bounds = new Rectangle(0, 0, 100, 40);

         // Unrotated S: Color down to the last 8 rows, then towards FadeColor.
         using (Bitmap bitmap = Paint(WithBounds(Definition(BrushStyle.Edge, FadeDirection.S), bounds), false))
         {
            Assert.InRange(FadeShare(bitmap, 50, 30), 0.0, 0.02);
            Assert.InRange(FadeShare(bitmap, 50, 36), 0.2, 0.6);
         }

         // Rotated S runs east to west, so the band is the first 8 columns.
         using (Bitmap bitmap = Paint(WithBounds(Definition(BrushStyle.Edge, FadeDirection.S), bounds), true))
         {
            Assert.InRange(FadeShare(bitmap, 10, 20), 0.0, 0.02);
            Assert.InRange(FadeShare(bitmap, 4, 20), 0.2, 0.6);
         }

         // Exterior: FadeColor across the middle, back to Color within 8 rows of each side.
         using (Bitmap bitmap = Paint(WithBounds(Definition(BrushStyle.Exterior, FadeDirection.S), bounds), false))
         {
            Assert.InRange(FadeShare(bitmap, 50, 1), 0.0, 0.5);
            Assert.InRange(FadeShare(bitmap, 50, 8), 0.98, 1.0);
            Assert.InRange(FadeShare(bitmap, 50, 31), 0.98, 1.0);
            Assert.InRange(FadeShare(bitmap, 50, 38), 0.0, 0.5);
         }
      }

      [Fact]
      public void GoHotAndGoColdMoveOnlyColoursThatHaveAHotColour()
      {
         BrushDefinition definition = WithBounds(new BrushDefinition(BrushStyle.Linear, Cold, 255, Fade, 255,
            FadeDirection.S, Color.Green, 128, Color.Empty, 255), new Rectangle(0, 0, 100, 40));

         // Animated, the change is only queued; nothing moves until the animator steps it.
         definition.GoHot(true);
         Assert.Equal(new[] { Cold.ToArgb(), Fade.ToArgb() }, Colours(definition));

         // Without animation it jumps to HotColor at HotColorOpacity; the empty HotFadeColor
         // leaves FadeColor where it is.
         definition.GoHot(false);
         Assert.Equal(new[] { Color.FromArgb(128, Color.Green).ToArgb(), Fade.ToArgb() }, Colours(definition));

         definition.GoCold(false);
         Assert.Equal(new[] { Cold.ToArgb(), Fade.ToArgb() }, Colours(definition));
      }

      private static int[] Colours(BrushDefinition definition)
      {
         using (LinearGradientBrush brush = (LinearGradientBrush)definition.ConstructBrush(false))
            return new[] { brush.LinearColors[0].ToArgb(), brush.LinearColors[1].ToArgb() };
      }

      #endregion

      #region PenDefinition

      [Fact]
      public void PenScalesColourAlphaByOpacity()
      {
         PenDefinition definition = new PenDefinition(Color.FromArgb(100, 1, 2, 3), 128);

         using (Pen pen = definition.ConstructPen(3))
         {
            Assert.Equal(Color.FromArgb(128 * 100 / 255, 1, 2, 3), pen.Color);
            Assert.Equal(3f, pen.Width);
         }

         // The Opacity setter clips to 255, which leaves the colour's own alpha.
         definition.Opacity = 999;
         using (Pen pen = definition.ConstructPen(1))
            Assert.Equal(100, pen.Color.A);
      }

      #endregion

      #region Background

      /// <summary>
      /// SuperPanel builds its stripes only for a visible background: a single colour counts when
      /// its main or fade colour shows.
      /// </summary>
      [Fact]
      public void SingleColorBackgroundIsVisibleOnlyWhenAColourShows()
      {
         Background background = new Background { Type = BackgroundType.SingleColor };
         Assert.False(GraphicsUtilities.IsVisible(background));

         background.FadeColor = Color.FromArgb(0, Color.Red);
         Assert.False(GraphicsUtilities.IsVisible(background));

         background.Color = Color.Red;
         Assert.True(GraphicsUtilities.IsVisible(background));
      }

      #endregion
   }
}
