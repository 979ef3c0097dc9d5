using System;
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
   /// <summary>
   /// The split part of a ButtonBarButton whose SubButton is set: a narrow button right of the
   /// main part that shows an arrow and opens the button's menu.
   /// </summary>
   internal class ButtonBarSubButtonGraphicsItem : GraphicsItemBase, IControlSurfaceItemContainer, IMoveEffectContainer, IClickOperation
   {
      // Fields...
      #region Fields...

      private ControlSurfaceItemColor pForeColor;
      private ControlSurfaceItemColor pBackColor;

      private ControlSurfaceItemColor[] pControlSurfaceItems;
      private MoveEffect pMoveEffect;
      private MoveEffect[] pMoveEffects;

      #endregion

      // Constructor...
      #region Constructor...

      public ButtonBarSubButtonGraphicsItem(ButtonBar buttonBar, ControlSurfaceItemColor foreColor, ControlSurfaceItemColor backColor, ButtonBarButton button, Rectangle bounds) :
         base(buttonBar, button, bounds)
      {
         pForeColor = foreColor;
         pBackColor = backColor;
         pControlSurfaceItems = new ControlSurfaceItemColor[] { foreColor, backColor };

         // The arrow moves like the main part's content when pressed; the steps match the main
         // part so both parts move together.
         if (buttonBar.Animate)
         {
            pMoveEffect = new MoveEffect(1, 1, (backColor.State == ControlSurfaceState.Checked), 2, 4);
         }
         else
         {
            pMoveEffect = new MoveEffect(1, 1, (backColor.State == ControlSurfaceState.Checked), 1, 1);
         }
         pMoveEffects = new MoveEffect[] { pMoveEffect };
      }

      #endregion

      // Overriden - GraphicsItemBase...
      #region Overriden - GraphicsItemBase...

      public override bool Selectable
      {
         get { return false; }
      }

      public override bool Focusable
      {
         get { return Item.Enabled; }
      }

      public override string Tip
      {
         get { return (Item as ButtonBarButton).Tip; }
      }

      public override void Draw(Point MouseLocation, Rectangle clipRectangle, Graphics graphics)
      {
         if (clipRectangle.IntersectsWith(Bounds))
         {
            ButtonBar buttonBar = Bar as ButtonBar;
            ButtonBarButton button = Item as ButtonBarButton;

            // Paint the sub button
            buttonBar.Visualiser.DrawSubButton(graphics, button);

            // Draw the arrow, pointing where the menu opens
            Color arrowColor = button.Enabled ? pForeColor.CurrentColor : SystemColors.GrayText;
            DrawingUtilities.DrawArrowHead(graphics, Bounds, arrowColor,
               buttonBar.MenuPosition, new Size(pMoveEffect.Offset.X, pMoveEffect.Offset.Y));

            // Do the GDI for design time...
            if (buttonBar.IsDesignMode)
            {
               if (button.DesignTimeSelected)
               {
                  // Draw over the top
                  graphics.FillRectangle(new SolidBrush(Color.FromArgb(80, Color.White)), Bounds);
               }

               if (!button.Visible)
               {
                  graphics.FillRectangle(new SolidBrush(Color.FromArgb(50, Color.Black)), Bounds);
               }
            }
            else
            {
               if ((Focused) && (buttonBar.ShowFocus))
               {
                  Rectangle focusBounds = Bounds;
                  focusBounds.Inflate(-2, -2);
                  ControlPaint.DrawFocusRectangle(graphics, focusBounds);
               }
            }
         }
      }

      #endregion

      // Implementation - IControlSurfaceItemContainer, IMoveEffectContainer...
      #region Implementation - IControlSurfaceItemContainer, IMoveEffectContainer...

      public ControlSurfaceItemColor[] ControlSurfaceItemColors { get { return pControlSurfaceItems; } }

      public MoveEffect[] MoveEffects { get { return pMoveEffects; } }

      #endregion

      // Implementation - IClickOperation...
      #region Implementation - IClickOperation...

      public override object GetOperation(Type requiredOperationType)
      {
         if (requiredOperationType == typeof(IClickOperation))
            return this;
         else
            return null;
      }

      /// <summary>
      /// The main part opens the menu only for buttons without a sub button, so here it opens only
      /// for buttons with one.
      /// </summary>
      public void Perform(Bar bar)
      {
         ButtonBar buttonBar = bar as ButtonBar;
         ButtonBarButton button = Item as ButtonBarButton;

         // Show menu...
         if ((!buttonBar.IsDesignMode) &&
            (button.Menu != null) &&
            (button.Menu.Items.Count > 0) &&
            (button.SubButton) &&
            (Control.ModifierKeys == 0))
         {
            button.ShowMenu();
         }
      }

      #endregion

      #region Internal properties...

      internal ControlSurfaceItemColor ForeColor { get { return pForeColor; } }

      internal ControlSurfaceItemColor BackColor { get { return pBackColor; } }

      #endregion
   }
}
