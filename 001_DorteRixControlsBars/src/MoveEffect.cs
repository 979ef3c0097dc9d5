using System.Drawing;

namespace DorteRix.Controls.Bars {
	/// <summary>
	/// Moves an offset linearly from zero to maximumSteps times the per-step offset, or back again,
	/// one frame per Step call.
	/// </summary>
	internal class MoveEffect : IEffect {
		// These are private because we need a way to notify the button
		// when a change has occurred, which we can do in the Move and Step methods.
		// If the user wishes to specify their own Move value, which ignores the
		// effect, they should use a completely different implementation of IEffect.
		private bool	 		pMove = false;
		private Point 			pOffset = Point.Empty;

		// -------------------------------------------------------------------------
		private int				pStep = 0;

		private int				pXOffsetPerStep = 0;
		private int				pYOffsetPerStep = 0;
		private int				pMaximumStep = 0;
		private int				pFramesPerStep = 0;

		// -------------------------------------------------------------------------
		public bool IsFinished {
			get {
				// Finished means the counter has reached zero when not moving, or the maximum
				// frame when moving.
				int endStep = (this.Move ? pMaximumStep : 0);
				return (pStep == endStep);
			}
		}

		// -------------------------------------------------------------------------
		public bool Move {
			get { return pMove; }
			set {
				pMove = value;
				// Setting Move also advances one frame immediately, so the change in direction is
				// reflected in the offset without waiting for the next tick.
				this.Step();
			}
		}

		// -------------------------------------------------------------------------
		public Point Offset {
			get { return pOffset; }
		}

		// -------------------------------------------------------------------------
		public MoveEffect(int xOffsetPerStep, int yOffsetPerStep, bool move, int maximumSteps, int framesPerStep) {
			pFramesPerStep = framesPerStep;
			// Counts frames rather than steps; for example, 3 steps at 4 frames per step gives 12
			// frames.
			pMaximumStep = maximumSteps * framesPerStep;
			pXOffsetPerStep = xOffsetPerStep;
			pYOffsetPerStep = yOffsetPerStep;

			pMove = move;
			pStep = move ? pMaximumStep : 0;

			UpdateOffset();
		}

		// -------------------------------------------------------------------------
		public bool Step() {
			int endStep = (pMove ? pMaximumStep : 0);
			// Returns false when already at the end position, so the caller can stop its timer.
			if (pStep == endStep) {
				return false;
			}

			if (pMove) {
				if (pStep < pMaximumStep) {
					pStep += 1;
					UpdateOffset();
				}
			}
			else {
				if (pStep > 0) {
					pStep -= 1;
					UpdateOffset();
				}
			}

			return true;
		}

		// -------------------------------------------------------------------------
		public void FastForward() {
			// Jumps to the midpoint regardless of direction; with 12 frames the counter becomes 6.
			pStep = (pMaximumStep / 2);
			UpdateOffset();
		}

		// -------------------------------------------------------------------------
		public void End() {
			if (pMove) {
				pStep = pMaximumStep;
			}
			else {
				pStep = 0;
			}
			UpdateOffset();
		}

		// -------------------------------------------------------------------------
		private void UpdateOffset() {
			// Integer division truncates; for example, 5 pixels per step at frame 6 with 4 frames
			// per step gives 5*6/4 = 7.
			pOffset = new Point((pXOffsetPerStep * pStep / pFramesPerStep), (pYOffsetPerStep * pStep / pFramesPerStep));
		}

	}
}
