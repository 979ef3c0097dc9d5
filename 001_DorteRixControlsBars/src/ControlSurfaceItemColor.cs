/*
 * Animates a surface colour between five state colours: cold, active, hot, pressed and checked.
 * Each Step call moves the current colour one of NumberOfSteps (10) steps from the start colour
 * toward the target, through AnimationEffects.GetTransitionColor. A state change made while an
 * animation is running is queued, not applied. The queued state is applied once the current fade
 * completes or after NumberOfTransitionSteps (8) Step calls, whichever comes first. FastForward
 * and End apply any queued state at once. Going back to the previous state reverses the colour
 * from its current progress.
 */
using System;
using System.Drawing;

namespace DorteRix.Controls.Bars
{
	internal class ControlSurfaceItemColor : IEffect
	{
		const int NumberOfSteps = 10;

		private Color pCurrentColor;
		private Color pFinalColor;
		private ControlSurfaceState pState;

		private Color pColdColor;
		private Color pActiveColor;
		private Color pHotColor;
		private Color pPressedColor;
		private Color pCheckedColor;

		private Color pStartColor;
		private int pStepNumber;
		private int pTransitionSteps;
		private ControlSurfaceState pTransitionState;
		private ControlSurfaceState pPreviousState;

		#region Properties
		public Color CurrentColor
		{
			get
			{
				return pCurrentColor;
			}
		}

		public int CurrentOpacity
		{
			get
			{
				return CurrentColor.A;
			}
		}

		public Color FinalColor
		{
			get
			{
				return pFinalColor;
			}
		}

		public ControlSurfaceState State
		{
			get
			{
				return pState;
			}
		}

		public bool BusyWithTransition
		{
			get
			{
				// Busy while a state change is still queued or the colour fade has not reached
				// step 10.
				return pTransitionSteps > 0 || pStepNumber < NumberOfSteps;
			}
		}

		public bool IsFinished
		{
			get
			{
				return !BusyWithTransition;
			}
		}

		public bool IsDepressed
		{
			get
			{
				return State == ControlSurfaceState.Checked||State == ControlSurfaceState.Pressed;
			}
		}

		public bool IsHot
		{
			get
			{
				return State == ControlSurfaceState.Active|| State == ControlSurfaceState.Hot || State == ControlSurfaceState.Pressed;
			}
		}
		#endregion

		#region Constructors

		/// <summary>
		/// The chained constructor runs first and sets active to the hot colour; this body then
		/// initialises again with the real active colour.
		/// </summary>
		public ControlSurfaceItemColor(Color coldColor, Color activeColor, Color hotColor, Color pressedColor, Color checkedColor, ControlSurfaceState state) : this(coldColor, hotColor, pressedColor, checkedColor, state)
		{
			Initialise(coldColor, activeColor, hotColor, pressedColor, checkedColor, state);
		}



		private int NumberOfTransitionSteps = 8;


		/// <summary>
		/// Without an active colour, the Active state uses the hot colour.
		/// </summary>
		public ControlSurfaceItemColor(Color coldColor, Color hotColor, Color pressedColor, Color checkedColor, ControlSurfaceState state)
		{
			Initialise(coldColor, hotColor, hotColor, pressedColor, checkedColor, state);
		}
	
		#endregion


		#region Function Step() As Boolean

		/// <summary>
		/// The queued countdown is handled before the colour step. A queued state applied here
		/// resets the step counter, so the same call already makes the first step toward the new
		/// colour. Returns true while there was work to do in this call.
		/// </summary>
		public bool Step()
		{
			bool busyWithTransition = pTransitionSteps > 0;

			if (busyWithTransition)
			{
				pTransitionSteps--;
				// The queued state is applied early if the current fade has already finished, so a
				// finished fade does not wait out the full countdown.
				if (pTransitionSteps == 0 || pStepNumber == NumberOfSteps)
				{
					ProcessSetState(pTransitionState);
				}
			}

			bool colorTransition = pStepNumber < NumberOfSteps;

			if (colorTransition)
			{
				pStepNumber ++;
				UpdateColor();
			}

			if (colorTransition || busyWithTransition)
			{
				return true;
			}
			else
			{
				return busyWithTransition;
			}

		}

		#endregion

		#region Function FastForward()

		public void FastForward()
		{
			ResetTransition();
			// Moves three fade steps ahead, capped at 10. For example, step 8 becomes 10, not 11.
			pStepNumber += 3;
			if (pStepNumber > NumberOfSteps)
			{
				pStepNumber = NumberOfSteps;
			}
			UpdateColor();
		}

		#endregion

		#region Function End()

		public void End()
		{
			ResetTransition();
			pStepNumber = NumberOfSteps;
			pCurrentColor = pFinalColor;
		}

		#endregion

		#region Function SetState(ControlSurfaceState)

		public void SetState(ControlSurfaceState state)
		{
			if (state != State)
			{
				// From Cold, or with no animation running, the change starts at once. Otherwise
				// only the newest target is kept. A countdown already running is not restarted, so
				// repeated requests cannot postpone the change forever.
				if (State == ControlSurfaceState.Cold || IsFinished)
				{
					ProcessSetState(state);
				}
				else
				{
					if (pTransitionSteps==0)
					{
						pTransitionSteps = NumberOfTransitionSteps;
					}
					
					pTransitionState = state;
				}
			}
		}

		#endregion
	
		#region Properties
		protected Color ColdColor
		{
			get
			{
				return pColdColor;
			}
		}

		protected Color ActiveColor
		{
			get
			{
				return pActiveColor;
			}
		}

		protected Color HotColor
		{
			get
			{
				return pHotColor;
			}
		}

		protected Color PressedColor
		{
			get
			{
				return pPressedColor;
			}
		}

		protected Color CheckedColor
		{
			get
			{
				return pCheckedColor;
			}
		}
		#endregion

		#region Function Initialise(Color, Color, Color, Color, Color, ControlSurfaceState)

		/// <summary>
		/// The step counter starts at NumberOfSteps, so a new item is settled with the current and
		/// final colours both equal to the state colour.
		/// </summary>
		private void Initialise(Color coldColor, Color activeColor, Color hotColor, Color pressedColor, Color checkedColor, ControlSurfaceState state)
		{
			pColdColor = coldColor;
			pActiveColor = activeColor;
			pHotColor = hotColor;
			pPressedColor = pressedColor;
			pCheckedColor = checkedColor;

			pState = state;
			pPreviousState = state;
			pStepNumber = NumberOfSteps;
			pCurrentColor = GetColorFromState (state);
			pFinalColor = pCurrentColor;
		}

		#endregion

		#region Function GetColorFromState(ControlSurfaceState) As Color

		/// <summary>
		/// A state not listed here gives Color.Empty.
		/// </summary>
		private Color GetColorFromState(ControlSurfaceState state)
		{
			Color color = Color.Empty;

			switch (state)
			{
				case ControlSurfaceState.Cold:
					color = pColdColor;
					break;
				case ControlSurfaceState.Active:
					color = pActiveColor;
					break;
				case ControlSurfaceState.Hot:
					color = pHotColor;
					break;
				case ControlSurfaceState.Pressed:
					color = pPressedColor;
					break;
				case ControlSurfaceState.Checked:
					color = pCheckedColor;
					break;
			}

			return color;
		}

		#endregion

		#region Function UpdateColor()

		private void UpdateColor()
		{
			pCurrentColor = AnimationEffects.GetTransitionColor(pStartColor, pFinalColor, pStepNumber, NumberOfSteps);
		}

		#endregion

		#region Function ProcessSetState(ControlSurfaceState)

		private void ProcessSetState (ControlSurfaceState state)
		{
			// The new fade starts from whatever colour is showing, so an interrupted fade
			// continues without a jump.
			pStartColor = pCurrentColor;
			ControlSurfaceState oldState = pState;
			pState = state;
			pFinalColor = GetColorFromState(pState);

			if (pPreviousState == state)
			{
				// Reversing mirrors the progress. For example, Cold to Hot stopped at step 4, then
				// back to Cold, resumes at step 6 and needs 4 more steps, as many as were taken
				// forward.
				pStepNumber = NumberOfSteps - pStepNumber;
			}
			else
			{
				pStepNumber = 0;
			}

			pPreviousState = oldState;
			pTransitionSteps = 0;
		}

		#endregion

		#region Function ResetTransition()

		private void ResetTransition()
		{
			if (pTransitionSteps>0)
			{
				ProcessSetState(pTransitionState);
			}
		}

		#endregion
	}
}
