/*
 * Declares a key press operation that takes the modifier keys and the key separately.
 */
using System.Windows.Forms;
using System.Diagnostics.CodeAnalysis;

namespace DorteRix.Controls.Bars {
	internal interface IKeyPressOperation {
		void Perform(Keys modifiers, Keys key);
	}
}
