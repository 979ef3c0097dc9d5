using System.Drawing;

namespace DorteRix.Controls.Bars
{
   /// <summary>
   /// Pairs an effect with the area of the control that is repainted while the Animator steps it.
   /// </summary>
   internal class GraphicsItemEffect
   {
      #region Fields

      private Rectangle pBounds;
      private IEffect pItemEffect;

      #endregion

      #region Constructor

      public GraphicsItemEffect(Rectangle bounds, IEffect effect)
      {
         pBounds = bounds;
         pItemEffect = effect;
      }

      #endregion

      #region Properties

      /// <summary>
      /// The area to invalidate; updated when the item moves while its effect runs.
      /// </summary>
      public Rectangle Bounds
      {
         get { return pBounds; }
         set { pBounds = value; }
      }

      public IEffect ItemEffect
      {
         get { return pItemEffect; }
      }

      #endregion
   }
}
