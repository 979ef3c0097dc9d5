namespace DorteRix.Controls.Bars
{
	#region BarItemCollectionChangedEventHandler

	/// <summary>Represents the method that will handle the ICommandCollectionChanged event of a CommandCollection.</summary>
	/// <param name="sender">The source of the event.</param>
	/// <param name="args">A BarItemCollectionChangedEventArgs that contains the event data.</param>
	internal delegate void BarItemCollectionChangedEventHandler(object sender, BarItemCollectionChangedEventArgs args);

	#endregion
}
