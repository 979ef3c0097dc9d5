/*
 * A WinForms panel that paints a stack of layers: an outer edge, a rounded border drawn as one
 * flat stroke or a raised/lowered pair, a client background, stripes, a watermark, an animated
 * image, a title cell set into the border, aligned text and a static image on top. Most property
 * setters store the value and call OnPropertyChanged, which requests layout. OnLayout then runs
 * UpdatePanel to rebuild the cached drawing objects and rectangles, refreshes the three image
 * locators and invalidates, so OnPaint only draws what layout cached, back to front. The
 * pInitialised flag gates all of this: it is false during construction and between BeginInit and
 * EndInit, and while it is false layout does nothing and painting fills red. EndInit picks the
 * file or predefined picture of each ImageSource, starts the animation timer when a GIF is
 * present, and, under a borderless parent form, subclasses that form so hit tests over the title
 * cell are answered specially.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.IO;

using DorteRix.Common.Licensing;
using Debug = System.Diagnostics.Debug;

namespace DorteRix.Controls.Bars
{	
	#region SuperPanel
	/// <summary>
	/// The license provider named here is the one LicenseManager.Validate consults in the
	/// constructor and in InitializeLicense. A null license makes OnPaint fill the whole panel red
	/// at design time.
	/// </summary>
	[Designer(typeof(SuperPanelDesigner))]
	[LicenseProvider(typeof(ButtonsAndBarsLicenseProvider))]
    [ProductInformation("ICBARS", "070401")]
	[Description("A panel with 3D edge, border, gradient background, image, animated GIF and watermark.")]
	public class SuperPanel : Panel, ISupportInitialize
	{
		#region Members

		#region Public Property Members
		/// <summary>
		/// Stored in its own field; the getter and setter do not go through base.Text. OnPaint
		/// draws this value into pTextRect with the control's Font and ForeColor, and an empty or
		/// null value draws nothing.
		/// </summary>
		[Browsable(true)]
		[Description("The text displayed on the panel.")]
		[DefaultValue("")]
		[Category("Appearance")]
		public override string Text
		{
			get { return pText; }
			set
			{
				pText = value;
				OnPropertyChanged("Text", value);
			}
		}

		/// <summary>
		/// UpdatePanel turns this into a StringFormat on every layout pass. The four corner
		/// alignments also shrink pTextRect by an indent derived from Rounding, so the text keeps
		/// clear of the rounded corners.
		/// </summary>
		[Category("Appearance")]
		[Browsable(true)]
		[DefaultValue(ContentAlignment.MiddleCenter)]
		[StyleProperty]
		[Description("The location of the text in the client area of the panel.")]
		public ContentAlignment TextAlignment
		{
			get { return pTextAlignment; }
			set
			{
				pTextAlignment = value;
				OnPropertyChanged("TextAlignment", value);
			}
		}

		/// <summary>
		/// Sets one radius and copies it into all four RoundingCorners. Layout draws with the
		/// per-corner values. pRounding itself only limits the text indent in UpdatePanel.
		/// </summary>
		[Browsable(true)]
		[Category("Background")]
		[DefaultValue(10)]
		[RefreshProperties(RefreshProperties.Repaint)]
		[StyleProperty]
		[Description("The radius, in pixels, of the panel corners.")]
		public int Rounding
		{
			get { return pRounding; }
			set
			{
				pRounding = value;
				// Keeps RoundingCorners in step with this value. Assigning RoundingCorners does
				// not write back to pRounding, so the two can hold different values.
				pRoundingCorners.SetAll(value);
				OnPropertyChanged("Rounding", value);
			}
		}

		/// <summary>
		/// A null assignment is replaced by a new Rounding, so layout code can read the corners
		/// without null checks. The parent is attached after that replacement, so the attached
		/// object is always the stored one.
		/// </summary>
		[Browsable(true)]
		[RefreshProperties(RefreshProperties.Repaint)]
		[StyleProperty]
		[Category("Background")]
		[Description("The radius, in pixels, of the panel corners.")]
		public Rounding RoundingCorners
		{
			get { return pRoundingCorners; }
			set
			{
				if (value != null)
					pRoundingCorners = value;
				else
					pRoundingCorners = new Rounding();
				((IChildProperty)pRoundingCorners).AttachParent(this);
				// The value passed on may still be null. OnPropertyChanged ignores both arguments
				// anyway.
				OnPropertyChanged("RoundingCorners", value);
			}
		}

		/// <summary>
		/// Designer reset hook, found by the Reset-plus-property-name convention. It sets 10 on
		/// each corner, the same as pRounding's initializer. It goes through the setter so the
		/// parent is attached and layout is requested.
		/// </summary>
		private void ResetRoundingCorners()
		{
			Rounding nCorners = new Rounding();
			nCorners.TopLeft = 10;
			nCorners.TopRight = 10;
			nCorners.BottomLeft = 10;
			nCorners.BottomRight = 10;
			RoundingCorners = nCorners;
		}

		/// <summary>
		/// Used as the 3D style of pEdgeRectangle. It only shows when an edge rectangle is built,
		/// which needs Background.Type other than None or Edge above zero.
		/// </summary>
		[Category("Background")]
		[Description("The style of the panel edge.")]
		[DefaultValue(BorderType.Flat)]
		[Browsable(true)]
		[StyleProperty]
		public BorderType EdgeStyle
		{
			get { return pEdgeStyle; }
			set
			{
				pEdgeStyle = value;
				OnPropertyChanged("EdgeStyle", value);
			}
		}

		/// <summary>
		/// Width of the outermost stroke. UpdatePanel offsets the edge rectangle by half this width
		/// and then adds the full width to every inset. For example, Edge 4 with zero padding on a
		/// 200x150 client gives an edge rectangle at (2,2) sized 196x146, and everything inside
		/// moves in by 4 on each side.
		/// </summary>
		[Browsable(true)]
		[StyleProperty]
		[Category("Background")]
		[DefaultValue(0)]
		[Description("The width, in pixels, of the panel edge.")]
		public int Edge
		{
			get { return pEdge; }
			set
			{
				pEdge = value;
				OnPropertyChanged("Edge", value);
			}
		}

		/// <summary>
		/// Added to every side after the edge width, so it opens a gap between the edge and the
		/// border strokes. Stripes ignore it unless StripesInClientRegionOnly is set, because the
		/// other stripe branch starts from Padding plus Edge.
		/// </summary>
		[StyleProperty]
		[Browsable(true)]
		[Category("Background")]
		[DefaultValue(0)]
		[Description("The distance, in pixels between the inside of the edge and the outside of the border.")]
		public int ClientMargin
		{
			get { return pClientMargin; }
			set
			{
				pClientMargin = value;
				OnPropertyChanged("ClientMargin", value);
			}
		}

		/// <summary>
		/// Fills the edge rectangle. Its Opacity is also reused for the wide base stroke of the
		/// border in UpdatePanel.
		/// </summary>
		[Browsable(true)]
		[Description("Template used to specify the appearance of the background.")]
		[Category("Background")]
		[StyleProperty]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Background Background
		{
			get { return pBackground; }
			set
			{
				pBackground = value;
				((IChildProperty)pBackground).AttachParent(this);
				OnPropertyChanged("Background", value);
			}
		}		

		/// <summary>
		/// Reset value: type None, transparent colors and opacity 255. With this background an edge
		/// rectangle is only built when Edge is positive.
		/// </summary>
		private void ResetBackground()
		{
			Background bg = new Background();
			bg.Color = Color.Transparent;		
			bg.FadeColor = Color.Transparent;
			bg.Type = BackgroundType.None;
			bg.FadeDirection = FadeDirection.N;
			bg.FadeLocation = BackgroundFadeLocation.Edge;
			bg.FadeGradient = BackgroundFadeGradient.Normal;
			bg.Opacity = 255;
			this.Background = bg;
		}

		/// <summary>
		/// AnimateOn runs the timer when the control is not in design mode or when this flag is
		/// set, so at runtime the flag does not block animation. Setting it to false calls
		/// AnimateOff, which stops the timer in any mode.
		/// </summary>
		[Description("Determines if the Animation is animated at design time. This property has no effect at runtime")]
		[DesignOnly(true)]
		[Category("Design")]
		[DefaultValue(false)]
		[Browsable(true)]
		public bool Animate
		{
			get { return pAnimate; }
			set
			{
				pAnimate = value;
				OnPropertyChanged("Animate", value);
				if (pAnimate)
					AnimateOn();
				else
					AnimateOff();
			}
		}

		[Category("Design")]
		[Description("Specifies if the size and location of the Animation is locked on the designer surface.")]
		[DesignOnly(true)]
		[Browsable(true)]
		[DefaultValue(false)]
		public bool LockAnimation
		{
			get { return pLockAnimation; }
			set { pLockAnimation = value; }
		}

		[DefaultValue(false)]
		[Browsable(true)]
		[DesignOnly(true)]
		[Category("Design")]
		[Description("Specifies if the size and location of the Image is locked on the designer surface.")]
		public bool LockImage
		{
			get { return pLockImage; }
			set { pLockImage = value; }
		}

		[Category("Design")]
		[Description("Specifies if the size and location of the Watermark is locked on the designer surface.")]
		[DesignOnly(true)]
		[Browsable(true)]
		[DefaultValue(false)]
		public bool LockWatermark
		{
			get { return pLockWatermark; }
			set { pLockWatermark = value; }
		}

		/// <summary>
		/// Drawn as pClientRect inside the innermost border stroke. Each corner radius is reduced
		/// by (border width + 1) / 2, rounded down. It is built only when Type is not None.
		/// </summary>
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Category("Foreground")]
		[StyleProperty]
		[Description("The template describing the appearance of the client area background.")]
		public Background ClientBackground
		{
			get { return pClientBackground; }
			set
			{
				pClientBackground = value;
				((IChildProperty)pClientBackground).AttachParent(this);
				OnPropertyChanged("ClientBackground", value);
			}
		}

		/// <summary>
		/// Unlike ResetBackground and ResetStripes, this leaves Opacity at whatever a new
		/// Background holds.
		/// </summary>
		private void ResetClientBackground()
		{
			Background bg = new Background();
			bg.Color = Color.Transparent;		
			bg.FadeColor = Color.Transparent;			
			bg.Type = BackgroundType.None;
			bg.FadeDirection = FadeDirection.N;			
			bg.FadeLocation = BackgroundFadeLocation.Edge;
			bg.FadeGradient = BackgroundFadeGradient.Normal;
			ClientBackground = bg;
		}

		/// <summary>
		/// Flat draws one stroke three border widths wide. Raised and Lowered draw the same wide
		/// stroke plus an outer and an inner 3D stroke of opposite styles. The title cell frame
		/// uses the same style pair.
		/// </summary>
		[Browsable(true)]
		[Category("Foreground")]
		[StyleProperty]
		[DefaultValue(BorderType.Raised)]
		[Description("The style of border, can be None, Raised or Lowered.")]
		public BorderType Border
		{
			get { return pBorder; }
			set
			{
				pBorder = value;
				OnPropertyChanged("Border", value);
			}
		}

		/// <summary>
		/// UpdatePanel maps None, Thin, Medium and Thick to 0, 1, 2 and 3 pixels. Every border
		/// size, including the title frame and title offset, is a multiple of that value, so Thick
		/// triples them all compared with Thin.
		/// </summary>
		[Category("Foreground")]
		[Browsable(true)]
		[DefaultValue(BorderWidth.Thin)]
		[Description("The width of the border, can be None, Thin, Medium or Think.")]
		[StyleProperty]
		public BorderWidth BorderWidth
		{
			get { return pBorderWidth; }
			set
			{
				pBorderWidth = value;
				OnPropertyChanged("BorderWidth", value);
			}
		}

		/// <summary>
		/// There is no DefaultValue attribute, so the designer relies on ResetBorderColor, which
		/// restores SystemColors.Control. This color is used for all border strokes and the title
		/// frame.
		/// </summary>
		[Browsable(true)]
		[StyleProperty]
		[Category("Foreground")]
		[Description("The color of the border.")]
		public Color BorderColor
		{
			get { return pBorderColor; }
			set
			{
				pBorderColor = value;
				OnPropertyChanged("BorderColor", value);
			}
		}

		private void ResetBorderColor()
		{
			BorderColor = SystemColors.Control;
		}

		/// <summary>
		/// Null is replaced by an empty ImageSource, so EndInit can read File and Predefined
		/// without null checks. The bitmap actually drawn is ActualImage, which SetImage and
		/// EndInit assign.
		/// </summary>
		[Browsable(true)]
		[Description("The image displayed on the panel.")]
		[Category("Images")]
		public ImageSource Image
		{
			get { return pImage; }
			set
			{
				if (value != null)
					pImage = value;
				else
					pImage = new ImageSource();
				OnPropertyChanged("Image", value);
			}
		}

		/// <summary>
		/// SetImage finds the matching slot by comparing the sender with pImage by reference, so
		/// Image must be assigned before the call. The call leaves pImageFile false and ActualImage
		/// null.
		/// </summary>
		private void ResetImage()
		{
			ImageSource img = new ImageSource();
			img.AttachPanel(this, false, null);
			Image = img;
			SetImage(Image, false, null);
		}

		/// <summary>
		/// Rectangle.Empty bounds mean the image has not been placed. When the panel is initialised
		/// and an image arrives with empty bounds, the image locator proposes first bounds within
		/// the current client rectangle. Assignments made while pInitialised is false, including
		/// the one in EndInit, skip this step.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Image ActualImage
		{
			get { return pActualImage; }
			set
			{
				pActualImage = value;
                if (pInitialised && pActualImage != null && ImageBounds == Rectangle.Empty)
                {
                    ImageBounds = pImageLocator.CreateNewBounds(WatermarkLocator.ImageType.Image, pActualImage, this.ClientRectangle);
                }
				this.Invalidate();
			}
		}

		/// <summary>
		/// True when the chosen picture is the ImageSource's File rather than its Predefined image.
		/// EndInit uses it to pick which one becomes ActualImage.
		/// </summary>
		[Browsable(false)]
		public bool ImageFile
		{
			get { return pImageFile; }
			set { pImageFile = value; }
		}

		/// <summary>
		/// Resets the image locator before repainting. UpdateImageLocator later either initialises
		/// the locator from these bounds or updates them, depending on the locator's Initialised
		/// state.
		/// </summary>
		[Category("Images")]
		[Browsable(true)]
		[Description("The location and size of the Image on the panel.")]
		public Rectangle ImageBounds
		{
			get { return pImageBounds; }
			set
			{
				pImageBounds = value;
				pImageLocator.Reset();
				this.Invalidate();
			}		
		}

		/// <summary>
		/// Null is replaced by an empty ImageSource, as for Image. The bitmap drawn is
		/// ActualWatermark.
		/// </summary>
		[Browsable(true)]
		[Description("The image displayed as the panel watermark.")]
		[Category("Images")]
		public ImageSource Watermark
		{
			get { return pWatermark; }
			set
			{
				if (value != null)
					pWatermark = value;
				else
					pWatermark = new ImageSource();
				OnPropertyChanged("Watermark", value);
			}
		}

		/// <summary>
		/// As in ResetImage, the source must be stored before SetImage so the reference comparison
		/// finds the watermark slot.
		/// </summary>
		private void ResetWatermark()
		{
			ImageSource watermark = new ImageSource();
			watermark.AttachPanel(this, false, null);
			Watermark = watermark;
			SetImage(Watermark, false, null);
		}

		/// <summary>
		/// Resets the watermark locator so its next update starts from these bounds. OnPaint
		/// stretches the whole watermark bitmap to fit this rectangle.
		/// </summary>
		[Browsable(true)]
		[Category("Images")]
		[Description("The location and size of the Watermark on the panel.")]
		public Rectangle WatermarkBounds
		{
			get { return pWatermarkBounds; }
			set
			{
				pWatermarkBounds = value;
				pWatermarkLocator.Reset();
				this.Invalidate();
			}
		}
		
		/// <summary>
		/// Automatic first placement follows the same rule as ActualImage: it needs pInitialised,
		/// an image and empty bounds.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Image ActualWatermark
		{
			get { return pActualWatermark; }
			set
			{
				pActualWatermark = value;
                if (pInitialised && pActualWatermark != null && WatermarkBounds == Rectangle.Empty)
                {
                    WatermarkBounds = pWatermarkLocator.CreateNewBounds(WatermarkLocator.ImageType.Watermark, pActualWatermark, this.ClientRectangle);
                }
				this.Invalidate();
			}
		}

		/// <summary>
		/// Chooses between the watermark's File and Predefined image in EndInit.
		/// </summary>
		[Browsable(false)]
		public bool WatermarkFile
		{
			get { return pWatermarkFile; }
			set { pWatermarkFile = value; }
		}
		
		/// <summary>
		/// Clipped by ColorManagement.ClipOpacity before storing. UpdatePanel turns it into the
		/// alpha factor of a color matrix: the default 20 gives 20 / 255, about 0.078, so the
		/// watermark draws at roughly 8% of its own alpha.
		/// </summary>
		[Category("Images")]
		[StyleProperty]
		[Browsable(true)]
		[DefaultValue(20)]
		[Description("The opacity of the Watermark where 0 is transparent and 255 opaque.")]
		public int WatermarkOpacity
		{
			get { return pWatermarkOpacity; }
			set
			{
				pWatermarkOpacity = ColorManagement.ClipOpacity(value);
				OnPropertyChanged("WatermarkOpacity", value);
			}
		}

		/// <summary>
		/// Null is replaced by an empty ImageSource. Setting a new animation picture and restarting
		/// the timer go through SetImage.
		/// </summary>
		[Category("Images")]
		[Browsable(true)]
		[Description("The animated GIF displayed on the panel.")]
		public ImageSource Animation
		{
			get { return pAnimation; }
			set
			{
				if (value != null)
					pAnimation = value;
				else
					pAnimation = new ImageSource();
				OnPropertyChanged("Animation", value);
			}
		}

		/// <summary>
		/// Because the image passed is null, SetImage also stops any running timer and clears
		/// pAnimatedImage.
		/// </summary>
		private void ResetAnimation()
		{
			ImageSource animation = new ImageSource();
			animation.AttachPanel(this, false, null);
			Animation = animation;
			SetImage(Animation, false, null);
		}

		/// <summary>
		/// Each timer tick invalidates only this rectangle, so only what lies inside it is
		/// repainted per frame.
		/// </summary>
		[Category("Images")]
		[Browsable(true)]
		[Description("The location and size of the Animation on the panel.")]
		public Rectangle AnimationBounds
		{
			get { return pAnimationBounds; }
			set
			{
				pAnimationBounds = value;
				pAnimationLocator.Reset();
				this.Invalidate();
			}
		}

        /// <summary>
        /// Automatic first placement follows the same rule as ActualImage. Frames are drawn from
        /// pAnimatedImage, not from this property.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public Image ActualAnimation
		{
			get { return pActualAnimation; }
			set
			{
				pActualAnimation = value;
                if (pInitialised && pActualAnimation != null && AnimationBounds == Rectangle.Empty)
                {
                    AnimationBounds = pAnimationLocator.CreateNewBounds(WatermarkLocator.ImageType.Animation, pActualAnimation, this.ClientRectangle);
                }
				this.Invalidate();
			}
		}

		[Browsable(false)]
		public bool AnimationFile
		{
			get { return pAnimationFile; }
			set { pAnimationFile = value; }
		}

		/// <summary>
		/// The default 255 gives an alpha factor of 255 / 255 = 1, so the animation draws
		/// unchanged.
		/// </summary>
		[Category("Images")]
		[DefaultValue(255)]
		[Browsable(true)]
		[Description("The opacity of the Animation where 0 is transparent and 255 opaque.")]
		public int AnimationOpacity
		{
			get { return pAnimationOpacity; }
			set
			{
				pAnimationOpacity = ColorManagement.ClipOpacity(value);
				OnPropertyChanged("AnimationOpacity", value);
			}
		}

		/// <summary>
		/// Read only when the timer is enabled and on each tick through GetDelay, so a change takes
		/// effect from the next frame. The setter requests no layout.
		/// </summary>
		[DefaultValue(AnimationSpeed.Normal)]
		[Browsable(true)]
		[Description("The speed at which the animation is played out on the panel.")]
		[Category("Images")]
		public AnimationSpeed AnimationSpeed
		{
			get { return pAnimationSpeed; }
			set { pAnimationSpeed = value; }	
		}

		/// <summary>
		/// Hides the base property to attach designer attributes and a reset to zero. UpdatePanel
		/// starts every inset from these values, so padding moves the edge, border, stripes and
		/// title inward.
		/// </summary>
		[Category("Layout")]
		[Browsable(true)]
		[Description("The interior spacing of the SuperPanel.")]
		public new Padding Padding
		{
			get { return base.Padding; }
			set { base.Padding = value; }
		}

		private void ResetPadding()
		{
			Padding = new Padding(0,0,0,0);
		}

		/// <summary>
		/// An empty value means no title. No title cell is built, no space is reserved in the
		/// border, and text layout uses the full client bounds.
		/// </summary>
		[Browsable(true)]
		[Description("The text for the title of the panel.")]
		[DefaultValue("")]
		[Category("Title")]
		public string TitleText
		{
			get { return pTitleText; }
			set
			{
				pTitleText = value;
				OnPropertyChanged("TitleText", value);
			}
		}

		/// <summary>
		/// Also sets the title height. UpdatePanel measures TitleText plus two extra characters in
		/// this font and uses the height rounded up.
		/// </summary>
		[Category("Title")]
		[Browsable(true)]
		[Description("The font of the title text.")]
		[StyleProperty]
		public Font TitleFont
		{
			get { return pTitleFont; }
			set
			{
				pTitleFont = value;
				OnPropertyChanged("TitleFont", value);
			}		
		}

		/// <summary>
		/// Writes the field directly rather than through the setter, then requests layout itself.
		/// Arial 10 point bold is the reset value.
		/// </summary>
		private void ResetTitleFont()
		{
			pTitleFont = new Font("Arial", 10.0f, FontStyle.Bold, GraphicsUnit.Point);
			OnPropertyChanged("TitleFont", pTitleFont);
		}

		[StyleProperty]
		[Category("Title")]
		[DefaultValue(typeof(Color), "Black")]
		[Description("Color of the title text.")]
		[Browsable(true)]
		public Color TitleForeColor
		{
			get { return pTitleForeColor; }
			set
			{
				pTitleForeColor = value;
				OnPropertyChanged("TitleForeColor", value);
			}
		}

		/// <summary>
		/// When true, the title cell is as long as the measured text plus six border widths and is
		/// placed along the side by TitlePosition. When false, it spans the whole run between the
		/// corner clearances, and TitlePosition only picks the text alignment inside it.
		/// </summary>
		[DefaultValue(true)]
		[Browsable(true)]
		[StyleProperty]
		[Description("Specify if the title should extend across the entire panel or be set to the length of the title text.")]
		[Category("Title")]
		public bool TitleSizeToContent
		{
			get { return pTitleSizeToContent; }
			set
			{
				pTitleSizeToContent = value;
				OnPropertyChanged("TitleSizeToContent", value);
			}
		}

		/// <summary>
		/// The first word picks the side whose inset grows by half the title height. The second
		/// word picks where along that side the cell sits.
		/// </summary>
		[Category("Title")]
		[DefaultValue(TitlePosition.TopCenter)]
		[Description("The position of the title along the panel border.")]
		[Browsable(true)]
		[StyleProperty]
		public TitlePosition TitlePosition
		{
			get { return pTitlePosition; }
			set
			{
				pTitlePosition = value;
				OnPropertyChanged("TitlePosition", value);
			}
		}

		/// <summary>
		/// When false, the radius of each corner at the two ends of the title's side is kept clear
		/// at that end of the run. When true, only TitleMargin is kept clear.
		/// </summary>
		[Browsable(true)]
		[Description("Specify if the rounding of the relevant corner is taken into consideration when positioning the title.")]
		[DefaultValue(false)]
		[StyleProperty]
		[Category("Title")]
		public bool TitleIgnoreRounding
		{
			get { return pTitleIgnoreRounding; }
			set
			{
				pTitleIgnoreRounding = value;
				OnPropertyChanged("TitleIgnoreRounding", value);
			}
		}

		/// <summary>
		/// Added to both ends of the title run, after any corner radius.
		/// </summary>
		[Category("Title")]
		[Browsable(true)]
		[DefaultValue(0)]
		[StyleProperty]
		[Description("The additional space, in pixels, between the border edge and the start of the title.")]
		public int TitleMargin
		{
			get { return pTitleMargin; }
			set
			{
				pTitleMargin = value;
				OnPropertyChanged("TitleMargin", value);
			}
		}

		/// <summary>
		/// Passed to TextCell3D to fill the title cell. Its Opacity is passed as well.
		/// </summary>
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[StyleProperty]
		[Category("Title")]
		[Description("The template describing the appearance of the title background.")]
		public Background TitleBackground
		{
			get { return pTitleBackground; }
			set
			{
				pTitleBackground = value;
				((IChildProperty)pTitleBackground).AttachParent(this);
				OnPropertyChanged("TitleBackground", value);
			}
		}

		private void ResetTitleBackground()
		{
			Background titleBackground = new Background();
			titleBackground.Color = Color.Transparent;
			titleBackground.FadeColor = Color.Transparent;
			titleBackground.Type = BackgroundType.None;			
			titleBackground.FadeDirection = FadeDirection.N;
			titleBackground.FadeLocation = BackgroundFadeLocation.Edge;
			titleBackground.FadeGradient = BackgroundFadeGradient.Normal;
			TitleBackground = titleBackground;
		}

		/// <summary>
		/// Radius of the title cell's own corners, passed to TextCell3D. It does not depend on the
		/// panel corners.
		/// </summary>
		[Category("Title")]
		[DefaultValue(10)]
		[Description("The radius, in pixles, of the corners of the border surrounding the title.")]
		[Browsable(true)]
		[StyleProperty]
		public int TitleRounding
		{
			get { return pTitleRounding; }
			set
			{
				pTitleRounding = value;
				OnPropertyChanged("TitleRounding", value);
			}
		}

		/// <summary>
		/// Inset of the stripe area from Padding plus Edge, or from the final client insets when
		/// StripesInClientRegionOnly is set.
		/// </summary>
		[Description("The distance in pixels between the inside of the panel edge and the perimeter of the stripes.")]
		[Browsable(true)]
		[DefaultValue(0)]
		[StyleProperty]
		[Category("Stripes")]
		public int StripeMargin
		{
			get { return pStripeMargin; }
			set
			{
				pStripeMargin = value;
				OnPropertyChanged("StripeMargin", value);
			}
		}

		/// <summary>
		/// Passed unchanged to the Stripes drawing object, together with StripeSpace and
		/// StripeOrientation.
		/// </summary>
		[Browsable(true)]
		[StyleProperty]
		[Category("Stripes")]
		[DefaultValue(6)]
		[Description("The width of the stipes in pixels")]
		public int StripeWidth
		{
			get { return pStripeWidth; }
			set
			{
				pStripeWidth = value;
				OnPropertyChanged("StripeWidth", value);
			}
		}

		[Browsable(true)]
		[StyleProperty]
		[Category("Stripes")]
		[DefaultValue(2)]
		[Description("The distance between adjacent stripes in pixels.")]
		public int StripeSpace
		{
			get { return pStripeSpace; }
			set
			{
				pStripeSpace = value;
				OnPropertyChanged("StripeSpace", value);
			}
		}

		[DefaultValue(StripeOrientation.Horizontal)]
		[Browsable(true)]
		[StyleProperty]
		[Category("Stripes")]
		[Description("The orientation of the stripes.")]
		public StripeOrientation StripeOrientation
		{
			get { return pStripeOrientation; }
			set
			{
				pStripeOrientation = value;
				OnPropertyChanged("StripeOrientation", value);
			}
		}

		/// <summary>
		/// Stripes are built only when GraphicsUtilities.IsVisible reports this template visible.
		/// The reset value is type None with transparent colors.
		/// </summary>
		[Category("Stripes")]
		[Description("The template specifying the colour of the stripes drawn on the surface of the panel.")]
		[Browsable(true)]
		[StyleProperty]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Background Stripes
		{
			get { return pStripes; }
			set
			{
				pStripes = value;
				((IChildProperty)pStripes).AttachParent(this);
				OnPropertyChanged("Stripes", value);
			}
		}

		private void ResetStripes()
		{
			Background stripes = new Background();
			stripes.Color = Color.Transparent;		
			stripes.FadeColor = Color.Transparent;			
			stripes.Type = BackgroundType.None;
			stripes.FadeDirection = FadeDirection.N;			
			stripes.FadeLocation = BackgroundFadeLocation.Edge;
			stripes.FadeGradient = BackgroundFadeGradient.Normal;			
			stripes.Opacity = 255;
			Stripes = stripes;
		}

		/// <summary>
		/// Chooses which insets the stripe area starts from; see the stripe block in UpdatePanel.
		/// </summary>
		[Description("Specifies if the stripes are only drawn in the client area.")]
		[DefaultValue(false)]
		[StyleProperty]
		[Category("Stripes")]
		public bool StripesInClientRegionOnly
		{
			get { return pStripesInClientRegionOnly; }
			set
			{
				pStripesInClientRegionOnly = value;
				OnPropertyChanged("StripesInClientRegionOnly", value);
			}
		}
		#endregion

		#region Internal Property Members
		/// <summary>
		/// These three expose the same locator instances that OnLayout updates against the client
		/// bounds.
		/// </summary>
		internal WatermarkLocator AnimationLocator
		{
			get { return pAnimationLocator; }
		}

		internal WatermarkLocator ImageLocator
		{
			get { return pImageLocator; }
		}

		internal WatermarkLocator WatermarkLocator
		{
			get { return pWatermarkLocator; }
		}

		/// <summary>
		/// Setting it replaces the license that Dispose later disposes. A null license makes
		/// OnPaint fill the panel red in design mode.
		/// </summary>
		internal DorteRixLicense License
		{
			get { return pLicense; }
			set { pLicense = value; }
		}
		#endregion
		
		#region Private/Internal Property Members

		private const int IMAGE_MARGIN = 4;

		#region Appearance
		private string pText = "";
		private ContentAlignment pTextAlignment = ContentAlignment.MiddleCenter;
		#endregion

		#region Background
		private int pRounding = 10;
		private Rounding pRoundingCorners;
		private BorderType pEdgeStyle = BorderType.Flat;
		private int pEdge;
		private int pClientMargin;
		private Background pBackground;
		#endregion

		#region Images, Watermark and Animation		
		private bool pAnimate;
		private bool pLockAnimation;
		private bool pLockImage;
		private bool pLockWatermark;
		#endregion

		private Background pClientBackground;
		private BorderType pBorder = BorderType.Raised;
		private BorderWidth pBorderWidth = BorderWidth.Thin;
		private Color pBorderColor;

		#region Images
		[NonSerialized]
		private ImageSource pImage;			
		private Image pActualImage;
		private bool pImageFile;
		private Rectangle pImageBounds;
		#endregion

		#region Watermark
		[NonSerialized]
		private ImageSource pWatermark;		
		private Rectangle pWatermarkBounds;
		private Image pActualWatermark;
		private bool pWatermarkFile;
		private int pWatermarkOpacity = 20;
		#endregion

		#region Animation
		[NonSerialized]
		private ImageSource pAnimation;					
		private Rectangle pAnimationBounds;
		private Image pActualAnimation;
		private bool pAnimationFile;
		private int pAnimationOpacity = 255;
		private AnimationSpeed pAnimationSpeed;		
		#endregion

		#region Title
		private string pTitleText = "";
		private Font pTitleFont;		
		private Color pTitleForeColor = Color.Black;
		private bool pTitleSizeToContent = true;
		private TitlePosition pTitlePosition = TitlePosition.TopCenter;
		private bool pTitleIgnoreRounding;
		private int pTitleMargin;
		private Background pTitleBackground;
		private int pTitleRounding = 10;
		#endregion

		#region Stripes
		private int pStripeMargin;
		private int pStripeWidth = 6;
		private int pStripeSpace = 2;
		private StripeOrientation pStripeOrientation = StripeOrientation.Horizontal;
		private Background pStripes;
		private bool pStripesInClientRegionOnly;
		#endregion		

		/// <summary>
		/// Cached drawing objects rebuilt by UpdatePanel. OnPaint draws only the ones that are not
		/// null, so null means that layer has nothing to draw.
		/// </summary>
		[NonSerialized]
		private RoundRectangle3D pEdgeRectangle;
		[NonSerialized]
		private RoundRectangle3D pOuterBorderRect;
		[NonSerialized]
		private RoundRectangle3D pBorderRect;
		[NonSerialized]
		private RoundRectangle3D pInnerBorderRect;
		[NonSerialized]
		private RoundRectangle3D pClientRect;
		[NonSerialized]
		private TextCell3D pTitleTextCell;		

		/// <summary>
		/// Client size captured at the start of UpdatePanel. Every rectangle in that pass is
		/// computed from it.
		/// </summary>
		[NonSerialized]
		private int pWidth;
		[NonSerialized]
		private int pHeight;
		/// <summary>
		/// Created once in the constructor and reused. UpdatePanel only replaces their color
		/// matrix.
		/// </summary>
		[NonSerialized]
		private System.Drawing.Imaging.ImageAttributes pWatermarkAttributes;
		[NonSerialized]
		private System.Drawing.Imaging.ImageAttributes pAnimationAttributes;
		/// <summary>
		/// Area inside the borders, less the space the title takes. The text rectangle and the
		/// three locators are laid out against it.
		/// </summary>
		[NonSerialized]
		private Rectangle pClientBoundsRect;
		[NonSerialized]
		private Rectangle pTextRect;
		[NonSerialized]
		private StringFormat pTextFormat;
		/// <summary>
		/// Created only under a borderless parent Form. It holds that form's window handle until
		/// Dispose releases it.
		/// </summary>
		[NonSerialized]
		private ParentNativeWindow pParent;
		/// <summary>
		/// Gate for layout and painting. It is false during construction and between BeginInit and
		/// EndInit, so setters in those phases do not rebuild the layout, and OnPaint fills red
		/// instead of drawing.
		/// </summary>
		[NonSerialized]
		private bool pInitialised;
		/// <summary>
		/// Set by EndInit when the parent is a Form with FormBorderStyle.None. It enables the
		/// hit-test handling in WndProc.
		/// </summary>
		[NonSerialized]
		private bool pCanMove;
		[NonSerialized]
		private Stripes pPanelStripes;

		#region Animation
		/// <summary>
		/// Set whenever an animation image is assigned by EndInit or SetImage. OnPaint draws its
		/// current frame, and the timer advances it.
		/// </summary>
		[NonSerialized]
		private AnimatedImage pAnimatedImage;
		/// <summary>
		/// Created lazily by AnimateOn, kept between starts and disposed in Dispose.
		/// </summary>
		[NonSerialized]
		private Timer pAnimationTimer;	
		#endregion
		
		/// <summary>
		/// Each locator keeps the placement state for one kind of picture. The Actual* setters ask
		/// them for first bounds, and OnLayout updates them against pClientBoundsRect.
		/// </summary>
		private WatermarkLocator pAnimationLocator;
		private WatermarkLocator pImageLocator;
		private WatermarkLocator pWatermarkLocator;

		private DorteRixLicense pLicense;

		private System.ComponentModel.Container components = null;

		#endregion
		#endregion

		#region Constructor
		/// <summary>
		/// pInitialised stays false throughout, so every layout request made by the reset calls
		/// below returns early. It becomes true only at the very end. Any exception goes to
		/// ExceptionHandler.Process and leaves pInitialised false, so the panel then paints red.
		/// </summary>
		public SuperPanel()
		{
			try
			{	
				pInitialised = false;
				InitializeComponent();
				//Create different styles
				SetStyle(ControlStyles.DoubleBuffer, true);
				// SupportsTransparentBackColor must be on before BackColor is set to Transparent
				// below; a control without this style throws on a transparent BackColor. UserPaint
				// with double buffering makes OnPaint the only drawing path.
				SetStyle(ControlStyles.UserPaint, true);
				SetStyle(ControlStyles.AllPaintingInWmPaint, true);
				SetStyle(ControlStyles.SupportsTransparentBackColor, true);
				UpdateStyles();
				
				// Validate throws when no license can be granted, and the catch below then leaves
				// pInitialised false. The "as" cast yields null for a license of another type.
				pLicense = LicenseManager.Validate(typeof(SuperPanel), this) as DorteRixLicense;

				//Color
				this.BackColor = Color.Transparent;			

				//Rounding
				ResetBackground();
				// Must run before anything reads pRoundingCorners, because that field has no
				// initializer and layout reads its corners.
				ResetRoundingCorners();

				//Border
				ResetBorderColor();

				//Stripes
				pStripeOrientation = StripeOrientation.Horizontal;				
				// The Background templates are created before ResetImage and the others, so every
				// Background field is set by the time initialisation ends.
				ResetStripes();
				ResetClientBackground();
				ResetTitleBackground();

				//Title
				ResetTitleFont();
				
				//Animation				
				pAnimate = false;
				
				//Images				
				ResetImage();
				// These image resets, with ResetImage above, run before the locators are created
				// below. That works only because pInitialised is still false, which keeps the
				// Actual* setters from calling CreateNewBounds on a null locator.
				ResetWatermark();								
				ResetAnimation();
				
				//ImageAttributes
				pWatermarkAttributes = new System.Drawing.Imaging.ImageAttributes();
				// Both attribute objects exist before any layout, because UpdatePanel sets their
				// color matrix without null checks.
				pAnimationAttributes = new System.Drawing.Imaging.ImageAttributes();

				pActualImage = null;
				pActualWatermark = null;
				pActualAnimation = null;
				pAnimationTimer = null;

				pEdgeRectangle = null;
				pOuterBorderRect = null;
				pBorderRect = null;
				pInnerBorderRect = null;
				// Replaces the empty-string initializer with null. Every reader of pTitleText
				// checks for null before Length.
				pTitleText = null;
				
				pAnimationLocator = new WatermarkLocator();
				pImageLocator = new WatermarkLocator();
				pWatermarkLocator = new WatermarkLocator();
				pCanMove = false;

				// Set last, so layout and painting start only once every field above exists.
				pInitialised = true;
			}
			catch(Exception e)
			{
				ExceptionHandler.Process(e);
			}
		}
		#endregion

		#region ISupportInitialise Implementation
		/// <summary>
		/// Designer-generated code calls this before assigning properties. Clearing the flag turns
		/// each setter's layout request into a no-op until EndInit.
		/// </summary>
		public void BeginInit()
		{
			pInitialised = false;
		}

		/// <summary>
		/// Finishes the designer's property assignments: resolves the three pictures, attaches
		/// them, starts any animation, then re-enables layout and runs it once.
		/// </summary>
		public void EndInit()
		{
			try
			{
				// Only a Form parent can enable title hit testing, and only when it has no border.
				// Any other parent leaves pCanMove as it was.
				if (this.Parent is Form)
				{
					Form f = (Form)this.Parent;
					pCanMove = (f.FormBorderStyle == FormBorderStyle.None);
				}
				if (pCanMove)
				{
					pParent = new ParentNativeWindow();
					// Subclasses the parent form's window, so its messages pass through
					// ParentNativeWindow.WndProc first. Reading Handle creates the parent's handle
					// if it does not exist yet.
					pParent.AssignHandle(this.Parent.Handle);
				}
				
				// Each ImageSource holds both a file image and a predefined one. The *File flag
				// restored by designer code picks which one is drawn. pInitialised is still false
				// here, so no automatic bounds are created.
				this.ActualAnimation = this.AnimationFile ? this.Animation.File : this.Animation.Predefined;
				this.ActualImage = this.ImageFile ? this.Image.File : this.Image.Predefined;
				this.ActualWatermark = this.WatermarkFile ? this.Watermark.File : this.Watermark.Predefined;

                // The sources are attached now that the chosen images and file flags are known.
                pImage.AttachPanel(this, pImageFile, pActualImage);
                pWatermark.AttachPanel(this, pWatermarkFile, pActualWatermark);
                pAnimation.AttachPanel(this, pAnimationFile, pActualAnimation);

                // Builds the frame stepper for the animation. AnimateOn starts the timer only when
                // the image reports Animated and, in the designer, only when Animate is set.
                if (pActualAnimation != null)
                {
                    pAnimatedImage = new AnimatedImage();
                    pAnimatedImage.Image = pActualAnimation;
                    AnimateOn();
                }

				// Set before PerformLayout so OnLayout is allowed to run UpdatePanel and the
				// locator updates.
				pInitialised = true;
				this.PerformLayout();
			}
			catch (Exception e)
			{
				ExceptionHandler.Process(e);
			}
		}

		/// <summary>
		/// Replaces the license obtained in the constructor with one validated for baseType. A null
		/// result makes design-time painting fill red.
		/// </summary>
		public void InitializeLicense(Type baseType)
		{
			this.pLicense = LicenseManager.Validate(baseType, this) as DorteRixLicense;
		}
		#endregion
		
		#region Methods
		/// <summary>
		/// Both arguments are ignored: every change requests a full layout, which rebuilds all
		/// drawing objects in UpdatePanel. Before initialisation OnLayout skips that work, so these
		/// calls cost little then.
		/// </summary>
		internal void OnPropertyChanged(string nName, object nValue)
		{
			try
			{
				this.PerformLayout();
			}
			catch (Exception e)
			{				
				ExceptionHandler.Process(e);
			}
		}

		/// <summary>
		/// Routes a picture to its slot by comparing the sender with the three ImageSource fields
		/// by reference. A sender that matches none of them changes nothing.
		/// </summary>
		internal void SetImage(object nSender, bool nFile, Image nImage)
		{
			if (nSender == pImage)
			{
				this.pImageFile = nFile;				
				this.ActualImage = nImage;
				this.OnPropertyChanged("Image", nImage);
			}
			else if (nSender == pWatermark)
			{
				this.pWatermarkFile = nFile;
				this.ActualWatermark = nImage;
				this.OnPropertyChanged("Watermark", nImage);
			}
			else if (nSender == pAnimation)
			{				
				// Stops the timer before the swap. AnimateOn sets the interval and subscribes the
				// handler only when the timer is disabled, so stopping first makes the new image's
				// delay take effect.
				this.AnimateOff();
				this.pAnimationFile = nFile;
				this.ActualAnimation = nImage;
				if (nImage == null)
					pAnimatedImage = null;
				else
				{
					pAnimatedImage = new AnimatedImage();
					pAnimatedImage.Image = nImage;
					this.AnimateOn();
				}
				this.OnPropertyChanged("Animation", nImage);
			}
		}

		/// <summary>
		/// Enables the timer and subscribes the handler only when the timer is disabled, so
		/// repeated calls do not stack handlers. The interval comes from GetDelay for the current
		/// AnimationSpeed.
		/// </summary>
		private void AnimateOn()
		{
			// Outside the designer this condition is always true; inside it, the Animate property
			// decides.
			if (!this.DesignMode || this.Animate)
			{
				if (pAnimatedImage != null && pAnimatedImage.Animated)
				{
					if (pAnimationTimer == null)
						pAnimationTimer = new Timer();
					if (!pAnimationTimer.Enabled)
					{
						pAnimationTimer.Enabled = true;
						pAnimationTimer.Tick += new EventHandler(OnAnimationTimer);
						pAnimationTimer.Interval = pAnimatedImage.GetDelay(this.pAnimationSpeed);
					}
				}
			}
		}

		/// <summary>
		/// Unsubscribes only when the timer is enabled, pairing with AnimateOn's subscription. The
		/// timer object is kept for reuse.
		/// </summary>
		private void AnimateOff()
		{
			if (pAnimationTimer != null && pAnimationTimer.Enabled)
			{
				pAnimationTimer.Enabled = false;
				pAnimationTimer.Tick -= new EventHandler(OnAnimationTimer);
			}
		}

		/// <summary>
		/// Splits the nine ContentAlignment values into a vertical part (LineAlignment) and a
		/// horizontal part (Alignment). For example, BottomRight gives Far and Far, and MiddleLeft
		/// gives Center and Near. A new StringFormat is returned on each call.
		/// </summary>
		private StringFormat StringFormatFromContentAlignment(ContentAlignment nAlignment)
		{
			StringFormat nFormat = new StringFormat();
			
			//Top
			if (nAlignment == ContentAlignment.TopCenter || nAlignment == ContentAlignment.TopLeft || nAlignment == ContentAlignment.TopRight)
				nFormat.LineAlignment = StringAlignment.Near;

			//Middle
			else
			if (nAlignment == ContentAlignment.MiddleCenter || nAlignment == ContentAlignment.MiddleLeft || nAlignment == ContentAlignment.MiddleRight)
				nFormat.LineAlignment = StringAlignment.Center;

			//Bottom
			else
			if (nAlignment == ContentAlignment.BottomCenter || nAlignment == ContentAlignment.BottomLeft || nAlignment == ContentAlignment.BottomRight)
				nFormat.LineAlignment = StringAlignment.Far;

			//Left
			if (nAlignment == ContentAlignment.TopLeft || nAlignment == ContentAlignment.MiddleLeft || nAlignment == ContentAlignment.BottomLeft)				
				nFormat.Alignment = StringAlignment.Near;
			
			//Center
			else
			if (nAlignment == ContentAlignment.TopCenter || nAlignment == ContentAlignment.MiddleCenter || nAlignment == ContentAlignment.BottomCenter)
				nFormat.Alignment = StringAlignment.Center;

			//Right
			else
			if (nAlignment == ContentAlignment.TopRight || nAlignment == ContentAlignment.MiddleRight || nAlignment == ContentAlignment.BottomRight)
				nFormat.Alignment = StringAlignment.Far;

			return nFormat;
		}

		/// <summary>
		/// Recomputes every layer from the outside in. Starting from Padding, it places the edge,
		/// adds the edge width and ClientMargin, reserves half the title height on the title's
		/// side, and places the border strokes while moving the insets further in. It then derives
		/// the stripes, client background, client bounds, text rectangle and title cell from the
		/// final insets. It returns false only when not initialised.
		/// </summary>
		private bool UpdatePanel()
		{
			int nBorderMargin;
			int nTextHeight;
			int nTextWidth;
			float nTextOffset;
			SizeF nTextSize;
			float[][] nMatrix;
			System.Drawing.Imaging.ColorMatrix nColorMatrix;
			BorderType nBorderOut = BorderType.Flat;
			BorderType nBorderIn = BorderType.Flat;
			
			try
			{					
				if (!pInitialised)
					return false;
				
				pWidth = ClientRectangle.Width;
				pHeight = ClientRectangle.Height;

				// A window Graphics is used only to read the DPI and measure the title. It is
				// disposed right after measuring.
				Graphics nGraphics = Graphics.FromHwnd(Handle);
				// Stored in DisplayMetrics so the point-to-pixel conversion just below uses this
				// screen's DPI.
				DisplayMetrics.PixelsPerInch = nGraphics.DpiX;

                if (pTitleFont != null && TitleText != null && TitleText.Length > 0)
                {
                    // The two extra characters widen the measurement. The height is used here; the
                    // width is used later when TitleSizeToContent is set.
                    nTextSize = nGraphics.MeasureString(pTitleText + "XX", pTitleFont);
                    nTextHeight = (int)(System.Math.Ceiling(nTextSize.Height));
                }
                else
                {
                    nTextSize = SizeF.Empty;
                    // With no title, an 8 point height still fills nTextHeight. nTextOffset is
                    // zero below in that case, so no space is reserved.
                    nTextHeight = DisplayMetrics.PixelsFromFontSize(8.0);
                }

				nGraphics.Dispose();

				//Get border width
				int mBorderWidth = 0;
				// A width of None skips the switch and leaves 0.
				if (pBorderWidth != BorderWidth.None)
				{
					switch(pBorderWidth)
					{
						case BorderWidth.None:
							mBorderWidth = 0;
							break;
						case BorderWidth.Thin:
							mBorderWidth = 1;
							break;
						case BorderWidth.Medium:
							mBorderWidth = 2;
							break;
						case BorderWidth.Thick:
							mBorderWidth = 3;
							break;
						default:
							break;
					}
				}
				
				int nLeft = this.Padding.Left;
				int nRight = this.Padding.Right;
				int nTop = this.Padding.Top;
				int nBottom = this.Padding.Bottom;			

				//Edge rectangle
				int nEdgeSize = this.pEdge;
				// The edge width is subtracted once, not twice, because the stroke is centred on
				// the rectangle's outline and half of it extends outward on each side.
				int nEdgeWidth = this.pWidth - (nLeft + nRight + nEdgeSize);
				int nEdgeHeight = this.pHeight - (nTop + nBottom + nEdgeSize);			
				// The edge rectangle is built when the background is painted or an edge width is
				// set, and only if its size is positive. Otherwise it is null, so OnPaint skips
				// it.
				if (pBackground != null && (pBackground.Type != BackgroundType.None || (pEdge > 0)))
				{
					if (nEdgeWidth > 0 && nEdgeHeight > 0)
					{
						// Corner radii grow by (border width + Edge + 1) / 2, rounded down, so the
						// outer curve clears the border curves inside it. For example, radius 10
						// with a Thin border and Edge 4 gives 10 + 6 / 2 = 13.
						pEdgeRectangle = new RoundRectangle3D(Name + "Edge", this.pEdgeStyle, pBackground.Type, pBackground.FadeDirection, pBackground.FadeLocation, 
							pBackground.FadeGradient, pBackground.Color, pBackground.FadeColor, pBackground.Opacity, pEdge, nLeft + nEdgeSize / 2, nTop + nEdgeSize / 2,
							this.pWidth - (nLeft + nRight + nEdgeSize), this.pHeight - (nTop + nBottom + nEdgeSize), 
							pRoundingCorners.TopLeft + ((mBorderWidth + pEdge + 1) / 2), 
							pRoundingCorners.TopRight + ((mBorderWidth + pEdge + 1) / 2), 
							pRoundingCorners.BottomLeft + ((mBorderWidth + pEdge + 1) / 2), 
							pRoundingCorners.BottomRight + ((mBorderWidth + pEdge + 1) / 2));
					}
					else
						pEdgeRectangle = null;
				}
				else
					pEdgeRectangle = null;

				//Compensate margins
				nLeft += nEdgeSize;
				// From here nLeft to nBottom are running insets from each side of the client area.
				// Each later block adds its own thickness, so the order of the blocks matters.
				nRight += nEdgeSize;
				nTop += nEdgeSize;
				nBottom += nEdgeSize;
				nLeft += pClientMargin;
				nRight += pClientMargin;
                nTop += pClientMargin;
                nBottom += pClientMargin;
				
				// These starting stripe insets are overwritten in both branches below before they
				// are used.
				int nStripeLeft = 0;
				int nStripeRight = 0;
				int nStripeTop = 0;
				int nStripeBottom = 0;
				
				//Compensate stripe margin
				nStripeLeft += StripeMargin;
				nStripeRight += StripeMargin;
				nStripeTop += StripeMargin;
				nStripeBottom += StripeMargin;

				//Title size and position
				if (pTitleText != null && pTitleText.Length > 0)
					nTextOffset = nTextHeight + 6 * mBorderWidth;
				else
					nTextOffset = 0;
				// The title sits astride the border. The inset on the title's side grows by half
				// the title height, and nBorderMargin becomes the coordinate across that side at
				// which the title cell is placed, 1.5 border widths beyond the new inset, the
				// middle of the three-width border stroke.
				if (pTitlePosition == TitlePosition.TopLeft || pTitlePosition == TitlePosition.TopCenter || pTitlePosition == TitlePosition.TopRight)				
				{
					// For example, a 16 pixel title with a Thin border gives nTextOffset 16 + 6 =
					// 22. With zero insets nTop becomes 11, and the title cell sits at (int)(11 +
					// 1.5) = 12.
					nTop = nTop + (int)(nTextOffset / 2.0f);
					nBorderMargin = (int)(nTop + 1.5f * mBorderWidth);
				}
				else
				if (pTitlePosition == TitlePosition.LeftBottom || pTitlePosition == TitlePosition.LeftCenter || pTitlePosition == TitlePosition.LeftTop)
				{
					nLeft = nLeft + (int)(nTextOffset / 2.0f);
					nBorderMargin = (int)(nLeft + 1.5f * mBorderWidth);
				}
				else
				if (pTitlePosition == TitlePosition.BottomLeft || pTitlePosition == TitlePosition.BottomCenter || pTitlePosition == TitlePosition.BottomRight)
				{
					nBottom = nBottom + (int)(nTextOffset / 2.0f);
                    // Bottom and right titles measure from the far side. For example, height 150,
                    // nBottom 20 and a Thin border give 150 - 20 - 3 / 2 - 1 = 150 - 20 - 1 - 1 =
                    // 128.
                    nBorderMargin = pHeight - nBottom - (3 * mBorderWidth / 2) - 1;
				}
				else
				if (pTitlePosition == TitlePosition.RightTop || pTitlePosition == TitlePosition.RightCenter || pTitlePosition == TitlePosition.RightBottom)
				{
					nRight = nRight + (int)(nTextOffset / 2.0f);
					nBorderMargin = pWidth - nRight - (int)(1.5f * mBorderWidth) - 1;
				}
				else
                    nBorderMargin = 0;				

				//Save margins for title
				int nTitleLeft = nLeft;
				int nTitleRight = nRight;
				int nTitleTop = nTop;
				int nTitleBottom = nBottom;
								
				//Border rectangle(s)
				if ((pWidth - nLeft - nRight - (6 * mBorderWidth)) < 1 ||
					(pHeight - nTop - nBottom - (6 * mBorderWidth)) < 1)
				{
					// When the area cannot hold the insets plus six border widths, the border,
					// client and title objects are all dropped. The rest of the pass is skipped,
					// so the stripes, client bounds, text rectangle and text format keep their
					// previous values.
					this.pInnerBorderRect = null;
					this.pBorderRect = null;
					this.pOuterBorderRect = null;
					this.pClientRect = null;								
					this.pTitleTextCell = null;
				}
				else
				{
					// A zero width (BorderWidth.None) draws no border but still continues to the
					// stripe, client and title layout.
					if (mBorderWidth == 0)
					{
						this.pOuterBorderRect = null;
						this.pBorderRect = null;
						this.pInnerBorderRect = null;
					}
					else
					if (pBorder == BorderType.Flat)
					{
						nBorderOut = BorderType.Flat;
						nBorderIn = BorderType.Flat;
						// One stroke three widths wide, centred 1.5 widths in, so it covers
						// exactly the next three widths of inset. Those three widths are then
						// added to every side.
						this.pBorderRect = new RoundRectangle3D(Name + "Border", BorderType.Flat, BackgroundType.None, FadeDirection.N, BackgroundFadeLocation.Edge,
							BackgroundFadeGradient.Normal, this.pBorderColor, Color.Transparent, pBackground.Opacity, 3 * mBorderWidth, nLeft + (int)(1.5 * mBorderWidth), 
							nTop + (int)(1.5 * mBorderWidth), this.pWidth - (nLeft + nRight + (3 * mBorderWidth)), this.pHeight - (nTop + nBottom + (3 * mBorderWidth)), 
							pRoundingCorners.TopLeft, pRoundingCorners.TopRight, 
							pRoundingCorners.BottomLeft, pRoundingCorners.BottomRight);
						this.pOuterBorderRect = null;
						this.pInnerBorderRect = null;
						nLeft = nLeft + 3 * mBorderWidth;
						nRight = nRight + 3 * mBorderWidth;
						nTop = nTop + 3 * mBorderWidth;
						nBottom = nBottom + 3 * mBorderWidth;
					}
					else
					if (pBorder == BorderType.Raised || pBorder == BorderType.Lowered)
					{
						// Raised and Lowered first lay the same wide flat stroke as a base. One 3D
						// stroke goes on its outer edge and one of the opposite style on its inner
						// edge.
						this.pBorderRect = new RoundRectangle3D(Name + "Border", BorderType.Flat, BackgroundType.None, FadeDirection.N, BackgroundFadeLocation.Edge,
							BackgroundFadeGradient.Normal, pBorderColor, Color.Transparent, pBackground.Opacity, 3 * mBorderWidth, nLeft + (int)(1.5 * mBorderWidth), 
							nTop + (int)(1.5 * mBorderWidth), this.pWidth - (nLeft + nRight + (3 * mBorderWidth)), this.pHeight - (nTop + nBottom + (3 * mBorderWidth)), 
							pRoundingCorners.TopLeft, pRoundingCorners.TopRight, 
							pRoundingCorners.BottomLeft, pRoundingCorners.BottomRight);
						if (pBorder == BorderType.Raised)
						{
							nBorderOut = BorderType.Raised;
							nBorderIn = BorderType.Lowered;
						}
						else
						{
							nBorderOut = BorderType.Lowered;
							nBorderIn = BorderType.Raised;
						}
						// Half-width shifts centre the one-width outer 3D stroke on the base's
						// outer edge. Odd widths round left and top down and right and bottom up:
						// Medium (2) adds 1 on every side, while Thick (3) adds 1 to left and top
						// and 2 to right and bottom.
						nLeft = nLeft + (mBorderWidth / 2);
						nRight = nRight + ((1 + mBorderWidth) / 2);
						nTop = nTop + (mBorderWidth / 2);
						nBottom = nBottom + ((1 + mBorderWidth)/ 2);
						// Outer radii grow by (1 + width) / 2 to follow the larger outline.
						this.pOuterBorderRect = new RoundRectangle3D(Name + "OuterBorder", nBorderOut, BackgroundType.None, FadeDirection.N, BackgroundFadeLocation.Edge,
								BackgroundFadeGradient.Normal, pBorderColor, Color.Transparent, 255, mBorderWidth, nLeft, nTop,
								this.pWidth - (nLeft + nRight), this.pHeight - (nTop + nBottom), pRoundingCorners.TopLeft + ((1 + mBorderWidth) / 2),
								pRoundingCorners.TopRight + ((1 + mBorderWidth) / 2), 
								pRoundingCorners.BottomLeft + ((1 + mBorderWidth) / 2), 
								pRoundingCorners.BottomRight + ((1 + mBorderWidth) / 2));
						// Two more widths move from the outer stroke's centre to the inner
						// stroke's centre. The outer stroke covers the first width of the base and
						// the inner stroke covers the last.
						nLeft = nLeft + (2 * mBorderWidth);
						nRight = nRight + (2 * mBorderWidth);
						nTop = nTop + (2 * mBorderWidth);
						nBottom = nBottom + (2 * mBorderWidth);
						// Inner radii shrink by the same amount the outer ones grew.
						this.pInnerBorderRect = new RoundRectangle3D(Name + "InnerBorder", nBorderIn, BackgroundType.None, FadeDirection.N, BackgroundFadeLocation.Edge,
								BackgroundFadeGradient.Normal, pBorderColor, Color.Transparent, 255, mBorderWidth, nLeft, nTop,
								this.pWidth - (nLeft + nRight), this.pHeight - (nTop + nBottom), pRoundingCorners.TopLeft - ((1 + mBorderWidth) / 2),
								pRoundingCorners.TopRight - ((1 + mBorderWidth) / 2), 
								pRoundingCorners.BottomLeft - ((1 + mBorderWidth) / 2), 
								pRoundingCorners.BottomRight - ((1 + mBorderWidth) / 2));
						// The remaining half widths mirror the earlier rounding, so each side
						// gains exactly three widths in total. For Thick, left gets 1 + 6 + 2 = 9
						// and right gets 2 + 6 + 1 = 9.
						nLeft = nLeft + ((1 + mBorderWidth) / 2);
						nRight = nRight + (mBorderWidth / 2);
						nTop = nTop + ((1 + mBorderWidth) / 2);
						nBottom = nBottom + (mBorderWidth / 2);
				}			
				
					//Stripes
					System.Windows.Forms.Padding nPadding;
					// Client-only stripes start from the final insets inside the borders.
					// Otherwise they start from Padding plus Edge, which ignores ClientMargin and
					// the title space, so the stripes can reach under the border and title.
					if (pStripesInClientRegionOnly)
					{
						nStripeTop = nTop + pStripeMargin;
						nStripeBottom = nBottom + pStripeMargin;
						nStripeLeft = nLeft + pStripeMargin;
						nStripeRight = nRight + pStripeMargin;
					}
					else
					{
						nPadding = this.Padding;
						nStripeTop = nPadding.Top + this.Edge + pStripeMargin;
						nPadding = this.Padding;
						nStripeBottom = nPadding.Bottom + this.Edge + pStripeMargin;
						nPadding = this.Padding;
						nStripeLeft = nPadding.Left + this.Edge + pStripeMargin;
						nPadding = this.Padding;
						nStripeRight = nPadding.Right + this.Edge + pStripeMargin;
					}

					if (GraphicsUtilities.IsVisible(this.Stripes))
					{
						// The stripe area is clipped to a rounded path with the panel's corner
						// radii. It is sized from the control's Width and Height.
						RoundRectPath nPath = new RoundRectPath(nStripeLeft, nStripeTop, this.Width - (nStripeLeft + nStripeRight), this.Height - (nStripeTop + nStripeBottom), 
							pRoundingCorners.TopLeft, pRoundingCorners.TopRight, 
							pRoundingCorners.BottomLeft, pRoundingCorners.BottomRight);
						pPanelStripes = new Stripes(nPath.Path, this.Stripes.Type, 
							this.Stripes.FadeDirection, this.Stripes.FadeLocation, this.Stripes.FadeGradient, this.Stripes.Color, this.Stripes.FadeColor,
							this.Stripes.Opacity,
							this.StripeOrientation, StripeWidth, StripeSpace, nStripeLeft, nStripeTop, 
							this.Width - (nStripeLeft + nStripeRight), this.Height - (nStripeTop + nStripeBottom));
					}
					else
						pPanelStripes = null;
					
					//Client rectangle
					if (pClientBackground != null && pClientBackground.Type != BackgroundType.None)
					{
						// The client background sits exactly on the final insets, with radii
						// reduced like the inner border stroke so its corners follow that stroke.
						pClientRect = new RoundRectangle3D(Name + "Client", BorderType.Flat, pClientBackground.Type, pClientBackground.FadeDirection, pClientBackground.FadeLocation, 
							pClientBackground.FadeGradient, pClientBackground.Color, pClientBackground.FadeColor, pClientBackground.Opacity, 
							0, nLeft, nTop, pWidth - (nLeft + nRight), pHeight - (nTop + nBottom), pRoundingCorners.TopLeft - ((1 + mBorderWidth) / 2),
								pRoundingCorners.TopRight - ((1 + mBorderWidth) / 2), 
								pRoundingCorners.BottomLeft - ((1 + mBorderWidth) / 2), 
								pRoundingCorners.BottomRight - ((1 + mBorderWidth) / 2));
					}
					else
						pClientRect = null;
					
					// The client bounds lose another half title height on the title's side. Text
					// and pictures then keep clear of the whole title cell, not only the half
					// reserved earlier.
					if (pTitleText != null && pTitleText.Length > 0)
					{
						if (pTitlePosition == TitlePosition.TopLeft || pTitlePosition == TitlePosition.TopCenter || pTitlePosition == TitlePosition.TopRight)				
							this.pClientBoundsRect = new Rectangle(nLeft, nTop + (int)(nTextOffset / 2.0f), pWidth - (nLeft + nRight), pHeight - (nTop + nBottom) - (int)(nTextOffset / 2.0f));						
						else
						if (pTitlePosition == TitlePosition.LeftBottom || pTitlePosition == TitlePosition.LeftCenter || pTitlePosition == TitlePosition.LeftTop)
							this.pClientBoundsRect = new Rectangle(nLeft + (int)(nTextOffset / 2.0f), nTop, pWidth - (nLeft + nRight) - (int)(nTextOffset / 2.0f), pHeight - (nTop + nBottom));
						else
						if (pTitlePosition == TitlePosition.BottomLeft || pTitlePosition == TitlePosition.BottomCenter || pTitlePosition == TitlePosition.BottomRight)
							this.pClientBoundsRect = new Rectangle(nLeft, nTop, pWidth - (nLeft + nRight), pHeight - (nTop + nBottom) - (int)(nTextOffset / 2.0f));
						else
						if (pTitlePosition == TitlePosition.RightTop || pTitlePosition == TitlePosition.RightCenter || pTitlePosition == TitlePosition.RightBottom)
							this.pClientBoundsRect = new Rectangle(nLeft, nTop, pWidth - (nLeft + nRight) - (int)(nTextOffset / 2.0f), pHeight - (nTop + nBottom));
					}
					else
						this.pClientBoundsRect = new Rectangle(nLeft, nTop, pWidth - (nLeft + nRight), pHeight - (nTop + nBottom));
					// For the four corner alignments the text indent is 30% of the smallest of
					// Rounding, half the width and half the height. For example, Rounding 10 in a
					// 180x120 area gives min(10, 90, 60) = 10 and an indent of 3 on every side.
					int nMargin = System.Math.Min(System.Math.Min(this.pRounding, this.pClientBoundsRect.Width / 2), this.pClientBoundsRect.Height / 2);
					int nIndent = (int)(0.3f * nMargin);
					if (pTextAlignment == ContentAlignment.TopLeft || pTextAlignment == ContentAlignment.TopRight||
						pTextAlignment == ContentAlignment.BottomLeft || pTextAlignment == ContentAlignment.BottomRight)
						this.pTextRect = new Rectangle(this.pClientBoundsRect.X + nIndent, this.pClientBoundsRect.Y + nIndent, this.pClientBoundsRect.Width - (2 * nIndent), this.pClientBoundsRect.Height - (2 * nIndent));
					else
						this.pTextRect = new Rectangle(this.pClientBoundsRect.X, this.pClientBoundsRect.Y, this.pClientBoundsRect.Width, this.pClientBoundsRect.Height);

					//Ignore title rounding
					int nRoundingStart;
					int nRoundingEnd;
					// Picks the two corners at the ends of the title's side as the run's start and
					// end clearances. Top and bottom runs go left to right, and side runs go top
					// to bottom.
					if (pTitleIgnoreRounding)
					{
						nRoundingStart = 0;
						nRoundingEnd = 0;
					}
					else
					{
						nRoundingStart = 0;
						nRoundingEnd = 0;
						switch(pTitlePosition)
						{
							case TitlePosition.TopLeft:
							case TitlePosition.TopCenter:
							case TitlePosition.TopRight:
								nRoundingStart = pRoundingCorners.TopLeft;
								nRoundingEnd = pRoundingCorners.TopRight;
								break;
							case TitlePosition.BottomLeft:
							case TitlePosition.BottomCenter:
							case TitlePosition.BottomRight:
								nRoundingStart = pRoundingCorners.BottomLeft;
								nRoundingEnd = pRoundingCorners.BottomRight;
								break;
							case TitlePosition.LeftTop:
							case TitlePosition.LeftCenter:
							case TitlePosition.LeftBottom:
								nRoundingStart = pRoundingCorners.TopLeft;
								nRoundingEnd = pRoundingCorners.BottomLeft;
								break;
							case TitlePosition.RightTop:
							case TitlePosition.RightCenter:
							case TitlePosition.RightBottom:
								nRoundingStart = pRoundingCorners.TopRight;
								nRoundingEnd = pRoundingCorners.BottomRight;
								break;
						}
					}
					// TitleMargin applies in both modes, so it is the only clearance when rounding
					// is ignored.
					nRoundingStart += pTitleMargin;
					nRoundingEnd += pTitleMargin;
					
					//Title center and text box
					if (pTitleText != null && pTitleText.Length > 0)
					{
						ContentAlignment nTextAlignment = ContentAlignment.MiddleCenter;
						TextOrientation nOrientation;
						int nSpace;
						int nStartPosition;
						// Side titles run vertically. The available run is the height between the
						// saved outer insets, less both clearances and one pixel.
						if (pTitlePosition == TitlePosition.LeftBottom || pTitlePosition == TitlePosition.LeftCenter || pTitlePosition == TitlePosition.LeftTop ||
							pTitlePosition == TitlePosition.RightBottom || pTitlePosition == TitlePosition.RightCenter || pTitlePosition == TitlePosition.RightTop)
						{
							nOrientation = TextOrientation.Vertical;
							nSpace = pHeight - (nTitleTop + nTitleBottom + nRoundingStart + nRoundingEnd + 1);
							nStartPosition = nTitleTop + nRoundingStart;
						}
						else
						{
							nSpace = pWidth - (nTitleLeft + nTitleRight + nRoundingStart + nRoundingEnd + 1);
							nOrientation = TextOrientation.Horizontal;
							nStartPosition = nTitleLeft + nRoundingStart;
						}
						int nLength;
						if (pTitleSizeToContent)
						{
							// The length is the measured text width, which includes the two extra
							// characters, plus six border widths. Start positions keep
							// nStartPosition, centre positions add half the free space, and end
							// positions add all of it. For example, a run of 180 and a length of
							// 60 with TopCenter starts 60 past the start clearance.
							nLength = (int)(nTextSize.Width) + (6 * mBorderWidth);
							nTextAlignment = ContentAlignment.MiddleCenter;
							if (pTitlePosition != TitlePosition.TopLeft && pTitlePosition != TitlePosition.BottomLeft &&
								pTitlePosition != TitlePosition.LeftTop && pTitlePosition != TitlePosition.RightTop)
							{
								if (pTitlePosition == TitlePosition.TopCenter || pTitlePosition == TitlePosition.BottomCenter ||
									pTitlePosition == TitlePosition.LeftCenter || pTitlePosition == TitlePosition.RightCenter)
									nStartPosition += (nSpace - nLength) / 2;
								else
								if (pTitlePosition == TitlePosition.TopRight || pTitlePosition == TitlePosition.BottomRight ||
									pTitlePosition == TitlePosition.LeftBottom || pTitlePosition == TitlePosition.RightBottom)
									nStartPosition += nSpace - nLength;
							}
						}
						else
						{
							// A full-length title takes the whole run, and the alignment inside
							// the cell follows TitlePosition instead. For side titles, the Bottom
							// variants map to MiddleRight and the Top variants to MiddleLeft.
							nLength = nSpace;
							switch (pTitlePosition)
							{
								case TitlePosition.TopLeft:
								case TitlePosition.BottomLeft:
									nTextAlignment = ContentAlignment.MiddleLeft;
									break;
								case TitlePosition.TopCenter:
								case TitlePosition.BottomCenter:
									nTextAlignment = ContentAlignment.MiddleCenter;
									break;
								case TitlePosition.TopRight:
								case TitlePosition.BottomRight:
									nTextAlignment = ContentAlignment.MiddleRight;
									break;
								case TitlePosition.RightBottom:
								case TitlePosition.LeftBottom:
									nTextAlignment = ContentAlignment.MiddleRight;
									break;
								case TitlePosition.RightCenter:
								case TitlePosition.LeftCenter:
									nTextAlignment = ContentAlignment.MiddleCenter;
									break;
								case TitlePosition.RightTop:
								case TitlePosition.LeftTop:
									nTextAlignment = ContentAlignment.MiddleLeft;
									break;
							}
						}
						// Limits the cell to the run between the clearances.
						if (nLength > nSpace)
							nLength = nSpace;
						// nBorderMargin is the across-side coordinate computed earlier. The title
						// frame reuses the panel's border color, width and 3D style pair; both
						// styles are Flat for flat or zero-width borders.
						pTitleTextCell = new TextCell3D(this.Name, nStartPosition, nBorderMargin,
							nLength, nTextHeight, nOrientation, pTitleRounding, this.pTitleText, TextDirection.Down, nTextAlignment, 
							this.pTitleForeColor, this.pTitleFont, 
							this.pTitleBackground.Type, this.pTitleBackground.Color, this.pTitleBackground.FadeColor, this.pTitleBackground.FadeDirection,  
							this.pTitleBackground.FadeLocation, this.pTitleBackground.FadeGradient, nBorderIn, mBorderWidth, 
							this.pBorderColor, nBorderOut, mBorderWidth, mBorderWidth, this.pBorderColor, this.pTitleBackground.Opacity);
					}
					else
						pTitleText = null;
					
					//Remap any animation matrix
					if (pAnimatedImage != null)
					{
						// Identity matrix except for the alpha factor, which multiplies each
						// pixel's alpha by AnimationOpacity / 255. Only the Bitmap adjust type is
						// set, which applies when OnPaint draws bitmaps with these attributes.
						nMatrix = new float[][]{
											   new float[]{1, 0, 0, 0, 0}, 
											   new float[]{0, 1, 0, 0, 0}, 
											   new float[]{0, 0, 1, 0, 0}, 
											   new float[]{0, 0, 0, (float)pAnimationOpacity / 255, 0},
											   new float[]{0, 0, 0, 0, 1}};
						nColorMatrix = new System.Drawing.Imaging.ColorMatrix(nMatrix);
						pAnimationAttributes.SetColorMatrix(nColorMatrix, System.Drawing.Imaging.ColorMatrixFlag.Default, 
							System.Drawing.Imaging.ColorAdjustType.Bitmap);
					}

					//Copy and remap any watermark
					if (pActualWatermark != null)
					{
						// Same matrix for the watermark, scaled by WatermarkOpacity. It is rebuilt
						// only when a watermark image is present.
						nMatrix = new float[][]{
											   new float[]{1, 0, 0, 0, 0}, 
											   new float[]{0, 1, 0, 0, 0}, 
											   new float[]{0, 0, 1, 0, 0}, 
											   new float[]{0, 0, 0, (float)this.pWatermarkOpacity / 255, 0},
											   new float[]{0, 0, 0, 0, 1}};
						nColorMatrix = new System.Drawing.Imaging.ColorMatrix(nMatrix);
						pWatermarkAttributes.SetColorMatrix(nColorMatrix, System.Drawing.Imaging.ColorMatrixFlag.Default, 
							System.Drawing.Imaging.ColorAdjustType.Bitmap);
					}				
				
					// Rebuilt on every successful pass, so OnPaint always has a format once a full
					// layout has run.
					pTextFormat = this.StringFormatFromContentAlignment(pTextAlignment);
				}
			}
			catch (System.Exception nErr)
			{								
				ExceptionHandler.Process(nErr);
			}

			return true;
		}

		/// <summary>
		/// On the first layout after a reset, the stored bounds and the current client bounds go to
		/// InitialiseBounds. Later layouts call UpdateControlWatermarkBounds, passing this control,
		/// DesignMode and the property name so the locator can address WatermarkBounds. Nothing
		/// happens while there is no watermark image.
		/// </summary>
		private void UpdateWatermarkBounds()
		{
			if (this.ActualWatermark != null)
			{
				if (!pWatermarkLocator.Initialised)
				{
					this.pWatermarkLocator.InitialiseBounds(this.WatermarkBounds, this.pClientBoundsRect);				
				}
				else
					this.pWatermarkLocator.UpdateControlWatermarkBounds(this.DesignMode, this, "WatermarkBounds", this.pClientBoundsRect);		
			}
		}

		/// <summary>
		/// Same two-step handling as the watermark, for ImageBounds.
		/// </summary>
		private void UpdateImageLocator()
		{
			if (this.ActualImage != null)
			{
				if (!pImageLocator.Initialised)
				{
					pImageLocator.InitialiseBounds(this.ImageBounds, this.pClientBoundsRect);				
				}
				else
					pImageLocator.UpdateControlWatermarkBounds(this.DesignMode, this, "ImageBounds", this.pClientBoundsRect);		

			}
		}

		/// <summary>
		/// Same two-step handling as the watermark, for AnimationBounds.
		/// </summary>
		private void UpdateAnimationLocator()
		{
			if (this.ActualAnimation != null)
			{
				if (!pAnimationLocator.Initialised)
				{
					this.pAnimationLocator.InitialiseBounds(this.AnimationBounds, this.pClientBoundsRect);				
				}
				else
					this.pAnimationLocator.UpdateControlWatermarkBounds(this.DesignMode, this, "AnimationBounds", this.pClientBoundsRect);		
			}
		}
		#endregion

		#region Event Handlers
		/// <summary>
		/// The license and the parent subclass are released on both dispose paths. The timer and
		/// components are released only when disposing is true. AnimateOff runs before the timer is
		/// disposed, so the Tick handler is detached first.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			try
			{
				if (pLicense != null)
				{
					pLicense.Dispose();
					pLicense = null;
				}
				if (pParent != null)
				{
					this.pParent.ReleaseHandle();
					this.pParent = null;
				}
				if( disposing )
				{
					AnimateOff();
					if (pAnimationTimer != null)
					{
						pAnimationTimer.Dispose();
						pAnimationTimer = null;
					}
					if (components != null) 
					{
						components.Dispose();
					}
				}
			}
			catch (Exception e)
			{
				ExceptionHandler.Process(e);
			}
			base.Dispose( disposing );
		}
		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.Size = new System.Drawing.Size(200, 150);
		}
		#endregion

		/// <summary>
		/// Advances one frame, then takes that frame's delay as the next interval, so each frame
		/// can keep its own timing. Only AnimationBounds is invalidated, and child controls are
		/// not.
		/// </summary>
		private void OnAnimationTimer(object nSender, EventArgs nArgs)
		{
			try
			{
                pAnimatedImage.NextFrame();
                pAnimationTimer.Interval = pAnimatedImage.GetDelay(this.pAnimationSpeed);
				this.Invalidate(this.AnimationBounds, false);
			}
			catch (Exception e)
			{
				ExceptionHandler.Process(e);
			}
		}

		/// <summary>
		/// UpdatePanel must run first, because the three locator updates read the pClientBoundsRect
		/// it computes. Everything is skipped while uninitialised or disposing, since UpdatePanel
		/// reads Handle.
		/// </summary>
		protected override void OnLayout(LayoutEventArgs levent)
		{
			try
			{
				if (pInitialised && !this.Disposing && !this.IsDisposed)
				{
					this.UpdatePanel();
					this.UpdateAnimationLocator();
					this.UpdateImageLocator();
					this.UpdateWatermarkBounds();
					this.Invalidate(false);
				}
			}
			catch (Exception e)
			{
				ExceptionHandler.Process(e);
			}
			base.OnLayout (levent);
		}

		/// <summary>
		/// Draws the cached layers back to front: edge, client background, stripes, watermark,
		/// animation frame, border strokes, title cell, text, then the image on top. A layer is
		/// skipped when its object is null or its bounds miss the clip region; stripes and the
		/// title are drawn whenever present.
		/// </summary>
		protected override void OnPaint(PaintEventArgs e)
		{
			try
			{
                // For an unlicensed instance in the designer, the client area is painted red
                // instead of the panel.
                if (DesignMode && pLicense == null)
                {
                    e.Graphics.FillRectangle(Brushes.Red, this.ClientRectangle);
                }
                else
                {
                    // When not initialised (construction failed, or between BeginInit and EndInit)
                    // or not visible, the else branch fills the panel red.
                    if (pInitialised && Visible)
                    {
                        //Draw edges etc.
                        if (pEdgeRectangle != null && e.Graphics.Clip.IsVisible(pEdgeRectangle.Bounds))
                            pEdgeRectangle.Draw(e.Graphics);

                        //Draw back-ground
                        if (pClientRect != null && e.Graphics.Clip.IsVisible(pClientRect.Bounds))
                            pClientRect.Draw(e.Graphics);

                        //Draw the stripes
                        if (pPanelStripes != null)
                            pPanelStripes.Draw(e.Graphics);

                        //Draw the watermark, if any
                        if (pActualWatermark != null && e.Graphics.Clip.IsVisible(this.WatermarkBounds))
                            e.Graphics.DrawImage(pActualWatermark, WatermarkBounds, 0, 0, pActualWatermark.Width, pActualWatermark.Height, System.Drawing.GraphicsUnit.Pixel, pWatermarkAttributes);

                        //Animation
                        if (pAnimatedImage != null && e.Graphics.Clip.IsVisible(this.AnimationBounds))
                        {
                            // The frame bitmap is changed in place on every paint, then drawn
                            // scaled to AnimationBounds with the opacity attributes.
                            Bitmap bmp = (Bitmap)pAnimatedImage.Image;
                            bmp.MakeTransparent();
                            e.Graphics.DrawImage(bmp, AnimationBounds, 0, 0, pAnimatedImage.Image.Width, pAnimatedImage.Image.Height, System.Drawing.GraphicsUnit.Pixel, pAnimationAttributes);
                        }

                        //Draw border last of all
                        if (pBorderRect != null && e.Graphics.Clip.IsVisible(pBorderRect.Bounds))
                            pBorderRect.Draw(e.Graphics);
                        if (pOuterBorderRect != null && e.Graphics.Clip.IsVisible(pOuterBorderRect.Bounds))
                            pOuterBorderRect.Draw(e.Graphics);
                        if (pInnerBorderRect != null && e.Graphics.Clip.IsVisible(pInnerBorderRect.Bounds))
                            pInnerBorderRect.Draw(e.Graphics);

                        //If title on edge, draw last of all
                        if (pTitleText != null && pTitleTextCell != null)
                            pTitleTextCell.Draw(Enabled, e.Graphics);

                        //Draw the text
                        if (this.Text != null && this.Text.Length > 0 && e.Graphics.Clip.IsVisible(this.pTextRect))
                        {
                            // Enabled text uses ForeColor and the alignment format from
                            // UpdatePanel. Disabled text goes through
                            // ControlPaint.DrawStringDisabled in the same rectangle and format.
                            if (this.Enabled)
                                e.Graphics.DrawString(this.Text, this.Font, new SolidBrush(this.ForeColor), pTextRect, this.pTextFormat);
                            else
                                ControlPaint.DrawStringDisabled(e.Graphics, this.Text, this.Font, Color.Transparent, this.pTextRect, this.pTextFormat);
                        }

                        //Draw the image, if any                        
                        if (pActualImage != null && e.Graphics.Clip.IsVisible(this.ImageBounds))
                            e.Graphics.DrawImage(this.pActualImage, this.ImageBounds);
                    }
                    else
                        e.Graphics.FillRectangle(Brushes.Red, new Rectangle(0, 0, Width - 1, Height - 1));
                }
			}
			catch (Exception ex)
			{
				ExceptionHandler.Process(ex);
			}
			// Runs after the custom drawing, so Paint event handlers draw over the panel.
			base.OnPaint (e);
		}

		/// <summary>
		/// Active only when EndInit found a borderless parent form. For message 0x84 the point in
		/// LParam is unpacked and converted to client coordinates. A hit on the title cell sets the
		/// parent's Move flag and returns -1 without calling the base handler. Any other point
		/// clears the flag and continues to base processing.
		/// </summary>
		protected override void WndProc(ref Message m)
		{			
			try
			{
				if (pCanMove)
				{
					if (m.Msg == 0x84)
					{
						long nParam = m.LParam.ToInt64();
						// The low and high 16 bits give x and y. Casting to short before widening
						// keeps negative screen coordinates negative.
						int nX = unchecked((short)(nParam & 0xFFFFL));
						int nY = unchecked((short)((nParam >> 16) & 0xFFFFL));
						Point p = PointToClient(new Point(nX, nY));
						if (pTitleTextCell != null && pTitleTextCell.IsOnTextCell(p.X, p.Y))
						{
							if (pParent != null)
								pParent.Move = true;
							m.Result = new IntPtr(-1);
							return;
						}
						else 
						{
							if (pParent != null)
								pParent.Move = false;
							m.Result = new IntPtr(0);
						}
					}
				}
			}
			catch (Exception e)
			{
				ExceptionHandler.Process(e);
			}
			base.WndProc (ref m);
		}
		#endregion

		/// <summary>
		/// Subclass of the parent form's window. While Move is true it answers message 0x84 itself
		/// with a result of 2 and does not pass it on. Every other message goes to the form's
		/// normal procedure.
		/// </summary>
		private class ParentNativeWindow : NativeWindow
		{
			#region Member Declarations	
			private bool pMove;
			#endregion
			
			#region Constructors
			public ParentNativeWindow()
			{
				this.pMove = false;
			}
			#endregion

			#region Properties
			/// <summary>
			/// Write-only. The panel's WndProc sets it on each 0x84 it sees over or off the title
			/// cell, and it stays set until the next such message.
			/// </summary>
			public bool Move
			{
				set { pMove = value;}
			}
			#endregion

			#region Methods
			protected override void WndProc(ref Message m)
			{
				if (m.Msg == 0x84 && pMove)
					m.Result = new IntPtr(2);
				else
					base.WndProc (ref m);
			}		
			#endregion
		}
	}
	#endregion
}
