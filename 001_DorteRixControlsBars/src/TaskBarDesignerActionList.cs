/*
 * Supplies the smart-tag panel for a TaskBar at design time. Property items read straight from the
 * TaskBar and write through PropertyUtilities.SetDesignTimePropertyValue by property name. Method
 * items forward to the TaskBarDesigner. The designer framework finds both kinds by name through
 * reflection, so the strings in GetSortedActionItems must match the public member names of this
 * class.
 */
using System;
using System.ComponentModel.Design;
using System.Windows.Forms.Design;
using System.Windows.Forms;
using System.ComponentModel;

#region DorteRix.Controls.Bars
namespace DorteRix.Controls.Bars
{
   internal class TaskBarDesignerActionList : DesignerActionList
   {
      private TaskBar pTaskBar;
      private TaskBarDesigner pTaskBarDesigner;

      public Boolean Animate
      {
         get
         {
            return this.pTaskBar.Animate;
         }
         set
         {
            // The string passed here must match the TaskBar property name; the other setters
            // follow the same pattern.
            PropertyUtilities.SetDesignTimePropertyValue(this.pTaskBar, "Animate", value);
         }
      }

      public TaskBarStyle Style
      {
         get
         {
            return this.pTaskBar.Style;
         }
         set
         {
            PropertyUtilities.SetDesignTimePropertyValue(this.pTaskBar, "Style", value);
         }
      }

      public DockStyle Dock
      {
         get
         {
            return this.pTaskBar.Dock;
         }
         set
         {
            PropertyUtilities.SetDesignTimePropertyValue(this.pTaskBar, "Dock", value);
         }
      }

      public Padding Padding
      {
         get
         {
            return this.pTaskBar.Padding;
         }
         set
         {
            PropertyUtilities.SetDesignTimePropertyValue(this.pTaskBar, "Padding", value);
         }
      }

      public Boolean Collapsed
      {
         get
         {
            return this.pTaskBar.Collapsed;
         }
         set
         {
            PropertyUtilities.SetDesignTimePropertyValue(this.pTaskBar, "Collapsed", value);
         }
      }

      public Boolean LockWatermark
      {
         get
         {
            return this.pTaskBar.LockWatermark;
         }
         set
         {
            PropertyUtilities.SetDesignTimePropertyValue(this.pTaskBar, "LockWatermark", value);
         }
      }

      public TaskBarDesignerActionList(TaskBarDesigner taskBarDesigner, TaskBar taskBar)
         : base(taskBar)
      {
         this.pTaskBar = taskBar;
         this.pTaskBarDesigner = taskBarDesigner;
      }

      /// <summary>
      /// Builds a new collection on each call, so the Apply label picks up the current style
      /// provider name every time the panel opens.
      /// </summary>
      public override DesignerActionItemCollection GetSortedActionItems()
      {
         DesignerActionItemCollection items = new DesignerActionItemCollection();
         DesignerActionHeaderItem itemHeader = new DesignerActionHeaderItem("Items");
         // The final true also offers each method item as a designer verb.
         DesignerActionMethodItem itemAdd = new DesignerActionMethodItem(this, "AddItem", "Add item", "Items", true);
         DesignerActionMethodItem itemEdit = new DesignerActionMethodItem(this, "Items", "Items ...", "Items", true);
         DesignerActionMethodItem itemClear = new DesignerActionMethodItem(this, "Clear", "Clear", "Items", true);

         DesignerActionHeaderItem itemAppearenceHeader = new DesignerActionHeaderItem("Appearance");
         DesignerActionPropertyItem itemAnimate = new DesignerActionPropertyItem("Animate", "Animate", "Appearance");
         DesignerActionPropertyItem itemStyle = new DesignerActionPropertyItem("Style", "Style:", "Appearance");
         DesignerActionMethodItem itemSave = new DesignerActionMethodItem(this, "SaveStyle", "Save style", "Appearance", true);
         DesignerActionMethodItem itemApply = new DesignerActionMethodItem(this, "ApplyStyle", "Apply style " + StyleManager.GetStyleProviderName(this.pTaskBar), "Appearance", true);

         // This header's category is Layout, matching the items below it; the one-argument headers
         // use their display text as their category.
         DesignerActionHeaderItem itemLayoutHeader = new DesignerActionHeaderItem("Layout and behavior", "Layout");
         DesignerActionPropertyItem itemDock = new DesignerActionPropertyItem("Dock", "Dock:", "Layout");
         DesignerActionPropertyItem itemPadding = new DesignerActionPropertyItem("Padding", "Padding:", "Layout");
         DesignerActionPropertyItem itemCollapsed = new DesignerActionPropertyItem("Collapsed", "Collapsed", "Layout");
         DesignerActionPropertyItem itemLock = new DesignerActionPropertyItem("LockWatermark", "Lock Watermark", "Layout");

         // The About category has no header, so this item shows without a heading.
         DesignerActionMethodItem itemAbout = new DesignerActionMethodItem(this, "About", "About", "About", true);

         // Items appear in the order they are added, each header above the items that share its
         // category.
         items.Add(itemHeader);
         items.Add(itemAdd);
         items.Add(itemEdit);
         items.Add(itemClear);

         items.Add(itemAppearenceHeader);
         items.Add(itemAnimate);
         items.Add(itemStyle);
         items.Add(itemSave);
         items.Add(itemApply);

         items.Add(itemLayoutHeader);
         items.Add(itemDock);
         items.Add(itemPadding);
         items.Add(itemCollapsed);
         items.Add(itemLock);

         items.Add(itemAbout);

         return items;
      }

      public void AddItem()
      {
         // Each action catches any exception and hands it to ExceptionHandler.Process, so a
         // failing designer call does not escape into the designer.
         try
         {
            this.pTaskBarDesigner.AddCommand(typeof(TaskBarItem));
         }
         catch (Exception ex)
         {
            ExceptionHandler.Process(ex);
         }
      }

      public void Items()
      {
         try
         {
            this.pTaskBarDesigner.EditItems();
         }
         catch (Exception ex)
         {
            ExceptionHandler.Process(ex);
         }
      }

      public void Clear()
      {
         try
         {
            this.pTaskBarDesigner.Clear();
         }
         catch (Exception ex)
         {
            ExceptionHandler.Process(ex);
         }
      }

      public void SaveStyle()
      {
         try
         {
            this.pTaskBarDesigner.SaveStyle();
         }
         catch (Exception ex)
         {
            ExceptionHandler.Process(ex);
         }
      }

      public void ApplyStyle()
      {
         try
         {
            this.pTaskBarDesigner.ApplyStyle();
         }
         catch (Exception ex)
         {
            ExceptionHandler.Process(ex);
         }
      }

      public void About()
      {
         try
         {
            this.pTaskBarDesigner.About();
         }
         catch (Exception ex)
         {
            ExceptionHandler.Process(ex);
         }
      }
   }
}
#endregion
