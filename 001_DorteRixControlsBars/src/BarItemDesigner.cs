/*
 * Supplies the design-time behaviour shared by bar items. Initialize keeps the component as the
 * typed bar item and subscribes to the designer's component-rename notification. Dispose removes
 * that subscription before base disposal and sends any exception to ExceptionHandler. While
 * subscribed, every renamed component of the item type gets its Name set to the new name.
 * ParentComponent reports the item's Parent, so the designer treats the item as belonging to its
 * bar.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Diagnostics;
using System.Windows.Forms.ComponentModel;

namespace DorteRix.Controls.Bars
{
    internal class BarItemDesigner<TBarItem> :
        ComponentDesigner
        where TBarItem : BarItem
    {
        /// <summary>
        /// Null when the component passed to Initialize is not a TBarItem, because of the "as"
        /// cast.
        /// </summary>
        private TBarItem pBarItem;

        public override void Initialize(IComponent component)
        {
            base.Initialize(component);
            pBarItem = component as TBarItem;
            IComponentChangeService componentChanged = (IComponentChangeService)GetService(typeof(IComponentChangeService));
            componentChanged.ComponentRename += new ComponentRenameEventHandler(OnComponentRename);
        }

        protected override IComponent ParentComponent
        {
            get
            {
                // Reads the stored item, so it relies on Initialize having received a TBarItem.
                return pBarItem.Parent;
            }
        }

        protected override void Dispose(bool disposing)
        {
            try
            {
                IComponentChangeService componentChanged = (IComponentChangeService)GetService(typeof(IComponentChangeService));
                // The service may be unavailable during teardown, so it is checked before
                // unsubscribing.
                if (componentChanged != null)
                {
                    componentChanged.ComponentRename -= new ComponentRenameEventHandler(OnComponentRename);
                }
                base.Dispose(disposing);
            }
            catch (Exception exception)
            {
                ExceptionHandler.Process(exception);
            }
        }

        /// <summary>
        /// Runs for every rename in the design host, not only this designer's item, so any TBarItem
        /// that is renamed gets its Name updated. Other component types are ignored.
        /// </summary>
        private void OnComponentRename(object sender, ComponentRenameEventArgs e)
        {
            TBarItem barItem = e.Component as TBarItem;

            if (barItem != null)
            {
                barItem.Name = e.NewName;
            }
        }
    }
}
