namespace DorteRix.Controls.Bars
{
	#region BorderType

	/// <summary>Enumeration of the type of border.</summary>
	public enum BorderType
	{
		/// <summary>Flat border color.</summary>
		Flat = 1,
		/// <summary>Raised border color that appears raised.</summary>
		Raised = 2,
		/// <summary>Lowered border color that appears lowered (as if etched).</summary>
		Lowered = 3,
	}

	#endregion
}
