/*
 * Supplies the smart-tag panel for a ButtonBar at design time. GetSortedActionItems builds the
 * panel, and the designer host binds each entry back to this class by the member-name strings it
 * passes in. Most actions forward to the ButtonBarDesigner passed to the constructor. The two
 * property entries write through PropertyUtilities and then refresh the panel. Every action
 * catches its own exceptions and hands them to ExceptionHandler.Process, so a failure does not
 * escape into the designer host.
 */
using System;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Diagnostics;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Defines the <see cref="ButtonBar"/>'s smart tag actions.
    /// </summary>
    internal class ButtonBarDesignerActionList : DesignerActionList
    {
        private ButtonBar pButtonBar;
        private ButtonBarDesigner pButtonBarDesigner;

        /// <summary>
        /// Bound by name to the "Animate" property item; reads the live control value, while writes
        /// go through SetAnimate.
        /// </summary>
        public bool Animate
        {
            get
            {
                return pButtonBar.Animate;
            }
            set
            {
                this.SetAnimate(value);
            }
        }

        /// <summary>
        /// Bound by name to the "Dock" property item; writes go through SetDock.
        /// </summary>
        public DockStyle Dock
        {
            get
            {
                return pButtonBar.Dock;
            }
            set
            {
                this.SetDock(value);
            }
        }

        /// <summary>
        /// The ButtonBar is given to the base class as the component the panel belongs to, and is
        /// also kept here for reading and writing its properties.
        /// </summary>
        public ButtonBarDesignerActionList(ButtonBarDesigner buttonBarDesigner, ButtonBar buttonBar)
            : base(buttonBar)
        {
            this.pButtonBar = buttonBar;
            this.pButtonBarDesigner = buttonBarDesigner;
        }

        /// <summary>
        /// Entries are grouped by matching category strings: "Items", "Appearance" and "Layout"
        /// each have a header, while "About" has none. The member-name strings must match the
        /// public methods and properties of this class exactly, or the host cannot bind them. The
        /// trailing true also exposes each method item as a designer verb.
        /// </summary>
        public override DesignerActionItemCollection GetSortedActionItems()
        {
            DesignerActionItemCollection items = new DesignerActionItemCollection();

            DesignerActionHeaderItem headerItem = new DesignerActionHeaderItem("Items");
            DesignerActionMethodItem addButtonItem = new DesignerActionMethodItem(this, 
                "AddButton", "Add button", "Items", true);
            DesignerActionMethodItem addSeparatorItem = new DesignerActionMethodItem(this, 
                "AddSeparator", "Add separator", "Items", true);
            DesignerActionMethodItem itemsItem = new DesignerActionMethodItem(this, 
                "Items", "Items ...", "Items", true);
            DesignerActionMethodItem clearItem = new DesignerActionMethodItem(this,
                "Clear", "Clear", "Items", true);

            DesignerActionHeaderItem layoutHeaderItem = new DesignerActionHeaderItem("Appearance");
            DesignerActionPropertyItem animateItem = new DesignerActionPropertyItem("Animate", 
                "Animate", "Appearance");
            DesignerActionMethodItem stylesItem = new DesignerActionMethodItem(this,
                "Styles", "Styles ...", "Appearance", true);
            DesignerActionMethodItem saveStyleItem = new DesignerActionMethodItem(this,
                "SaveStyle", "Save style", "Appearance", true);
            // The label is built each time the panel is rebuilt, so it shows the style provider
            // name current at that moment.
            DesignerActionMethodItem applyStyleItem = new DesignerActionMethodItem(this,
                "ApplyStyle", "Apply style " + StyleManager.GetStyleProviderName(pButtonBar), "Appearance", true);

            // The header text differs from its category key "Layout", which is the key the Dock
            // item uses.
            DesignerActionHeaderItem behaviorHeaderItem = new DesignerActionHeaderItem(
                "Layout and behavior", "Layout");
            DesignerActionPropertyItem dockItem = new DesignerActionPropertyItem("Dock", 
                "Dock:", "Layout");

            DesignerActionMethodItem aboutItem = new DesignerActionMethodItem(this, "About", "About", "About", true);

            items.Add(headerItem);
            items.Add(addButtonItem);
            items.Add(addSeparatorItem);
            items.Add(itemsItem);
            items.Add(clearItem);
            items.Add(layoutHeaderItem);
            items.Add(animateItem);
            items.Add(stylesItem);
            items.Add(saveStyleItem);
            items.Add(applyStyleItem);
            items.Add(behaviorHeaderItem);
            items.Add(dockItem);
            items.Add(aboutItem);

            return items;
        }

        public void AddButton()
        {
            try
            {
                pButtonBarDesigner.AddCommand(typeof(ButtonBarButton));
            }
            catch (Exception err)
            {
                ExceptionHandler.Process(err);
            }
        }

        public void AddSeparator()
        {
            try
            {
                pButtonBarDesigner.AddCommand(typeof(ButtonBarSeparator));
            }
            catch (Exception err)
            {
                ExceptionHandler.Process(err);
            }
        }

        public void Items()
        {
            try
            {
                pButtonBarDesigner.EditItems();
            }
            catch (Exception err)
            {
                ExceptionHandler.Process(err);
            }
        }

        public void Clear()
        {
            try
            {
                pButtonBarDesigner.Clear();
            }
            catch (Exception err)
            {
                ExceptionHandler.Process(err);
            }
        }

        /// <summary>
        /// Opens the style gallery modally for the bar itself rather than going through the
        /// designer.
        /// </summary>
        public void Styles()
        {
            try
            {
                ButtonBarStyleGallaryDialog dialog = new ButtonBarStyleGallaryDialog(pButtonBar);
                dialog.ShowDialog();
            }
            catch (Exception err)
            {
                ExceptionHandler.Process(err);
            }
        }

        public void SaveStyle()
        {
            try
            {
                pButtonBarDesigner.SaveStyle();
            }
            catch (Exception err)
            {
                ExceptionHandler.Process(err);
            }
        }

        public void ApplyStyle()
        {
            try
            {
                pButtonBarDesigner.ApplyStyle();
            }
            catch (Exception err)
            {
                ExceptionHandler.Process(err);
            }
        }

        public void About()
        {
            try
            {
                pButtonBarDesigner.About();
            }
            catch (Exception err)
            {
                ExceptionHandler.Process(err);
            }
        }

        /// <summary>
        /// Sets the value through the design-time property path rather than directly on the
        /// control, then refreshes the smart-tag panel so it shows the new value.
        /// </summary>
        private void SetAnimate(bool value)
        {
            try
            {
                PropertyUtilities.SetDesignTimePropertyValue(this.pButtonBar,
                    "Animate", value);

                DesignerSupport.RefreshComponentSection(pButtonBar, this);
            }
            catch (Exception err)
            {
                ExceptionHandler.Process(err);
            }
        }

        /// <summary>
        /// Follows the same write-then-refresh sequence as SetAnimate, for the Dock property.
        /// </summary>
        private void SetDock(DockStyle value)
        {
            try
            {
                PropertyUtilities.SetDesignTimePropertyValue(this.pButtonBar,
                    "Dock", value);

                DesignerSupport.RefreshComponentSection(pButtonBar, this);
            }
            catch (Exception err)
            {
                ExceptionHandler.Process(err);
            }
        }
    }
}
