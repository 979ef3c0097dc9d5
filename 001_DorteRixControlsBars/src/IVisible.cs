/*
 * Declares a read-only visibility flag.
 */
namespace DorteRix.Controls.Bars {
	internal interface IVisible {
		bool IsVisible { get; }
	}
}
