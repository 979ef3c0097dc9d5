/*
 * Designer for SuperPanel that adds draggable design-time handling for the panel's animation,
 * image and watermark layers. Initialize creates one adorner per layer through DesignerSupport,
 * naming each layer's value, bounds and lock properties. It then registers all three with an
 * AdornerSwitch built from the selection and behaviour services. The property grid loses the
 * AutoScroll settings. A smart-tag action list is built over the designer and the panel. For newly
 * created panels, each layer is attached to the panel, and Dispose disposes the switch. Exceptions
 * in Initialize and Dispose go to ExceptionHandler instead of propagating.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms.ComponentModel;
using System.Windows.Forms.Design;
using System.Windows.Forms.Design.Behavior;

namespace DorteRix.Controls.Bars
{
    internal class SuperPanelDesigner :
        ParentControlDesigner
    {
        /// <summary>
        /// The three adorners are created in Initialize and exposed read-only. They stay null if
        /// Initialize fails before creating them.
        /// </summary>
        private Adorner pImageAdorner;
        private Adorner pAnimationAdorner;
        private Adorner pWatermarkAdorner;

        private SuperPanel pPanel;
        private AdornerSwitch pAdornerSwitch;

        public Adorner ImageAdorner
        {
            get { return pImageAdorner; }
        }

        public Adorner AnimationAdorner
        {
            get { return pAnimationAdorner; }
        }

        public Adorner WatermarkAdorner
        {
            get { return pWatermarkAdorner; }
        }
        
        internal SuperPanelDesigner() 
        {
        }

        public override void Initialize(IComponent component)
        {
            try
            {
                // Assigned before base.Initialize. A component that is not a SuperPanel throws
                // here, the exception is handled below, and every adorner and the switch stay
                // null.
                pPanel = (SuperPanel)component;
                base.Initialize(component);
                BehaviorService behaviorService = (BehaviorService)GetService(typeof(BehaviorService));
                IComponentChangeService changeService = (IComponentChangeService)GetService(typeof(IComponentChangeService));

                // Each call names three properties of one layer on the panel: its actual value,
                // its bounds and its lock flag. Renaming those properties on SuperPanel breaks
                // these bindings.
                pAnimationAdorner = DesignerSupport.SetupWatermarkDesignerSupport(pPanel, "ActualAnimation", "AnimationBounds", "LockAnimation", behaviorService, changeService);
                pImageAdorner = DesignerSupport.SetupWatermarkDesignerSupport(pPanel, "ActualImage", "ImageBounds", "LockImage", behaviorService, changeService);
                pWatermarkAdorner = DesignerSupport.SetupWatermarkDesignerSupport(pPanel, "ActualWatermark", "WatermarkBounds", "LockWatermark", behaviorService, changeService);

                pAdornerSwitch = new AdornerSwitch(pPanel, (ISelectionService)GetService(typeof(ISelectionService)), behaviorService);
                // The switch is given the adorners in the order animation, image, watermark.
                pAdornerSwitch.AddAdorner(pAnimationAdorner);
                pAdornerSwitch.AddAdorner(pImageAdorner);
                pAdornerSwitch.AddAdorner(pWatermarkAdorner);
            }
            catch (Exception exception)
            {
                ExceptionHandler.Process(exception);
            }
        }

        protected override void PreFilterProperties(IDictionary properties)
        {
            base.PreFilterProperties(properties);
            // Removing these entries hides the AutoScroll settings from the property grid for this
            // control.
            properties.Remove("AutoScroll");
            properties.Remove("AutoScrollMargin");
            properties.Remove("AutoScrollMinSize");
        }

        /// <summary>
        /// Runs for a newly created component, not when an existing design is loaded. Each layer is
        /// attached with its file and current value, and this relies on Initialize having already
        /// set pPanel.
        /// </summary>
        public override void InitializeNewComponent(IDictionary defaultValues)
        {
            base.InitializeNewComponent(defaultValues);
            pPanel.Image.AttachPanel(pPanel, pPanel.ImageFile, pPanel.ActualImage);
            pPanel.Watermark.AttachPanel(pPanel, pPanel.WatermarkFile, pPanel.ActualWatermark);
            pPanel.Animation.AttachPanel(pPanel, pPanel.AnimationFile, pPanel.ActualAnimation);
        }

        public override DesignerActionListCollection ActionLists
        {
            get
            {
                // A new collection with one action list is built on each request.
                DesignerActionListCollection lists = new DesignerActionListCollection();
                lists.Add(new SuperPanelDesignerActionList(this, pPanel));
                return lists;
            }
        }

        protected override void Dispose(bool disposing)
        {
            try
            {
                // Null when Initialize failed before the switch was created.
                if (pAdornerSwitch != null)
                {
                    pAdornerSwitch.Dispose();
                }
                base.Dispose(disposing);
            }
            catch (Exception exception)
            {
                ExceptionHandler.Process(exception);
            }
        }
    }
}
