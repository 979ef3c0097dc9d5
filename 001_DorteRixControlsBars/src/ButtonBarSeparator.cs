using System;
using System.ComponentModel;

namespace DorteRix.Controls.Bars
{
   /// <summary>
   /// A line between groups of buttons on a ButtonBar. It has no content of its own; the bar's
   /// visualiser draws it.
   /// </summary>
   [Designer(typeof(BarItemDesigner<ButtonBarSeparator>))]
   public class ButtonBarSeparator : ButtonBarItem
   {
      #region Constructor

      public ButtonBarSeparator()
      {
      }

      #endregion
   }
}
