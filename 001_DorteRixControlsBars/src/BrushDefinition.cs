/*
 * Describes a background fill: two colours with opacities, a fade direction, a gradient style and
 * alternate "hot" colours. Each colour pair feeds one SimpleColorTransitionEffect: Color/HotColor
 * drive pColorEffect and FadeColor/HotFadeColor drive pFadeColorEffect. The setters keep those
 * effect endpoints in step and raise PropertyChanged. GoHot and GoCold aim the effects at one end
 * and queue them on the Animator with the current Bounds. ConstructBrush then paints from the
 * effects' current colours, so InitialiseAnimationSupport must have built the effects (both
 * constructors do) before any setter or brush call.
 */
#region Imported Types

using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.ComponentModel;
using System.Drawing.Design;

#endregion

namespace DorteRix.Controls.Bars
{
	/// <summary>
	/// The TypeConverter attribute routes designer and property-grid conversion of instances
	/// through BrushDefinitionTypeConverter.
	/// </summary>
	[Serializable()]
		[TypeConverter(typeof(BrushDefinitionTypeConverter))]
	public class BrushDefinition : INotifyPropertyChanged
	{
		// Fields...
		BrushStyle pBrushStyle;
		Color pColor;
		int pColorOpacity;
		Color pFadeColor;
		int pFadeColorOpacity;
		FadeDirection pFadeDirection;
		Color pHotColor;
		int pHotColorOpacity = 255;
		Color pHotFadeColor;
		int pHotFadeColorOpacity = 255;

		#region Construction

		/// <summary>
		/// These defaults match the DefaultValue attributes below (Solid, Empty colours, opacity
		/// 255, fade N), so a designer sees a fresh instance as unchanged. Empty colours also make
		/// GoHot and GoCold skip the matching effect.
		/// </summary>
		internal BrushDefinition()
		{
			// Ensure all properties set to initial values...
			pBrushStyle = BrushStyle.Solid;
			pColor      = Color.Empty;
			pColorOpacity		= 255;
			pFadeDirection		= FadeDirection.N;
			pFadeColor			= Color.Empty;
			pFadeColorOpacity	= 255;
			pFadeDirection		= FadeDirection.N;
			pHotColor			= Color.Empty;
			pHotColorOpacity	= 255;
			pHotFadeColor		= Color.Empty;
			pHotFadeColorOpacity = 255;

			// Must run after the fields are set, because it copies the current property values
			// into newly built effects; no animator is attached at this point.
			InitialiseAnimationSupport(null);
		}

		/// <summary>
		/// Every argument is stored as given: the opacities do not pass through
		/// ColorManagement.ClipOpacity here, unlike in the ColorOpacity and FadeColorOpacity
		/// setters.
		/// </summary>
		public BrushDefinition(BrushStyle brushStyle, Color color, int colorOpacity, Color fadeColor, int fadeColorOpacity, FadeDirection fadeDirection, Color hotColor, int hotColorOpacity, Color hotFadeColor, int hotFadeColorOpacity)
		{
			pBrushStyle			= brushStyle;
			pColor				= color;
			pColorOpacity		= colorOpacity;
			pFadeColor			= fadeColor;
			pFadeColorOpacity	= fadeColorOpacity;
			pFadeDirection		= fadeDirection;
			pHotColor			= hotColor;
			pHotColorOpacity	= hotColorOpacity;
			pHotFadeColor		= hotFadeColor;
			pHotFadeColorOpacity = hotFadeColorOpacity;

			// Runs last for the same reason as in the internal constructor: the effects are seeded
			// from the fields just assigned.
			InitialiseAnimationSupport(null);
		}

		#endregion

		#region Properties

		[Description("Sets how Color and FadeColor combine to produce the background.")]
		[DefaultValue(BrushStyle.Solid)]
		public BrushStyle BrushStyle
		{
			get { return pBrushStyle; }
			set
			{
				pBrushStyle = value;
				RaisePropertyChanged("BrushStyle");
			}
		}


		[Description("The colour of the background.")]
		[DefaultValue(typeof(Color), "null")]
		public Color Color
		{
			get { return pColor; }
			set
			{
				pColor = value;
				// Color is the start (cold) end of the colour effect, and painting reads that
				// effect's current colour rather than this field, so the effect has to be updated
				// here as well.
				pColorEffect.StartColor = pColor;
				RaisePropertyChanged("Color");
			}
		}

		[Description("The opacity of the Color.")]
		[DefaultValue(255)]
		public int ColorOpacity
		{
			get { return pColorOpacity; }
			set
			{
				// The stored value is the clipped one, so the getter can return something other
				// than what was assigned.
				pColorOpacity = ColorManagement.ClipOpacity(value);
				pColorEffect.StartOpacity = pColorOpacity;
				RaisePropertyChanged("ColorOpacity");
			}
		}

		[Description("The second colour for two-tone backgrounds.")]
		[DefaultValue(typeof(Color), "null")]
		public Color FadeColor
		{
			get { return pFadeColor; }
			set
			{
				pFadeColor = value;
				pFadeColorEffect.StartColor = pFadeColor;
				RaisePropertyChanged("FadeColor");
			}
		}

		[Description("The opacity of the FadeColor.")]
		[DefaultValue(255)]
		public int FadeColorOpacity
		{
			get { return pFadeColorOpacity; }
			set
			{
				pFadeColorOpacity = ColorManagement.ClipOpacity(value);
				pFadeColorEffect.StartOpacity = pFadeColorOpacity;
				RaisePropertyChanged("FadeColorOpacity");
			}
		}

		[Editor(typeof(FadeDirectionTypeEditor), typeof(UITypeEditor))]
		[Description("The direction of the fade from Color to FadeColor.")]
		[DefaultValue(FadeDirection.N)]
		public FadeDirection FadeDirection
		{
			get { return pFadeDirection; }
			set
			{
				pFadeDirection = value;
				RaisePropertyChanged("FadeDirection");
			}
		}

		[Description("The colour of the background when the item is hot.")]
		[DefaultValue(typeof(Color), "null")]
		public Color HotColor
		{
			get { return pHotColor; }
			set
			{
				pHotColor = value;
				// HotColor is the end of the same effect that Color starts, so one effect carries
				// the transition between the cold and hot background.
				pColorEffect.EndColor = pHotColor;
				RaisePropertyChanged("HotColor");
			}
		}

		[Description("The opacity of the HotColor.")]
		[DefaultValue(255)]
		public int HotColorOpacity
		{
			get { return pHotColorOpacity; }
			set
			{
				// The value becomes the end opacity of the colour effect, paired with HotColor.
				pHotColorOpacity = value;
				pColorEffect.EndOpacity = pHotColorOpacity;
				RaisePropertyChanged("HotColorOpacity");
			}
		}

		[Description("The second colour for two-tone backgrounds, when the item is hot.")]
		[DefaultValue(typeof(Color), "null")]
		public Color HotFadeColor
		{
			get { return pHotFadeColor; }
			set
			{
				pHotFadeColor = value;
				// HotFadeColor ends the second effect, whose start is FadeColor; the two effects
				// run side by side for two-tone styles.
				pFadeColorEffect.EndColor = pHotFadeColor;
				RaisePropertyChanged("HotFadeColor");
			}
		}

		[Description("The opacity of the HotFadeColor.")]
		[DefaultValue(255)]
		public int HotFadeColorOpacity
		{
			get { return pHotFadeColorOpacity; }
			set
			{
				pHotFadeColorOpacity = value;
				pFadeColorEffect.EndOpacity = pHotFadeColorOpacity;
				RaisePropertyChanged("HotFadeColorOpacity");
			}
		}

		/// <summary>
		/// The event's backing field is excluded from serialization, so handlers are not carried
		/// along with the data.
		/// </summary>
		[Description("Occurs when a BrushDefinition property is set.")]
		[field: NonSerialized]
		public event PropertyChangedEventHandler PropertyChanged;

		#endregion

		#region Private Stuff

		/// <summary>
		/// The effects hold the live, possibly mid-transition colour state that ConstructBrush
		/// paints from.
		/// </summary>
		[NonSerialized]
		SimpleColorTransitionEffect pColorEffect;
		[NonSerialized]
		SimpleColorTransitionEffect pFadeColorEffect;
		[NonSerialized]
		Animator pAnimator = null;

		/// <summary>
		/// Besides sizing the brush, a new rectangle is passed to the animator for both effects so
		/// running transitions target the new area.
		/// </summary>
		internal Rectangle Bounds
		{
			get { return pBounds; }
			set
			{
				pBounds = value;
				pAnimator.UpdateAnimationEffectBounds(pColorEffect, value);
				pAnimator.UpdateAnimationEffectBounds(pFadeColorEffect, value);
			}
		}

		Rectangle pBounds;

		/// <summary>
		/// Only effects with a non-empty hot colour are retargeted, so an Empty hot colour leaves
		/// that part of the fill at its current colour. When animate is false, End() is called on
		/// the effect before it is queued.
		/// </summary>
		internal void GoHot(bool animate)
		{
			if (this.HotColor != Color.Empty)
			{
				pColorEffect.ToEndColor();
				if (!animate) pColorEffect.End();
				pAnimator.AddAnimationEffect(new GraphicsItemEffect(this.Bounds, pColorEffect));
			}
			
			if (this.HotFadeColor != Color.Empty)
			{
				pFadeColorEffect.ToEndColor();
				if (!animate) pFadeColorEffect.End();
				pAnimator.AddAnimationEffect(new GraphicsItemEffect(this.Bounds, pFadeColorEffect));
			}
		}

		/// <summary>
		/// Mirror of GoHot: it checks the cold colours and sends each effect back toward its start
		/// colour.
		/// </summary>
		internal void GoCold(bool animate)
		{
			if (this.Color != Color.Empty)
			{
				pColorEffect.ToStartColor();
				if (!animate) pColorEffect.End();
				pAnimator.AddAnimationEffect(new GraphicsItemEffect(this.Bounds, pColorEffect));
			}
			
			if (this.FadeColor != Color.Empty)
			{
				pFadeColorEffect.ToStartColor();
				if (!animate) pFadeColorEffect.End();
				pAnimator.AddAnimationEffect(new GraphicsItemEffect(this.Bounds, pFadeColorEffect));
			}
		}

		/// <summary>
		/// Solid uses only the colour effect. Every other style builds a LinearGradientBrush from
		/// the colour effect to the fade effect, and its Blend factors give the share of the fade
		/// colour at each position along the gradient. A BrushStyle with no case returns null. The
		/// caller receives a new Brush each call.
		/// </summary>
		internal Brush ConstructBrush(bool rotate)
		{
			Brush theBrush = null;
			Blend blend = null;
			float edge = CalculateEdgeDimension(rotate);
			Rectangle bounds = this.Bounds;
			bounds.Inflate(1, 1); // Make bounds Inflate by 1 pixel in each direction to work round rounding errors.
		
			float angle = GetFadeAngle();

			// If we're vertical and rotated, flip the direction around 90 degrees...
			if (rotate)
				angle = angle + 90f;

			switch (this.BrushStyle)
			{
				case BrushStyle.Solid:
					theBrush = new SolidBrush(pColorEffect.CurrentColor);
					break;

				case BrushStyle.Linear:
					theBrush = new LinearGradientBrush(bounds, pColorEffect.CurrentColor, this.pFadeColorEffect.CurrentColor, angle);
					break;

				// Factors 0,1,1,0 put the fade colour across the middle and ramp back to Color
				// over one edge fraction at each end. For example, N with height 40 gives edge
				// 0.2, so the positions are 0, 0.2, 0.8 and 1.
				case BrushStyle.Exterior:
					LinearGradientBrush exteriorBrush = new LinearGradientBrush(bounds, pColorEffect.CurrentColor,
						this.pFadeColorEffect.CurrentColor, angle);
					blend = new Blend();
					blend.Factors = new float[]{0f, 1f, 1f, 0f};
					blend.Positions = new float[] {0f, edge, 1f - edge, 1f};
					exteriorBrush.Blend = blend;
					theBrush = exteriorBrush;
					break;

				// Color holds for most of the length and only the final edge fraction (about 8
				// pixels) blends into the fade colour.
				case BrushStyle.Edge:
					LinearGradientBrush edgeBrush = new LinearGradientBrush(bounds, pColorEffect.CurrentColor, this.pFadeColorEffect.CurrentColor, angle);
					blend = new Blend();
					blend.Factors = new float[]{0, 0, 1};
					blend.Positions = new float[]{0, 1f-edge, 1};
					edgeBrush.Blend = blend;
					theBrush = edgeBrush;
					break;

				// The fade colour ramps up by 20%, holds until 40%, then eases back to Color by
				// the far end.
				case BrushStyle.StreakyQuarter:
					LinearGradientBrush streakyBrush = new LinearGradientBrush(bounds, pColorEffect.CurrentColor, this.pFadeColorEffect.CurrentColor, angle);
					
					blend = new Blend();
					blend.Factors = new float[]{0f, 1f, 1f, 0f};
					blend.Positions = new float[]{0f, .2f, .4f, 1f};
					streakyBrush.Blend = blend;
					theBrush = streakyBrush;
					break;

				// Same shape as StreakyQuarter, but the fade-colour band sits between 70% and 80%.
				case BrushStyle.Streaky3Quarters:
					LinearGradientBrush streakyBrush3Quarter = new LinearGradientBrush(bounds, pColorEffect.CurrentColor, this.pFadeColorEffect.CurrentColor, angle);
					
					blend = new Blend();
					blend.Factors = new float[]{0f, 1f, 1f, 0f};
					blend.Positions = new float[]{0f, .7f, .8f, 1f};
					streakyBrush3Quarter.Blend = blend;
					theBrush = streakyBrush3Quarter;
					break;

				// The jump from 0.6 to 1 between positions 0.4 and 0.41 gives a near-hard line
				// across the fill. After it, the fade colour drops to half at 85% and back to
				// Color at the end.
				case BrushStyle.Vista:
					LinearGradientBrush vista = new LinearGradientBrush(bounds, pColorEffect.CurrentColor, pFadeColorEffect.CurrentColor, angle);
					blend = new Blend();
					blend.Factors = new float[]{0, 0.6f, 1, 0.5f, 0};
					blend.Positions = new float[]{0f, 0.4f, 0.41f, 0.85f, 1};
					vista.Blend = blend;
					theBrush = vista;
					break;
                    
				// The near-coincident positions 0.33/0.34 and 0.6/0.61 create two sharp steps,
				// giving banded segments rather than a smooth fade.
				case BrushStyle.Modern:
					LinearGradientBrush modern = new LinearGradientBrush(bounds, pColorEffect.CurrentColor, pFadeColorEffect.CurrentColor, angle);
					blend = new Blend();
					blend.Factors = new float[]{0, 0.4f, 0.5f, 0.5f, 0.9f, 1, 0};
					blend.Positions = new float[]{0f, 0.33f, 0.34f, 0.6f, 0.61f, 0.85f, 1};
					modern.Blend = blend;
					theBrush = modern;
					break;

				// The fade colour peaks at the midpoint and both ends show Color.
				case BrushStyle.Office2007:
					LinearGradientBrush office2007 = new LinearGradientBrush(bounds, pColorEffect.CurrentColor, pFadeColorEffect.CurrentColor, angle);
					blend = new Blend();
					blend.Factors = new float[]{0, 1, 0};
					blend.Positions = new float[]{0, 0.5f, 1};
					office2007.Blend = blend;
					theBrush = office2007;
					break;
			}

			return theBrush;
		}

		/// <summary>
		/// Converts 8 pixels into a fraction of the gradient length. The length is the height for
		/// N/S, the width for E/W and width plus height for diagonals, and rotation swaps width and
		/// height. For example, a 100 by 20 diagonal gives 8/120 ≈ 0.067.
		/// </summary>
		float CalculateEdgeDimension(bool rotate)
		{
			int edgeLength = 0;
			
			// If we're vertical and rotated, flip the direction around 90 degrees...
			if (rotate)
			{
				if (FadeDirection == FadeDirection.N || FadeDirection == FadeDirection.S) edgeLength = this.Bounds.Width;
				else if (FadeDirection == FadeDirection.E || FadeDirection == FadeDirection.W) edgeLength = this.Bounds.Height;
				else edgeLength = this.Bounds.Width + this.Bounds.Height;
			}
			else
			{
				if (FadeDirection == FadeDirection.N || FadeDirection == FadeDirection.S) edgeLength = this.Bounds.Height;
				else if (FadeDirection == FadeDirection.E || FadeDirection == FadeDirection.W) edgeLength = this.Bounds.Width;
				else edgeLength = this.Bounds.Width + this.Bounds.Height;
			}

			return 8f/edgeLength;
		}

		/// <summary>
		/// Maps the compass direction to the angle LinearGradientBrush takes, measured clockwise
		/// from the x axis with y pointing down, so S is 90 and N is 270.
		/// </summary>
		float GetFadeAngle()
		{
			float angle = 0f;
			switch (this.FadeDirection)
			{
				case FadeDirection.E:	angle = 0;		break;
				case FadeDirection.SE:	angle = 45f;	break;
				case FadeDirection.S:	angle = 90f;	break;
				case FadeDirection.SW:	angle = 135f;	break;
				case FadeDirection.W:	angle = 180f;	break;
				case FadeDirection.NW:	angle = 225f;	break;
				case FadeDirection.N:	angle = 270f;	break;
				case FadeDirection.NE:	angle = 315f;	break;
			}
			return angle;
		}

		/// <summary>
		/// Does nothing when there are no subscribers; the name passed matches the property that
		/// changed.
		/// </summary>
		void RaisePropertyChanged(string name)
		{
			if (PropertyChanged != null)
			{
				PropertyChangedEventArgs args = new PropertyChangedEventArgs(name);
				PropertyChanged(this, args);
			}
		}

		/// <summary>
		/// Replaces both effects with new ones seeded from the current properties, so any progress
		/// held by earlier effects is dropped. The constructors pass null; calling again with an
		/// animator attaches one while resetting the effects.
		/// </summary>
		internal void InitialiseAnimationSupport(Animator animator)
		{
			pAnimator = animator;
			pColorEffect = new SimpleColorTransitionEffect(20);
			pFadeColorEffect = new SimpleColorTransitionEffect(20);

			pColorEffect.StartColor = this.Color;
			pColorEffect.EndColor = this.HotColor;
			pColorEffect.StartOpacity = this.ColorOpacity;
			pColorEffect.EndOpacity = this.HotColorOpacity;

			pFadeColorEffect.StartColor = this.FadeColor;
			pFadeColorEffect.EndColor = this.HotFadeColor;
			pFadeColorEffect.StartOpacity = this.FadeColorOpacity;
			pFadeColorEffect.EndOpacity = this.HotFadeColorOpacity;
		}

		#endregion
	}
}
