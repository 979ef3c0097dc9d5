/*
 * Exposes a container's array of control surface item colors.
 */
namespace DorteRix.Controls.Bars {
	internal interface IControlSurfaceItemContainer {
		ControlSurfaceItemColor[] ControlSurfaceItemColors { get; }
	}
}
