/*
 * Supplies the design-time smart-tag panel for a SuperPanel: properties for docking, padding, text
 * and three lock flags, plus commands to save or apply a style and to show an About dialog.
 * Properties read straight from the panel and write by name through
 * PropertyUtilities.SetDesignTimePropertyValue. The command methods call StyleManager directly;
 * ApplyStyle first resolves the IDesignerHost service. Each command passes any exception to
 * ExceptionHandler.Process.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.ComponentModel.Design;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars {
	// Implementation note:
	// * This class must be marked as internal so that it won't show up in the designer.
	internal class SuperPanelDesignerActionList : DesignerActionList {
		/// <summary>
		/// Both fields are set once by the constructor.
		/// </summary>
		private SuperPanelDesigner pSuperPanelDesigner = null;
		private SuperPanel pSuperPanel = null;

		// -------------------------------------------------------------------------
		// * Supports the DockStyle property of the SuperPanel.
		// * These properties are defined outside of appropriate sections as error handling does not seem to work properly.
		public DockStyle Dock {
			get {return pSuperPanel.Dock;}
			// The name string must match the SuperPanel property, because the value is set by
			// name.
			set {PropertyUtilities.SetDesignTimePropertyValue(pSuperPanel, "Dock", value);}
		}
		// * Supports the Padding property of the SuperPanel.
		// * These properties are defined outside of appropriate sections as error handling does not seem to work properly.
		public Padding Padding {
			get {return pSuperPanel.Padding;}
			set {PropertyUtilities.SetDesignTimePropertyValue(pSuperPanel, "Padding", value);}
		}
		// -------------------------------------------------------------------------
		public string Text {
			get {return pSuperPanel.Text;}
			// Text is written through the same by-name path as the other properties.
			set {PropertyUtilities.SetDesignTimePropertyValue(pSuperPanel, "Text", value);}
		}

		public bool LockAnimation {
			get {return pSuperPanel.LockAnimation;}
			set {PropertyUtilities.SetDesignTimePropertyValue(pSuperPanel, "LockAnimation", value);}
		}

		public bool LockImage {
			get {return pSuperPanel.LockImage;}
			set {PropertyUtilities.SetDesignTimePropertyValue(pSuperPanel, "LockImage", value);}
		}

		public bool LockWatermark {
			get {return pSuperPanel.LockWatermark;}
			set {PropertyUtilities.SetDesignTimePropertyValue(pSuperPanel, "LockWatermark", value);}
		}
		
		// -------------------------------------------------------------------------
		public SuperPanelDesignerActionList(SuperPanelDesigner superPanelDesigner, SuperPanel superPanel) : base(superPanel) {
			pSuperPanelDesigner = superPanelDesigner;
			pSuperPanel = superPanel;
		}

		public override DesignerActionItemCollection GetSortedActionItems() {
			DesignerActionItemCollection designerActionItem = new DesignerActionItemCollection();

			DesignerActionHeaderItem 	headerItemAppearance				= new DesignerActionHeaderItem("Appearance");
			// Its category is "Layout", the category of the header created below, not
			// "Appearance".
			DesignerActionPropertyItem 	propertyItemText					= new DesignerActionPropertyItem("Text", "Text:", "Layout");
				DesignerActionMethodItem	methodItemSaveStyle				= new DesignerActionMethodItem(this, "SaveStyle", "Save style", "Appearance", true);
				// The label is rebuilt on each call and includes the provider name StyleManager
				// reports for this panel.
				DesignerActionMethodItem	methodItemApplyStyle				= new DesignerActionMethodItem(this, "ApplyStyle", "Apply style " + StyleManager.GetStyleProviderName(pSuperPanel), "Appearance", true);

			designerActionItem.Add(headerItemAppearance);
			designerActionItem.Add(propertyItemText);

			designerActionItem.Add(methodItemSaveStyle);
			designerActionItem.Add(methodItemApplyStyle);
			
			
			// -------------------------------------------------------------------------
			DesignerActionHeaderItem headerItemLayoutAndBehaviour = new DesignerActionHeaderItem("Layout and Behavior", "Layout");
			DesignerActionPropertyItem 	propertyItemDock 		= new DesignerActionPropertyItem("Dock", "Dock:", "Layout");
			DesignerActionPropertyItem 	propertyItemPadding 	= new DesignerActionPropertyItem("Padding", "Padding:", "Layout");
			// The first argument of each property item must match a public property name of this
			// class.
			DesignerActionPropertyItem 	propertyItemLockAnimation 	= new DesignerActionPropertyItem("LockAnimation", "LockAnimation", "Layout");
			DesignerActionPropertyItem 	propertyItemLockImage 	= new DesignerActionPropertyItem("LockImage", "LockImage", "Layout");
			DesignerActionPropertyItem 	propertyItemLockWatermark 	= new DesignerActionPropertyItem("LockWatermark", "LockWatermark", "Layout");


			designerActionItem.Add(headerItemLayoutAndBehaviour);
			designerActionItem.Add(propertyItemDock);
			designerActionItem.Add(propertyItemPadding);
			designerActionItem.Add(propertyItemLockAnimation);
			designerActionItem.Add(propertyItemLockImage);
			designerActionItem.Add(propertyItemLockWatermark);			

			// About sits in its own category, with no header.
			DesignerActionMethodItem methodItemAbout = new DesignerActionMethodItem(this, "About", "About", "About", true);
			designerActionItem.Add(methodItemAbout);
				
			return designerActionItem;
		}


		/// <summary>
		/// The style is saved straight from the panel, with no designer service involved.
		/// </summary>
		public void SaveStyle() {try {StyleManager.SaveStyle(pSuperPanel);} catch (Exception e) {ExceptionHandler.Process(e);}}

		public void ApplyStyle() {
			try {
				// GetService, inherited from DesignerActionList, resolves the host through the
				// component's site, and the host is passed to StyleManager.ApplyStyle.
				IDesignerHost host = (IDesignerHost)GetService(typeof(IDesignerHost));
				StyleManager.ApplyStyle(pSuperPanel, host);
			} catch (Exception e) {ExceptionHandler.Process(e);}
		}

		public void About() {
			try {
				// The dialog is built from the panel's License, and ShowDialog blocks until it is
				// closed.
				AboutDialog aboutDialog = new AboutDialog(pSuperPanel.License);
				aboutDialog.ShowDialog();
			} catch (Exception e) {								
				// Errors from building or showing the dialog are reported here rather than passed
				// to the designer.
				ExceptionHandler.Process(e);
			}			
		}
	}
}
