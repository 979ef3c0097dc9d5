/*
 * Design-time support for a command item. It hooks the host's component-change service when
 * initialized and unhooks it on dispose, so removing the item's menu from the design surface
 * clears the item's Menu property. It also gives new items a default embedded image and lists the
 * menu among the item's associated components. Smart-tag actions come from an action list, and
 * style saving and applying are forwarded to StyleManager. Background-image and right-to-left
 * entries are hidden from the property grid.
 */
using System;
using System.ComponentModel.Design;
using System.ComponentModel;
using System.Collections;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Reflection;
using System.Drawing.Design;
using System.Drawing;
using System.IO;
using DorteRix;
using System.Diagnostics;

namespace DorteRix.Controls.Bars
{
	internal class CommandItemDesigner : ControlDesigner
	{
		#region Fields

		// The command item this designer is associated with
		private CommandItem pCommandItem;

		#endregion

		#region Protected methods

		public override void Initialize(IComponent component)
		{
			base.Initialize(component);
			// Set the member data to the relevent command item
			pCommandItem = component as CommandItem;
			AttachEvents();
		}

		protected override void Dispose(
			bool 	disposing)
		{
			try
			{
				// Exceptions from detaching or from the base dispose go to
				// ExceptionHandler.Process instead of escaping Dispose.
				DetachEvents();
				// Call the base class
				base.Dispose(disposing);
			}
			catch(Exception e)
			{
				ExceptionHandler.Process(e);
			}
		}

		#endregion

		#region Public methods

		public override ICollection AssociatedComponents
		{
			get
			{
				// Starts from the base list and appends the item's menu when one is set, so
				// designer operations over associated components take the menu along with the
				// item.
				ArrayList associated = new ArrayList(base.AssociatedComponents);
				
				if (pCommandItem.Menu != null)
					associated.Add(pCommandItem.Menu);
				
				return associated;
			}
		}

		public override DesignerActionListCollection ActionLists 
		{ 
			get 
			{ 
				return GetDesignerActionList();
			} 
		} 

		public override void InitializeNewComponent(IDictionary defaultValues)
		{
			// Call the base class
			base.InitializeNewComponent(defaultValues);
			
			// Set default image
			Stream s;
			Assembly a = Assembly.GetAssembly(this.GetType());
			// The resource name is the designer's namespace plus the file name, for example
			// DorteRix.Controls.Bars.Resources.CommandItemImage.png. If no such resource is
			// embedded the stream is null and no image is assigned.
			s = a.GetManifestResourceStream(this.GetType().Namespace + ".Resources.CommandItemImage.png");
			
			if (s != null) 
				PropertyUtilities.SetDesignTimePropertyValue(pCommandItem, "Image", Image.FromStream(s));
		}

		public void SaveStyle() 
		{ 
			StyleManager.SaveStyle(pCommandItem); 
		}

		public void ApplyStyle() 
		{ 
			IDesignerHost host = (IDesignerHost)GetService(typeof(IDesignerHost));

			if (host == null)
				throw new ApplicationException("Unable to obtain the Designer host service from Visual Studio.");

			StyleManager.ApplyStyle((Control)pCommandItem, host); 
		}

		protected override void PreFilterProperties(
			IDictionary		properties)
		{
			// Call base class
			base.PreFilterProperties(properties);

			// Remove no longer supported properties
			properties.Remove("BackgroundImage");
			properties.Remove("BackgroundImageLayout");
			properties.Remove("RightToLeft");
		}

		protected override void PreFilterEvents(
			IDictionary 	events)
		{
			// Call base class
			base.PreFilterEvents(events);
			
			// Remove no longer supported events
			events.Remove("BackgroundImageChanged");
			events.Remove("BackgroundImageLayoutChanged");
		}

		#endregion

		#region Private methods

		private DesignerActionListCollection GetDesignerActionList()
		{
			DesignerActionListCollection actionLists = null;
			
			try
			{
				// Create a new action list collection
				actionLists = new DesignerActionListCollection();

				// Add in the action lists
				actionLists.Add(new CommandItemDesignerActionList(pCommandItem, this));
			}
			catch(Exception e)
			{
				ExceptionHandler.Process(e);
			}
			return actionLists;
		}

		/// <summary>
		/// Runs for every component removed from the design surface. Only the removal of this
		/// item's own menu matters, and Menu is then cleared with
		/// PropertyUtilities.SetDesignTimePropertyValue.
		/// </summary>
		private void OnComponentRemoved(
			object 					sender,
			ComponentEventArgs		args)
		{
			// Check for personalised menu being removed
			if (args.Component == pCommandItem.Menu)
				PropertyUtilities.SetDesignTimePropertyValue(
					pCommandItem, "Menu", null);
		}

		private void AttachEvents()
		{
			IComponentChangeService service = (IComponentChangeService) GetService(typeof(IComponentChangeService));
			service.ComponentRemoved += new ComponentEventHandler(OnComponentRemoved);
		}			

		private void DetachEvents()
		{
			IComponentChangeService service = (IComponentChangeService) GetService(typeof(IComponentChangeService));
			// The handler is removed only when the service can still be obtained. A new delegate
			// over the same method unhooks the one added in AttachEvents.
			if (service != null)
				service.ComponentRemoved -= new ComponentEventHandler(OnComponentRemoved);
		}			

		#endregion
	}

}
