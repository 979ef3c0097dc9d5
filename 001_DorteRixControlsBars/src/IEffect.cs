/*
 * Declares an effect that can be stepped, fast-forwarded, ended and asked whether it is finished.
 */
namespace DorteRix.Controls.Bars {
	internal interface IEffect {
		bool IsFinished { get; }
		bool Step();
		void FastForward();
		void End();
	}
}
