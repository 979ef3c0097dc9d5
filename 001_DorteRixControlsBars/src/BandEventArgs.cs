/*
 * Declares the delegate types used to handle side bar item events and task bar item events.
 */
namespace DorteRix.Controls.Bars {
	public delegate void SideBarItemEventHandler(object sender, SideBarItemEventArgs args);

	public delegate void TaskBarItemEventHandler(object sender, TaskBarItemEventArgs args);
}
