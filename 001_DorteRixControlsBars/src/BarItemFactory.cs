using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel.Design;

namespace DorteRix.Controls.Bars
{
	/// <summary>
	/// Builds and wires bar items for the designer and for loading existing items; each item kind
	/// has its own setup path, and the bar passed in must be the matching bar type or the casts
	/// fail.
	/// </summary>
	internal class BarItemFactory
	{
		#region  Methods 

		/// <summary>
		/// Maps a requested item type to the matching designer-time creator; ButtonBarItem and
		/// ButtonBarButton both produce a ButtonBarButton, and any other type throws.
		/// </summary>
		public static BarItem CreateItem(Bar bar, System.Type itemType)
		{
			// create new item
			BarItem newItem = null;
			// select type of item
			if (itemType == typeof(SideBarItem)) {
				newItem = CreateSideBarItem(bar);
			} else if (itemType == typeof(TaskBarItem)) {
				newItem = CreateTaskBarItem(bar);
			} else if (itemType == typeof(ButtonBarSeparator)) {
				newItem = CreateButtonBarSeparator(bar);
			} else if (itemType == typeof(ButtonBarItem) | itemType == typeof(ButtonBarButton)) {
				newItem = CreateButtonBarButton(bar);
			} else {
				throw new ApplicationException(string.Format("BarItemFactory cannot create an instance of a '{0}'.", itemType.Name));
			}
			return newItem;
		}

		/// <summary>
		/// Initialises a BarItem.
		/// </summary>
		/// <param name="attachParent">Establishes a relationship between the bar and the item. If false, only the parent property is set.</param>
		/// <param name="setProperties">Sets the text, image and internal panel properties. Should only be set when the item is first created.</param>
		/// <param name="bar"></param>
		/// <param name="item"></param>
		/// <param name="index"></param>
		public static void InitialiseItem(bool attachParent, bool setProperties, Bar bar, BarItem item, int index)
		{
			// Order matters only if one item class derives from another; each branch casts the bar
			// to the kind that owns that item, so a mismatched bar throws InvalidCastException.
			if (item is SideBarItem) {
				InitialiseSideBarItem(attachParent, setProperties, ((SideBar)bar), ((SideBarItem)item), index);
			} else if (item is TaskBarItem) {
				InitialiseTaskBarItem(attachParent, setProperties, ((TaskBar)bar), ((TaskBarItem)item), index);
			} else if (item is ButtonBarButton) {
				InitialiseButtonBarButton(attachParent, setProperties, ((ButtonBar)bar), ((ButtonBarButton)item), index);
			} else if (item is ButtonBarSeparator) {
				InitialiseButtonBarSeparator(attachParent, setProperties, ((ButtonBar)bar), ((ButtonBarSeparator)item), index);
			} else {
				throw new ApplicationException(string.Format("BarItemFactory cannot initialise an instance of a '{0}'.", item.GetType().Name));
			}
		}

		/// <summary>
		/// Creates a SideBarItem.
		/// </summary>
		/// <param name="bar"></param>
		/// <returns></returns>
		/// <remarks>This method is used at design-time only.</remarks>
		public static SideBarItem CreateSideBarItem(Bar bar)
		{
			// Requires a designer host, so calling this outside design time gives a null host and
			// fails on CreateComponent.
			IDesignerHost host = ((IDesignerHost)(bar.GetDesignTimeService(typeof(IDesignerHost))));
			SideBarItem newItem;
			Panel newPanel;
			newItem = ((SideBarItem)(host.CreateComponent(typeof(SideBarItem))));
			// Called straight after creation, before the parent, index and text are assigned
			// below.
			newItem.PasteCompleted();
			SideBar myBar = ((SideBar)(bar));
			// create the internal panel
			newPanel = (Panel)host.CreateComponent(typeof(Panel));
			PropertyUtilities.SetDesignTimePropertyValue(newItem, "InternalPanel", newPanel);
			PropertyUtilities.SetDesignTimePropertyValue(newPanel, "AutoScroll", true);
			// setup item in same way as other constructors
			SideBarItemSetProperties(false, true, myBar, newItem, myBar.Items.Count);
			return newItem;
		}


		/// <summary>
		/// Creates a TaskBarItem.
		/// </summary>
		/// <param name="bar"></param>
		/// <returns></returns>
		/// <remarks>This method is used at design-time only.</remarks>
		public static TaskBarItem CreateTaskBarItem(Bar bar)
		{
			IDesignerHost host = ((IDesignerHost)(bar.GetDesignTimeService(typeof(IDesignerHost))));
			TaskBarItem newItem;
			newItem = ((TaskBarItem)(host.CreateComponent(typeof(TaskBarItem))));
			newItem.PasteCompleted();
			TaskBar myBar = ((TaskBar)(bar));
			// setup item in same way as other constructors
			InitialiseTaskBarItem(false, true, myBar, newItem, myBar.Items.Count);
			return newItem;
		}

		/// <summary>
		/// Creates a ButtonBarButton.
		/// </summary>
		/// <param name="bar"></param>
		/// <returns></returns>
		/// <remarks>This method is used at design-time only.</remarks>
		public static ButtonBarItem CreateButtonBarButton(Bar bar)
		{
			IDesignerHost host = ((IDesignerHost)(bar.GetDesignTimeService(typeof(IDesignerHost))));
			ButtonBarButton newItem;
			newItem = ((ButtonBarButton)(host.CreateComponent(typeof(ButtonBarButton))));
			newItem.PasteCompleted();
			ButtonBar myBar = ((ButtonBar)(bar));
			// setup item in same way as other constructors
			InitialiseButtonBarButton(false, true, myBar, newItem, myBar.Items.Count);
			return newItem;
		}

		/// <summary>
		/// Creates a ButtonBarSeparator.
		/// </summary>
		/// <param name="bar"></param>
		/// <returns></returns>
		/// <remarks>This method is used at design-time only.</remarks>
		public static ButtonBarItem CreateButtonBarSeparator(Bar bar)
		{
			IDesignerHost host = ((IDesignerHost)(bar.GetDesignTimeService(typeof(IDesignerHost))));
			ButtonBarSeparator newItem;
			newItem = ((ButtonBarSeparator)(host.CreateComponent(typeof(ButtonBarSeparator))));
			newItem.PasteCompleted();
			ButtonBar myBar = ((ButtonBar)(bar));
			// setup item in same way as other constructors
			InitialiseButtonBarSeparator(false, true, myBar, newItem, myBar.Items.Count);
			return newItem;
		}

		/// <summary>
		/// Used is two places : to setup the items from existing data at run-time and design-time
		/// and to create new items for the SideBar designer.
		/// </summary>
		/// <param name="bar"></param>
		/// <param name="item"></param>
		/// <remarks></remarks>
		public static void InitialiseSideBarItem(bool attachParent, bool setProperties, SideBar bar, SideBarItem item, int index)
		{
			// create the internal panel
			item.InternalPanel = new Panel();
			item.InternalPanel.AutoScroll = true;
			// stup item in same way as other constructors
			SideBarItemSetProperties(attachParent, setProperties, bar, item, index);
		}

		/// <summary>
		/// Shared by design-time creation and by setup of existing items; setProperties must be
		/// true only on first creation or it overwrites user text and image.
		/// </summary>
		private static void InitialiseTaskBarItem(bool attachParent, bool setProperties, TaskBar bar, TaskBarItem newItem, int index)
		{
			// attach item to bar
			if (attachParent) {
				newItem.AttachParent(bar);
			} else {
				PropertyUtilities.SetDesignTimePropertyValue(newItem, "Parent", bar);
			}
			// setup item
			PropertyUtilities.SetDesignTimePropertyValue(newItem, "Index", index);
			if (setProperties) {
				// Text is set to the name of the component. If the component is dropped onto the 
				// designer then the name would be something awful like (HideableSideBarItem1) however
				// it does not matter as run-time creation does not call this method.
				string newName = newItem.Site != null ? newItem.Site.Name : newItem.Name;
				PropertyUtilities.SetDesignTimePropertyValue(newItem, "Text", newName);
				// if no image has been provided by the caller, load the default image
				if (newItem.Image == null & newItem.ImageIndex == -1 & newItem.ImageKey == "") {
					Stream stream = null;
					Assembly assembly = Assembly.GetAssembly(newItem.GetType());
					stream = assembly.GetManifestResourceStream(newItem.GetType().Namespace + ".Resources.TaskBarItemDefaultImage.png");
					if (stream != null) {
						PropertyUtilities.SetDesignTimePropertyValue(newItem, "Image", Image.FromStream(stream));
					}
				}
			}
		}

		/// <summary>
		/// Same as the task bar path but also copies the name into MenuText, and always ends by
		/// calling Initialise whatever the flags.
		/// </summary>
		private static void InitialiseButtonBarButton(bool attachParent, bool setProperties, ButtonBar bar, ButtonBarButton newItem, int index)
		{
			// attach item to bar
			if (attachParent) {
				newItem.AttachParent(bar);
			} else {
				PropertyUtilities.SetDesignTimePropertyValue(newItem, "Parent", bar);
			}
			// setup item
			PropertyUtilities.SetDesignTimePropertyValue(newItem, "Index", index);
			if (setProperties) {
				// Text is set to the name of the component. If the component is dropped onto the 
				// designer then the name would be something awful like (HideableSideBarItem1) however
				// it does not matter as run-time creation does not call this method.
				string newName = newItem.Site != null ? newItem.Site.Name : newItem.Name;
				PropertyUtilities.SetDesignTimePropertyValue(newItem, "Text", newName);
				PropertyUtilities.SetDesignTimePropertyValue(newItem, "MenuText", newName);
				// if no image has been provided by the caller, load the default image
				if (newItem.Image == null & newItem.ImageIndex == -1 & newItem.ImageKey == "") {
					Stream stream = null;
					Assembly assembly = Assembly.GetAssembly(newItem.GetType());
					stream = assembly.GetManifestResourceStream(newItem.GetType().Namespace + ".Resources.ButtonBarButtonDefaultImage.png");
					if (stream != null) {
						PropertyUtilities.SetDesignTimePropertyValue(newItem, "Image", Image.FromStream(stream));
					}
				}
			}
			newItem.Initialise();
		}

		/// <summary>
		/// Separators carry no text or image, so only parent and index are set and setProperties is
		/// ignored.
		/// </summary>
		private static void InitialiseButtonBarSeparator(bool attachParent, bool setProperties, ButtonBar bar, ButtonBarSeparator newItem, int index)
		{
			// attach item to bar
			if (attachParent) {
				newItem.AttachParent(bar);
			} else {
				PropertyUtilities.SetDesignTimePropertyValue(newItem, "Parent", bar);
			}
			// setup item
			PropertyUtilities.SetDesignTimePropertyValue(newItem, "Index", index);
		}

		/// <summary>
		/// The panel is sized to the bar's panel area and added to the bar's controls before any
		/// text or image is set, so InternalPanel must already exist.
		/// </summary>
		private static void SideBarItemSetProperties(bool attachParent, bool setProperties, SideBar bar, SideBarItem newItem, int index)
		{
			// attach item to bar
			if (attachParent) {
				newItem.AttachParent(bar);
			} else {
				PropertyUtilities.SetDesignTimePropertyValue(newItem, "Parent", bar);
			}
			PropertyUtilities.SetDesignTimePropertyValue(newItem, "Index", index);

			// setup panel
			newItem.InternalPanel.Bounds = bar.PanelBounds;
			bar.Controls.Add(newItem.InternalPanel);
			if (setProperties) {
				// Text is set to the name of the component. If the component is dropped onto the 
				// designer then the name would be something awful like (SideBarItem1) however
				// it does not matter as run-time creation does not call this method.
				string newName = newItem.Site != null ? newItem.Site.Name : newItem.Name;
				PropertyUtilities.SetDesignTimePropertyValue(newItem, "Text", newName);
				// if no image has been provided by the caller, load the default image
				if (newItem.Image == null & newItem.ImageIndex == -1 & newItem.ImageKey == "") {
					Stream stream = null;
					Assembly assembly = Assembly.GetAssembly(newItem.GetType());
					stream = assembly.GetManifestResourceStream(newItem.GetType().Namespace + ".Resources.SideBarButtonDefaultImage.png");
					if (stream != null) {
						PropertyUtilities.SetDesignTimePropertyValue(newItem, "Image", Image.FromStream(stream));
					}
				}
			}
		}

		#endregion

	}

}
