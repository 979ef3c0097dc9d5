using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace DorteRix.Controls.Bars
{
   /// <summary>
   /// Designer editor of a bar's Items. Items are created, destroyed and reordered through the
   /// designer host and the Index property, so every change is recorded for undo and serialised.
   /// </summary>
   internal class BarItemCollectionEditor : CollectionEditor
   {
      #region Constructor

      public BarItemCollectionEditor(Type type) : base(type)
      {
      }

      #endregion

      #region Overridden Methods

      /// <summary>
      /// Creates the item as the bar's designer does: while the operation is Adding, the designer
      /// does not take the new component for a paste. The factory places the item on the bar.
      /// </summary>
      protected override object CreateInstance(Type itemType)
      {
         Bar bar = GetBar();

         // Without a designer host (a PropertyGrid at run time) the item is only constructed;
         // SetItems puts it on the bar.
         if (bar == null || GetService(typeof(IDesignerHost)) == null)
         {
            return base.CreateInstance(itemType);
         }

         BarItem item = null;
         try
         {
            bar.CurrentBarItemOperation = Bar.BarItemOperation.Adding;
            bar.SuspendLayout();

            item = BarItemFactory.CreateItem(bar, itemType);
         }
         finally
         {
            bar.CurrentBarItemOperation = Bar.BarItemOperation.Idle;
            bar.ResumeLayout(false);
            bar.PerformLayout();
         }
         return item;
      }

      /// <summary>
      /// Destroying the component lets the bar's designer take the item off the bar and renumber
      /// the others.
      /// </summary>
      protected override void DestroyInstance(object instance)
      {
         Bar bar = GetBar();

         try
         {
            if (bar != null)
            {
               bar.CurrentBarItemOperation = Bar.BarItemOperation.Deleting;
            }
            base.DestroyInstance(instance);
         }
         finally
         {
            if (bar != null)
            {
               bar.CurrentBarItemOperation = Bar.BarItemOperation.Idle;
            }
         }
      }

      /// <summary>
      /// The collection is not cleared and refilled: each item in the edited list is put on the
      /// bar if it is not there yet and gets its position as Index. Removed items are destroyed
      /// separately by the editor.
      /// </summary>
      protected override object SetItems(object editValue, object[] value)
      {
         Bar bar = GetBar();
         IList items = editValue as IList;

         if (bar == null || items == null || value == null)
         {
            return base.SetItems(editValue, value);
         }

         bar.SuspendLayout();
         try
         {
            for (int index = 0; index < value.Length; index++)
            {
               BarItem item = (BarItem)value[index];

               if (!items.Contains(item))
               {
                  PropertyDescriptor parentProperty = TypeDescriptor.GetProperties(item).Find("Parent", false);
                  parentProperty.SetValue(item, bar);
               }

               if (item.Index != index)
               {
                  PropertyDescriptor indexProperty = TypeDescriptor.GetProperties(item).Find("Index", false);
                  indexProperty.SetValue(item, index);
               }
            }
         }
         finally
         {
            bar.ResumeLayout(false);
            bar.PerformLayout();
         }
         return editValue;
      }

      #endregion

      #region Private Methods

      /// <summary>
      /// The bar whose Items are edited, or null when the editor is used on something else.
      /// </summary>
      private Bar GetBar()
      {
         return Context != null ? Context.Instance as Bar : null;
      }

      #endregion
   }
}
