using System;
using System.ComponentModel;

namespace DorteRix.Controls.Bars
{
   /// <summary>
   /// Base of the buttons and separators on a ButtonBar. Setting Parent moves the item into the
   /// new bar's Items, which is how designer code places the items on a bar.
   /// </summary>
   public class ButtonBarItem : BarItem
   {
      #region Properties

      [Browsable(false)]
      public override Bar Parent
      {
         get
         {
            return base.Parent;
         }
         set
         {
            // The one parent assignment made during a paste is skipped, without touching Items.
            // A ButtonBarButton has already consumed the flag before it gets here.
            if (pPasteParent)
            {
               pPasteParent = false;
               return;
            }
            // The item leaves the old bar's Items before the switch and joins the new bar's Items
            // after it, so exactly one bar lists it.
            ButtonBar buttonBar = (ButtonBar)Parent;
            if (buttonBar != null && buttonBar.Items.Contains(this))
            {
               buttonBar.Items.Remove(this);
            }
            base.Parent = value;
            buttonBar = (ButtonBar)Parent;
            if (buttonBar != null && !buttonBar.Items.Contains(this))
            {
               buttonBar.Items.Add(this);
            }
         }
      }

      #endregion

      #region Constructor

      public ButtonBarItem()
      {
      }

      #endregion
   }
}
