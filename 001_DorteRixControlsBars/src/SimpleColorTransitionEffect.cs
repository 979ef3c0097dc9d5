using System.Drawing;
using System.Timers;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Animates a color from a starting color to an ending color.
    /// </summary>
    /// <remarks>
    /// Stepped manually by calling Step. ToStartColor and ToEndColor set the
    /// direction of the steps; FastForward and End move the current step
    /// towards the target.
    /// </remarks>
    internal class SimpleColorTransitionEffect : IEffect
    {
        private Color pCurrentColor;
        private Color pStartColor;
        private Color pEndColor;
        private int pStartOpacity = 255;
        private int pEndOpacity = 255;
        private bool pToEnd;
        /// <summary>
        /// Starts at 0 with the target on the start colour. Step and End keep it within
        /// 0..pNumberOfSteps. CurrentColor stays Color.Empty until a setter or a step recalculates
        /// it.
        /// </summary>
        private int pCurrentStep;
        private int pNumberOfSteps;

        #region IEffect Members

        /// <summary>
        /// Returns true when the effect has reached it's starting or ending color.
        /// </summary>
        public bool IsFinished
        {
            get
            {
                // Only the current direction's target counts; reaching the other end does not
                // finish the effect.
                if (pToEnd)
                    return pCurrentStep == pNumberOfSteps;
                else
                    return pCurrentStep == 0;
            }
        }

        #endregion

        public Color CurrentColor
        {
            get
            {
                return pCurrentColor;
            }
        }

        public Color StartColor
        {
            get
            {
                return pStartColor;
            }
            set
            {
                pStartColor = value;
                UpdateColor();
            }
        }

        public Color EndColor
        {
            get
            {
                return pEndColor;
            }
            set
            {
                pEndColor = value;
                UpdateColor();
            }
        }

        public int StartOpacity
        {
            get
            {
                return pStartOpacity;
            }
            set
            {
                pStartOpacity = value;
                UpdateColor();
            }
        }

        public int EndOpacity
        {
            get
            {
                return pEndOpacity;
            }
            set
            {
                pEndOpacity = value;
                UpdateColor();
            }
        }

        public SimpleColorTransitionEffect(int numberOfSteps)
        {
            pNumberOfSteps = numberOfSteps;
        }

        /// <summary>
        /// Sets the step target to the starting color.
        /// </summary>
        public void ToStartColor()
        {
            pToEnd = false;
        }

        /// <summary>
        /// Sets the step target to the ending color.
        /// </summary>
        public void ToEndColor()
        {
            pToEnd = true;
        }

        /// <summary>
        /// Performs a step.
        /// </summary>
        /// <returns>True unless the starting or ending color has been reached.</returns>
        public bool Step()
        {
            if (pToEnd)
            {
                // At the target, Step returns false and leaves the colour unchanged.
                if (pCurrentStep == pNumberOfSteps)
                    return false;
                else
                    pCurrentStep++;
            }
            else
            {
                if (pCurrentStep == 0)
                    return false;
                else
                    pCurrentStep--;
            }

            UpdateColor();
            return true;
        }

        /// <summary>
        /// Fast forwards the current step half the way to the target.
        /// </summary>
        public void FastForward()
        {
            if (pToEnd)
                pCurrentStep += (pNumberOfSteps - pCurrentStep) / 2;
            else
                pCurrentStep -= pCurrentStep / 2;

            UpdateColor();
        }

        /// <summary>
        /// Sets the current step to the target
        /// </summary>
        public void End()
        {
            if (pToEnd)
                pCurrentStep = pNumberOfSteps;
            else
                pCurrentStep = 0;

            UpdateColor();
        }

        private void UpdateColor()
        {
            Color color = AnimationEffects.GetTransitionColor(pStartColor, pEndColor, pCurrentStep, pNumberOfSteps);

            // The opacity properties scale each colour's own alpha. For example, StartOpacity 128
            // with an alpha of 255 gives 128.
            int opacityStart = StartOpacity * StartColor.A / 255;
            int opacityEnd = EndOpacity * EndColor.A / 255;

            int opacity = AnimationEffects.GetTransitionOpacity(opacityStart, opacityEnd, pCurrentStep, pNumberOfSteps);

            // RGB comes from the colour transition, but alpha is replaced by the separately
            // interpolated opacity.
            pCurrentColor = Color.FromArgb(opacity, color.R, color.G, color.B);
        }
    }
}
