namespace DorteRix.Controls.Bars
{
	#region ButtonBarButtonEventHandler

	/// <summary>Represents the method that will handle events from a ButtonBarButton.</summary>
	/// <param name="sender">The source of the event.</param>
	/// <param name="args">A ButtonBarButtonEventArgs that contains the event data.</param>
	public delegate void ButtonBarButtonEventHandler(object sender, ButtonBarButtonEventArgs args);

	#endregion
}
