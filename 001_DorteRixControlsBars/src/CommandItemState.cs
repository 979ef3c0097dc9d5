namespace DorteRix.Controls.Bars
{
	#region CommandItemState

	/// <summary>Internal enumeration of the state of a command item.</summary>
	internal enum CommandItemState
	{
		/// <summary>The item in is the normal state with no mouse interaction.</summary>
		Normal,
		/// <summary>The item is in the active state; for example, the owning form of the bar is no in focus.</summary>
		Active,
		/// <summary>The item is in the hot state; that is, the cursor is hovering over the item.</summary>
		Hot,
		/// <summary>The item is in the pressed state; that is, the left button is depressed while hovering over the item.</summary>
		Pressed,
		/// <summary>The item is in the checked state; provided the item allow toggle.</summary>
		Checked,
		/// <summary>The item is in an undefined state. This is used for cosmetic separators and users wishing to "turn off" a bar item.</summary>
		Undefined,
	}

	#endregion
}
