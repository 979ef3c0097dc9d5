/*
 * Draws a Windows Forms panel as five stacked bands (header, header line, body, footer line and
 * footer) that collapses either vertically to its header, optionally keeping the footer, or
 * horizontally to an upright header strip, optionally animated by a 20 ms timer. Most property
 * setters end in PerformLayout. OnLayout then runs UpdatePanel, which has
 * CollapsingGroupPanelLayoutManager compute all bounds, gives them to the brushes and the
 * watermark locator, and invalidates, so OnPaint only draws from bounds that are already worked
 * out. pCollapsed holds the requested state and pSizeState holds what the current size is;
 * OnSizeChanged and SetBoundsCore read pSizeState to decide whether a resize becomes the expanded
 * size and whether the minimum width applies. Mouse handlers attached to every descendant control
 * drive the hot colours and the automatic collapse modes, and layout, real painting and mouse
 * handling wait until the constructor has finished and any BeginInit has been matched by EndInit.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using DorteRix.Common.Licensing;

namespace DorteRix.Controls.Bars
{
   #region CollapsingGroupPanel

   /// <summary>
   /// A group panel made of a header, a header line, a body, a footer line and a footer, each
   /// filled with a <see cref="BrushDefinition"/> and outlined with a <see cref="PenDefinition"/>.
   /// The panel collapses and expands vertically (to its header, and optionally its footer) or
   /// horizontally (to a narrow strip with an upright header), by a click on the header or by
   /// the mouse, depending on <see cref="CollapseMode"/>. The sizes of all parts are calculated
   /// by <see cref="CollapsingGroupPanelLayoutManager"/>.
   /// </summary>
   [Designer(typeof(CollapsingGroupPanelDesigner))]
   [LicenseProvider(typeof(ButtonsAndBarsLicenseProvider))]
   [ProductInformation("ICBARS", "070401")]
   [DefaultEvent("BodyBoundsChanged")]
   [Description("A group panel with header, body and footer that collapses and expands, with hot colours, images and a watermark.")]
   public class CollapsingGroupPanel : Panel, ISupportInitialize
   {
      #region Constants

      /// <summary>
      /// Number of timer ticks an animated collapse or expansion takes. At the 20 ms interval set
      /// in InitializeComponent this is about 0.2 seconds.
      /// </summary>
      private const int COLLAPSE_ANIMATION_STEPS = 10;

      #endregion

      #region Fields

      #region Header

      /// <summary>
      /// Never null: the HeaderText setter stores null as "", so DrawPanel and the footer-text
      /// choice can compare with "" and test Length without a null check.
      /// </summary>
      private string pHeaderText = "";
      /// <summary>
      /// Never null once the constructor has run, because the HeaderFont setter falls back to
      /// ResetHeaderFont when it is given null.
      /// </summary>
      private Font pHeaderFont;
      private Color pHeaderForeColor = Color.Black;
      private Image pHeaderImage;
      private HorizontalAlignment pHeaderImageAlign = HorizontalAlignment.Left;
      private CollapsingGroupPanelImageLayout pHeaderImageLayout = CollapsingGroupPanelImageLayout.Central;
      /// <summary>
      /// Every brush field is assigned only through its property, which goes through AttachBrush.
      /// Once construction has succeeded, each one is therefore non-null, tied to pAnimator and
      /// subscribed to PropertyChanged. SetHot and UpdatePanel use them without null checks.
      /// </summary>
      private BrushDefinition pHeaderBrush;
      /// <summary>
      /// Pen fields are assigned through AttachPen, so null is replaced with an empty
      /// PenDefinition, and a change to the pen repaints the panel.
      /// </summary>
      private PenDefinition pHeaderBorderPen;
      /// <summary>
      /// A width of 0 (the default) means DrawBorder draws no header outline, whatever the pen.
      /// </summary>
      private int pHeaderBorderWidth;
      private BrushDefinition pHeaderLineBrush;
      private int pHeaderLineHeight;

      #endregion

      #region Body

      private BrushDefinition pBodyBrush;
      private PenDefinition pBodyBorderPen;
      private int pBodyBorderWidth;

      #endregion

      #region Footer

      private string pFooterText = "";
      /// <summary>
      /// An empty value makes DrawPanel show FooterText while collapsed as well.
      /// </summary>
      private string pFooterTextCollapsed = "";
      private Font pFooterFont;
      private Color pFooterForeColor = Color.Black;
      private Image pFooterImage;
      private HorizontalAlignment pFooterImageAlign = HorizontalAlignment.Left;
      private CollapsingGroupPanelImageLayout pFooterImageLayout = CollapsingGroupPanelImageLayout.Central;
      private BrushDefinition pFooterBrush;
      private PenDefinition pFooterBorderPen;
      private int pFooterBorderWidth;
      private BrushDefinition pFooterLineBrush;
      private int pFooterLineHeight;
      private bool pShowFooter = true;
      private bool pShowFooterWhenCollapsed = true;
      /// <summary>
      /// A plain Hashtable that is only handed out through the internal FooterTexts property; this
      /// class writes nothing into it.
      /// </summary>
      private Hashtable pFooterTexts = new Hashtable();

      #endregion

      #region Border

      private PenDefinition pBorderPen;
      /// <summary>
      /// Defaults to 1, so the outer border is the only outline drawn until one of the part border
      /// widths is raised above 0.
      /// </summary>
      private int pBorderWidth = 1;

      #endregion

      #region Collapse and expand

      /// <summary>
      /// One switch for two things: the timer-driven size animation in CollapsePanel and
      /// ExpandPanel, and the argument passed to GoHot and GoCold in SetHot.
      /// </summary>
      private bool pAnimate;
      private CollapseMode pCollapseMode = CollapseMode.Manual;
      private CollapseDirection pCollapseDirection = CollapseDirection.Vertical;
      /// <summary>
      /// The requested state. It changes at the start of a collapse or expand, before any animation
      /// has resized the panel, so painting and FooterVisible follow the new state at once while
      /// pSizeState still reports Collapsing or Expanding.
      /// </summary>
      private bool pCollapsed;
      private bool pShowExpandCollapseButton = true;
      private bool pShowPin;
      /// <summary>
      /// The expanded size is kept up to date from four places: the designer size in the
      /// constructor, EndInit, the ExpandedHeight and ExpandedWidth setters, and OnSizeChanged
      /// while the panel is Expanded.
      /// </summary>
      private int pExpandedHeight;
      private int pExpandedWidth;
      /// <summary>
      /// Written only by the layout manager through the internal setters of CollapsedHeight and
      /// CollapsedWidth. GetCollapsedSize reads it.
      /// </summary>
      private int pCollapsedHeight;
      private int pCollapsedWidth;

      #endregion

      #region Watermark

      private Image pWatermark;
      /// <summary>
      /// In panel client coordinates. Rectangle.Empty means not placed yet, and the Watermark
      /// setter then asks the locator for new bounds.
      /// </summary>
      private Rectangle pWatermarkBounds;
      private bool pLockWatermark;
      private WatermarkLocator pWatermarkLocator;

      #endregion

      #region Volatile state

      /// <summary>
      /// True only once the constructor has got through licence validation and all set-up. Layout,
      /// painting, the hot state and the mouse handling all check it.
      /// </summary>
      [NonSerialized]
      private bool pInitialised;
      /// <summary>
      /// Set between BeginInit and EndInit. While it is set, collapsing only records the flag, and
      /// layout, resize tracking and painting are put off.
      /// </summary>
      [NonSerialized]
      private bool pInitialising;
      /// <summary>
      /// The physical size state: Expanded, Collapsing, Collapsed or Expanding. Only Expanded lets
      /// a resize update the expanded size, recalculates the collapse dimensions and applies the
      /// minimum width. Collapsing and Expanding mark the frames of an animation, and Expanding
      /// also covers the single unanimated resize in ExpandPanel.
      /// </summary>
      [NonSerialized]
      private BarSizeState pSizeState = BarSizeState.Expanded;
      /// <summary>
      /// The size when the current animation started. The timer interpolates from it, so a reversal
      /// midway continues from wherever the panel had got to.
      /// </summary>
      [NonSerialized]
      private Size pAnimationStartSize;
      [NonSerialized]
      private int pAnimationStep;
      /// <summary>
      /// Whether the brushes are currently in their hot state. SetHot compares against it so that
      /// GoHot and GoCold are not called twice in a row.
      /// </summary>
      [NonSerialized]
      private bool pHot;
      /// <summary>
      /// Whether the mouse is over the header button or pin slot. DrawHeaderControl then frames
      /// that slot.
      /// </summary>
      [NonSerialized]
      private bool pControlHot;
      /// <summary>
      /// Toggled by a left click on the pin. While it is set, neither hovering over the header nor
      /// leaving the panel collapses or expands it; clicks on the header still do.
      /// </summary>
      [NonSerialized]
      private bool pPinned;
      /// <summary>
      /// Zero until the first layout of an expanded panel, so SetBoundsCore does not clamp the
      /// width before then.
      /// </summary>
      [NonSerialized]
      private int pMinimumWidth;
      [NonSerialized]
      private bool pChildrenHidden;
      /// <summary>
      /// Only the children that were visible when the panel hid them. A child the application had
      /// already hidden is not listed, so it is not shown again on expand.
      /// </summary>
      [NonSerialized]
      private List<Control> pHiddenControls = new List<Control>();

      #endregion

      /// <summary>
      /// Holds every band, text, image and control-slot rectangle that painting and hit testing
      /// use. All of them are recalculated in UpdatePanel.
      /// </summary>
      private CollapsingGroupPanelLayoutManager pLayoutManager;
      /// <summary>
      /// Shared by all five brushes through InitialiseAnimationSupport, so it must exist before any
      /// brush is attached.
      /// </summary>
      private Animator pAnimator;
      /// <summary>
      /// Null in the designer makes OnPaint fill the panel red. It is disposed in Dispose.
      /// </summary>
      private DorteRixLicense pLicense;

      private System.ComponentModel.IContainer components = null;
      /// <summary>
      /// Owned by the components container, so it is disposed with it in Dispose. It runs only
      /// while a size animation is in progress.
      /// </summary>
      private System.Windows.Forms.Timer pAnimationTimer;

      #endregion

      #region Events

      /// <summary>
      /// Occurs when the bounds of the body, the area that holds the child controls, change.
      /// </summary>
      [Category("Layout")]
      [Description("Occurs when the bounds of the body of the panel change.")]
      public event CollapsingGroupPanelBodyBoundsChangedEventHandler BodyBoundsChanged;

      #endregion

      #region Constructor

      /// <summary>
      /// The licence is validated first. If that fails, the exception goes to ExceptionHandler,
      /// the rest of the set-up is skipped and the panel stays uninitialised: it paints red and
      /// neither lays out nor collapses.
      /// </summary>
      public CollapsingGroupPanel()
      {
         // Everything is inside the try, so a failure at any step leaves pInitialised false and
         // the panel inert instead of half set up.
         try
         {
            // The panel's own type is validated, not GetType(), so that a subclass is checked
            // against this panel's licence as well.
            pLicense = LicenseManager.Validate(typeof(CollapsingGroupPanel), this) as DorteRixLicense;

            // The Reset calls below go through property setters that call PerformLayout, and
            // OnLayout skips all of them while this is false.
            pInitialised = false;
            // Creates the timer and sets the initial size of 200 by 150, which is then copied into
            // the expanded size.
            InitializeComponent();

            SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
            SetStyle(ControlStyles.UserPaint, true);
            SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            SetStyle(ControlStyles.ResizeRedraw, true);
            // Windows Forms only accepts a transparent BackColor when this style is set, so it has
            // to come before the BackColor assignment below.
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            UpdateStyles();
            this.BackColor = Color.Transparent;

            // The animator must exist before the brushes are attached to it.
            pAnimator = new Animator(this, 25);
            // Created before the Reset calls, so the BodyBounds getter and DisplayRectangle can
            // rely on it once construction has finished.
            pLayoutManager = new CollapsingGroupPanelLayoutManager(this);
            pWatermarkLocator = new WatermarkLocator();

            ResetHeaderFont();
            ResetFooterFont();
            // Each brush Reset assigns through its public property, so the default brush is
            // attached to the animator and to change notification like a brush set by the user.
            ResetHeaderBrush();
            ResetHeaderLineBrush();
            ResetBodyBrush();
            ResetFooterLineBrush();
            ResetFooterBrush();
            ResetBorderPen();
            ResetHeaderBorderPen();
            ResetBodyBorderPen();
            ResetFooterBorderPen();

            // The designer's initial size seeds the expanded size.
            pExpandedHeight = this.Height;
            pExpandedWidth = this.Width;

            // Hot tracking follows the mouse over the panel and over all its child controls.
            this.MouseEnter += new EventHandler(OnPanelMouseEnter);
            this.MouseLeave += new EventHandler(OnPanelMouseLeave);
            // Every control added to the panel, and through AttachControl every control nested
            // inside it, gets the same enter and leave handlers. The panel stays hot while the
            // mouse is over any of them.
            this.ControlAdded += new ControlEventHandler(OnControlAdded);
            this.ControlRemoved += new ControlEventHandler(OnControlRemoved);

            pInitialised = true;
         }
         catch (Exception e)
         {
            // The exception is not rethrown, so a failed licence check still produces a control
            // object. It paints red and ignores layout and the mouse.
            ExceptionHandler.Process(e);
         }
      }

      #endregion

      #region Component Designer generated code

      /// <summary>
      /// Required method for Designer support - do not modify
      /// the contents of this method with the code editor.
      /// </summary>
      private void InitializeComponent()
      {
         this.components = new System.ComponentModel.Container();
         this.pAnimationTimer = new System.Windows.Forms.Timer(this.components);
         this.SuspendLayout();
         //
         // pAnimationTimer
         //
         this.pAnimationTimer.Interval = 20;
         this.pAnimationTimer.Tick += new System.EventHandler(this.OnAnimationTimerTick);
         //
         // CollapsingGroupPanel
         //
         this.Size = new System.Drawing.Size(200, 150);
         this.ResumeLayout(false);
      }

      #endregion

      #region Public Properties

      #region Header

      [Category("Header")]
      [Browsable(true)]
      [DefaultValue("")]
      [Description("The text displayed in the header.")]
      public string HeaderText
      {
         get { return pHeaderText; }
         set
         {
            // The layout compares the texts with "", so null is stored as "".
            pHeaderText = value == null ? "" : value;
            OnPropertyChanged("HeaderText", value);
         }
      }

      [Category("Header")]
      [Browsable(true)]
      [StyleProperty]
      [Description("The font of the header text.")]
      public Font HeaderFont
      {
         get { return pHeaderFont; }
         set
         {
            // Null restores the bold default font instead of leaving the header without a font.
            // DrawText would skip text drawn with a null font.
            if (value != null)
               pHeaderFont = value;
            else
               ResetHeaderFont();
            OnPropertyChanged("HeaderFont", value);
         }
      }

      private void ResetHeaderFont()
      {
         // A new bold font based on Control.DefaultFont. Each reset creates its own Font instance.
         pHeaderFont = new Font(Control.DefaultFont, FontStyle.Bold);
         OnPropertyChanged("HeaderFont", pHeaderFont);
      }

      [Category("Header")]
      [Browsable(true)]
      [StyleProperty]
      [DefaultValue(typeof(Color), "Black")]
      [Description("The colour of the header text, the expand/collapse button and the pin.")]
      public Color HeaderForeColor
      {
         get { return pHeaderForeColor; }
         set
         {
            pHeaderForeColor = value;
            OnPropertyChanged("HeaderForeColor", value);
         }
      }

      [Category("Header")]
      [Browsable(true)]
      [DefaultValue(null)]
      [Description("The image displayed in the header.")]
      public Image HeaderImage
      {
         get { return pHeaderImage; }
         set
         {
            pHeaderImage = value;
            OnPropertyChanged("HeaderImage", value);
         }
      }

      [Category("Header")]
      [Browsable(true)]
      [StyleProperty]
      [DefaultValue(HorizontalAlignment.Left)]
      [Description("The horizontal position of the header image. A centred image lies under the centred header text.")]
      public HorizontalAlignment HeaderImageAlign
      {
         get { return pHeaderImageAlign; }
         set
         {
            pHeaderImageAlign = value;
            OnPropertyChanged("HeaderImageAlign", value);
         }
      }

      [Category("Header")]
      [Browsable(true)]
      [StyleProperty]
      [DefaultValue(CollapsingGroupPanelImageLayout.Central)]
      [Description("How the header image is placed against the header: centred, extending above or below it, or sizing the header to the image.")]
      public CollapsingGroupPanelImageLayout HeaderImageLayout
      {
         get { return pHeaderImageLayout; }
         set
         {
            pHeaderImageLayout = value;
            OnPropertyChanged("HeaderImageLayout", value);
         }
      }

      [Category("Header")]
      [Browsable(true)]
      [StyleProperty]
      [Description("The brush that fills the header.")]
      public BrushDefinition HeaderBrush
      {
         get { return pHeaderBrush; }
         set
         {
            // AttachBrush unsubscribes the previous brush before returning the new one, so a
            // replaced brush no longer repaints this panel when it changes.
            pHeaderBrush = AttachBrush(pHeaderBrush, value);
            OnPropertyChanged("HeaderBrush", value);
         }
      }

      private void ResetHeaderBrush()
      {
         // Assigned through the property, not the field, so the brush goes through AttachBrush.
         HeaderBrush = new BrushDefinition(BrushStyle.Solid, Color.LightSkyBlue, 255, Color.Empty, 255, FadeDirection.N, Color.DodgerBlue, 255, Color.Empty, 255);
      }

      [Category("Header")]
      [Browsable(true)]
      [StyleProperty]
      [Description("The pen that outlines the header.")]
      public PenDefinition HeaderBorderPen
      {
         get { return pHeaderBorderPen; }
         set
         {
            pHeaderBorderPen = AttachPen(pHeaderBorderPen, value);
            OnPropertyChanged("HeaderBorderPen", value);
         }
      }

      private void ResetHeaderBorderPen()
      {
         HeaderBorderPen = new PenDefinition(Color.Black, 255);
      }

      [Category("Header")]
      [Browsable(true)]
      [StyleProperty]
      [DefaultValue(0)]
      [Description("The width, in pixels, of the header outline.")]
      public int HeaderBorderWidth
      {
         get { return pHeaderBorderWidth; }
         set
         {
            pHeaderBorderWidth = value;
            OnPropertyChanged("HeaderBorderWidth", value);
         }
      }

      [Category("Header")]
      [Browsable(true)]
      [StyleProperty]
      [Description("The brush that fills the line between the header and the body.")]
      public BrushDefinition HeaderLineBrush
      {
         get { return pHeaderLineBrush; }
         set
         {
            pHeaderLineBrush = AttachBrush(pHeaderLineBrush, value);
            OnPropertyChanged("HeaderLineBrush", value);
         }
      }

      private void ResetHeaderLineBrush()
      {
         HeaderLineBrush = new BrushDefinition(BrushStyle.Solid, Color.Empty, 255, Color.Empty, 255, FadeDirection.N, Color.Empty, 255, Color.Empty, 255);
      }

      [Category("Header")]
      [Browsable(true)]
      [StyleProperty]
      [DefaultValue(0)]
      [Description("The height, in pixels, of the line between the header and the body.")]
      public int HeaderLineHeight
      {
         get { return pHeaderLineHeight; }
         set
         {
            pHeaderLineHeight = value;
            OnPropertyChanged("HeaderLineHeight", value);
         }
      }

      #endregion

      #region Body

      [Category("Body")]
      [Browsable(true)]
      [StyleProperty]
      [Description("The brush that fills the body.")]
      public BrushDefinition BodyBrush
      {
         get { return pBodyBrush; }
         set
         {
            pBodyBrush = AttachBrush(pBodyBrush, value);
            OnPropertyChanged("BodyBrush", value);
         }
      }

      private void ResetBodyBrush()
      {
         BodyBrush = new BrushDefinition(BrushStyle.Solid, Color.White, 255, Color.Empty, 255, FadeDirection.N, Color.Empty, 255, Color.Empty, 255);
      }

      [Category("Body")]
      [Browsable(true)]
      [StyleProperty]
      [Description("The pen that outlines the body.")]
      public PenDefinition BodyBorderPen
      {
         get { return pBodyBorderPen; }
         set
         {
            pBodyBorderPen = AttachPen(pBodyBorderPen, value);
            OnPropertyChanged("BodyBorderPen", value);
         }
      }

      private void ResetBodyBorderPen()
      {
         BodyBorderPen = new PenDefinition(Color.Empty, 255);
      }

      [Category("Body")]
      [Browsable(true)]
      [StyleProperty]
      [DefaultValue(0)]
      [Description("The width, in pixels, of the body outline.")]
      public int BodyBorderWidth
      {
         get { return pBodyBorderWidth; }
         set
         {
            pBodyBorderWidth = value;
            OnPropertyChanged("BodyBorderWidth", value);
         }
      }

      /// <summary>
      /// The area inside the body outline, where the child controls are laid out. The same
      /// rectangle is passed with <see cref="BodyBoundsChanged"/>.
      /// </summary>
      [Browsable(false)]
      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      public Rectangle BodyBounds
      {
         // Empty when the layout manager was never created, for example after a failed licence
         // check in the constructor.
         get
         {
            if (pLayoutManager == null)
               return Rectangle.Empty;
            // Reads the inner body rectangle, not the band that the body brush fills (BodyBounds
            // on the layout manager).
            return pLayoutManager.BodyBodyBounds;
         }
      }

      #endregion

      #region Footer

      [Category("Footer")]
      [Browsable(true)]
      [DefaultValue("")]
      [Description("The text displayed in the footer.")]
      public string FooterText
      {
         get { return pFooterText; }
         set
         {
            // Stored as "" for null, which DrawPanel relies on when it checks the collapsed text
            // against "".
            pFooterText = value == null ? "" : value;
            OnPropertyChanged("FooterText", value);
         }
      }

      [Category("Footer")]
      [Browsable(true)]
      [DefaultValue("")]
      [Description("The text displayed in the footer while the panel is collapsed. When empty, FooterText is displayed.")]
      public string FooterTextCollapsed
      {
         get { return pFooterTextCollapsed; }
         set
         {
            pFooterTextCollapsed = value == null ? "" : value;
            OnPropertyChanged("FooterTextCollapsed", value);
         }
      }

      [Category("Footer")]
      [Browsable(true)]
      [StyleProperty]
      [Description("The font of the footer text.")]
      public Font FooterFont
      {
         get { return pFooterFont; }
         set
         {
            // Like HeaderFont, null falls back to the default footer font, here regular instead of
            // bold.
            if (value != null)
               pFooterFont = value;
            else
               ResetFooterFont();
            OnPropertyChanged("FooterFont", value);
         }
      }

      private void ResetFooterFont()
      {
         pFooterFont = new Font(Control.DefaultFont, FontStyle.Regular);
         OnPropertyChanged("FooterFont", pFooterFont);
      }

      [Category("Footer")]
      [Browsable(true)]
      [StyleProperty]
      [DefaultValue(typeof(Color), "Black")]
      [Description("The colour of the footer text.")]
      public Color FooterForeColor
      {
         get { return pFooterForeColor; }
         set
         {
            pFooterForeColor = value;
            OnPropertyChanged("FooterForeColor", value);
         }
      }

      [Category("Footer")]
      [Browsable(true)]
      [DefaultValue(null)]
      [Description("The image displayed in the footer.")]
      public Image FooterImage
      {
         get { return pFooterImage; }
         set
         {
            pFooterImage = value;
            OnPropertyChanged("FooterImage", value);
         }
      }

      [Category("Footer")]
      [Browsable(true)]
      [StyleProperty]
      [DefaultValue(HorizontalAlignment.Left)]
      [Description("The horizontal position of the footer image.")]
      public HorizontalAlignment FooterImageAlign
      {
         get { return pFooterImageAlign; }
         set
         {
            pFooterImageAlign = value;
            OnPropertyChanged("FooterImageAlign", value);
         }
      }

      [Category("Footer")]
      [Browsable(true)]
      [StyleProperty]
      [DefaultValue(CollapsingGroupPanelImageLayout.Central)]
      [Description("How the footer image is placed against the footer: centred, extending above or below it, or sizing the footer to the image.")]
      public CollapsingGroupPanelImageLayout FooterImageLayout
      {
         get { return pFooterImageLayout; }
         set
         {
            pFooterImageLayout = value;
            OnPropertyChanged("FooterImageLayout", value);
         }
      }

      [Category("Footer")]
      [Browsable(true)]
      [StyleProperty]
      [Description("The brush that fills the footer.")]
      public BrushDefinition FooterBrush
      {
         get { return pFooterBrush; }
         set
         {
            pFooterBrush = AttachBrush(pFooterBrush, value);
            OnPropertyChanged("FooterBrush", value);
         }
      }

      private void ResetFooterBrush()
      {
         // Assigned through FooterBrush so it is attached like any other brush.
         FooterBrush = new BrushDefinition(BrushStyle.Solid, Color.FromArgb(255, 255, 192), 255, Color.Empty, 255, FadeDirection.N, Color.Yellow, 255, Color.Empty, 255);
      }

      [Category("Footer")]
      [Browsable(true)]
      [StyleProperty]
      [Description("The pen that outlines the footer.")]
      public PenDefinition FooterBorderPen
      {
         get { return pFooterBorderPen; }
         set
         {
            pFooterBorderPen = AttachPen(pFooterBorderPen, value);
            OnPropertyChanged("FooterBorderPen", value);
         }
      }

      private void ResetFooterBorderPen()
      {
         FooterBorderPen = new PenDefinition(Color.Black, 255);
      }

      [Category("Footer")]
      [Browsable(true)]
      [StyleProperty]
      [DefaultValue(0)]
      [Description("The width, in pixels, of the footer outline.")]
      public int FooterBorderWidth
      {
         get { return pFooterBorderWidth; }
         set
         {
            pFooterBorderWidth = value;
            OnPropertyChanged("FooterBorderWidth", value);
         }
      }

      [Category("Footer")]
      [Browsable(true)]
      [StyleProperty]
      [Description("The brush that fills the line between the body and the footer.")]
      public BrushDefinition FooterLineBrush
      {
         get { return pFooterLineBrush; }
         set
         {
            pFooterLineBrush = AttachBrush(pFooterLineBrush, value);
            OnPropertyChanged("FooterLineBrush", value);
         }
      }

      private void ResetFooterLineBrush()
      {
         FooterLineBrush = new BrushDefinition(BrushStyle.Solid, Color.Empty, 255, Color.Empty, 255, FadeDirection.N, Color.Empty, 255, Color.Empty, 255);
      }

      [Category("Footer")]
      [Browsable(true)]
      [StyleProperty]
      [DefaultValue(0)]
      [Description("The height, in pixels, of the line between the body and the footer.")]
      public int FooterLineHeight
      {
         get { return pFooterLineHeight; }
         set
         {
            pFooterLineHeight = value;
            OnPropertyChanged("FooterLineHeight", value);
         }
      }

      [Category("Footer")]
      [Browsable(true)]
      [StyleProperty]
      [DefaultValue(true)]
      [Description("Specifies if the footer is displayed.")]
      public bool ShowFooter
      {
         get { return pShowFooter; }
         set
         {
            // FooterVisible combines this flag with the collapsed state and
            // ShowFooterWhenCollapsed, and DrawPanel paints the footer only when that result is
            // true and the footer band has height.
            pShowFooter = value;
            OnPropertyChanged("ShowFooter", value);
         }
      }

      [Category("Footer")]
      [Browsable(true)]
      [DefaultValue(true)]
      [Description("Specifies if the footer stays displayed when the panel is collapsed vertically.")]
      public bool ShowFooterWhenCollapsed
      {
         get { return pShowFooterWhenCollapsed; }
         set
         {
            pShowFooterWhenCollapsed = value;
            OnPropertyChanged("ShowFooterWhenCollapsed", value);
         }
      }

      #endregion

      #region Border

      [Category("Border")]
      [Browsable(true)]
      [StyleProperty]
      [Description("The pen that outlines the whole panel.")]
      public PenDefinition BorderPen
      {
         get { return pBorderPen; }
         set
         {
            pBorderPen = AttachPen(pBorderPen, value);
            OnPropertyChanged("BorderPen", value);
         }
      }

      private void ResetBorderPen()
      {
         BorderPen = new PenDefinition(Color.Black, 255);
      }

      [Category("Border")]
      [Browsable(true)]
      [StyleProperty]
      [DefaultValue(1)]
      [Description("The width, in pixels, of the outline of the whole panel.")]
      public int BorderWidth
      {
         get { return pBorderWidth; }
         set
         {
            pBorderWidth = value;
            OnPropertyChanged("BorderWidth", value);
         }
      }

      #endregion

      #region Collapse and expand

      [Category("Behavior")]
      [Browsable(true)]
      [StyleProperty]
      [DefaultValue(false)]
      [Description("Sets if collapsing, expanding and the hot colours change smoothly or abruptly.")]
      public bool Animate
      {
         get { return pAnimate; }
         set
         {
            pAnimate = value;
            OnPropertyChanged("Animate", value);
         }
      }

      [Category("Behavior")]
      [Browsable(true)]
      [DefaultValue(CollapseMode.Manual)]
      [Description("Specifies whether the panel collapses and expands on a click on the header or when the mouse moves over or leaves it.")]
      public CollapseMode CollapseMode
      {
         get { return pCollapseMode; }
         set
         {
            pCollapseMode = value;
            OnPropertyChanged("CollapseMode", value);
         }
      }

      [Category("Behavior")]
      [Browsable(true)]
      [DefaultValue(CollapseDirection.Vertical)]
      [RefreshProperties(RefreshProperties.All)]
      [Description("The direction in which the panel collapses: vertically to its header, or horizontally to an upright header.")]
      public CollapseDirection CollapseDirection
      {
         get { return pCollapseDirection; }
         set
         {
            if (pCollapseDirection != value)
            {
               // A collapsed panel is expanded first, so that the expanded size is kept, and is
               // then collapsed again in the new direction.
               bool collapsed = pCollapsed;
               // Both calls are unanimated, so the panel is in its new collapsed shape as soon as
               // the setter returns. When the panel is expanded, only the field changes, and the
               // next collapse uses the new direction.
               if (collapsed)
                  ExpandPanel(false);
               pCollapseDirection = value;
               if (collapsed)
                  CollapsePanel(false);
            }
            OnPropertyChanged("CollapseDirection", value);
         }
      }

      [Category("Behavior")]
      [Browsable(true)]
      [DefaultValue(false)]
      [RefreshProperties(RefreshProperties.All)]
      [Description("Specifies if the panel is collapsed.")]
      public bool Collapsed
      {
         get { return pCollapsed; }
         set
         {
            // Goes straight to CollapsePanel or ExpandPanel, which skip anything that is already
            // in the requested state and do their own layout. No OnPropertyChanged call is needed.
            // During BeginInit and EndInit only the flag is recorded.
            if (value)
               CollapsePanel(pAnimate);
            else
               ExpandPanel(pAnimate);
         }
      }

      [Category("Behavior")]
      [Browsable(true)]
      [DefaultValue(true)]
      [Description("Specifies if the expand/collapse button is displayed in the header.")]
      public bool ShowExpandCollapseButton
      {
         get { return pShowExpandCollapseButton; }
         set
         {
            pShowExpandCollapseButton = value;
            OnPropertyChanged("ShowExpandCollapseButton", value);
         }
      }

      [Category("Behavior")]
      [Browsable(true)]
      [DefaultValue(false)]
      [Description("Specifies if a pin is displayed in the header in place of the expand/collapse button. A pinned panel is not collapsed or expanded by the mouse.")]
      public bool ShowPin
      {
         get { return pShowPin; }
         set
         {
            pShowPin = value;
            OnPropertyChanged("ShowPin", value);
         }
      }

      [Category("Layout")]
      [Browsable(true)]
      [Description("The height of the panel when expanded.")]
      public int ExpandedHeight
      {
         get { return pExpandedHeight; }
         set
         {
            // Setting Height below raises OnSizeChanged, which writes the actual height back into
            // pExpandedHeight while the panel is Expanded.
            pExpandedHeight = value;
            // While collapsed only the stored value changes; it is applied on the next expand.
            if (!pCollapsed && this.Height != pExpandedHeight)
               this.Height = pExpandedHeight;
            OnPropertyChanged("ExpandedHeight", value);
         }
      }

      [Category("Layout")]
      [Browsable(true)]
      [Description("The width of the panel when expanded.")]
      public int ExpandedWidth
      {
         get { return pExpandedWidth; }
         set
         {
            pExpandedWidth = value;
            // The width goes through SetBoundsCore, which clamps it to the minimum width. With a
            // minimum of 80, setting ExpandedWidth to 50 gives a width of 80, and OnSizeChanged
            // then stores 80 as the expanded width.
            if (!pCollapsed && this.Width != pExpandedWidth)
               this.Width = pExpandedWidth;
            OnPropertyChanged("ExpandedWidth", value);
         }
      }

      /// <summary>
      /// The height of the collapsed panel, as calculated by the layout manager.
      /// </summary>
      [Browsable(false)]
      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      public int CollapsedHeight
      {
         get { return pCollapsedHeight; }
         // Internal so that only the layout manager sets it. Designer serialization is hidden
         // because the value is recalculated from the layout.
         internal set { pCollapsedHeight = value; }
      }

      /// <summary>
      /// The width of the collapsed panel, as calculated by the layout manager.
      /// </summary>
      [Browsable(false)]
      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      public int CollapsedWidth
      {
         get { return pCollapsedWidth; }
         internal set { pCollapsedWidth = value; }
      }

      #endregion

      #region Watermark

      [Category("Watermark")]
      [Browsable(true)]
      [DefaultValue(null)]
      [Description("The image displayed as the watermark of the body.")]
      public Image Watermark
      {
         get { return pWatermark; }
         set
         {
            pWatermark = value;
            // Bounds are generated only when none have been stored, and not during initialisation,
            // where the serialized WatermarkBounds is expected to follow. Setting a new image
            // keeps existing bounds.
            if (pInitialised && !pInitialising && pWatermark != null && pWatermarkBounds == Rectangle.Empty)
               WatermarkBounds = pWatermarkLocator.CreateNewBounds(pWatermark, BodyBounds);
            // Only a repaint: the image does not change any band, so no relayout is started.
            this.Invalidate();
         }
      }

      [Category("Watermark")]
      [Browsable(true)]
      [Description("The location and size of the watermark on the panel.")]
      public Rectangle WatermarkBounds
      {
         get { return pWatermarkBounds; }
         set
         {
            pWatermarkBounds = value;
            // Resetting the locator makes the next layout take these bounds as they are instead
            // of moving the old ones with the body.
            if (pWatermarkLocator != null)
               pWatermarkLocator.Reset();
            this.Invalidate();
         }
      }

      [Category("Design")]
      [Browsable(true)]
      [DesignOnly(true)]
      [DefaultValue(false)]
      [Description("Specifies if the size and location of the watermark is locked on the designer surface.")]
      public bool LockWatermark
      {
         get { return pLockWatermark; }
         // Stored without relayout or repaint; nothing in this class reads it.
         set { pLockWatermark = value; }
      }

      #endregion

      #endregion

      #region Internal Properties

      internal Animator Animator
      {
         get { return pAnimator; }
      }

      internal WatermarkLocator WatermarkLocator
      {
         get { return pWatermarkLocator; }
      }

      internal DorteRixLicense License
      {
         get { return pLicense; }
         // Settable from inside the assembly; OnPaint and Dispose read whatever licence is stored
         // here at the time.
         set { pLicense = value; }
      }

      /// <summary>
      /// Further footer texts, keyed by their source, whose height the footer also makes room for.
      /// The values are strings.
      /// </summary>
      internal IDictionary FooterTexts
      {
         get { return pFooterTexts; }
      }

      /// <summary>
      /// The footer is shown when ShowFooter is set, unless the panel is collapsed and
      /// ShowFooterWhenCollapsed is cleared.
      /// </summary>
      internal bool FooterVisible
      {
         // For example, with ShowFooter true, the panel collapsed and ShowFooterWhenCollapsed
         // false, this is false. An expanded panel shows the footer whenever ShowFooter is true.
         get { return pShowFooter && (!pCollapsed || pShowFooterWhenCollapsed); }
      }

      /// <summary>
      /// The panel shows only its upright header: it is collapsed horizontally.
      /// </summary>
      private bool HeaderOnly
      {
         // A vertically collapsed panel is not HeaderOnly; it is still drawn by DrawPanel with its
         // shortened bands.
         get { return pCollapsed && pCollapseDirection == CollapseDirection.Horizontal; }
      }

      #endregion

      #region Overridden Properties

      /// <summary>
      /// Child controls are laid out in the body.
      /// </summary>
      public override Rectangle DisplayRectangle
      {
         get
         {
            // The layout manager's body rectangle is used only once it is visible by
            // DrawingUtilities.Visible. Before that, and after a failed construction, the base
            // display rectangle is returned.
            if (pInitialised && pLayoutManager != null && DrawingUtilities.Visible(pLayoutManager.BodyBodyBounds))
               return pLayoutManager.BodyBodyBounds;
            return base.DisplayRectangle;
         }
      }

      #endregion

      #region ISupportInitialize Implementation

      public void BeginInit()
      {
         // Layout, painting and the tracking of the expanded size wait until EndInit, so the
         // designer can set the properties in any order.
         pInitialising = true;
      }

      public void EndInit()
      {
         try
         {
            pInitialising = false;
            // An uninitialised panel ignores EndInit apart from clearing the flag, so it stays
            // inert.
            if (pInitialised)
            {
               if (pCollapsed)
               {
                  // Collapsed was set while initialising: the serialized size is already the
                  // collapsed one, so only the collapse dimensions and the children are updated.
                  pLayoutManager.CalculateCollapseDimensions();
                  pSizeState = BarSizeState.Collapsed;
                  UpdateChildControls();
               }
               else
               {
                  // A panel that was not collapsed takes its serialized size as its expanded size.
                  // This replaces the size seeded in the constructor.
                  pExpandedHeight = this.Height;
                  pExpandedWidth = this.Width;
               }
               // The first real layout after initialisation, because every PerformLayout before it
               // was skipped in OnLayout.
               this.PerformLayout();
            }
         }
         catch (Exception e)
         {
            ExceptionHandler.Process(e);
         }
      }

      #endregion

      #region Internal Methods

      /// <summary>
      /// Brushes and pens call this when one of their properties changes.
      /// </summary>
      internal void OnPropertyChanged(object sender, PropertyChangedEventArgs e)
      {
         try
         {
            // A brush or pen change affects colours only, not bounds, so a repaint is enough and
            // no relayout is started.
            this.Invalidate();
         }
         catch (Exception ex)
         {
            ExceptionHandler.Process(ex);
         }
      }

      internal object GetDesignTimeService(Type type)
      {
         // Exposes the protected GetService to code in the same assembly.
         return GetService(type);
      }

      internal void RaiseBodyBoundsChangedEvent(Rectangle bounds)
      {
         // The handler list is read once per raise; with no subscribers nothing is allocated.
         if (BodyBoundsChanged != null)
            BodyBoundsChanged(this, new CollapsingGroupPanelBodyBoundsChangedEventArgs(bounds));
      }

      /// <summary>
      /// The header text of a horizontally collapsed panel runs from top to bottom, on one line,
      /// centred across the strip.
      /// </summary>
      internal static StringFormat GetVerticallyCollapsedHeaderTextStringFormat()
      {
         // A new StringFormat on every call. DrawText disposes the format it is given, so a shared
         // instance would not survive the first draw.
         StringFormat format = new StringFormat(StringFormatFlags.DirectionVertical | StringFormatFlags.NoWrap);
         format.Alignment = StringAlignment.Near;
         format.LineAlignment = StringAlignment.Center;
         format.Trimming = StringTrimming.EllipsisCharacter;
         return format;
      }

      #endregion

      #region Private Methods

      /// <summary>
      /// Every property change triggers a full relayout, which does nothing until initialisation
      /// is complete.
      /// </summary>
      private void OnPropertyChanged(string name, object value)
      {
         try
         {
            // The name and value are not used. Each caller's change is handled by recomputing
            // everything in OnLayout.
            this.PerformLayout();
         }
         catch (Exception e)
         {
            ExceptionHandler.Process(e);
         }
      }

      /// <summary>
      /// Detaches the old brush and connects the new one to the animator and to change
      /// notification. Null is replaced with an empty brush.
      /// </summary>
      private BrushDefinition AttachBrush(BrushDefinition oldBrush, BrushDefinition newBrush)
      {
         // A delegate made with new for the same instance method on the same object is equal to
         // the one added earlier, so this -= removes that subscription. Assigning the same brush
         // again detaches and reattaches it, which leaves one subscription.
         if (oldBrush != null)
            oldBrush.PropertyChanged -= new PropertyChangedEventHandler(OnPropertyChanged);
         if (newBrush == null)
            newBrush = new BrushDefinition();
         // Relies on pAnimator already existing; this is why the constructor creates the animator
         // before calling the Reset methods.
         newBrush.InitialiseAnimationSupport(pAnimator);
         newBrush.PropertyChanged += new PropertyChangedEventHandler(OnPropertyChanged);
         return newBrush;
      }

      private PenDefinition AttachPen(PenDefinition oldPen, PenDefinition newPen)
      {
         if (oldPen != null)
            oldPen.PropertyChanged -= new PropertyChangedEventHandler(OnPropertyChanged);
         if (newPen == null)
            newPen = new PenDefinition();
         // Pens get change notification only; they take no part in hot or animated colour changes.
         newPen.PropertyChanged += new PropertyChangedEventHandler(OnPropertyChanged);
         return newPen;
      }

      private void CollapsePanel(bool animate)
      {
         if (!pCollapsed)
         {
            // During initialisation, or after a failed construction, only the flag is set, and
            // EndInit completes the collapse.
            if (pInitialised && !pInitialising)
            {
               // The collapsed size is calculated while the panel is still expanded.
               pLayoutManager.CalculateCollapseDimensions();
               pCollapsed = true;
               // Runs after pCollapsed is set, so the children are hidden before the panel starts
               // to shrink and do not overflow the header while it animates.
               UpdateChildControls();
               // The designer never animates, so a collapse set on the designer surface shows its
               // final size at once.
               if (animate && !this.DesignMode)
               {
                  StartSizeAnimation(BarSizeState.Collapsing);
               }
               else
               {
                  // The state is set first so that the size change is not taken as a new
                  // expanded size.
                  pSizeState = BarSizeState.Collapsed;
                  // Stops any expand animation still running, so no late tick pulls the panel back
                  // open.
                  pAnimationTimer.Stop();
                  // Goes through OnSizeChanged with the state already Collapsed, so the expanded
                  // size survives; only the side that does not collapse is copied into it.
                  this.Size = GetCollapsedSize();
                  this.PerformLayout();
               }
            }
            else
               pCollapsed = true;
         }
      }

      private void ExpandPanel(bool animate)
      {
         if (pCollapsed)
         {
            // Cleared before anything else, so even during initialisation the panel counts as
            // expanded at once.
            pCollapsed = false;
            if (pInitialised && !pInitialising)
            {
               if (animate && !this.DesignMode)
               {
                  // The children stay hidden for the whole animation, because UpdateChildControls
                  // treats Expanding like collapsed. The final tick shows them.
                  StartSizeAnimation(BarSizeState.Expanding);
               }
               else
               {
                  // Expanding during the resize keeps OnSizeChanged from storing anything and
                  // keeps SetBoundsCore from clamping. Only afterwards does the state become
                  // Expanded, so UpdateChildControls then shows the children.
                  pSizeState = BarSizeState.Expanding;
                  pAnimationTimer.Stop();
                  // Restores the stored expanded size on both sides, even if only one side was
                  // collapsed.
                  this.Size = new Size(pExpandedWidth, pExpandedHeight);
                  pSizeState = BarSizeState.Expanded;
                  UpdateChildControls();
                  this.PerformLayout();
               }
            }
         }
      }

      /// <summary>
      /// A vertical collapse keeps the width, a horizontal one keeps the height.
      /// </summary>
      private Size GetCollapsedSize()
      {
         // For example, a 200 by 150 panel with a collapsed height of 24 collapses vertically to
         // 200 by 24. Collapsed horizontally with a collapsed width of 22, it becomes 22 by 150.
         if (pCollapseDirection == CollapseDirection.Vertical)
            return new Size(this.Width, pCollapsedHeight);
         else
            return new Size(pCollapsedWidth, this.Height);
      }

      private void StartSizeAnimation(BarSizeState sizeState)
      {
         pSizeState = sizeState;
         // Starting from the current size lets a collapse that reverses halfway into an expand
         // grow from its present height instead of jumping.
         pAnimationStartSize = this.Size;
         // Restarts the count, so every animation takes COLLAPSE_ANIMATION_STEPS ticks whatever
         // distance it covers.
         pAnimationStep = 0;
         pAnimationTimer.Start();
      }

      /// <summary>
      /// The child controls are hidden while the panel is collapsed or expanding, and the ones
      /// hidden here are shown again once it is expanded. Nothing is hidden while the panel itself
      /// is not visible, because then the children report themselves hidden too; the next call
      /// after the panel is shown catches up.
      /// </summary>
      private void UpdateChildControls()
      {
         if (pCollapsed || pSizeState == BarSizeState.Expanding)
         {
            if (!pChildrenHidden && this.Visible)
            {
               // The visible children are listed first and hidden in a second loop. With three
               // children, one of them already hidden by the application, two are listed and
               // hidden, and on expand only those two are shown again.
               pHiddenControls.Clear();
               foreach (Control control in this.Controls)
               {
                  if (control.Visible)
                     pHiddenControls.Add(control);
               }
               foreach (Control control in pHiddenControls)
                  control.Visible = false;
               // Guards against a second pass. Calling this again while collapsed would otherwise
               // record the now hidden children as the set to keep hidden.
               pChildrenHidden = true;
            }
         }
         else if (pChildrenHidden)
         {
            foreach (Control control in pHiddenControls)
            {
               // A listed control that has since been moved to another parent is not made visible
               // again.
               if (control.Parent == this)
                  control.Visible = true;
            }
            pHiddenControls.Clear();
            pChildrenHidden = false;
         }
      }

      /// <summary>
      /// Lays out the parts through the layout manager and passes their bounds to the brushes and
      /// the watermark locator.
      /// </summary>
      private void UpdatePanel()
      {
         // The collapse dimensions and the minimum width are only taken from the expanded panel;
         // some of the footer image calculations use the current height.
         if (pSizeState == BarSizeState.Expanded)
         {
            // While collapsed or animating, the stored collapse dimensions and minimum width are
            // left as they were, so a shrunken panel is never measured as if it were expanded.
            pLayoutManager.CalculateCollapseDimensions();
            pMinimumWidth = pLayoutManager.GetMinimumWidth();
         }

         // Recomputes every band, text, image and control-slot rectangle for the current size and
         // state.
         pLayoutManager.LayoutCollapsingGroupPanel();

         // The brushes need their bounds for gradients and to have the animator repaint them.
         if (HeaderOnly)
         {
            // When collapsed horizontally only the header is painted, so the other brushes keep
            // their last expanded bounds.
            pHeaderBrush.Bounds = pLayoutManager.HeaderBounds;
         }
         else
         {
            pHeaderBrush.Bounds = pLayoutManager.HeaderBounds;
            pHeaderLineBrush.Bounds = pLayoutManager.HeaderLineBounds;
            pBodyBrush.Bounds = pLayoutManager.BodyBounds;
            pFooterLineBrush.Bounds = pLayoutManager.FooterLineBounds;
            pFooterBrush.Bounds = pLayoutManager.FooterBounds;
         }

         UpdateWatermarkBounds();
      }

      private void UpdateWatermarkBounds()
      {
         // The watermark is not moved while collapsed, so the shrunken body cannot pull it along.
         if (pWatermark != null && !pCollapsed)
         {
            // Before the first layout the stored bounds are taken as they are. After that the
            // locator moves them with the body and writes them back through the named property.
            if (!pWatermarkLocator.Initialised)
               pWatermarkLocator.InitialiseBounds(pWatermarkBounds, BodyBounds);
            else
               pWatermarkLocator.UpdateControlWatermarkBounds(this.DesignMode, this, "WatermarkBounds", BodyBounds);
         }
      }

      private void SetHot(bool hot)
      {
         // A panel that failed to initialise never goes hot, and a repeated enter or leave changes
         // nothing.
         if (pInitialised && pHot != hot)
         {
            pHot = hot;
            // The five band brushes change with hot tracking; the pens do not.
            BrushDefinition[] brushes = new BrushDefinition[] { pHeaderBrush, pHeaderLineBrush, pBodyBrush, pFooterLineBrush, pFooterBrush };
            foreach (BrushDefinition brush in brushes)
            {
               if (hot)
                  brush.GoHot(pAnimate);
               else
                  brush.GoCold(pAnimate);
            }
         }
      }

      private bool CollapsesAutomatically
      {
         // Automatic and AutomaticCollapse collapse when the mouse leaves. Manual and None never
         // collapse on their own.
         get { return pCollapseMode == CollapseMode.Automatic || pCollapseMode == CollapseMode.AutomaticCollapse; }
      }

      private bool ExpandsAutomatically
      {
         // Automatic and AutomaticExpand expand when the mouse moves over the header of a
         // collapsed panel.
         get { return pCollapseMode == CollapseMode.Automatic || pCollapseMode == CollapseMode.AutomaticExpand; }
      }

      private void AttachControl(Control control)
      {
         control.MouseEnter += new EventHandler(OnPanelMouseEnter);
         control.MouseLeave += new EventHandler(OnPanelMouseLeave);
         // Subscribing ControlAdded on each child means controls added to nested containers later
         // are picked up as well.
         control.ControlAdded += new ControlEventHandler(OnControlAdded);
         control.ControlRemoved += new ControlEventHandler(OnControlRemoved);
         // Handlers are attached recursively so that hovering over nested children keeps the
         // panel hot.
         foreach (Control c in control.Controls)
            AttachControl(c);
      }

      private void DetachControl(Control control)
      {
         // Delegates equal to the ones attached are removed, so detaching a control that was never
         // attached does nothing.
         control.MouseEnter -= new EventHandler(OnPanelMouseEnter);
         control.MouseLeave -= new EventHandler(OnPanelMouseLeave);
         control.ControlAdded -= new ControlEventHandler(OnControlAdded);
         control.ControlRemoved -= new ControlEventHandler(OnControlRemoved);
         foreach (Control c in control.Controls)
            DetachControl(c);
      }

      #endregion

      #region Drawing

      private void DrawPanel(Graphics graphics)
      {
         CollapsingGroupPanelLayoutManager layout = pLayoutManager;

         // Header, header line, body, footer line and footer, each filled and then outlined.
         FillArea(graphics, pHeaderBrush, layout.HeaderBounds, false);
         // Each band is filled before its outline, so the outline stays visible over the fill.
         DrawBorder(graphics, pHeaderBorderPen, pHeaderBorderWidth, layout.HeaderBorderRectangle);
         FillArea(graphics, pHeaderLineBrush, layout.HeaderLineBounds, false);
         FillArea(graphics, pBodyBrush, layout.BodyBounds, false);
         DrawBorder(graphics, pBodyBorderPen, pBodyBorderWidth, layout.BodyBorderRectangle);

         // The watermark is clipped to the body.
         if (pWatermark != null && !pCollapsed && DrawingUtilities.Visible(pWatermarkBounds) && DrawingUtilities.Visible(layout.BodyBodyBounds))
         {
            // The current clip is saved, intersected with the inner body and restored, so the
            // watermark never paints over the header or footer.
            Region clip = graphics.Clip;
            graphics.SetClip(layout.BodyBodyBounds, System.Drawing.Drawing2D.CombineMode.Intersect);
            graphics.DrawImage(pWatermark, pWatermarkBounds);
            graphics.Clip = clip;
         }

         // The footer needs both the visibility rule and a laid-out height. The footer line is
         // filled regardless, and FillArea skips it when it has no area.
         bool footerVisible = FooterVisible && layout.FooterBounds.Height > 0;
         FillArea(graphics, pFooterLineBrush, layout.FooterLineBounds, false);
         if (footerVisible)
         {
            FillArea(graphics, pFooterBrush, layout.FooterBounds, false);
            DrawBorder(graphics, pFooterBorderPen, pFooterBorderWidth, layout.FooterBorderRectangle);
         }

         // The outer border comes after the fills, the images after the borders, because an
         // image may reach beyond its band.
         DrawBorder(graphics, pBorderPen, pBorderWidth, layout.BorderRectangle);

         DrawImage(graphics, pHeaderImage, layout.HeaderImageBounds);
         // GetTextStringFormat returns a new format, which DrawText disposes after use.
         DrawText(graphics, pHeaderText, pHeaderFont, pHeaderForeColor, layout.HeaderTextBounds, GetTextStringFormat(pHeaderImageAlign));
         DrawHeaderControl(graphics);

         if (footerVisible)
         {
            // For example, a collapsed panel with FooterText "12 items" and FooterTextCollapsed ""
            // shows "12 items". Once FooterTextCollapsed is set, that text shows while collapsed.
            string footerText = pCollapsed && pFooterTextCollapsed != "" ? pFooterTextCollapsed : pFooterText;
            DrawImage(graphics, pFooterImage, layout.FooterImageBounds);
            DrawText(graphics, footerText, pFooterFont, pFooterForeColor, layout.FooterTextBounds, GetTextStringFormat(pFooterImageAlign));
         }
      }

      /// <summary>
      /// A horizontally collapsed panel shows only its header, upright, with the button or pin,
      /// the image and the text stacked from the top.
      /// </summary>
      private void DrawCollapsedHeader(Graphics graphics)
      {
         CollapsingGroupPanelLayoutManager layout = pLayoutManager;

         // The header brush is built with rotate set to true here, and to false for every band in
         // DrawPanel.
         FillArea(graphics, pHeaderBrush, layout.HeaderBounds, true);
         DrawBorder(graphics, pHeaderBorderPen, pHeaderBorderWidth, layout.HeaderBorderRectangle);
         // Here the outer border is drawn before the button, image and text, so none of them is
         // covered by it.
         DrawBorder(graphics, pBorderPen, pBorderWidth, layout.BorderRectangle);
         DrawHeaderControl(graphics);
         DrawImage(graphics, pHeaderImage, layout.HeaderImageBounds);
         DrawUprightText(graphics, pHeaderText, pHeaderFont, pHeaderForeColor, layout.HeaderTextBounds);
      }

      /// <summary>
      /// Draws text that reads from top to bottom, as the vertically collapsed header format
      /// measures it. The graphics is turned a quarter clockwise and the text drawn across, which
      /// gives the same result as a vertical string format and renders on every GDI+.
      /// </summary>
      private void DrawUprightText(Graphics graphics, string text, Font font, Color color, Rectangle bounds)
      {
         // Empty text or an empty slot draws nothing, and it also skips the transform.
         if (text != null && text.Length > 0 && bounds.Width > 0 && bounds.Height > 0)
         {
            StringFormat format = GetVerticallyCollapsedHeaderTextStringFormat();
            // The rotation below already turns the text, so the vertical direction flag is removed
            // from the format.
            format.FormatFlags &= ~StringFormatFlags.DirectionVertical;
            System.Drawing.Drawing2D.GraphicsState state = graphics.Save();
            // In the turned graphics x runs down the strip and y runs from its right edge to its
            // left edge, so the bounds become a rectangle of swapped width and height at the origin.
            graphics.TranslateTransform(bounds.Right, bounds.Top);
            graphics.RotateTransform(90f);
            DrawText(graphics, text, font, color, new Rectangle(0, 0, bounds.Height, bounds.Width), format);
            // Restores the transform saved above, so later drawing is not rotated.
            graphics.Restore(state);
         }
      }

      private void FillArea(Graphics graphics, BrushDefinition brushDefinition, Rectangle bounds, bool rotate)
      {
         // Gradients cannot be built on an empty rectangle.
         if (brushDefinition != null && bounds.Width > 0 && bounds.Height > 0 && graphics.IsVisible(bounds))
         {
            // A new brush for every fill and paint, disposed straight after. A null result from
            // the definition simply leaves the area unfilled.
            Brush brush = brushDefinition.ConstructBrush(rotate);
            if (brush != null)
            {
               graphics.FillRectangle(brush, bounds);
               brush.Dispose();
            }
         }
      }

      private void DrawBorder(Graphics graphics, PenDefinition penDefinition, int width, Rectangle bounds)
      {
         // A pen of width 0 would still draw a one-pixel line.
         if (penDefinition != null && width > 0 && bounds.Width > 0 && bounds.Height > 0)
         {
            // A new pen of the given width for every outline, disposed once the rectangle is
            // drawn.
            Pen pen = penDefinition.ConstructPen(width);
            graphics.DrawRectangle(pen, bounds);
            pen.Dispose();
         }
      }

      private void DrawImage(Graphics graphics, Image image, Rectangle bounds)
      {
         if (image != null && bounds.Width > 0 && bounds.Height > 0)
         {
            // A disabled panel draws its images greyed through ControlPaint.DrawImageDisabled.
            // That call takes only the top-left corner of the bounds and draws the image at its
            // own size.
            if (this.Enabled)
               graphics.DrawImage(image, bounds);
            else
               ControlPaint.DrawImageDisabled(graphics, image, bounds.X, bounds.Y, Color.Transparent);
         }
      }

      private void DrawText(Graphics graphics, string text, Font font, Color color, Rectangle bounds, StringFormat format)
      {
         if (text != null && text.Length > 0 && font != null && bounds.Width > 0 && bounds.Height > 0)
         {
            // Disabled text is drawn greyed by ControlPaint in place of the chosen colour.
            if (this.Enabled)
            {
               SolidBrush brush = new SolidBrush(color);
               graphics.DrawString(text, font, brush, bounds, format);
               brush.Dispose();
            }
            else
               ControlPaint.DrawStringDisabled(graphics, text, font, Color.Transparent, bounds, format);
         }
         // Disposed on every path, including when nothing was drawn, so each caller must pass a
         // format it owns and no longer needs.
         format.Dispose();
      }

      /// <summary>
      /// Header and footer texts are measured with the typographic format, so they are drawn with
      /// it too. Text over a centred image is centred; otherwise it starts at the left.
      /// </summary>
      private StringFormat GetTextStringFormat(HorizontalAlignment imageAlign)
      {
         // A clone, because GenericTypographic is a shared instance that must be neither changed
         // nor disposed.
         StringFormat format = (StringFormat)StringFormat.GenericTypographic.Clone();
         // GenericTypographic includes NoClip. Removing it keeps long text inside its bounds,
         // where the ellipsis trimming applies.
         format.FormatFlags &= ~StringFormatFlags.NoClip;
         format.Alignment = imageAlign == HorizontalAlignment.Center ? StringAlignment.Center : StringAlignment.Near;
         format.LineAlignment = StringAlignment.Center;
         format.Trimming = StringTrimming.EllipsisCharacter;
         return format;
      }

      /// <summary>
      /// The control slot in the header shows the pin when ShowPin is set, otherwise the
      /// expand/collapse button, a chevron pointing the way the panel will move.
      /// </summary>
      private void DrawHeaderControl(Graphics graphics)
      {
         Rectangle bounds = pLayoutManager.ControlBounds;

         if (bounds.Width > 0 && bounds.Height > 0)
         {
            if (pShowPin)
            {
               DrawingUtilities.DrawPin(graphics, bounds, pHeaderForeColor, pPinned);
            }
            else if (pShowExpandCollapseButton)
            {
               Orientation orientation;
               if (pCollapseDirection == CollapseDirection.Vertical)
                  orientation = pCollapsed ? Orientation.Bottom : Orientation.Top;
               else
                  orientation = pCollapsed ? Orientation.Right : Orientation.Left;
               // The smoothing mode is restored after DrawChevron, so the rest of the paint keeps
               // the mode OnPaint set.
               System.Drawing.Drawing2D.SmoothingMode smoothingMode = graphics.SmoothingMode;
               // The chevron is inset 2 pixels on each side. A 16 by 16 slot at (180, 4) gives a
               // 12 by 12 chevron at (182, 6).
               DrawingUtilities.DrawChevron(graphics, new Rectangle(bounds.Left + 2, bounds.Top + 2, bounds.Width - 4, bounds.Height - 4), pHeaderForeColor, orientation);
               graphics.SmoothingMode = smoothingMode;
            }

            if (pControlHot)
            {
               Pen pen = new Pen(pHeaderForeColor);
               // The frame lies one pixel outside the slot. OnMouseMove invalidates the slot
               // inflated by 2, which covers it.
               graphics.DrawRectangle(pen, bounds.Left - 1, bounds.Top - 1, bounds.Width + 1, bounds.Height + 1);
               pen.Dispose();
            }
         }
      }

      #endregion

      #region Overrides

      protected override void Dispose(bool disposing)
      {
         try
         {
            // The licence is released whether Dispose is called explicitly or from the finalizer,
            // and set to null so a second call skips it.
            if (pLicense != null)
            {
               pLicense.Dispose();
               pLicense = null;
            }
            if (disposing)
            {
               // Disposes the container and with it the animation timer, which stops its ticks.
               if (components != null)
                  components.Dispose();
            }
         }
         catch (Exception e)
         {
            ExceptionHandler.Process(e);
         }
         base.Dispose(disposing);
      }

      protected override void OnLayout(LayoutEventArgs levent)
      {
         try
         {
            // Layout is skipped before initialisation and during disposal, because the layout
            // manager measures text on the window handle.
            if (pInitialised && !pInitialising && !this.Disposing && !this.IsDisposed)
            {
               this.UpdatePanel();
               // Invalidate(false) repaints only the panel; its children are not invalidated.
               this.Invalidate(false);
            }
         }
         catch (Exception e)
         {
            ExceptionHandler.Process(e);
         }
         // The base layout always runs, even when the panel's own layout was skipped.
         base.OnLayout(levent);
      }

      /// <summary>
      /// An expanded panel is not made narrower than its header content.
      /// </summary>
      protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
      {
         // The clamp applies only to an expanded panel that has finished initialising. A minimum
         // of 120 turns a requested width of 90 into 120, while animation frames and collapsed
         // strips may be narrower.
         if (pInitialised && !pInitialising && pSizeState == BarSizeState.Expanded && width < pMinimumWidth)
            width = pMinimumWidth;
         base.SetBoundsCore(x, y, width, height, specified);
      }

      protected override void OnSizeChanged(EventArgs e)
      {
         try
         {
            if (pInitialised && !pInitialising)
            {
               // While Collapsing or Expanding nothing is recorded, so animation frames never
               // become the expanded size.
               if (pSizeState == BarSizeState.Expanded)
               {
                  // A resize of the expanded panel becomes its new expanded size.
                  pExpandedWidth = this.Width;
                  pExpandedHeight = this.Height;
               }
               else if (pSizeState == BarSizeState.Collapsed)
               {
                  // A collapsed panel keeps its collapsed length; its other side becomes part of
                  // the expanded size.
                  if (pCollapseDirection == CollapseDirection.Vertical)
                     pExpandedWidth = this.Width;
                  else
                     pExpandedHeight = this.Height;
                  Size collapsedSize = GetCollapsedSize();
                  if (this.Size != collapsedSize)
                     this.Size = collapsedSize;
               }
            }
         }
         catch (Exception ex)
         {
            ExceptionHandler.Process(ex);
         }
         base.OnSizeChanged(e);
      }

      protected override void OnVisibleChanged(EventArgs e)
      {
         // The base runs first, so Visible already holds the new value when UpdateChildControls
         // checks it.
         base.OnVisibleChanged(e);
         try
         {
            if (pInitialised && !pInitialising)
               UpdateChildControls();
         }
         catch (Exception ex)
         {
            ExceptionHandler.Process(ex);
         }
      }

      protected override void OnPaint(PaintEventArgs e)
      {
         try
         {
            // In the designer, a panel without a licence is filled red over its whole client area.
            if (this.DesignMode && pLicense == null)
            {
               e.Graphics.FillRectangle(Brushes.Red, this.ClientRectangle);
            }
            else if (pInitialised && !pInitialising && this.Visible)
            {
               // No anti-aliasing, so the band edges and borders stay on whole pixels.
               e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;
               if (HeaderOnly)
                  DrawCollapsedHeader(e.Graphics);
               else
                  DrawPanel(e.Graphics);
            }
            else
               e.Graphics.FillRectangle(Brushes.Red, new Rectangle(0, 0, Width - 1, Height - 1));
         }
         catch (Exception ex)
         {
            ExceptionHandler.Process(ex);
         }
         base.OnPaint(e);
      }

      protected override void OnMouseMove(MouseEventArgs e)
      {
         base.OnMouseMove(e);
         try
         {
            if (pInitialised && !pInitialising)
            {
               // The slot is repainted only when the mouse crosses its edge, not on every move.
               bool controlHot = pLayoutManager.ControlBounds.Contains(e.Location);
               if (controlHot != pControlHot)
               {
                  pControlHot = controlHot;
                  Rectangle bounds = pLayoutManager.ControlBounds;
                  bounds.Inflate(2, 2);
                  this.Invalidate(bounds);
               }

               // The mouse over the header expands the panel in the automatic modes.
               if (pCollapsed && !pPinned && ExpandsAutomatically && pLayoutManager.HeaderBounds.Contains(e.Location))
                  ExpandPanel(pAnimate);
            }
         }
         catch (Exception ex)
         {
            ExceptionHandler.Process(ex);
         }
      }

      protected override void OnMouseClick(MouseEventArgs e)
      {
         base.OnMouseClick(e);
         try
         {
            // Only left clicks are handled. A click on the pin takes precedence over the header
            // test.
            if (pInitialised && !pInitialising && e.Button == MouseButtons.Left)
            {
               if (pShowPin && pLayoutManager.ControlBounds.Contains(e.Location))
               {
                  // Pinning is a toggle and only needs a repaint of the pin.
                  pPinned = !pPinned;
                  this.Invalidate();
               }
               else if (pCollapseMode != CollapseMode.None && pLayoutManager.HeaderBounds.Contains(e.Location))
               {
                  // Goes through the Collapsed property, so Animate decides whether the change is
                  // animated. CollapseMode.None is the only mode in which a click on the header
                  // does nothing.
                  this.Collapsed = !pCollapsed;
               }
            }
         }
         catch (Exception ex)
         {
            ExceptionHandler.Process(ex);
         }
      }

      #endregion

      #region Event Handlers

      private void OnPanelMouseEnter(object sender, EventArgs e)
      {
         try
         {
            // Fires for the panel and for every attached descendant, so moving between children
            // keeps the panel hot.
            SetHot(true);
         }
         catch (Exception ex)
         {
            ExceptionHandler.Process(ex);
         }
      }

      private void OnPanelMouseLeave(object sender, EventArgs e)
      {
         try
         {
            // MouseLeave also fires when the pointer moves onto a child control. The panel stays
            // hot unless the cursor is really outside its client area.
            Point pt = this.PointToClient(Cursor.Position);
            if (!this.ClientRectangle.Contains(pt))
            {
               SetHot(false);
               // No MouseMove reaches the panel after it has been left, so the slot frame is
               // cleared here.
               if (pControlHot)
               {
                  pControlHot = false;
                  this.Invalidate();
               }
               // Leaving the panel collapses it in the automatic modes.
               if (pInitialised && !pInitialising && !pCollapsed && !pPinned && CollapsesAutomatically)
                  CollapsePanel(pAnimate);
            }
         }
         catch (Exception ex)
         {
            ExceptionHandler.Process(ex);
         }
      }

      private void OnControlAdded(object sender, ControlEventArgs args)
      {
         try
         {
            // New children, and everything already nested inside them, get the hover handlers.
            AttachControl(args.Control);
         }
         catch (Exception ex)
         {
            ExceptionHandler.Process(ex);
         }
      }

      private void OnControlRemoved(object sender, ControlEventArgs args)
      {
         try
         {
            DetachControl(args.Control);
            // A removed control is dropped from the hidden list, so a later expand neither shows
            // it nor keeps a reference to it.
            pHiddenControls.Remove(args.Control);
         }
         catch (Exception ex)
         {
            ExceptionHandler.Process(ex);
         }
      }

      /// <summary>
      /// Steps an animated collapse or expansion from the size at its start to its target size.
      /// </summary>
      private void OnAnimationTimerTick(object sender, EventArgs e)
      {
         try
         {
            Size target;
            // The target is recomputed on each tick from the current expanded or collapsed size.
            if (pSizeState == BarSizeState.Collapsing)
               target = GetCollapsedSize();
            else if (pSizeState == BarSizeState.Expanding)
               target = new Size(pExpandedWidth, pExpandedHeight);
            else
            {
               // A tick that arrives after the animation has ended simply stops the timer.
               pAnimationTimer.Stop();
               return;
            }

            pAnimationStep++;
            if (pAnimationStep >= COLLAPSE_ANIMATION_STEPS)
            {
               pAnimationTimer.Stop();
               // The final state is set before the last resize. OnSizeChanged then treats the
               // target as the expanded or collapsed size, and UpdateChildControls shows or keeps
               // hidden the children to match.
               pSizeState = pSizeState == BarSizeState.Collapsing ? BarSizeState.Collapsed : BarSizeState.Expanded;
               this.Size = target;
               UpdateChildControls();
               this.PerformLayout();
            }
            else
            {
               // A linear step using integer division, which truncates toward zero. Collapsing
               // from 150 to 24 gives 150 + (-126 × 3) / 10 = 113 at tick 3 and 37 at tick 9, and
               // tick 10 lands on 24 exactly.
               int width = pAnimationStartSize.Width + (target.Width - pAnimationStartSize.Width) * pAnimationStep / COLLAPSE_ANIMATION_STEPS;
               int height = pAnimationStartSize.Height + (target.Height - pAnimationStartSize.Height) * pAnimationStep / COLLAPSE_ANIMATION_STEPS;
               // Each frame runs through SetBoundsCore and OnSizeChanged while the state is
               // Collapsing or Expanding, so it is neither clamped nor stored as the expanded
               // size.
               this.Size = new Size(width, height);
            }
         }
         catch (Exception ex)
         {
            ExceptionHandler.Process(ex);
         }
      }

      #endregion
   }

   #endregion
}
