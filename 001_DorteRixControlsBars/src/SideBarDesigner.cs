/*
 * Provides design-time support for a SideBar: it gives a newly created bar a default width and
 * left docking, supplies the bar's action list, and keeps each SideBarItem paired with its
 * internal Panel when the designer removes components. Removal events drive the pairing, so
 * removing an item destroys its panel and removing a panel destroys the item that owns it. The
 * handler is attached in Initialize and detached in Dispose.
 */
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{

    class SideBarDesigner : BarDesigner<SideBar, SideBarItem>, System.IDisposable
    {

        #region  Fields 

        SideBar pSideBar;

        #endregion

        #region Methods 

        public override void Initialize(System.ComponentModel.IComponent component)
        {
            pSideBar = (SideBar)component;
            base.Initialize(component);
            // We need to remove any SideBarItem that are about to be removed from the bar items collection, as the designer is deleting them.
            // if we don't then items that are removed are re-created when the designer shuts down.
            IComponentChangeService componentChanger = (IComponentChangeService)GetService(typeof(IComponentChangeService));
            // Receives removals of every component in the designer, not just this bar's; the
            // handler filters them by type and by parent.
            componentChanger.ComponentRemoved += new ComponentEventHandler(OnComponentRemoved);
        }

        public override void InitializeNewComponent(IDictionary defaultValues)
        {
            base.InitializeNewComponent(defaultValues);
            // Runs only for a bar newly created in the designer, so bars loaded from existing code
            // keep their stored width and dock.
            PropertyUtilities.SetDesignTimePropertyValue(pSideBar, "Width", SideBar.DefaultWidth);
            PropertyUtilities.SetDesignTimePropertyValue(pSideBar, "Dock", DockStyle.Left);
        }

        protected override void Dispose(bool disposing)
        {
            try
            {
                IComponentChangeService componentChanger = (IComponentChangeService)GetService(typeof(IComponentChangeService));
                if (componentChanger != null)
                {
                    // A new delegate over the same method on the same instance compares equal to
                    // the one added, so this removes the original handler.
                    componentChanger.ComponentRemoved -= new ComponentEventHandler(OnComponentRemoved);
                }
                // Base disposal runs inside the try, so its failures are reported through the
                // exception dialog and not thrown.
                base.Dispose(disposing);
            }
            catch (System.Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        #endregion

        #region  Properties 

        public override DesignerActionListCollection ActionLists
        {
            get
            {
                // If building the list fails, the exception is reported and null is returned.
                DesignerActionListCollection actionLists = null;
                try
                {
                    actionLists = new DesignerActionListCollection();
                    actionLists.Add(new SideBarDesignerActionList(this, pSideBar));
                }
                catch (System.Exception ex)
                {
                    ExceptionHandler.Process(ex);
                }
                return actionLists;
            }
        }

        #endregion

        void OnComponentRemoved(object sender, ComponentEventArgs e)
        {
            try
            {
                if (e.Component is SideBarItem)
                {
                    // remove the internal panel which will be orphaned otherwise
                    SideBarItem item = (SideBarItem)e.Component;
                    // Only items parented to this bar are handled; an item removed from another
                    // SideBar is skipped.
                    if (pSideBar == item.Parent)
                    {
                        IDesignerHost host = (IDesignerHost)GetService(typeof(IDesignerHost));
                        if (host != null && item.InternalPanel != null && !item.InternalPanel.IsDisposed)
                        {
                            Panel panel = item.InternalPanel;
                            // The item's link is cleared before the panel is destroyed, so the
                            // panel's own removal event, handled in the Panel branch, finds no
                            // item holding it.
                            item.InternalPanel = null;
                            host.DestroyComponent(panel);
                        }
                    }
                }
                else if (e.Component is Panel)
                {
                    // remove the item which will be orphaned otherwise
                    Panel panel = (Panel)e.Component;
                    // Only this bar's items are searched; a panel held by no item here matches
                    // nothing and nothing is destroyed.
                    foreach (SideBarItem item in pSideBar.Items)
                    {
                        if (item.InternalPanel == panel)
                        {
                            IDesignerHost host = (IDesignerHost)GetService(typeof(IDesignerHost));
                            // Clearing the link first means the item's own removal event finds a
                            // null panel in the SideBarItem branch and destroys nothing more.
                            item.InternalPanel = null;
                            host.DestroyComponent(item);
                            break;
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

    }

}
