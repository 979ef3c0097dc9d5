/*
 * Declares a click operation that is performed against a given Bar.
 */
namespace DorteRix.Controls.Bars {
	internal interface IClickOperation {
		void Perform(Bar bar);
	}
}
