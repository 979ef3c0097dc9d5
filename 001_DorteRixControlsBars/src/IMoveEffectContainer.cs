/*
 * Exposes the array of move effects that a container holds.
 */
namespace DorteRix.Controls.Bars {
	internal interface IMoveEffectContainer {
		MoveEffect[] MoveEffects { get; }
	}
}
