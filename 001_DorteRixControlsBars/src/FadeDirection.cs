namespace DorteRix.Controls.Bars
{
	#region FadeDirection

	/// <summary>Direction of background fading.</summary>
	public enum FadeDirection
	{
		/// <summary>Fade to the North, top of the control.</summary>
		N,
		/// <summary>Fade to North-East.</summary>
		NE,
		/// <summary>Fade to the East, right of the control.</summary>
		E,
		/// <summary>Fade to South-East.</summary>
		SE,
		/// <summary>Fade to the South, bottom of the control.</summary>
		S,
		/// <summary>Fade to South-West.</summary>
		SW,
		/// <summary>Fade to the West, left of the control.</summary>
		W,
		/// <summary>Fade to North-West.</summary>
		NW,
	}

	#endregion
}
