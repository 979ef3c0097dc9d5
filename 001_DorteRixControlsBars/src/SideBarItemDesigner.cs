/*
 * Supports a SideBarItem on the design surface. When initialized, it keeps the item and subscribes
 * to the designer's component-removed event, and it unsubscribes when disposed. When the control
 * hosted by the item is deleted, the item's Control property is cleared so it stops pointing at
 * the removed component. The item's internal panel and its hosted control are reported as
 * associated components.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Collections;
using System.Windows.Forms;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Diagnostics;

namespace DorteRix.Controls.Bars
{
	internal class SideBarItemDesigner : BarItemDesigner<SideBarItem>
	{
		#region Private Fields (1) 

		private SideBarItem pSideBarItem = null;

		#endregion Private Fields 

		#region Constructors (1) 

		public SideBarItemDesigner()
		{
		}

		#endregion Constructors 

		#region Public Properties (1) 

		/// <summary>
		/// The internal panel is always listed, and the hosted control only when one is set.
		/// </summary>
		public override ICollection AssociatedComponents
		{
			get
			{
				ArrayList components = new ArrayList();

				components.Add(pSideBarItem.InternalPanel);

				if (pSideBarItem.Control != null)
				{
					components.Add(pSideBarItem.Control);
				}

				return components;
			}
		}

		#endregion Public Properties 

		#region Public Methods (2) 

		public override void Initialize(IComponent component)
		{
			base.Initialize(component);
			// The "as" cast leaves the field null if the component is not a SideBarItem.
			pSideBarItem = component as SideBarItem;

			// Subscribing comes after base.Initialize, which sites the designer so GetService can
			// find the change service.
			this.AttachEvents();
		}

		protected override void Dispose(bool disposing)
		{
			// Errors from unsubscribing or from base disposal go to ExceptionHandler.Process
			// instead of escaping Dispose.
			try
			{
				this.DetachEvents();
				base.Dispose (disposing);
			}
			catch (Exception ex)
			{
				ExceptionHandler.Process(ex);	
			}
		}

		#endregion Public Methods 

		#region Private Methods (3) 

		private void AttachEvents()
		{
			IComponentChangeService changeService = (IComponentChangeService)base.GetService(typeof(IComponentChangeService));		
			changeService.ComponentRemoved += new ComponentEventHandler(OnComponentRemoved);
		}

		private void DetachEvents()
		{
			IComponentChangeService changeService = (IComponentChangeService)base.GetService(typeof(IComponentChangeService));	

			if (changeService != null)
			{
				// A new delegate for the same method on the same instance compares equal, so this
				// removes the handler added in AttachEvents.
				changeService.ComponentRemoved -= new ComponentEventHandler(OnComponentRemoved);
			}
			
		}

		private void OnComponentRemoved(object sender, ComponentEventArgs e)
		{
			// Clearing goes through PropertyUtilities.SetDesignTimePropertyValue rather than a
			// direct assignment.
			if (e.Component == pSideBarItem.Control)
			{
				PropertyUtilities.SetDesignTimePropertyValue(pSideBarItem,"Control",null);
			}
		}

		#endregion Private Methods 
	}
}
