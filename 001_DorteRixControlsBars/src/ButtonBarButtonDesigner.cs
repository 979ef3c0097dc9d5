/*
 * Extends the bar item designer for ButtonBarButton so a button's Control and Menu travel with it
 * on the design surface. After base initialisation it subscribes to ComponentRemoved. When the
 * removed component is the button's Menu or Control, the matching property is cleared through
 * PropertyUtilities, so the button does not keep a reference to a deleted component.
 * AssociatedComponents adds those same two components to the base set, so designer operations on
 * the button also include them. Dispose detaches the handler before base disposal, and any
 * exception goes to ExceptionHandler.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.ComponentModel;

namespace DorteRix.Controls.Bars
{
    internal class ButtonBarButtonDesigner :
        BarItemDesigner<ButtonBarButton>
    {
        private ButtonBarButton pButtonBarButton;

        public override void Initialize(IComponent component)
        {
            base.Initialize(component);

            // Base initialisation runs first. This field and the event subscription are only set
            // up afterwards.
            pButtonBarButton = component as ButtonBarButton;
            AttachEvents();
        }

        protected override void Dispose(bool disposing)
        {
            try
            {
                DetachEvents();
                base.Dispose(disposing);
            }
            catch (Exception exception)
            {
                ExceptionHandler.Process(exception);
            }
        }

        public override ICollection AssociatedComponents
        {
            get
            {                
                // Starts from the base associations and appends to them. Null Control or Menu
                // values are skipped rather than added.
                ArrayList associations = new ArrayList(base.AssociatedComponents);
                if (pButtonBarButton.Control != null)
                {
                    associations.Add(pButtonBarButton.Control);
                }
                if (pButtonBarButton.Menu != null)
                {
                    associations.Add(pButtonBarButton.Menu);
                }               
                return associations;
            }
        }

        /// <summary>
        /// Both checks are reference comparisons and run independently. If one component were both
        /// Menu and Control, both properties would be cleared.
        /// </summary>
        private void OnComponentRemoved(object sender, ComponentEventArgs args)
        {
            if (args.Component == pButtonBarButton.Menu)
            {
                // The property is addressed by its name, so renaming Menu or Control on
                // ButtonBarButton must be matched here.
                PropertyUtilities.SetDesignTimePropertyValue(
                    pButtonBarButton,
                    "Menu",
                    null);                
            }
            if (args.Component == pButtonBarButton.Control)
            {
                PropertyUtilities.SetDesignTimePropertyValue(
                    pButtonBarButton,
                    "Control",
                    null);                
            }
        }

        private void AttachEvents()
        {
            IComponentChangeService componentChangeService =
                (IComponentChangeService)GetService(typeof(IComponentChangeService));
            componentChangeService.ComponentRemoved +=
                new ComponentEventHandler(OnComponentRemoved);
        }

        private void DetachEvents()
        {
            IComponentChangeService componentChangeService =
                (IComponentChangeService)GetService(typeof(IComponentChangeService));
            // Tolerates a missing service at dispose time. AttachEvents performs no such check.
            if (componentChangeService != null)
            {
                componentChangeService.ComponentRemoved -=
                    new ComponentEventHandler(OnComponentRemoved);
            }
        }
    }
}
