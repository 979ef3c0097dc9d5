namespace DorteRix.Controls.Bars
{
	#region ControlSurfaceState

	/// <summary>Internal enumeration of the state of a control surface.</summary>
	internal enum ControlSurfaceState
	{
		/// <summary>Control surface is cold.</summary>
		Cold,
		/// <summary>Control surface is active.</summary>
		Active,
		/// <summary>Control surface is hot.</summary>
		Hot,
		/// <summary>Control surface is pressed.</summary>
		Pressed,
		/// <summary>Control surface is checked.</summary>
		Checked,
		/// <summary>Control surface is in its idle state; the same value as Cold.</summary>
		Normal = Cold,
		/// <summary>Part of a split item whose sibling part is hot; drawn as Active.</summary>
		Default = Active,
	}

	#endregion
}
