namespace DorteRix.Controls.Bars
{
	#region CollapsingGroupPanelBodyBoundsChangedEventHandler

	/// <summary>Represents the method that will handle events that signal the bounds of a CollapsingGroupPanel's body have been changed.</summary>
	/// <param name="sender">The source of the event.</param>
	/// <param name="args">A CollapsingGroupPanelBodyBoundsChangedEventArgs that contains the event data.</param>
	public delegate void CollapsingGroupPanelBodyBoundsChangedEventHandler(object sender, CollapsingGroupPanelBodyBoundsChangedEventArgs args);

	#endregion
}
