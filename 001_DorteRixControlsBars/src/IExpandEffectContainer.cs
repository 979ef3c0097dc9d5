/*
 * Exposes the array of expand effects that a container holds.
 */
namespace DorteRix.Controls.Bars {
	internal interface IExpandEffectContainer {
		ExpandEffect[] ExpandEffects { get; }
	}
}
