/*
 * Implements a Windows Forms bar with a title strip and a body of link items, which can collapse
 * down to the title height and expand back, with or without animation. Property setters store a
 * value and then call PerformLayout when geometry or layout-derived tooling depends on it, or
 * Invalidate when only painting does. OnLayout and OnSizeChanged recompute heights through
 * SetTaskBarHeight and rebuild the graphics items in LayoutPanel. OnPaint draws the visualisers,
 * then the watermark, then the title image, using colours that SetHotTrackVisualParameters blends.
 * One timer drives both the collapse step (0 collapsed, 14 expanded) and the hot-track fade, and
 * stops once both settle; SizeState changes go through ProcessSetPanelBodyState, which raises the
 * collapse and expand events.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.ComponentModel.Design;
using System.Diagnostics;
using System.Windows.Forms;
using DorteRix.Common.Licensing;
using System.Collections.Generic;

namespace DorteRix.Controls.Bars
{
	/////////////////////////////////////////////////////////////////////
	//  CLASS:		TaskBar
	//  PURPOSE:	Provides a container of links organised in a single 
	//				collapsible accordian.
	//
	/////////////////////////////////////////////////////////////////////
	/// <summary>Represents a collapsible list of hyperlinks. Items available to the TaskBar are available in the Items collection. </summary>
	[ProductInformation("ICBARS", "070401"), Description("A collapsible list of hyperlinks which raise an event when clicked. TaskBar includes a title, title image and watermark."), Designer(typeof(TaskBarDesigner)), DefaultEvent("ItemSelected"), LicenseProvider(typeof(ButtonsAndBarsLicenseProvider))]
    public class TaskBar : Bar
    {
        #region Fields

		/// <summary>
		/// Body height SetTaskBarHeight uses when Items is empty; padding is added around it, so a
		/// top and bottom padding of 5 gives an ExpandedHeight of 110.
		/// </summary>
		private const int	DefaultHeightWithNoItems = 100;
        //
        // Stable Fields 
        //
        private string					pTip					= "";
		/// <summary>
		/// Changing this through the Style setter also rebuilds pCurrentVisualisers, which OnPaint
		/// and LayoutPanel index by position.
		/// </summary>
		private	TaskBarStyle			pStyle					= TaskBarStyle.WindowsXP;
        private System.Windows.Forms.HorizontalAlignment	pTitleTextAlign			= System.Windows.Forms.HorizontalAlignment.Left;
        private System.Drawing.Font		pTitleFont				= null;
        private System.Drawing.Image	pTitleImage				= null;
		/// <summary>
		/// Stays Empty until set; DrawWatermark draws only when DrawingUtilities.Visible accepts
		/// these bounds, and LayoutPanel feeds them to pWatermarkLocator.
		/// </summary>
		private System.Drawing.Rectangle pWatermarkBounds		= System.Drawing.Rectangle.Empty;
		private System.Drawing.Image	pWatermark				= null;
		/// <summary>
		/// The three opacity setters pass values through ColorManagement.ClipOpacity; these initial
		/// values bypass that path.
		/// </summary>
		private int						pWatermarkOpacity		= 20;
		private int						pWatermarkHotOpacity	= 55;
		private int						pBackgroundOpacity		= 255;
		/// <summary>
		/// Replaced only through the Items setter, which moves the Changed subscription so that
		/// only the current collection triggers layout.
		/// </summary>
		private BarItemCollection<TaskBarItem>	pItems									= null;
		/// <summary>
		/// Target state: Collapse and Expand flip it at once, before any animation runs, while
		/// pPanelBodyState tracks the actual progress of the height change.
		/// </summary>
		private bool					pCollapsed				= false;
		private bool					pCollapsible			= true;
		private bool					pLockWatermark			= false;
        private System.Drawing.Color	pTitleForeColor			= Color.FromArgb(13, 43, 108);
        private System.Drawing.Color	pTitleBackColor			= Color.FromArgb(29, 87, 198);
		private System.Drawing.Color	pForeColor				= Color.FromArgb(33, 93, 198);
        private System.Drawing.Color	pBackColor				= Color.FromArgb(214, 223, 247);
        private System.Drawing.Color	pHotTrackTitleForeColor	= Color.FromArgb(63, 123, 228);
        private System.Drawing.Color	pHotTrackTitleBackColor	= Color.FromArgb(79, 147, 255);
		private System.Drawing.Color	pHotTrackBackColor		= Color.FromArgb(224, 233, 255);
		private System.Drawing.Color	pHotTrackForeColor		= Color.FromArgb(66, 142, 255);
		private System.Drawing.Color	pPressedForeColor		= Color.BlueViolet;
		/// <summary>
		/// Upper end of the collapse animation and the height restored by Expand; when
		/// AutomaticHeight is true, SetTaskBarHeight overwrites it on every layout.
		/// </summary>
		private int						pExpandedHeight;
		private bool					pAutomaticHeight		= true;

		//
		// Volatile Fields
		//
		[NonSerialized] private BarSizeState	pPanelBodyState;
		/// <summary>
		/// Padding top plus title height plus padding bottom; it is recomputed in
		/// InitialiseControl, SetTaskBarHeight and LayoutPanel, so it follows title font and text
		/// changes.
		/// </summary>
		[NonSerialized] private int				pCollapsedHeight;
		/// <summary>
		/// Set by the mouse handlers of the bar and of every attached child control; together with
		/// pContainsFocus it decides whether hot tracking fades in or out.
		/// </summary>
		[NonSerialized] private bool			pContainsMouse;
		/// <summary>
		/// Runs from 0 (cold) up to TaskBarConstants.NumberOfHotTrackAnimationSteps (fully hot) and
		/// is moved one step per timer tick.
		/// </summary>
		[NonSerialized] private int				pCurrentHotTrackStep;
        /// <summary>
        /// Runs from 0 (collapsed) to 14 (expanded) and indexes both
        /// TaskBarConstants.CollapseHeights and CollapseOpacities, so both tables need at least 15
        /// entries.
        /// </summary>
        [NonSerialized] private int				pCurrentCollapseStep;
        [NonSerialized] private bool			pContainsFocus;
        [NonSerialized] private ToolTip			pToolTip;
		/// <summary>
		/// Client width seen at the last OnSizeChanged, so a width change alone is enough to force
		/// LayoutPanel.
		/// </summary>
		[NonSerialized] private int				pCurrentClientWidth;
		/// <summary>
		/// Padded client area computed in LayoutPanel; pTaskBarVisible records whether
		/// DrawingUtilities.Visible accepts it, and painting, tooltip setup and watermark placement
		/// are skipped when it does not.
		/// </summary>
		[NonSerialized] private Rectangle		pTaskBarBounds;
		[NonSerialized] private bool			pTaskBarVisible;
		/// <summary>
		/// Snapshot of item name, index and visibility, appended in InitialiseControl and replayed
		/// by ResetItems.
		/// </summary>
		[NonSerialized] private List<BarItemResetState>			pTaskBarItemResetStates;
		/// <summary>
		/// Looked up again after each LayoutPanel because the graphics items are recreated there;
		/// it stays null until the first layout, which OnMouseMove checks for.
		/// </summary>
		[NonSerialized] private TaskBarExpandCollapseButton	pExpandCollapseButton;

        //
        // Design Fields
        //
        private System.ComponentModel.IContainer	components = null;
		/// <summary>
		/// Created by InitializeComponent inside the components container with a 20 ms interval, so
		/// Dispose releases it along with that container.
		/// </summary>
		private System.Windows.Forms.Timer			pAnimationTimer;


        //
        // Events
        //
		private TaskBarItemEventHandler	pItemSelectedEvent;
		/// <summary>
		/// Backing delegates for the explicit event accessors; they are raised through
		/// EventUtilities.FireEvent rather than invoked directly.
		/// </summary>
		private TaskBarItemEventHandler	pItemHotEvent;
		private TaskBarItemEventHandler	pItemColdEvent;
		private EventHandler	pPanelCollapsingEvent;
		private EventHandler	pPanelExpandingEvent;
		private EventHandler	pPanelCollapsedEvent;
		private EventHandler	pPanelExpandedEvent;

		//
		// Visualisers
		//
        [NonSerialized] private Hashtable		pVisualisersBounds = new Hashtable();
		/// <summary>
		/// Index 0 is the title visualiser, cast to TaskBarTitleBase in LayoutPanel and
		/// DrawTitleImage, and index 1 draws the body; OnPaint draws only index 0 once the bar is
		/// collapsed.
		/// </summary>
		private ITaskBarVisualiser[]	pCurrentVisualisers;


		//
		// Layouts
		//
		private int			pVisibleItems;
        /// <summary>
        /// The three current colours hold the normal colours blended toward the hot-track colours
        /// for the current step; each paint recomputes them before the visualisers read them.
        /// </summary>
        private Color		pCurrentTitleForeColor;
        private Color		pCurrentTitleBackColor;
        private Color		pCurrentBackColor;
        private Rectangle	pTitleBounds;
		private Rectangle	pBodyBounds;
		/// <summary>
		/// Equals ExpandedHeight minus the current Height, set on every paint; with ExpandedHeight
		/// 200 and Height 120 mid-collapse it is 80, and DrawWatermark moves the watermark up by
		/// that much.
		/// </summary>
		private int			pPanelContentOffset;
		/// <summary>
		/// Taken from CollapseOpacities at the current collapse step on each paint, so the body
		/// content fades in step with the height animation.
		/// </summary>
		private int			pPanelContentOpacity;
		private	int			pCurrentWatermarkOpacity;
		/// <summary>
		/// Keeps WatermarkBounds in step with BodyBounds; LayoutPanel initialises it once and
		/// updates it afterwards.
		/// </summary>
		private WatermarkLocator	pWatermarkLocator;
        #endregion

        #region Constructors and Destructors

        /// <summary>Disposes the resources used by the TaskBar.</summary>
		/// <param name="disposing">Indicates whether the <see cref="Dispose"/> method was explicity called (true) or called by the garbage collector (false).</param>
        protected override void Dispose( bool disposing )
        {
			// Failures during disposal are routed to ExceptionHandler.Process instead of escaping,
			// and the base class is disposed inside the same try block.
			try 
			{
				if(disposing) 
				{
					if(components != null) 
					{
						// Disposing the container also disposes pAnimationTimer, because
						// InitializeComponent created the timer with this container.
						components.Dispose();
					}
				}
				base.Dispose(disposing);
			} 
			catch(Exception ex) 
			{
				ExceptionHandler.Process(ex);
			}
        }

		#endregion


		#region Component Designer generated code
		/// <summary>Initialises the TaskBar.</summary>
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
			// TaskBar
			// 
			this.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
			this.Size = new System.Drawing.Size(200, 140);
			this.ResumeLayout(false);

		}
		#endregion



        #region Constructors

        /// <summary>
        /// Initialised stays false while the constructor runs, so the OnLayout and OnSizeChanged
        /// calls triggered by InitializeComponent's Size assignment and by the property setters
        /// below do nothing until setup completes.
        /// </summary>
        public TaskBar()
            : base()
        {
			try 
			{
				// The "as" cast leaves License null when validation returns another license type;
				// in design mode OnPaint then fills the control with red.
				this.License = System.ComponentModel.LicenseManager.Validate(typeof(TaskBar), this) as DorteRixLicense;

				this.Initialised = false;
				InitializeComponent();

				// Double-buffered user painting with AllPaintingInWmPaint sends all drawing
				// through OnPaint, and SupportsTransparentBackColor is needed before
				// base.BackColor can be set to Transparent.
				this.SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
				this.SetStyle(ControlStyles.UserPaint, true);
				this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
				this.SetStyle(ControlStyles.SupportsTransparentBackColor, true);
				this.UpdateStyles();
				// Writes the inherited Control.BackColor; the BackColor property declared below
				// hides it with "new" and only holds the body colour the visualisers use.
				base.BackColor = Color.Transparent;

				// Calls Visualisers.CreateVisualisers directly, so the theme fallback in
				// CreateVisualiser does not apply to this first set.
				pCurrentVisualisers = Visualisers.CreateVisualisers(this.Style);

                // Goes through the TitleFont setter, whose PerformLayout call does nothing here
                // because Initialised is still false.
                this.ResetTitleFont();
				this.pCollapsed = false;
				this.pPanelBodyState = BarSizeState.Expanded;
				// Step 14 together with the Expanded state describes a fully open bar, matching
				// pCollapsed being false.
				this.pCurrentCollapseStep = 14;
				pContainsMouse = false;
				pCurrentHotTrackStep = 0;
				pCurrentClientWidth = this.ClientRectangle.Width;

				// Seeds the expanded height from the 140 pixel size set by InitializeComponent;
				// the setter leaves Height alone because the values match.
				ExpandedHeight = this.Height;
                
				this.pWatermarkLocator = new WatermarkLocator();
                this.pItems = new BarItemCollection<TaskBarItem>(this);
				// The collection is created on the line above, so this null check always passes
				// here.
				if( pItems!= null )
				{
					pItems.Changed += new BarItemCollectionChangedEventHandler(OnItemsChanged);
				}

				pToolTip = new ToolTip();
				pToolTip.InitialDelay = 500;
				pTaskBarItemResetStates = new List<BarItemResetState>();

				//Handle any mouse events that are on the bar.
				this.MouseEnter += new EventHandler(OnMouseEnter);
				// Child controls get the same enter and leave handlers through OnControlAdded and
				// AttachControl, so moving onto a child does not switch hot tracking off.
				this.MouseLeave += new EventHandler(OnMouseLeave);
				this.ControlAdded += new ControlEventHandler(OnControlAdded);
				this.ControlRemoved += new ControlEventHandler(OnControlRemoved);

				

				// From here on OnLayout, OnSizeChanged and OnPaint do their work, and Collapse can
				// animate.
				this.Initialised = true;
			}
			catch(Exception ex) 
			{
				ExceptionHandler.Process(ex);
			}
        }

        #endregion

	
        #region Properties

		/// <summary>The text displayed when the mouse is over the title.</summary>
		[Category("Appearance"), Browsable(true), DefaultValue(""), Description("The text on the ToolTip displayed when the cursor hovers over the TaskBar title.")]
        public string Tip
		{
            get
			{
                return pTip;
            }
            set
			{
                pTip = value;
            }
        }

		/// <summary>The visual style of the bar.</summary>
        [Category("Appearance"), Browsable(true), DefaultValue(TaskBarStyle.WindowsXP), StyleProperty, Description("Specifies the appearance of the TaskBar.")]
		public TaskBarStyle Style
		{
			get
			{
				return pStyle;
			}
			// The visualiser array is rebuilt first because LayoutPanel keys pVisualisersBounds by
			// the new visualiser objects.
			set
			{
				pStyle = value;
				CreateVisualiser(value);
				this.PerformLayout();
			}
		}

		/// <summary>The position of the text on the title bar.</summary>
		[Category("Appearance"), DefaultValue(HorizontalAlignment.Left), Browsable(true), StyleProperty, Description("Specifies the horizontal position of the title text.")]
        public System.Windows.Forms.HorizontalAlignment TitleTextAlign
		{
            get
			{
                return pTitleTextAlign;
            }
            // Alignment changes where the title text is placed, so a full layout is needed rather
            // than a repaint.
            set
			{
                pTitleTextAlign = value;
				this.PerformLayout();
            }
        }

		/// <summary>The font used for the title.</summary>
		[Category("Appearance"), Browsable(true), StyleProperty, Description("The font of the title text.")]
        public System.Drawing.Font TitleFont
		{
            get
			{
                return pTitleFont;
            }
            // Title font size changes the title height, and with it pCollapsedHeight and
            // BodyBounds, so layout runs.
            set
			{
                pTitleFont = value;
				this.PerformLayout();
            }
        }
        /// <summary>
        /// Restores the bold 8 point title font; the constructor calls it to set the initial value.
        /// </summary>
        private void ResetTitleFont()
        {
            this.TitleFont = new System.Drawing.Font("Verdana", 8, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point);
        }

		/// <summary>The image displayed on the title bar.</summary>
		[Category("Appearance"), Browsable(true), DefaultValue(null), Description("The image displayed on the title bar.")]
        public System.Drawing.Image TitleImage
		{
            get
			{
                return pTitleImage;
            }
            set
			{
                pTitleImage = value;
				this.PerformLayout();
            }
        }

		/// <summary>The size and location of any watermark if one is being displayed.</summary>
		[Category("Appearance"), Browsable(true), DefaultValue(typeof(Rectangle), "Empty"), Description("The location and size of the Watermark.")]
        public System.Drawing.Rectangle WatermarkBounds
		{
            get
			{
                return pWatermarkBounds;
            }
            // The locator is reset and only a repaint is requested; the next LayoutPanel
            // re-initialises the locator from these bounds whenever its Initialised flag is false.
            set
			{
                pWatermarkBounds = value;
				this.pWatermarkLocator.Reset();
				this.Invalidate();
            }
        }

		/// <summary>The opacity the watermark is drawn at when not hot tracked.</summary>
		[Category("Appearance"), Browsable(true), DefaultValue(20), StyleProperty, Description("The opacity of the Watermark where 0 is transparent and 255 opaque.")]
		public int WatermarkOpacity
		{
			get
			{
				return pWatermarkOpacity;
			}
			// The assigned value passes through ColorManagement.ClipOpacity, so reading the
			// property back can return a different number than was set.
			set
			{
				pWatermarkOpacity = ColorManagement.ClipOpacity(value);
				this.Invalidate();
			}
		}

		/// <summary>The opacity the watermark is drawn at when hot tracked.</summary>
		[Category("Appearance"), Browsable(true), DefaultValue(55), StyleProperty, Description("The opacity of the Watermark when the SideBar is hot.")]
		public int WatermarkHotOpacity
		{
			get
			{
				return pWatermarkHotOpacity;
			}
			// This opacity is the end point of the hot-track fade in SetHotTrackVisualParameters,
			// and it is used directly when Animate is false.
			set
			{
				pWatermarkHotOpacity = ColorManagement.ClipOpacity(value);
				this.Invalidate();
			}
		}

		/// <summary>Determines the opacity of the background.</summary>
		[Category("Appearance"), Browsable(true), DefaultValue(255), Description("The opacity of the background where 0 is transparent and 255 opaque."), StyleProperty]
		public int BackgroundOpacity
		{
			get
			{
				return pBackgroundOpacity;
			}
			set
			{
				pBackgroundOpacity = ColorManagement.ClipOpacity(value);
				this.Invalidate();
			}
		}

		/// <summary>The watermark image that is drawn in the background of the TaskBar.</summary>
		[Category("Appearance"), Browsable(true), DefaultValue(null), Description("The image displayed as a watermark on the TaskBar.")]
		public System.Drawing.Image Watermark
		{
			get
			{
				return pWatermark;
			}
			set
			{
				pWatermark = value;
				this.Invalidate();
			}
		}

		/// <summary>The collection of items hosted on the TaskBar.</summary>
		[Category("Behavior"), Browsable(true), Editor(typeof(BarItemCollectionEditor), typeof(UITypeEditor)), Description("The list of tasks on the TaskBar."), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public BarItemCollection<TaskBarItem> Items
		{
            get
            {
                return this.pItems;
            }
            // Detaching from the old collection before attaching to the new one stops a replaced
            // collection from triggering layouts; null is accepted here.
            set
            {
                if (this.pItems != null)
                {
                    this.pItems.Changed -= new BarItemCollectionChangedEventHandler(this.OnItemsChanged);
                }
                this.pItems = value;
                if (this.pItems != null)
                {
                    this.pItems.Changed += new BarItemCollectionChangedEventHandler(this.OnItemsChanged);
                }
                this.PerformLayout();
           }

        }

		/// <summary>Specifies if the TaskBar is currently collapsed.</summary>
        [Category("Behavior"), Browsable(true), DefaultValue(false), Description("Specifies if the TaskBar is collapsed.")]
        public bool Collapsed
		{
            get
			{
                return pCollapsed;
            }
            // Collapse and Expand ignore calls when the bar is already in the requested state, so
            // assigning the current value does nothing.
            set
			{
                if (value)
				{
					this.Collapse();
				}
				else
				{
					this.Expand();
				}
            }
        }

		/// <summary>Determines if the TaskBar can be collapsed by the user.</summary>
        [Category("Behavior"), Browsable(true), DefaultValue(true), Description("Determines if the user can expand and collapse the TaskBar.")]
        public bool Collapsible
		{
            get
			{
                return pCollapsible;
            }
            // Only stores the flag and lays out again; Collapse and Expand do not check it.
            set
			{
                pCollapsible = value;
				this.PerformLayout();
            }
        }

		/// <summary>The colour the title text will be displayed in.</summary>
        [Category("Colors"), Description("The colour of the title text."), DefaultValue(typeof(Color), "13,43,108"), Browsable(true), StyleProperty]
        public System.Drawing.Color TitleForeColor
		{
            get
			{
                return pTitleForeColor;
            }
            set
			{
                pTitleForeColor = value;
				this.Invalidate();
            }
        }

		/// <summary>The colour the title bar background will be drawn in.</summary>
        [Category("Colors"), Description("The colour of the title bar background."), DefaultValue(typeof(Color), "29,87,198"), Browsable(true), StyleProperty]
        public System.Drawing.Color TitleBackColor
		{
            get
			{
                return pTitleBackColor;
            }
            set
			{
                pTitleBackColor = value;
				this.Invalidate();
            }
        }

		/// <summary>The colour the text for the tasks will be drawn in.</summary>
        [Category("Colors"), Description("The colour of the text for the tasks on the bar."), DefaultValue(typeof(Color), "33,93,198"), Browsable(true), StyleProperty]
		public new Color ForeColor
		{
            get
			{
                return pForeColor;
            }
            // Hides Control.ForeColor; it relays out rather than repaints because LayoutPanel
            // copies this colour into ToolTipForeColor.
            set
			{
                pForeColor = value;
				this.PerformLayout();
            }
        }

		/// <summary>The colour the TaskBar's body will be displayed in.</summary>
        [Category("Colors"), Description("The background colour of the TaskBar body."), DefaultValue(typeof(Color), "214,223,247"), Browsable(true), StyleProperty]
		public new System.Drawing.Color BackColor
		{
            get
			{
                return pBackColor;
            }
            // Hides Control.BackColor, which stays Transparent; the tooltip colours derived from
            // this value are refreshed only at the next LayoutPanel.
            set
			{
                pBackColor = value;
				this.Invalidate();
            }
        }

		/// <summary>The colour the title text will be drawn in when the mouse is hot over the control.</summary>
        [Category("Colors"), Description("The colour of the title text when the TaskBar is hot."), DefaultValue(typeof(Color), "63,123,228"), Browsable(true), StyleProperty]
        public System.Drawing.Color HotTrackTitleForeColor
		{
            get
			{
                return pHotTrackTitleForeColor;
            }
            // The hot-track colour setters neither repaint nor relayout; the new value takes
            // effect the next time SetHotTrackVisualParameters runs during a paint.
            set
			{
                pHotTrackTitleForeColor = value;
            }
        }

		/// <summary>The colour the title background will be drawn in when the mouse is hot over the control.</summary>
        [Category("Colors"), Description("The colour of title bar background when the TaskBar is hot."), DefaultValue(typeof(Color), "79,147,255"), Browsable(true), StyleProperty]
        public System.Drawing.Color HotTrackTitleBackColor
		{
            get
			{
                return pHotTrackTitleBackColor;
            }
            set
			{
                pHotTrackTitleBackColor = value;
            }
        }

		/// <summary>The colour the bar's background will be drawn in when the mouse is hot over the control.</summary>
        [Category("Colors"), Description("The colour of the background when the TaskBar is hot."), DefaultValue(typeof(Color), "224,233,255"), Browsable(true), StyleProperty]
        public System.Drawing.Color HotTrackBackColor
		{
            get
			{
                return pHotTrackBackColor;
            }
            set
			{
                pHotTrackBackColor = value;
            }
        }

		/// <summary>The colour the tasks will be drawn in when the mouse is hot over the control.</summary>
        [Category("Colors"), Description("The colour of the text for the tasks when the TaskBar is hot."), DefaultValue(typeof(Color), "66,142,255"), Browsable(true), StyleProperty]
        public System.Drawing.Color HotTrackForeColor
		{
            get
			{
                return pHotTrackForeColor;
            }
            set
			{
                pHotTrackForeColor = value;
            }
        }

		/// <summary>The colour the tasks will be drawn in when pressed, the same as hot track unless different.</summary>
        [Category("Colors"), Description("The colour of the task text when pressed."), DefaultValue(typeof(Color), "BlueViolet"), Browsable(true), StyleProperty]
        public System.Drawing.Color PressedForeColor
		{
            get
			{
				return pPressedForeColor;
            }
            set
			{
				pPressedForeColor = value;
            }
        }

		/// <summary>Specifies if the location and size of watermark can be changed at design-time.</summary>
		[Category("Design"), Browsable(true), DesignOnly(true), DefaultValue(false), Description("Lock the location and size of the Watermark on the designer surface.")]
		public bool LockWatermark
		{
			get
			{
				return pLockWatermark;
			}
			// WatermarkLocked combines this flag with SizeState, so the watermark is locked anyway
			// whenever the bar is not fully expanded.
			set
			{
				pLockWatermark = value;
			}
		}

		/// <summary>Determines if the height of the TaskBar is adjusted for the content.</summary>
		[Category("Layout"), DefaultValue(true), Description("Specifies if the height is automatically adjusted to fit the content.")]
		public bool AutomaticHeight
		{
			get
			{
				return pAutomaticHeight;
			}
			// When true, SetTaskBarHeight sizes the bar to its content; when false, OnSizeChanged
			// stores any user-made expanded height into ExpandedHeight instead.
			set
			{
				pAutomaticHeight = value;
				this.PerformLayout();
			}
		}

		/// <summary>The size the TaskBar should be when expanded.</summary>
		[Category("Layout"), Browsable(true), Description("The height of the TaskBar when expanded.")]
		public int ExpandedHeight
		{
			get
			{
				return pExpandedHeight;
			}
			// While collapsed the value is only remembered, and Expand uses it later; while
			// expanded Height follows at once, which re-enters OnSizeChanged with the same value
			// and changes nothing more.
			set
			{
				pExpandedHeight = value;
				if(  this.Collapsed == false )
				{
					if( this.Height != pExpandedHeight )
					{
						this.Height = pExpandedHeight;
					}
				}
			}
		}

        #endregion

        #region Events

		/// <summary>Occurs when a task is clicked.</summary>
		[Category("Action"), Description("Occurs when a task is clicked.")]
		public event TaskBarItemEventHandler ItemSelected
		{
			// Each event's add and remove accessors only combine and remove delegates on the
			// private field; raising is done elsewhere in the class through
			// EventUtilities.FireEvent.
			add
			{
				pItemSelectedEvent += value;
			}
			remove
			{
				pItemSelectedEvent -= value;
			}
		}

		/// <summary>Occurs when the mouse moves onto a task.</summary>
		[Category("Action"), Description("Occurs when the cursor moves onto a task.")]
		public event TaskBarItemEventHandler ItemHot
		{
			add
			{
				pItemHotEvent += value;
			}
			remove
			{
				pItemHotEvent -= value;
			}
		}

		/// <summary>Occurs when the mouse moves off a task.</summary>
		[Category("Action"), Description("Occurs when the cursor moves off a task.")]
		public event TaskBarItemEventHandler ItemCold
		{
			add
			{
				pItemColdEvent += value;
			}
			remove
			{
				pItemColdEvent -= value;
			}
		}

		/// <summary>Occurs when the TaskBar start collapsing.</summary>
		[Category("Behavior"), Description("Occurs when the TaskBar starts collapsing.")]
		public event EventHandler BarCollapsing
		{
			add
			{
				pPanelCollapsingEvent += value;
			}
			remove
			{
				pPanelCollapsingEvent -= value;
			}
		}

		/// <summary>Occurs when the TaskBar starts expanding.</summary>
		[Category("Behavior"), Description("Occurs when the TaskBar starts expanding.")]
		public event EventHandler BarExpanding
		{
			add
			{
				pPanelExpandingEvent += value;
			}
			remove
			{
				pPanelExpandingEvent -= value;
			}
		}

		/// <summary>Occurs when the TaskBar finishes collapsing.</summary>
		[Category("Behavior"), Description("Occurs when the TaskBar finishes collapsing.")]
		public event EventHandler BarCollapsed
		{
			add
			{
				this.pPanelCollapsedEvent += value;
			}
			remove
			{
				this.pPanelCollapsedEvent -= value;
			}
		}

		/// <summary>Occurs when the TaskBar finishes expanding.</summary>
		[Category("Behavior"), Description("Occurs when the TaskBar finishes expanding.")]
		public event EventHandler BarExpanded
		{
			add
			{
				this.pPanelExpandedEvent += value;
			}
			remove
			{
				this.pPanelExpandedEvent -= value;
			}
		}

		#endregion

        #region Methods

		/// <summary>Collapases the TaskBar if it is expanded.</summary>
		public void Collapse()
		{
			// pCollapsed is set before any animation starts, so the Collapsed getter and a second
			// Collapse call see the target state at once.
			if(pCollapsed == false)
			{
				pCollapsed = true;
				// Animation needs Initialised and Animate to be true and the bar to be outside the
				// designer; otherwise the else branch snaps straight to the collapsed height.
				if(this.Initialised == true && this.Animate == true && !this.DesignMode )
				{
					this.SizeState = BarSizeState.Collapsing;
					this.pAnimationTimer.Start();
				}
				else
				{
					// The Collapsing state is entered before Height changes so that OnSizeChanged
					// skips its height correction, and BarCollapsing then BarCollapsed fire in
					// that order.
					this.SizeState = BarSizeState.Collapsing;
					this.Height = this.pCollapsedHeight;
					this.pCurrentCollapseStep = 0;
					this.SizeState = BarSizeState.Collapsed;
					this.Invalidate();
				}
				// Runs only when the bar itself has focus and at least one graphics item exists;
				// otherwise FocusedItem is left as it is.
				if(  this.Focused == true && this.GraphicsItems.Count > 0 )
				{
					this.FocusedItem = this.GraphicsItems[0];
				}

				if(this.DesignMode)
				{
					// refresh ui such that properties window retrieves correct properties for selected component.
					ISelectionService selectionService = (ISelectionService)this.GetService( typeof(ISelectionService) );
					DesignerSupport.RefreshComponentSection(this, selectionService);
				}

			}
		}

		/// <summary>Expands the TaskBar if it is collapsed.</summary>
		public void Expand()
		{
			// Unlike Collapse, this does not check Initialised before choosing the animated path.
			if(pCollapsed == true)
			{
				this.pCollapsed = false;
				if(this.Animate && !this.DesignMode)
				{
					this.SizeState = BarSizeState.Expanding;
					this.pAnimationTimer.Start();
				}
				else
				{
					// As in Collapse, the Expanding state covers the Height assignment so
					// OnSizeChanged leaves it alone, and step 14 makes the body paint at full
					// collapse opacity.
					this.SizeState = BarSizeState.Expanding;
					this.Height = this.ExpandedHeight;
					this.pCurrentCollapseStep = 14;
					this.SizeState = BarSizeState.Expanded;
					this.Invalidate();
				}

				if(this.DesignMode)
				{
					// refresh ui such that properties window retrieves correct properties for selected component.
					ISelectionService selectionService = (ISelectionService)this.GetService( typeof(ISelectionService) );
					DesignerSupport.RefreshComponentSection(this, selectionService);
				}
			}
		}

		/// <summary>Gets the item located within the TaskBar on the specified position if any.</summary>
		/// <param name="point">The position within the TaskBar to check.</param>
		public override BarItem ItemFromPoint(Point point)
		{
			// A linear scan that tests only each item's first graphics item and returns the first
			// hit; items without graphics are skipped, and null comes back when nothing contains
			// the point.
			TaskBarItem correspondingItem = null;
			foreach( TaskBarItem currentItem in this.Items )
			{
				if( currentItem.GraphicsItems.Length > 0 )
				{
					if( currentItem.GraphicsItems[0].Bounds.Contains(point) == true )
					{
						correspondingItem = currentItem;
						break;
					}
				}
			}
			return correspondingItem;
		}

		/// <summary>Reset the position and visibility of the items back to their state when this method was last called.</summary>
		public void ResetItems()
		{
			// Entries are matched by name; snapshot names no longer found are skipped, and items
			// added after the snapshot keep their current index and visibility.
			foreach( BarItemResetState resetItem in this.pTaskBarItemResetStates )
			{
				TaskBarItem item = this.Items.Find(resetItem.Name);
				if(item != null)
				{
					item.Index = resetItem.Index;
					item.Visible = resetItem.Visible;
				}
			}
		}


		#endregion

        #region Protected Overrides

        /// <summary>Notifies the TaskBar that a layout of its child elements is required.</summary>
        /// <param name="e">A LayoutEventArgs that contains data about the control layout.</param>
		protected override void OnLayout(LayoutEventArgs e) 
		{
			try 
			{
				// Layout is skipped while the timer is changing the height, so per-frame resizes
				// do not rebuild every graphics item; the timer calls PerformLayout itself once
				// the state settles.
				if( this.DisableLayout == false &&
					this.Initialised == true &&
					this.SizeState != BarSizeState.Expanding && 
					this.SizeState != BarSizeState.Collapsing &&
					!this.Disposing && !this.IsDisposed
				  )
				{

					// The height calculation runs first so that LayoutPanel builds BodyBounds from
					// the updated ExpandedHeight.
					this.SetTaskBarHeight();

					this.LayoutPanel();
					this.Invalidate();
				}
			}
			catch(Exception ex) 
			{
				ExceptionHandler.Process(ex);
			}
 
			// The base layout runs even if the code above failed and the failure was passed to
			// ExceptionHandler.
			base.OnLayout (e);	
		}


        /// <summary>Raises the SizeChanged event.</summary>
        /// <param name="e">An EventArgs that contains the event data.</param>
		protected override void OnSizeChanged(EventArgs e) 
		{
			try 
			{
				if( this.Initialised == true )
				{
					// Captured after the resize but before the corrections below, so comparing it
					// later shows whether SetTaskBarHeight or the collapsed snap changed the
					// height again.
					int previousHeight = this.Height;
					if( this.SizeState != BarSizeState.Expanding && this.SizeState != BarSizeState.Collapsing)
					{
						//The height has been changed via the designer 
						if( this.SizeState == BarSizeState.Expanded )
						{
							if(this.AutomaticHeight == true)
							{
								this.SetTaskBarHeight();
							}
							else
							{
								// With automatic height off, a height set by the user becomes the
								// expanded height that Expand restores later.
								this.ExpandedHeight = this.Height;
							}
						}
						else
						{
							// A settled bar that is not expanded is forced back to its collapsed
							// height, so it cannot be resized from outside while collapsed.
							this.Height = this.pCollapsedHeight;
						}
					}

					/*Only layout the panel if the client width changes*/
					if(  previousHeight != this.Height ||
						this.pCurrentClientWidth != this.ClientRectangle.Width
						)
					{
						// A resize the code above leaves unchanged and that keeps the width does
						// not rebuild the layout.
						this.LayoutPanel();
					}
					this.pCurrentClientWidth = this.ClientRectangle.Width;
				}
			} 
			catch(Exception ex) 
			{
				ExceptionHandler.Process(ex);
			}
			base.OnSizeChanged(e);
		}
	

		/// <summary>Raises the Paint event.</summary>
		/// <param name="e">A PaintEventArgs that contains the event data.</param>
		protected override void OnPaint(PaintEventArgs e) 
		{
			try
			{
				//If the current control is being displayed at design-time and it has no associated license
				//then fill it in red.
				if( this.DesignMode && License == null )
				{
					e.Graphics.FillRectangle(Brushes.Red, this.ClientRectangle);
				}
				else
				{
					if( this.Initialised == true && this.pTaskBarVisible == true )
					{
						int visualiserIndex = 0;
						// Each paint looks up the opacity for the current collapse step; at step
						// 14 the body is drawn with the last table entry.
						this.pPanelContentOpacity = TaskBarConstants.CollapseOpacities[this.pCurrentCollapseStep];
						this.pPanelContentOffset = this.ExpandedHeight - this.Height;

						e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;
						e.Graphics.TextRenderingHint = this.TextRenderingHint;

						// Colours are recomputed from the hot-track step on every paint, so a
						// timer tick only has to invalidate.
						this.SetHotTrackVisualParameters(this.pCurrentHotTrackStep);

						//Draw each visualiser giving it the current opacity
						foreach( ITaskBarVisualiser visualiser in this.pCurrentVisualisers )
						{
							e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;
							// Once the bar is fully collapsed, only the first visualiser (the
							// title) is drawn; during the animation both the title and the body
							// are drawn.
							if( visualiserIndex > 0 )
							{
								if( this.SizeState == BarSizeState.Collapsed)
								{
									break;
								}
							}
							try
							{
								// Unboxing fails for a visualiser that has no entry yet, for
								// example before the first layout, and the empty catch then skips
								// drawing that one visualiser.
								Rectangle bounds = (Rectangle)this.pVisualisersBounds[visualiser];
								visualiser.Draw(this.pCurrentTitleForeColor, this.pCurrentTitleBackColor, this.pCurrentBackColor, TaskBarConstants.CollapseOpacities[this.pCurrentCollapseStep], bounds, e.ClipRectangle, e.Graphics, this);
							}
							catch(Exception)
							{
							}
							visualiserIndex++;
						}
						// The watermark and title image are drawn after the visualisers, so they
						// appear over the title and body backgrounds.
						this.DrawWatermark(e);
						this.DrawTitleImage(e);
					}
				}
			}
			catch(Exception ex)
			{
				ExceptionHandler.Process(ex);
			}
			base.OnPaint(e);
		}

        /// <summary>Raises the Enter event.</summary>
        /// <param name="e">An EventArgs that contains the event data.</param>
		protected override void OnEnter(EventArgs e)
		{
			base.OnEnter (e);
			try
			{
				// Keyboard focus counts as hot in the same way as the mouse; without animation the
				// Invalidate below is enough, because SetHotTrackVisualParameters reads this flag
				// directly.
				this.pContainsFocus = true; 
				if(this.Animate == true)
				{
					this.pAnimationTimer.Start(); 
				}
				//Invalidate to make the hottracking show
				this.Invalidate();
			} 
			catch(Exception ex) 
			{
				ExceptionHandler.Process(ex);
			}
		}

        /// <summary>Raises the Leave event.</summary>
        /// <param name="e">An EventArgs that contains the event data.</param>
		protected override void OnLeave(EventArgs e)
		{
			base.OnLeave (e);
			try
			{
				// Clearing the flag lets the timer fade the hot-track step back toward 0 when
				// focus is no longer on the mouse-hot bar.
				this.pContainsFocus = false;
				if(this.Animate == true)
				{
					this.pAnimationTimer.Start(); 
				}
				//Invalidate to make the hottracking show
				this.Invalidate();
			}
			catch(Exception ex) 
			{
				ExceptionHandler.Process(ex);
			}

		}

        /// <summary>Raises the TextChanged event.</summary>
        /// <param name="e">An EventArgs that contains the event data.</param>
		protected override void OnTextChanged(EventArgs e)
		{
			base.OnTextChanged (e);
			try
			{
				// Title text affects title measurement and therefore the collapsed height, so a
				// full layout is requested.
				this.PerformLayout();
			}
			catch(Exception ex) 
			{
				ExceptionHandler.Process(ex);
			}
		}


        /// <summary>Raises the MouseMove event.</summary>
        /// <param name="e">A MouseEventArgs that contains the event data.</param>
		protected override void OnMouseMove(MouseEventArgs e) 
		{
			base.OnMouseMove (e);
			try 
			{
				if( this.pExpandCollapseButton != null )
				{
					// Mouse moves are forwarded so the expand/collapse button can track its own
					// hover state; before the first layout the button is null and nothing is
					// forwarded.
					this.pExpandCollapseButton.OnMouseMove(this, e.Location);
				}
			}
			catch(Exception ex) 
			{
				ExceptionHandler.Process(ex);
			}
		}

		#endregion

        #region Event Driven Methods

        /// <summary>Occurs when mouse enters the body of the control.</summary>
        /// <param name="sender">Object that triggers event.</param>
        /// <param name="e">Contains event data.</param>
		private void OnMouseEnter(object sender, EventArgs e) 
		{
			try 
			{
				// With animation on, the timer repaints on every tick while the hot-track step
				// rises; without it, a single repaint shows the hot colours.
				this.pContainsMouse = true; 
				if(this.Animate == true)
				{
					this.pAnimationTimer.Start(); 
				}
				else
				{
					this.Invalidate();
				}
			} 
			catch(Exception ex) 
			{
				ExceptionHandler.Process(ex);
			}
		}


        /// <summary>Occurs when mouse leaves the body of the control.</summary>
        /// <param name="sender">Object that triggers event.</param>
        /// <param name="e">Contains event data.</param>
		private void OnMouseLeave(object sender, EventArgs e) 
		{
			try 
			{
				//Only invalidate if the mouse has gone outside the control 
				Point pt = this.PointToClient(Cursor.Position);
				// MouseLeave also fires when the cursor moves onto an attached child, so the flag
				// is cleared only when the cursor is truly outside; the bounds are exclusive, so a
				// point at X 0 counts as outside.
				if((pt.X > 0 && pt.X < this.Width) && (pt.Y > 0 && pt.Y < this.Height))
				{
					//do nothing
				}
				else
				{
					//Update Variable
					this.pContainsMouse = false;

					if(this.Animate == true)
					{
						this.pAnimationTimer.Start(); 
					}
					else
					{
						this.Invalidate();
					}
				}

			} 
			catch(Exception ex) 
			{
				ExceptionHandler.Process(ex);
			}
		}

		/// <summary>
		/// One tick advances both the size animation and the hot-track fade; stopTimer stays true
		/// only if neither one needs another step.
		/// </summary>
		private void OnAnimationTimerTick(object sender, EventArgs e)
		{
			try
			{
				bool stopTimer = true;
			#region Process Expandsion or Collapsing

				switch(this.SizeState)
				{
					case BarSizeState.Collapsing:
						// Example: collapsed height 30, expanded 200, step moves to 7, giving
						// Height = 30 + (int)(170 * CollapseHeights[7]); an entry of 0.5 would
						// give 115.
						if(this.pCurrentCollapseStep > 0)
						{
							this.pCurrentCollapseStep--;
							this.Height = this.pCollapsedHeight + (int)((this.ExpandedHeight-this.pCollapsedHeight) * TaskBarConstants.CollapseHeights[this.pCurrentCollapseStep]);
						}
						// Reaching step 0 fires BarCollapsed through the state change, and
						// PerformLayout now runs because OnLayout no longer sees the Collapsing
						// state.
						if(this.pCurrentCollapseStep == 0)
						{  
							this.SizeState = BarSizeState.Collapsed;
							this.PerformLayout(); 
						} 
						else
						{
							stopTimer = false;
						}
						break;
					case BarSizeState.Expanding:
						// Mirrors the collapse case upward to step 14, where the Expanded state
						// fires BarExpanded and layout runs at the full height.
						if(this.pCurrentCollapseStep < 14)
						{
							this.pCurrentCollapseStep++;
							this.Height = this.pCollapsedHeight + (int)((this.ExpandedHeight-this.pCollapsedHeight) * TaskBarConstants.CollapseHeights[this.pCurrentCollapseStep]);
						}
						if(this.pCurrentCollapseStep == 14)
						{  
							this.SizeState = BarSizeState.Expanded;
							this.PerformLayout(); 
						} 
						else
						{
							stopTimer = false;
						}
						break;
				}
			#endregion

			#region Process Hot Tracking
				// While hot, the step climbs to NumberOfHotTrackAnimationSteps, and otherwise
				// falls to 0; with N steps, a full fade in from cold takes N ticks, and the timer
				// keeps running until the endpoint is reached.
				if( this.pContainsMouse == true || this.pContainsFocus == true )
				{
					if( this.pCurrentHotTrackStep < TaskBarConstants.NumberOfHotTrackAnimationSteps )
					{
						this.pCurrentHotTrackStep++;
						if( this.pCurrentHotTrackStep < TaskBarConstants.NumberOfHotTrackAnimationSteps )
						{
							stopTimer = false;
						}
					}
				}
				else
				{
					if( this.pCurrentHotTrackStep > 0 )
					{
						this.pCurrentHotTrackStep--;
						if( this.pCurrentHotTrackStep > 0 )
						{
							stopTimer = false;
						}
					}
				}
			#endregion

				if( stopTimer == true )
				{
					this.pAnimationTimer.Stop();
				}
				// A repaint is requested on every tick, including the last one, so the final
				// colours and height are always drawn.
				this.Invalidate();
			}
			catch(Exception ex)
			{
				ExceptionHandler.Process(ex);
			}
		}


		/// <summary>
		/// A control added to the bar, and every control already inside it, gets the bar's mouse
		/// and control-tree handlers through AttachControl.
		/// </summary>
		private void OnControlAdded(object sender, ControlEventArgs args)
		{
			try
			{
				this.AttachControl(args.Control);
			}
			catch(Exception ex)
			{
				ExceptionHandler.Process(ex);
			}
		}

		/// <summary>
		/// Removes the same handlers from the removed control and its descendants, so a control
		/// placed elsewhere stops driving this bar's hot tracking.
		/// </summary>
		private void OnControlRemoved(object sender, ControlEventArgs args)
		{
			try
			{
				this.DetachControl(args.Control);
			}
			catch(Exception ex)
			{
				ExceptionHandler.Process(ex);
			}
		}


		/// <summary>Occurs when the items collection has changed.</summary>
        /// <param name="sender">Object that triggers event.</param>
        /// <param name="args">Contains event data.</param>
		private void OnItemsChanged(object sender, BarItemCollectionChangedEventArgs args)
		{
			// Any change to the item collection rebuilds the layout, which re-sorts items by Index
			// and may change the automatic height.
			try
			{
				this.PerformLayout();
			}
			catch(Exception ex) 
			{
				ExceptionHandler.Process(ex);
			}
		}


		#endregion

		#region Internal TaskBar Members

		internal bool WatermarkLocked
		{
			get
			{
				// True in every state other than Expanded, as well as whenever LockWatermark is
				// set.
				return this.SizeState != BarSizeState.Expanded || this.LockWatermark;
			}
		}

		internal ITaskBarVisualiser[] CurrentVisualisers
		{
			get
			{
				return this.pCurrentVisualisers;
			}
		}

		/// <summary>
		/// This class never assigns the value itself; GetItemDropIndex uses it as the number of
		/// leading items to test.
		/// </summary>
		internal int VisibleItems
		{
			get
			{
				return this.pVisibleItems;
			}
			set
			{
				this.pVisibleItems = value;
			}
		}

		/// <summary>
		/// These getters expose what the last paint or layout computed, so the values are current
		/// only after OnPaint or LayoutPanel has run.
		/// </summary>
		internal Color CurrentTitleForeColor
		{
			get
			{
				return this.pCurrentTitleForeColor;
			}
		}

		internal Color CurrentTitleBackColor
		{
			get
			{
				return this.pCurrentTitleBackColor;
			}
		}

		internal Color CurrentBackColor
		{
			get
			{
				return this.pCurrentBackColor;
			}
		}

		internal Rectangle TitleBounds
		{
			get
			{
				return this.pTitleBounds;
			}
		}

		internal Rectangle BodyBounds
		{
			get
			{
				return this.pBodyBounds;
			}
		}

		internal int PanelContentOffset
		{
			get
			{
				return this.pPanelContentOffset;
			}
		}

		internal int PanelContentOpacity
		{
			get
			{
				return this.pPanelContentOpacity;
			}
		}

		internal int CurrentWatermarkOpacity
		{
			get
			{
				return this.pCurrentWatermarkOpacity;
			}
		}

		internal WatermarkLocator WatermarkLocator
		{
			get
			{
				return this.pWatermarkLocator;
			}
		}

		/// <summary>
		/// The cast throws for items that are not TaskBarItem; an item that has no graphics yet
		/// returns Rectangle.Empty.
		/// </summary>
		internal override Rectangle GetItemBounds(BarItem item)
		{
			TaskBarItem taskItem = (TaskBarItem)item;
			if(taskItem.GraphicsItems.Length > 0)
			{
				return taskItem.GraphicsItems[0].Bounds;
			}
			return Rectangle.Empty;
		}


		/// <summary>
		/// Only item graphics can be dragged; any other graphics item gets no drag behaviour,
		/// returned as null.
		/// </summary>
		internal override IDragBehavior CreateBarItemDragBehavior(IGraphicsItem graphicsItem)
		{
			if( graphicsItem is TaskBarItemGraphic )
			{
				return new TaskBarItemDragBehavior(this);
			}
			return null;
		}

		/// <summary>
		/// The base handling always runs, but ItemCold is not raised in the designer or for
		/// graphics items that have no Item behind them.
		/// </summary>
		internal override void OnItemCold(IGraphicsItem item)
		{
			base.OnItemCold(item);
			if( item.Item != null && this.DesignMode == false )
			{
				TaskBarItemEventArgs args = new TaskBarItemEventArgs((TaskBarItem)item.Item);
				EventUtilities.FireEvent("ItemCold", this.pItemColdEvent, this, args);
			}
		}

		internal override void OnItemHot(IGraphicsItem item)
		{
			base.OnItemHot(item);
			if( item.Item != null && this.DesignMode == false)
			{
				TaskBarItemEventArgs args = new TaskBarItemEventArgs((TaskBarItem)item.Item);
				EventUtilities.FireEvent("ItemHot", this.pItemHotEvent, this, args);
			}

		}

		/// <summary>
		/// Each item refreshes its image from the new list before the layout, since image sizes can
		/// change item heights.
		/// </summary>
		internal override void OnImageListChanged()
		{
			foreach(TaskBarItem item in this.Items)
			{
				item.SetItemImage();
			}
			this.PerformLayout();
		}

		/// <summary>
		/// The drop index is the first item whose vertical midpoint is at or below pt.Y; items
		/// spanning 30–50 and 50–70 have midpoints 40 and 60, so Y 45 gives 1, Y 40 gives 0, and Y
		/// 80 gives 2, meaning after the last item.
		/// </summary>
		internal override int GetItemDropIndex(Point pt)
		{
			int[] itemsBottomBreakPoint = new int[this.VisibleItems];

			int index;
			for(index = 0; index < this.VisibleItems; index++)
			{
				Rectangle itemBounds = this.Items[index].GraphicsItems[0].Bounds;
				itemsBottomBreakPoint[index] = ( itemBounds.Top + itemBounds.Bottom ) / 2;
			}

			index = 0;
			for( ; index < this.VisibleItems; index++ )
			{
				if( pt.Y <= itemsBottomBreakPoint[index] )
				{
					break;
				}
			}
			return index;
		}

		/// <summary>
		/// Unlike the hot and cold notifications, ItemSelected is raised in design mode too,
		/// whenever the graphics item has an Item.
		/// </summary>
		internal override void OnItemClicked(IGraphicsItem item)
		{
			if( item.Item != null )
			{
				this.FireItemSelectedEvent( ( TaskBarItem)item.Item );
			}
		}

		internal override void OnSelectedItemChanged(BarItem oldItem, BarItem newItem)
		{
		}

		/// <summary>Prepares the bar for display.</summary>		
		internal override void InitialiseControl()
		{
			// Base setup and item initialisation run first because LayoutTitle, used below,
			// measures the title of a prepared bar.
			base.InitialiseControl();
			foreach(TaskBarItem item in this.Items)
			{
				item.Initialise();
			}

			pCurrentClientWidth = this.ClientRectangle.Width;
			pCollapsedHeight = this.Padding.Top + TaskBarLayoutManager.LayoutTitle(this) + this.Padding.Bottom; 

			// The starting state is snapped without animation; the Collapsing state covers the
			// Height assignment so OnSizeChanged does not correct it, and both collapse events
			// fire.
			if( this.Collapsed )
			{
				this.SizeState = BarSizeState.Collapsing;
				this.Height = this.pCollapsedHeight;
				pCurrentCollapseStep = 0;
				this.SizeState = BarSizeState.Collapsed;
			}
			else
			{
				this.SizeState = BarSizeState.Expanded;
				pCurrentCollapseStep = 14;
			}
			pCurrentHotTrackStep = 0;

			// Each call appends to the snapshot list, and ResetItems replays every entry in order.
			this.StoreBarItemsStateForReset();
		}
		internal void FireItemSelectedEvent(TaskBarItem item)
		{
			TaskBarItemEventArgs args = new TaskBarItemEventArgs(item);
			EventUtilities.FireEvent("ItemSelected", this.pItemSelectedEvent, this, args);
		}
		/// <summary>
		/// Returns false for every point, whatever the point is.
		/// </summary>
		internal override bool MouseInputRequired(Point point)
		{
			return false;
		}
		
		/// <summary>
		/// Does nothing when AutomaticHeight is false; an empty collection uses
		/// DefaultHeightWithNoItems, while a null collection falls through to
		/// TaskBarLayoutManager.CalculateHeight.
		/// </summary>
		internal void SetTaskBarHeight()
		{
			//Set the height of the TaskBar if AutomaticHeight is set to true
			if( this.AutomaticHeight == true )
			{
				this.pCollapsedHeight = this.Padding.Top + TaskBarLayoutManager.LayoutTitle(this) + this.Padding.Bottom; 

				int newHeight = 0;
				if(this.Items != null && this.Items.Count == 0)
				{
					// Assigning through the ExpandedHeight property may resize an expanded bar at
					// once, which re-enters OnSizeChanged and this method; the second pass
					// computes the same heights and makes no further change.
					this.ExpandedHeight = this.Padding.Top + DefaultHeightWithNoItems + this.Padding.Bottom;
				}
				else
				{
					this.ExpandedHeight = TaskBarLayoutManager.CalculateHeight(this);
				}

				if( this.Collapsed )
				{
					newHeight = this.pCollapsedHeight;
				}
				else 
				{
					newHeight = this.pExpandedHeight;
				}

				bool change = (this.Height != newHeight);
				
				// The height is applied through PropertyUtilities.SetDesignTimePropertyValue
				// rather than a plain Height assignment, and only when it differs from the current
				// one.
				if(change)
				{
					PropertyUtilities.SetDesignTimePropertyValue(this, "Height", newHeight);
				}
				
			}
		}

		#endregion

		#region Private TaskBar Members

		private BarSizeState	SizeState
		{
			get
			{
				return this.pPanelBodyState;
			}
			set
			{
				// Every state change goes through ProcessSetPanelBodyState so that the matching
				// event is raised.
				this.ProcessSetPanelBodyState(value);
			}
		}

		private void SetHotTrackVisualParameters(int currentHotTrackStep)
		{
			// Starts from the normal colours, so a cold bar, or an animated one at step 0, draws
			// them unchanged.
			this.pCurrentTitleForeColor = this.TitleForeColor;
			this.pCurrentTitleBackColor = this.TitleBackColor;
			this.pCurrentBackColor = this.BackColor;
			this.pCurrentWatermarkOpacity = this.WatermarkOpacity;

			if( this.Animate )
			{
				if(currentHotTrackStep > 0)
				{
					// Each hot colour is blended in only when DrawingUtilities.Visible accepts it,
					// so a hot colour it rejects leaves the normal colour in place; the watermark
					// opacity is blended without that check.
					if( DrawingUtilities.Visible(this.HotTrackTitleForeColor) ) { this.pCurrentTitleForeColor = AnimationEffects.GetTransitionColor(this.TitleForeColor, this.HotTrackTitleForeColor, currentHotTrackStep, TaskBarConstants.NumberOfHotTrackAnimationSteps); }
					if( DrawingUtilities.Visible(this.HotTrackTitleBackColor) ) { this.pCurrentTitleBackColor = AnimationEffects.GetTransitionColor(this.TitleBackColor, this.HotTrackTitleBackColor, currentHotTrackStep, TaskBarConstants.NumberOfHotTrackAnimationSteps); }
					if( DrawingUtilities.Visible(this.HotTrackBackColor) ) { this.pCurrentBackColor = AnimationEffects.GetTransitionColor(this.BackColor, this.HotTrackBackColor, currentHotTrackStep, TaskBarConstants.NumberOfHotTrackAnimationSteps); }
					this.pCurrentWatermarkOpacity = AnimationEffects.GetTransitionOpacity(this.WatermarkOpacity, this.WatermarkHotOpacity, currentHotTrackStep, TaskBarConstants.NumberOfHotTrackAnimationSteps);
				}
			}
			else if( this.pContainsMouse || this.pContainsFocus )
			{
				// Without animation, the hot values apply fully as soon as the mouse or focus is
				// on the bar, with no intermediate steps.
				if( DrawingUtilities.Visible(this.HotTrackTitleForeColor) ) { this.pCurrentTitleForeColor = this.HotTrackTitleForeColor; }
				if( DrawingUtilities.Visible(this.HotTrackTitleBackColor) ) { this.pCurrentTitleBackColor = this.HotTrackTitleBackColor; }
				if( DrawingUtilities.Visible(this.HotTrackBackColor) ) { this.pCurrentBackColor = this.HotTrackBackColor; }
				this.pCurrentWatermarkOpacity = this.WatermarkHotOpacity;
			}
		}

		/// <summary>Lay out graphics items according to style.</summary>		
		private void LayoutPanel()
		{
			// Example with 4 pixel padding, width 180, title height 25 and ExpandedHeight 200: the
			// title is (4,4,172,25), the body is (4,29,172,167) and the collapsed height is 33.
			if(this.IsDisposed || this.Disposing)
			{
				return;
			}
			// Items are sorted by Index before graphics are built, which is also how Index values
			// restored by ResetItems take effect.
			this.Items.SortOnIndex();

			//Preserve the FocusedItem
			TaskBarItem focusedItem = null;
			// The focused item is remembered by its TaskBarItem because all graphics items are
			// recreated below, and focus is then moved to that item's new first graphic.
			if(this.FocusedItem != null)
			{
				focusedItem = (TaskBarItem)this.FocusedItem.Item;
			}


			this.GraphicsItems.Clear();
			this.pTaskBarBounds = new Rectangle(this.Padding.Left, this.Padding.Top, this.Width - this.Padding.Horizontal, this.Height - this.Padding.Vertical);
			this.pTaskBarVisible = DrawingUtilities.Visible(this.pTaskBarBounds);

			this.pVisualisersBounds.Clear();

			// The title is laid out first because its height feeds the collapsed height, the title
			// bounds and the top of the body.
			int itemHeight = TaskBarLayoutManager.LayoutTitle(this);

			TaskBarLayoutUtilities.CreateTitleGraphics(this, (TaskBarTitleBase)this.CurrentVisualisers[0]);

			pCollapsedHeight = this.Padding.Top + itemHeight + this.Padding.Bottom;
			pTitleBounds = new Rectangle(this.Padding.Left, this.Padding.Top, this.Width - this.Padding.Horizontal, itemHeight);
			pVisualisersBounds.Add(this.pCurrentVisualisers[0], this.pTitleBounds);

            // The Graphics object from the window handle is used only for measuring in the body
            // visualiser's PerformLayout and is disposed straight afterwards.
            System.Drawing.Graphics g = System.Drawing.Graphics.FromHwnd(this.Handle);
			// The body is sized from ExpandedHeight rather than the current Height, so its content
			// keeps full size during collapse, and painting shifts it by PanelContentOffset
			// instead.
			pBodyBounds = new Rectangle(this.Padding.Left, this.Padding.Top + itemHeight, this.Width - this.Padding.Horizontal, this.ExpandedHeight - this.Padding.Vertical - itemHeight);
			Size visualiserSize = this.CurrentVisualisers[1].PerformLayout(this.BodyBounds, g, this);
			g.Dispose();
			pVisualisersBounds.Add(this.CurrentVisualisers[1], new Rectangle(this.Padding.Left, this.Padding.Top + itemHeight, visualiserSize.Width, visualiserSize.Height));


			if(this.Items != null)
			{
				TaskBarLayoutManager.LayoutItems(this);
			}

			if( focusedItem != null )
			{
				this.FocusedItem = focusedItem.GraphicsItems[0];
			}
			else if(this.Focused)
			{
				this.FocusedItem = this.GraphicsItems[0];
			}


			// Found by type among the graphics items that were just created, so it refers to this
			// layout's button.
			this.pExpandCollapseButton = (TaskBarExpandCollapseButton)this.GraphicsItemFromType(typeof(TaskBarExpandCollapseButton));

			// Tooltip colours and watermark bounds are refreshed only when the padded area is
			// visible.
			if(this.pTaskBarVisible == true)
			{
				this.SetupToolTipDrawingTools();

				if(!this.pWatermarkLocator.Initialised)
				{
					pWatermarkLocator.InitialiseBounds(this.WatermarkBounds, this.BodyBounds);
				}
				else
				{
					pWatermarkLocator.UpdateControlWatermarkBounds(this.DesignMode, this, "WatermarkBounds", this.BodyBounds);
				}
			}

		}

		private void SetupToolTipDrawingTools()
		{
			// The previous pen is disposed before it is replaced, because this runs on every
			// visible layout.
			if( this.ToolTipPen != null )
			{
				this.ToolTipPen.Dispose();
			}
			// The tooltip border uses the body colour passed through ModifyIntensity at 0.6, and
			// the tooltip's back and text colours copy BackColor and ForeColor.
			this.ToolTipPen = new Pen(ColorManagement.ModifyIntensity(this.BackColor, 0.6f));
			this.ToolTipBackColor = this.BackColor;
			this.ToolTipForeColor = this.ForeColor;
		}

		private void StoreBarItemsStateForReset()
		{
			//Loop through each item
			foreach(TaskBarItem item in this.Items)
			{
				// The stored type name is not used by ResetItems, which matches entries by name
				// only.
				this.pTaskBarItemResetStates.Add( new BarItemResetState(item.Name, item.Index, item.Visible, item.GetType().Name) );
			}
		}



		
		private void ProcessSetPanelBodyState(BarSizeState value)
		{
			// Setting the state it already has does nothing, so no event repeats; each real change
			// raises at most one of the four events.
			if(value != this.pPanelBodyState)
			{
				this.pPanelBodyState = value;
				if(this.pPanelBodyState == BarSizeState.Collapsed)
				{
					if(this.pPanelCollapsedEvent != null)
					{
						EventUtilities.FireEvent("PanelCollapsed", this.pPanelCollapsedEvent, this, new EventArgs());
					}
				}
				else if(this.pPanelBodyState == BarSizeState.Expanded)
				{
					if(this.pPanelExpandedEvent != null)
					{
						EventUtilities.FireEvent("PanelExpanded", this.pPanelExpandedEvent, this, new EventArgs());
					}
				}

				if(this.pPanelBodyState == BarSizeState.Collapsing)
				{
					if(this.pPanelCollapsingEvent != null)
					{
						EventUtilities.FireEvent("PanelCollapsing", this.pPanelCollapsingEvent, this, new EventArgs());
					}
				}
				else if(this.pPanelBodyState == BarSizeState.Expanding)
				{
					if(this.pPanelExpandingEvent != null)
					{
						EventUtilities.FireEvent("PanelExpanding", this.pPanelExpandingEvent, this, new EventArgs());
					}
				}
			}
		}


		/// <summary>
		/// Recurses through the whole subtree, and the ControlAdded hook means controls nested
		/// later are attached as they arrive.
		/// </summary>
		private void AttachControl(Control control)
		{
			control.MouseEnter += new EventHandler(this.OnMouseEnter);
			control.MouseLeave += new EventHandler(this.OnMouseLeave);
			control.ControlAdded += new ControlEventHandler(this.OnControlAdded);
			control.ControlRemoved += new ControlEventHandler(this.OnControlRemoved);
			foreach(Control c in control.Controls)
			{
				AttachControl(c);
			}
		}

		/// <summary>
		/// Mirrors AttachControl; removing a handler that was never attached has no effect, so
		/// partially attached trees detach without error.
		/// </summary>
		private void DetachControl(Control control)
		{
			control.MouseEnter -= new EventHandler(this.OnMouseEnter);
			control.MouseLeave -= new EventHandler(this.OnMouseLeave);
			control.ControlAdded -= new ControlEventHandler(this.OnControlAdded);
			control.ControlRemoved -= new ControlEventHandler(this.OnControlRemoved);
			foreach(Control c in control.Controls)
			{
				DetachControl(c);
			}
		}
		
		private void DrawWatermark(PaintEventArgs e)
		{
			if(this.Watermark != null && DrawingUtilities.Visible(this.pWatermarkBounds) == true)
			{
				Rectangle adjustedBounds = this.pWatermarkBounds;
				if(this.pPanelContentOffset > 0)
				{
					// Moves the watermark up with the shrinking body so it appears to slide under
					// the title during collapse.
					adjustedBounds.Offset(0, -this.pPanelContentOffset);
				}
				// While not fully expanded, the watermark is drawn only while its moved top is
				// still inside the body, so it never paints over the title.
				if(this.SizeState == BarSizeState.Expanded || adjustedBounds.Top >= this.pBodyBounds.Top)
				{
					// The two opacities multiply on a 0–255 scale: content opacity 255 with
					// watermark opacity 55 gives 55, and 128 with 55 gives 27.
					int opacity =(this.pPanelContentOpacity * this.pCurrentWatermarkOpacity) / 255;
					DrawingUtilities.DrawTransparentImage(opacity, e.ClipRectangle, e.Graphics, adjustedBounds, this.Watermark);
				}
			}
		}

		private void DrawTitleImage(PaintEventArgs e)
		{
			// The image position comes from the title visualiser's ImageBounds, computed during
			// layout.
			TaskBarTitleBase titleVisualiser = this.pCurrentVisualisers[0] as TaskBarTitleBase;
			if(this.TitleImage != null)
			{
				if(e.ClipRectangle.IntersectsWith(titleVisualiser.ImageBounds) == true)
				{
					// A disabled bar draws the title image through
					// DrawingUtilities.DrawDisabledImage at full opacity instead of drawing it
					// directly.
					if(this.Enabled)
					{
						e.Graphics.DrawImage(this.TitleImage, titleVisualiser.ImageBounds);
						
					}
					else
					{
						DrawingUtilities.DrawDisabledImage(255, e.ClipRectangle, e.Graphics, titleVisualiser.ImageBounds, this.TitleImage);
						
					}
				}
			}
		}

		private void CreateVisualiser(TaskBarStyle value)
		{
			TaskBarStyle style = value;
			// When themes are off, VisualStyle is replaced by Windows for the visualisers only;
			// pStyle still holds VisualStyle, so the themed look returns when Style is set again
			// with themes on.
			if ( !Win32API.AreThemesEnabled( ) && style == TaskBarStyle.VisualStyle )
			{
				style = TaskBarStyle.Windows;
			}
			this.pCurrentVisualisers = Visualisers.CreateVisualisers(style);
		}

		#endregion

	}
}
