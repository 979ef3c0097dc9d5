/*
 * Supplies the design-time smart-tag panel for a SideBar. Its properties read straight from the
 * SideBar, but writes go through PropertyUtilities.SetDesignTimePropertyValue by property name.
 * GetSortedActionItems builds the panel's Items, Appearance, Layout and About entries, naming the
 * properties and public methods of this class by string, so those names must stay in step. Each
 * command method forwards to the SideBarDesigner and passes any exception to
 * ExceptionHandler.Process instead of letting it reach the designer.
 */
using System;
using System.Drawing.Design;
using System.ComponentModel.Design;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars {
	// Implementation note:
	// * This utility class must be marked as internal so that it won't show up in the designer.
	internal class SideBarDesignerActionList : DesignerActionList {
		/// <summary>
		/// Both fields are set once by the constructor and used by every member.
		/// </summary>
		private SideBar			pSideBar = null;
		private SideBarDesigner pSideBarDesigner = null;

		// -------------------------------------------------------------------------
		// Animate
		public bool Animate {
			get {return pSideBar.Animate;}
			// The string must match the SideBar property name exactly, because the value is set by
			// name.
			set {PropertyUtilities.SetDesignTimePropertyValue(pSideBar, "Animate", value);}
		}

		// -------------------------------------------------------------------------
		// Style
		public SideBarStyle Style {
			get {return pSideBar.Style;}
			set {PropertyUtilities.SetDesignTimePropertyValue(pSideBar, "Style", value);}
		}

		// -------------------------------------------------------------------------
		// Dock
		public DockStyle Dock {
			get {return pSideBar.Dock;}
			set {PropertyUtilities.SetDesignTimePropertyValue(pSideBar, "Dock", value);}
		}

		// -------------------------------------------------------------------------
		// Collapsed
		public bool Collapsed {
			get {return pSideBar.Collapsed;}
			set {
				PropertyUtilities.SetDesignTimePropertyValue(pSideBar, "Collapsed", value);
				// Only Collapsed also refreshes the component's section of the panel after the
				// value is set.
				DesignerSupport.RefreshComponentSection(pSideBar, this);
			}
		}

		// -------------------------------------------------------------------------
		public SideBarDesignerActionList(SideBarDesigner sideBarDesigner, SideBar sideBar) : base(sideBar) {
			pSideBar = sideBar;
			pSideBarDesigner = sideBarDesigner;
		}

		public override DesignerActionItemCollection GetSortedActionItems() {
			DesignerActionItemCollection designerActionItem = new DesignerActionItemCollection();

			// ----------------------------------------------
			// Items
			DesignerActionHeaderItem	headerItemItems  				= new DesignerActionHeaderItem("Items");
			// DesignerActionMethodItem finds the method by its name string, so "AddItem", "Items",
			// "Clear", "SaveStyle", "ApplyStyle" and "About" must match the public methods below.
			// The final true also offers each one as a designer verb.
			DesignerActionMethodItem 	methodItemAddItem				= new DesignerActionMethodItem(this, "AddItem", "Add item", "Items", true);
			DesignerActionMethodItem 	methodItemItems					= new DesignerActionMethodItem(this, "Items", "Items ...", "Items", true);
				DesignerActionMethodItem 	methodItemClear					= new DesignerActionMethodItem(this, "Clear", "Clear", "Items", true);

			// ----------------------------------------------
			// Appearance
			DesignerActionHeaderItem	headerItemAppearance			= new DesignerActionHeaderItem("Appearance");
			// Property items are likewise resolved by name against this class's properties, not
			// against the SideBar itself.
			DesignerActionPropertyItem 	propertyItemAnimate 			= new DesignerActionPropertyItem("Animate", "Animate", "Appearance");
			DesignerActionPropertyItem 	propertyItemStyle 				= new DesignerActionPropertyItem("Style", "Style:", "Appearance");
				DesignerActionMethodItem	methodItemSaveStyle			= new DesignerActionMethodItem(this, "SaveStyle", "Save style", "Appearance", true);
				// The label is rebuilt on each call and includes the provider name StyleManager
				// reports for this SideBar.
				DesignerActionMethodItem	methodItemApplyStyle		= new DesignerActionMethodItem(this, "ApplyStyle", "Apply style " + StyleManager.GetStyleProviderName(pSideBar), "Appearance", true);

			// ----------------------------------------------
			// Layout and behaviour
			DesignerActionHeaderItem   headerItemLayoutAndBehaviour 	= new DesignerActionHeaderItem("Layout and behavior", "Layout");
			DesignerActionPropertyItem propertyItemDock 				= new DesignerActionPropertyItem("Dock", "Dock:", "Layout");
			DesignerActionPropertyItem propertyItemCollapsed 			= new DesignerActionPropertyItem("Collapsed", "Collapsed", "Layout");



			// ----------------------------------------------
			DesignerActionMethodItem methodItemAbout = new DesignerActionMethodItem(this, "About", "About", "About", true);
			


			// Items are added header first, followed by the entries of that category.
			designerActionItem.Add(headerItemItems);
			designerActionItem.Add(methodItemAddItem);
			designerActionItem.Add(methodItemItems);
				designerActionItem.Add(methodItemClear);



			designerActionItem.Add(headerItemAppearance);
			designerActionItem.Add(propertyItemAnimate);
			designerActionItem.Add(propertyItemStyle);
				designerActionItem.Add(methodItemSaveStyle);
				designerActionItem.Add(methodItemApplyStyle);

			designerActionItem.Add(headerItemLayoutAndBehaviour);
			designerActionItem.Add(propertyItemDock);
			designerActionItem.Add(propertyItemCollapsed);


			// About has its own category and no header.
			designerActionItem.Add(methodItemAbout);
				
			return designerActionItem;
		}
		
		// -------------------------------------------------------------------------
		public void AddItem()
		{try {pSideBarDesigner.AddCommand(typeof(SideBarItem));} catch (Exception e) {ExceptionHandler.Process(e);}}

		/// <summary>
		/// This method named Items opens the designer's item editor; like the other commands here,
		/// it catches and reports its own exceptions.
		/// </summary>
		public void Items()
		{try {pSideBarDesigner.EditItems();} catch (Exception e) {ExceptionHandler.Process(e);}}

		public void Clear()
		{try {pSideBarDesigner.Clear();} catch (Exception e) {ExceptionHandler.Process(e);}}

		public void SaveStyle()
		{try {pSideBarDesigner.SaveStyle();} catch (Exception e) {ExceptionHandler.Process(e);}}

		public void ApplyStyle()
		{try {pSideBarDesigner.ApplyStyle();} catch (Exception e) {ExceptionHandler.Process(e);}}

		public void About()
		{try {pSideBarDesigner.About();} catch (Exception e) {ExceptionHandler.Process(e);}}

	}
}
