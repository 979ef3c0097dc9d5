/*
 * Drives timed repaints of item effects on one control. AddAnimationEffect registers a
 * GraphicsItemEffect and starts a WinForms timer. Each tick advances every registered effect by
 * one Step and invalidates its area. The timer stops once a tick finds no effect still running.
 * UpdateAnimationEffectBounds lets the owner move the repainted area of an effect that is still
 * running.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
	internal class Animator
	{
        /// <summary>
        /// Running effects, with at most one entry per IEffect, because AddAnimationEffect replaces
        /// an entry whose ItemEffect is the same object.
        /// </summary>
        private List<GraphicsItemEffect> pAnimatedItems = new List<GraphicsItemEffect>();
        private Control pControl ;
        private Timer pAnimationTimer;

		public Animator(Control control, Int32 interval)
		{
            pControl = control;
            pAnimationTimer = new Timer();
            pAnimationTimer.Interval = interval;
            pAnimationTimer.Tick += new EventHandler(OnAnimationTick);
        }

        public void AddAnimationEffect(GraphicsItemEffect animationEffect)
        {
            // An effect that has already finished is not queued. Its area, grown by one pixel on
            // each side, is repainted once so its final state shows; for example, bounds
            // (5,5,10,10) become (4,4,12,12).
            if (animationEffect.ItemEffect.IsFinished)
            {
                Rectangle b = animationEffect.Bounds;
                b.Inflate(1, 1);
                pControl.Invalidate(b);
                return;
            }

            bool added = false;
            for (int i = 0; i < pAnimatedItems.Count; i++)
            {
                GraphicsItemEffect itemEffect = pAnimatedItems[i];

                // Adding the same IEffect again swaps in the new wrapper, so its newer bounds are
                // used and the effect is not stepped twice per tick.
                if (itemEffect.ItemEffect == animationEffect.ItemEffect)
                {
                    pAnimatedItems[i] = animationEffect;
                    added = true;
                    break;
                }
            }

            if (!added)
                pAnimatedItems.Add(animationEffect);

            // Starting a timer that is already running leaves it running, so repeated calls are
            // harmless.
            pAnimationTimer.Start();
        }

        /// <summary>
        /// Updates the bounds of the GraphicsItemEffect, so that the control will be correctly invalidated.
        /// </summary>
        /// <param name="effect">The IEffect whose bounds are to be updated.</param>
        /// <param name="newBounds">The new bounds of the GraphicsItemEffect.</param>
        public void UpdateAnimationEffectBounds(IEffect effect, Rectangle newBounds)
        {
            foreach (GraphicsItemEffect gie in pAnimatedItems)
            {
                // Only the first entry for the effect is updated. Nothing happens if the effect is
                // not registered, for example after it finished and was removed.
                if (gie.ItemEffect == effect)
                {
                    gie.Bounds = newBounds;
                    return;
                }
            }
        }

        private void OnAnimationTick(object sender, EventArgs e)
        {
            try
            {
                bool allFinished = true;

                // Finished items are collected here and removed after the loop, because removing
                // them from pAnimatedItems inside the foreach would break its enumerator.
                List<GraphicsItemEffect> itemsToRemove = new List<GraphicsItemEffect>();
                foreach (GraphicsItemEffect itemEffect in pAnimatedItems)
                {
                    // Step returns true while the effect still has frames left, and only those
                    // areas are invalidated; false means child controls are not repainted.
                    if (itemEffect.ItemEffect.Step())
                    {
                        allFinished = false;
                        Rectangle b = itemEffect.Bounds;
                        b.Inflate(1, 1);
                        pControl.Invalidate(b, false);
                    }
                    else
                    {
                        itemsToRemove.Add(itemEffect);
                    }
                }

                // remove the finished items
                foreach (GraphicsItemEffect finishedItem in itemsToRemove)
                {
                    pAnimatedItems.Remove(finishedItem);
                }

                // This is also true on an empty list, so the timer stops until the next
                // AddAnimationEffect.
                if (allFinished)
                {
                    pAnimationTimer.Stop();
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }
	}
}
