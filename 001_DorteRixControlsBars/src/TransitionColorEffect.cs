/*
 * Animates a colour change over 20 steps, interpolating a base colour and its light (1.25
 * intensity) and dark (0.75 intensity) variants in parallel. Transition sets a new target. The
 * current interpolated colours become the new starting point, so an interrupted transition
 * continues from where it is. If the target equals the current colour, the effect ends at once;
 * otherwise it restarts at step 1. The caller then calls Step until it returns false or IsFinished
 * is true, and reads Color, LightColor and DarkColor after each step.
 */
using System.Drawing;

namespace DorteRix.Controls.Bars
{
    internal class TransitionColorEffect :
        IEffect
    {
        /// <summary>
        /// Each step moves 1/20 of the way, so step 10 is halfway and step 20 is the target.
        /// </summary>
        private const int MaximumStep = 20;
        
        #region Private Member Variables

        protected Color pFinalColor;
        protected Color pColor;
        protected Color pLightColor;
        protected Color pDarkColor;

        /// <summary>
        /// Zero after construction, so a new effect is not finished. Step then runs 20 times, even
        /// though start and end are the same colour.
        /// </summary>
        private int pCurrentStep;

        private Color pStartColor;
        private Color pStartLightColor;
        private Color pStartDarkColor;
        
        private Color pEndColor;
        private Color pEndLightColor;
        private Color pEndDarkColor;

        #endregion

        #region Public Properties
        public bool IsFinished
        {
            get { return pCurrentStep == MaximumStep; }
        }

        public Color FinalColor
        {
            get { return pFinalColor; }
        }

        public Color Color
        {
            get { return pColor; }
        }

        public Color LightColor
        {
            get { return pLightColor; }
        }

        public Color DarkColor
        {
            get { return pDarkColor; }
        }

        #endregion

        /// <summary>
        /// Start and end are both set to the given colour, so the effect begins at rest on that
        /// colour.
        /// </summary>
        public TransitionColorEffect(Color color)
        {
            SetColors(color, out pColor, out pLightColor, out pDarkColor);
            pStartColor = pEndColor = color;
            pStartLightColor = pEndLightColor = pLightColor;
            pStartDarkColor = pEndDarkColor = pDarkColor;
            pFinalColor = pColor;
        }

        public void Transition(Color color)
        {
            // Uses the current interpolated values, not the previous target, as the new start.
            pStartColor = Color;
            pStartLightColor = LightColor;
            pStartDarkColor = DarkColor;
            SetColors(color, out pEndColor, out pEndLightColor, out pEndDarkColor);
            pFinalColor = pEndColor;

            // Only the base colours are compared. A match jumps straight to step 20 via End.
            if (pFinalColor == pStartColor)
            {
                this.End();
            }
            else
            {
                // Restarts at step 1, so the first update already moves one step toward the
                // target.
                ResetStep();
            }
        }

        /// <summary>
        /// Returns false without changing anything once step 20 is reached. Otherwise it advances
        /// one step and recomputes all three colours.
        /// </summary>
        public bool Step()
        {
            if (pCurrentStep == MaximumStep)
            {
                return false;
            }
            pCurrentStep++;
            UpdateColors();
            return true;
        }
        
        #region Implementation

        /// <summary>
        /// Sets the step to 10 regardless of the current step, so it can also move a later
        /// transition back to the halfway point.
        /// </summary>
        public void FastForward()
        {
            this.pCurrentStep = TransitionColorEffect.MaximumStep / 2;
            UpdateColors();
        }

        public void End()
        {
            this.pCurrentStep = TransitionColorEffect.MaximumStep;
            UpdateColors();            
        }

        private int CurrentStep
        {
            get { return pCurrentStep; }
        }

        private void ResetStep()
        {
            pCurrentStep = 1;
            UpdateColors();
        }

        private void SetColors(Color baseColor, out Color color, out Color lightColor, out Color darkColor)
        {
            // The light and dark variants are computed once per target colour and then
            // interpolated, rather than derived from each intermediate colour.
            Color light = ColorManagement.ModifyIntensity(baseColor, 1.25f);
            Color dark = ColorManagement.ModifyIntensity(baseColor, 0.75f);
                        
            lightColor = light;
            darkColor = dark;
            color = baseColor;
        }

        private void UpdateColors()
        {
            // All three colours use the same CurrentStep/MaximumStep fraction, so they stay in
            // step with each other.
            pColor = AnimationEffects.GetTransitionColor(pStartColor, pEndColor, CurrentStep, MaximumStep);
            pLightColor = AnimationEffects.GetTransitionColor(pStartLightColor, pEndLightColor, CurrentStep, MaximumStep);
            pDarkColor = AnimationEffects.GetTransitionColor(pStartDarkColor, pEndDarkColor, CurrentStep, MaximumStep);
        }        

        #endregion
    }
}
