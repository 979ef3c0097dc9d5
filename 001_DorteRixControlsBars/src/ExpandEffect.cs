/*
 * Animates a rectangle growing around its center, in up to eight steps, to at most 15% of its size
 * on each side. Setting Expand moves one step at once; callers then call Step until it returns
 * false or IsFinished is true. Setting Rectangle recomputes the grown rectangle for the current
 * step.
 */
using System;
using System.Drawing;

namespace DorteRix.Controls.Bars
{
	internal class ExpandEffect : IEffect
	{
		public const int MaximumStep = 8;
		public const float Factor = 0.15f;

		private Boolean pExpand;
		private Rectangle pRectangle;
		private int pStep;
		private Rectangle pExpandedRectangle;

		public Boolean IsFinished
		{
			// Finished when the step count has reached the end that matches the current direction.
			get { return Expand && pStep == MaximumStep || !Expand && pStep == 0; }
		}

		public Boolean Expand
		{
			get { return pExpand; }
			set { pExpand = value; Step(); }
		}

		public Rectangle Rectangle
		{
			get { return pRectangle; }
			set { pRectangle = value; UpdateRectangle(); }
		}

		public Rectangle ExpandedRectangle
		{
			get { return pExpandedRectangle; }
		}

		public static Size GetExpansion(Size size)
		{
			Single xInflation = size.Width * Factor,
				yInflation = size.Height * Factor;

			// Total growth at the last step, both sides together: a width of 100 gives ceil(15) =
			// 15 per side, so 30.
			return new Size(2 * (int) Math.Ceiling(xInflation), 2 * (int) Math.Ceiling(yInflation));
		}

		public ExpandEffect()
		{
			pRectangle = Rectangle.Empty;
			pExpand = false;
			pStep = 0;
		}

		public Boolean Step()
		{
			int maximumStep = pExpand ? MaximumStep : 0;
			if (pStep == maximumStep)
				return false;

			if (pExpand)
			{ if (pStep < MaximumStep) { pStep++; UpdateRectangle(); } }
			else
			{ if (pStep > 0) { pStep--; UpdateRectangle(); } }

			return true;
		}

		public void FastForward()
		{
			// Jumps to the middle step, 4, in either direction.
			pStep = MaximumStep / 2;
			UpdateRectangle();
		}
		public void End()
		{
			if (pExpand)
				pStep = MaximumStep;
			else pStep = 0;
			UpdateRectangle();
		}

		private void Reset()
		{
			if (pExpand)
				pStep = MaximumStep;
			else pStep = 0;
			UpdateRectangle();
		}

		private void UpdateRectangle()
		{
			// At step 4 the factor is 0.075, so a width of 100 grows by ceil(7.5) = 8 per side and
			// becomes 116.
			Single factor = Factor * pStep / MaximumStep;

			pExpandedRectangle = pRectangle;

			int inflationX = (int) Math.Ceiling(factor * pRectangle.Width),
				inflationY = (int) Math.Ceiling(factor * pRectangle.Height);

			pExpandedRectangle.Inflate(inflationX, inflationY);
		}
	}
}
