using System.Collections;
using System.Collections.Generic;

namespace DorteRix.Controls.Bars
{
   /// <summary>
   /// Orders bar items on their Index, for sorting an untyped list of items.
   /// </summary>
   internal class BarItemIndexComparer : IComparer
   {
      #region IComparer Members

      /// <summary>
      /// Both arguments must be BarItems; anything else throws.
      /// </summary>
      public int Compare(object item1, object item2)
      {
         return ((BarItem)item1).Index.CompareTo(((BarItem)item2).Index);
      }

      #endregion
   }

   /// <summary>
   /// Orders bar items of one type on their Index.
   /// </summary>
   internal class BarItemIndexComparer<T> : IComparer<T> where T : BarItem
   {
      #region IComparer<T> Members

      /// <summary>
      /// Null items will throw.
      /// </summary>
      public int Compare(T item1, T item2)
      {
         return item1.Index.CompareTo(item2.Index);
      }

      #endregion
   }
}
