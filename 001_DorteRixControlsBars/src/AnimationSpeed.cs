namespace DorteRix.Controls.Bars
{
	#region AnimationSpeed

	/// <summary>Speed of a visual effects animation.</summary>
	public enum AnimationSpeed
	{
		/// <summary>Use normal speed animation.</summary>
		Normal,
		/// <summary>Use delayed speed.</summary>
		Delayed,
		/// <summary>Use slow speed animation.</summary>
		Slow,
		/// <summary>Use very slow speed animation.</summary>
		VerySlow,
		/// <summary>Use slide show speed.</summary>
		SlideShow,
	}

	#endregion
}
