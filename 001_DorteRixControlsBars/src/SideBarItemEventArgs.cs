/*
 * Event data carrying the side-bar item an event concerns; only the library can create it.
 */
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
	public class SideBarItemEventArgs
	{
		// Private members
		private SideBarItem			pItem;

		public SideBarItem Item 
		{
			get { return pItem; }
		} 

		internal SideBarItemEventArgs(SideBarItem item)
		{
			// Save incoming values
			pItem = item;
		}
	}
}
