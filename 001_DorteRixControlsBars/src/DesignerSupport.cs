using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design.Behavior;

namespace DorteRix.Controls.Bars
{
   /// <summary>
   /// Design-time helpers shared by the controls, their designers and their smart-tag lists. Every
   /// method does nothing outside design time.
   /// </summary>
   internal static class DesignerSupport
   {
      #region Watermark

      /// <summary>
      /// Builds the move and size glyphs for an image shown at a rectangle property of the control.
      /// The adorner is returned without being added to the behavior service: an AdornerSwitch
      /// adds it while the control is selected.
      /// </summary>
      /// <param name="control">The control that owns the image.</param>
      /// <param name="imagePropertyName">The property that holds the image.</param>
      /// <param name="boundsPropertyName">The Rectangle property that places the image.</param>
      /// <param name="lockPropertyName">The bool property that locks the image, or "".</param>
      public static Adorner SetupWatermarkDesignerSupport(Control control, string imagePropertyName, string boundsPropertyName, string lockPropertyName, BehaviorService behaviorService, IComponentChangeService changeService)
      {
         Adorner adorner = new Adorner();
         RectangleProperty rectangleProperty = new RectangleProperty(control, imagePropertyName, boundsPropertyName, lockPropertyName);
         GlyphVisible glyphVisible = new GlyphVisible(adorner);

         WatermarkSizeBehavior sizeBehavior = new WatermarkSizeBehavior(glyphVisible, rectangleProperty, changeService);
         WatermarkSizeGlyph sizeGlyph = new WatermarkSizeGlyph(rectangleProperty, sizeBehavior, behaviorService, glyphVisible, adorner);

         WatermarkMoveBehavior moveBehavior = new WatermarkMoveBehavior(glyphVisible, rectangleProperty, changeService);
         WatermarkMoveGlyph moveGlyph = new WatermarkMoveGlyph(rectangleProperty, moveBehavior, behaviorService, glyphVisible);

         // The size handles sit on the edges of the image and are hit-tested before the move area
         // that covers the whole image.
         adorner.Glyphs.Add(sizeGlyph);
         adorner.Glyphs.Add(moveGlyph);

         return adorner;
      }

      #endregion

      #region Refresh

      /// <summary>
      /// Makes the property grid and the grab handles show the component's current state, if it is
      /// selected in the designer.
      /// </summary>
      public static void RefreshComponentSection(IComponent component)
      {
         ISite site = GetDesignSite(component);
         if (site != null)
         {
            RefreshComponentSection(component, (ISelectionService)site.GetService(typeof(ISelectionService)));
         }
      }

      /// <summary>
      /// Same as RefreshComponentSection(IComponent), with the services taken from a smart-tag
      /// list.
      /// </summary>
      public static void RefreshComponentSection(IComponent component, DesignerActionList actionList)
      {
         if (actionList != null)
         {
            RefreshComponentSection(component, (ISelectionService)actionList.GetService(typeof(ISelectionService)));
         }
      }

      /// <summary>
      /// A component that is not selected is left alone, so a layout in the designer does not
      /// disturb the selection of other components.
      /// </summary>
      public static void RefreshComponentSection(IComponent component, ISelectionService selectionService)
      {
         ISite site = GetDesignSite(component);
         if (site != null && selectionService != null && selectionService.GetComponentSelected(component))
         {
            // The property grid re-reads the properties of a refreshed component.
            TypeDescriptor.Refresh(component);

            // The selection glyphs are rebuilt from the controls' current bounds.
            BehaviorService behaviorService = (BehaviorService)site.GetService(typeof(BehaviorService));
            if (behaviorService != null)
            {
               behaviorService.SyncSelection();
            }
         }
      }

      /// <summary>
      /// Rebuilds the component's smart-tag panel, whose items depend on its current state.
      /// </summary>
      public static void RefreshDesignerActionList(IComponent component)
      {
         ISite site = GetDesignSite(component);
         if (site != null)
         {
            DesignerActionUIService actionUIService = (DesignerActionUIService)site.GetService(typeof(DesignerActionUIService));
            if (actionUIService != null)
            {
               actionUIService.Refresh(component);
            }
         }
      }

      /// <summary>
      /// The component's site while it is in a designer, otherwise null.
      /// </summary>
      private static ISite GetDesignSite(IComponent component)
      {
         if (component != null && component.Site != null && component.Site.DesignMode)
         {
            return component.Site;
         }
         return null;
      }

      #endregion
   }
}
