namespace DorteRix.Controls.Bars
{
	#region BackgroundFadeLocation

	/// <summary>Location of a background fade.</summary>
	public enum BackgroundFadeLocation
	{
		/// <summary>Near the edge of the background.</summary>
		Edge,
		/// <summary>Near the edge, but slightly more inside.</summary>
		NearEdge,
		/// <summary>Quarter the way in.</summary>
		Quarter,
		/// <summary>Near the middle but slightly inside it.</summary>
		NearMiddle,
		/// <summary>Center of the background.</summary>
		Middle
	}

	#endregion
}
