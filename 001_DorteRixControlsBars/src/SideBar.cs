using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using DorteRix.Common.Licensing;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Represents a side bar.
    /// </summary>
    [Description("A collapsible vertical stack of buttons below a panel. Each button includes text, an image, and shows a different panel.")]
    [ProductInformation("ICBARS", "070401")]
    [LicenseProvider(typeof (ButtonsAndBarsLicenseProvider))]
    [Designer(typeof (SideBarDesigner))]
    [DefaultEvent("ItemSelected")]
    public class SideBar : Bar
    {
        #region Fields

        internal const int DefaultWidth = 200;
        private const string TipCollapseDefault = "Minimize the Navigation Pane";
        private const string TipExpandDefault = "Expand the Navigation Pane";
        private const string TipMenuButtonDefault = "Configure buttons";

        internal const int MenuButtonWidth = 20;
        internal const int ImageDimension = 16;
        internal const int InternalMargin = 5;
        internal const int FooterHeight = 35;

        /// <summary>
        /// The width/height of the expand/collapse buttons.
        /// </summary>
        internal const int ExpandCollapseButtonSize = 18;

        private const int pSizeBarHeight = InternalMargin + 4;

        private IContainer components;
        private HorizontalAlignment pTitleTextAlign;
        private Font pTitleFont;
        private SideBarStyle pStyle = SideBarStyle.Office2007;
        private TextImageRelation pTextImageRelation = TextImageRelation.ImageBeforeText;
        private ContentAlignment pTextAlign = ContentAlignment.MiddleLeft;
        private ContentAlignment pImageAlign = ContentAlignment.MiddleLeft;
        private ImageList pImageSmallList;
        private BarItemCollection<SideBarItem> pItems;

        private string pTipCollapse = TipCollapseDefault;
        private string pTipExpand = TipExpandDefault;
        private string pTipMenuButton = TipMenuButtonDefault;

        private bool pHasMenu = true;
        private bool pCollapsible = true;
        private bool pCollapsed = false;
        private bool pPersistConfiguration = false;
        private bool pShowCollapsedPanelWhenClicked = true;

        private Color pColor = Color.FromArgb(173, 209, 255);
        private Color pTitleForeColor = Color.FromArgb(21, 66, 139);
        private Color pButtonBackColor = Color.FromArgb(173, 209, 255);
        private Color pButtonForeColor = Color.FromArgb(32, 77, 137);
        private Color pHotTrackBackColor = Color.FromArgb(255, 215, 103);
        private Color pPressedBackColor = Color.FromArgb(251, 140, 60);
        private Color pButtonHotTrackBackColor = Color.FromArgb(255, 215, 103);
        private Color pButtonHotTrackForeColor = Color.FromArgb(32, 77, 137);
        private Color pButtonPressedBackColor = Color.FromArgb(251, 140, 60);
        private Color pButtonPressedForeColor = Color.FromArgb(32, 77, 126);
        private Color pButtonCheckedBackColor = Color.FromArgb(255, 171, 63);
        private Color pButtonCheckedForeColor = Color.FromArgb(0, 0, 20);
        private int pExpandedWidth = DefaultWidth;
        private int pRequiredNumberOfStackButtons = 5;

        [NonSerialized]
        private SideBarPanelHostWindow pNavigationPaneWindow;

        private int pActualNumberOfStackButtons;

        private SideBarItemEventHandler pItemSelected;
        private SideBarItemEventHandler pNavigationPaneClicked;
        private SideBarItemEventHandler pItemHot;
        private SideBarItemEventHandler pItemCold;
        private EventHandler pBarCollapsing;
        private EventHandler pBarExpanding;
        private EventHandler pBarCollapsed;
        private EventHandler pBarExpanded;

        private List<SideBarItem> pVisibleItems = new List<SideBarItem>();
        private List<BarItemResetState> pSideBarItemResetStates; 
        private Rectangle pSideBarBounds;
        private Rectangle pTitleBounds;
        private Rectangle pTitleTextBounds;
        private Rectangle pFooterBounds;
        private Rectangle pSizeBarBounds;
        private Rectangle pPanelBounds;
        private int pSideBarButtonHeight;
        private int pMaximumNumberOfPanelButtons;
        private int pNumberOfVisibleFooterButtons;
        private Color pBorderColor;
        private Pen pBorderPen;
        private int pButtonStackTop;
        private Color pButtonSeparatorColor;
        private Color pLightColor;
        private Color pDarkColor;
        private int pCollapsedWidth;
        private ISideBarVisualiser pSideBarVisualiser = new SideBarVisualiserOffice2007();
        private BarSizeState pBarSizeState;
        private ContextMenuStrip pSideBarMenu;
        private ParentFormEventGenerator pParentFormEventGenerator;
        private bool pSideBarVisible;
        private Point pMenuPosition;

        #endregion

        #region Constructors

        /// <summary>
        /// Constructor.
        /// </summary>
        public SideBar()
        {
            SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
            SetStyle(ControlStyles.UserPaint, true);
            SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            UpdateStyles();

            License = LicenseManager.Validate(typeof(SideBar), this) as DorteRixLicense;

            InitializeComponent();
            pParentFormEventGenerator = new ParentFormEventGenerator(this,
                                                                     OnParentFormLoad,
                                                                     OnParentFormClosing);
            // Initialised stays false during construction so that size, dock and layout handlers
            // ignore the property setups done here.
            Initialised = false;

            pBarSizeState = BarSizeState.Expanded;
            pItems = new BarItemCollection<SideBarItem>(this);
            if (pItems != null)
            {
                pItems.Changed += OnItemsChanged;
            }
            pSideBarItemResetStates = new List<BarItemResetState>();

            InitialiseMenu();
            ResetTitleFont();
            pTextAlign = ContentAlignment.MiddleLeft;
            pImageAlign = ContentAlignment.MiddleLeft;
            pTextImageRelation = TextImageRelation.ImageBeforeText;
            Width = DefaultWidth;
            // This is computed after Width is set. It assumes no items yet, so the width comes
            // from the expand button size.
            pCollapsedWidth = CalculateCollapsedWidth(InternalMargin);
            Initialised = true;
        }

        #endregion

        #region Dispose methods

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing"><see langword="true" /> if managed resources should be disposed; otherwise, <see langword="false" />.</param>
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && (components != null))
                {
                    components.Dispose();
                }
                base.Dispose(disposing);
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        #endregion

        #region Windows Form Designer generated code

        /// <summary>
        /// Required by the Form Designer.
        /// </summary>
        private void InitializeComponent()
        {
            components = new Container();
            Size = new Size(200, 250);
        }

        #endregion

        #region Public properties

        /// <summary>
        /// The horizontal position of the title text.
        /// </summary>
        [Category("Appearance")]
        [StyleProperty]
        [Browsable(true)]
        [DefaultValue(HorizontalAlignment.Left)]
        [Description("The horizontal position of the title text.")]
        public HorizontalAlignment TitleTextAlign
        {
            get { return pTitleTextAlign; }
            set
            {
                pTitleTextAlign = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// The font of the title text.
        /// </summary>
        [Description("The font of the title text.")]
        [Category("Appearance")]
        [StyleProperty]
        [Browsable(true)]
        public Font TitleFont
        {
            get { return pTitleFont; }
            set
            {
                pTitleFont = value;
                PerformLayout();
            }
        }
        private void ResetTitleFont()
        {
            TitleFont = new Font("Microsoft Sans Serif", 12, FontStyle.Bold);
        }

        /// <summary>
        /// Specifies the appearance of the SideBar.
        /// </summary>
        [DefaultValue(SideBarStyle.Office2007)]
        [Category("Appearance")]
        [Browsable(true)]
        [StyleProperty]
        [Description("Specifies the appearance of the SideBar.")]
        public SideBarStyle Style
        {
            get { return pStyle; }
            set
            {
                pStyle = value;
                pSideBarVisualiser = SideBarVisualiserManager.CreateSideBarVisualiser(pStyle);
                PerformLayout();
            }
        }

        /// <summary>
        /// The position of the text relative to the image displayed on the buttons.
        /// </summary>
        [Description("The position of the text relative to the image displayed on the buttons.")]
        [Category("Appearance")]
        [StyleProperty]
        [Browsable(true)]
        [DefaultValue(TextImageRelation.ImageBeforeText)]
        public TextImageRelation TextImageRelation
        {
            get { return pTextImageRelation; }
            set
            {
                pTextImageRelation = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// The position of the text on the buttons.
        /// </summary>
        [DefaultValue(ContentAlignment.MiddleLeft)]
        [Category("Appearance")]
        [Browsable(true)]
        [StyleProperty]
        [Description("The position of the text on the buttons.")]
        public ContentAlignment TextAlign
        {
            get { return pTextAlign; }
            set
            {
                pTextAlign = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// The position of the image on the buttons.
        /// </summary>
        [DefaultValue(ContentAlignment.MiddleLeft)]
        [Description("The position of the image on the buttons.")]
        [Category("Appearance")]
        [StyleProperty]
        [Browsable(true)]
        public ContentAlignment ImageAlign
        {
            get { return pImageAlign; }
            set
            {
                pImageAlign = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// The ImageList containing the small version of the button images. 
        /// </summary>
        [Description("The ImageList containing the small version of the button images.")]
        [Category("Appearance")]
        [Browsable(true)]
        [DefaultValue(null)]
        public ImageList ImageSmallList
        {
            get { return pImageSmallList; }
            set
            {
                pImageSmallList = value;
                Invalidate();
            }
        }

        /// <summary>
        /// The text on the ToolTip displayed when the cursor hovers over the collapse button.
        /// </summary>
        [Description("The text on the ToolTip displayed when the cursor hovers over the collapse button.")]
        [Category("Appearance")]
        [StyleProperty]
        [Browsable(true)]
        [DefaultValue(TipCollapseDefault)]
        public string TipCollapse
        {
            get { return pTipCollapse; }
            set { pTipCollapse = value; }
        }

        /// <summary>
        /// The text on the ToolTip displayed when the cursor hovers over the expand button.
        /// </summary>
        [Description("The text on the ToolTip displayed when the cursor hovers over the expand button.")]
        [Category("Appearance")]
        [StyleProperty]
        [Browsable(true)]
        [DefaultValue(TipExpandDefault)]
        public string TipExpand
        {
            get { return pTipExpand; }
            set { pTipExpand = value; }
        }

        /// <summary>
        /// The text on the ToolTip displayed when the cursor hovers over the menu button.
        /// </summary>
        [Description("The text on the ToolTip displayed when the cursor hovers over the menu button.")]
        [Category("Appearance")]
        [StyleProperty]
        [Browsable(true)]
        [DefaultValue(TipMenuButtonDefault)]
        public string TipMenuButton
        {
            get { return pTipMenuButton; }
            set { pTipMenuButton = value; }
        }

        /// <summary>
        /// The collection of buttons on the SideBar.
        /// </summary>
        [Description("The collection of buttons on the SideBar.")]
        [Category("Behavior")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Editor(typeof(BarItemCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public BarItemCollection<SideBarItem> Items
        {
            get { return pItems; }
            set
            {
                if (pItems != null)
                {
                    pItems.Changed -= OnItemsChanged;
                }
                pItems = value;
                if (pItems != null)
                {
                    pItems.Changed += OnItemsChanged;
                }
                PerformLayout();
            }
        }

        /// <summary>
        /// Specifies if the SideBar has a menu.
        /// </summary>
        [DefaultValue(true)]
        [Description("Specifies if the SideBar has a menu.")]
        [Category("Behavior")]
        [Browsable(true)]
        public bool HasMenu
        {
            get { return pHasMenu; }
            set
            {
                pHasMenu = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// Specifies if the SideBar can be collapsed.
        /// </summary>
        [DefaultValue(true)]
        [Browsable(true)]
        [Description("Specifies if the SideBar can be collapsed.")]
        [Category("Behavior")]
        public bool Collapsible
        {
            get { return pCollapsible; }
            set
            {
                pCollapsible = value;
                ProcessSetCollapsable();
                PerformLayout();
            }
        }

        /// <summary>
        /// Specifies if the SideBar is collapsed.
        /// </summary>
        [DefaultValue(false)]
        [Browsable(true)]
        [Description("Specifies if the SideBar is collapsed.")]
        [Category("Behavior")]
        public bool Collapsed
        {
            get { return pCollapsed; }
            set
            {
                //Ignore changing the value if it is not changing the state of the SideBar
                if (pCollapsed != value)
                {
                    // This reads the current state before it changes, so a value of true collapses
                    // the bar and false expands it. Collapse still does nothing when the bar is
                    // not collapsible.
                    if (Collapsed)
                    {
                        Expand();
                    }
                    else
                    {
                        Collapse();
                    }
                }
            }
        }

        /// <summary>
        /// Specifies if the configuration of the SideBar is persisted.
        /// </summary>
        [DefaultValue(false)]
        [Browsable(true)]
        [Description("Specifies if the configuration of the SideBar is persisted.")]
        [Category("Behavior")]
        public bool PersistConfiguration
        {
            get { return pPersistConfiguration; }
            set { pPersistConfiguration = value; }
        }

        /// <summary>
        /// Specifies if the InternalPanel is displayed when the navigation pane of the collapsed bar is clicked.
        /// </summary>
        [DefaultValue(true)]
        [Browsable(true)]
        [Description("Specifies if the InternalPanel is displayed when the navigation pane of the collapsed bar is clicked.")]
        [Category("Behavior")]
        public bool ShowCollapsedPanelWhenClicked
        {
            get { return pShowCollapsedPanelWhenClicked; }
            set { pShowCollapsedPanelWhenClicked = value; }
        }

        /// <summary>
        /// The colour of the title and size bar backgrounds.
        /// </summary>
        [DefaultValue(typeof(Color), "173,209,255")]
        [Description("The colour of the title and size bar backgrounds.")]
        [Category("Colors")]
        [StyleProperty]
        [Browsable(true)]
        public Color Color
        {
            get { return pColor; }
            set
            {
                pColor = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// The colour of the title text.
        /// </summary>
        [DefaultValue(typeof(Color), "21,66,139")]
        [Description("The colour of the title text.")]
        [Category("Colors")]
        [StyleProperty]
        [Browsable(true)]
        public Color TitleForeColor
        {
            get { return pTitleForeColor; }
            set
            {
                pTitleForeColor = value;
                Invalidate();
            }
        }

        /// <summary>
        /// The background colour of the SideBar buttons.
        /// </summary>
        [DefaultValue(typeof(Color), "173,209,255")]
        [Category("Colors")]
        [StyleProperty]
        [Browsable(true)]
        [Description("The background colour of the SideBar buttons.")]
        public Color ButtonBackColor
        {
            get { return pButtonBackColor; }
            set
            {
                pButtonBackColor = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// The colour of the text on the SideBar buttons.
        /// </summary>
        [DefaultValue(typeof(Color), "32,77,137")]
        [Description("The colour of the text on the SideBar buttons.")]
        [Category("Colors")]
        [StyleProperty]
        [Browsable(true)]
        public Color ButtonForeColor
        {
            get { return pButtonForeColor; }
            set
            {
                pButtonForeColor = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// The background colour of the expand/collapse buttons when hot.
        /// </summary>
        [Category("Colors")]
        [StyleProperty]
        [Browsable(true)]
        [DefaultValue(typeof(Color), "255,215,103")]
        [Description("The background colour of the expand/collapse buttons when hot.")]
        public Color HotTrackBackColor
        {
            get { return pHotTrackBackColor; }
            set { pHotTrackBackColor = value; }
        }

        /// <summary>
        /// The background colour of the expand/collapse buttons when pressed.
        /// </summary>
        [DefaultValue(typeof(Color), "251,140,60")]
        [StyleProperty]
        [Browsable(true)]
        [Description("The background colour of the expand/collapse buttons when pressed.")]
        [Category("Colors")]
        public Color PressedBackColor
        {
            get { return pPressedBackColor; }
            set { pPressedBackColor = value; }
        }

        /// <summary>
        /// The background colour of the SideBar buttons when hot.
        /// </summary>
        [DefaultValue(typeof(Color), "255,215,103")]
        [Description("The background colour of the SideBar buttons when hot.")]
        [Category("Colors")]
        [StyleProperty]
        [Browsable(true)]
        public Color ButtonHotTrackBackColor
        {
            get { return pButtonHotTrackBackColor; }
            set { pButtonHotTrackBackColor = value; }
        }

        /// <summary>
        /// The colour of the text on the SideBar buttons when hot.
        /// </summary>
        [Category("Colors")]
        [StyleProperty]
        [Browsable(true)]
        [DefaultValue(typeof(Color), "32,77,137")]
        [Description("The colour of the text on the SideBar buttons when hot.")]
        public Color ButtonHotTrackForeColor
        {
            get { return pButtonHotTrackForeColor; }
            set { pButtonHotTrackForeColor = value; }
        }

        /// <summary>
        /// The background colour of the SideBar buttons when pressed.
        /// </summary>
        [Category("Colors")]
        [StyleProperty]
        [Browsable(true)]
        [DefaultValue(typeof(Color), "251,140,60")]
        [Description("The background colour of the SideBar buttons when pressed.")]
        public Color ButtonPressedBackColor
        {
            get { return pButtonPressedBackColor; }
            set { pButtonPressedBackColor = value; }
        }

        /// <summary>
        /// The colour of the text on the SideBar buttons when pressed.
        /// </summary>
        [DefaultValue(typeof(Color), "32, 77, 126")]
        [Description("The colour of the text on the SideBar buttons when pressed.")]
        [Category("Colors")]
      	[StyleProperty]
        [Browsable(true)]
        public Color ButtonPressedForeColor
        {
            get { return pButtonPressedForeColor; }
            set { pButtonPressedForeColor = value; }
        }

        /// <summary>
        /// The background colour of the SideBar buttons when selected.
        /// </summary>
        [DefaultValue(typeof(Color), "255,171,63")]
        [Description("The background colour of the SideBar buttons when selected.")]
        [Category("Colors")]
        [StyleProperty]
        [Browsable(true)]
        public Color ButtonCheckedBackColor
        {
            get { return pButtonCheckedBackColor; }
            set
            {
                pButtonCheckedBackColor = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// The colour of the text on the SideBar buttons when selected.
        /// </summary>
        [DefaultValue(typeof(Color), "0,0,20")]
        [Category("Colors")]
        [StyleProperty]
        [Browsable(true)]
        [Description("The colour of the text on the SideBar buttons when selected.")]
        public Color ButtonCheckedForeColor
        {
            get { return pButtonCheckedForeColor; }
            set
            {
                pButtonCheckedForeColor = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// The width of the SideBar when expanded.
        /// </summary>
        [DefaultValue(DefaultWidth)]
        [Description("The width of the SideBar when expanded.")]
        [Category("Layout")]
        [Browsable(true)]
        public int ExpandedWidth
        {
            get { return pExpandedWidth; }
            set
            {
                // Negative widths are clamped to 0. A collapsed bar keeps its width, and the value
                // is applied on the next Expand.
                if (value < 0)
                {
                    value = 0;
                }

                pExpandedWidth = value;
                if (!Collapsed)
                {
                    Width = pExpandedWidth;
                }
            }
        }

        /// <summary>
        /// The desired number of buttons in the button stack.
        /// </summary>
        [DefaultValue(5)]
        [Description("The desired number of buttons in the button stack.")]
        [Category("Layout")]
        [Browsable(true)]
        public int RequiredNumberOfStackButtons
        {
            get { return pRequiredNumberOfStackButtons; }
            set
            {
                pRequiredNumberOfStackButtons = value;
                // Clamped at 0. Values above what fits are allowed here and are reduced at layout
                // time to the actual stack count.
                if (pRequiredNumberOfStackButtons < 0)
                {
                    pRequiredNumberOfStackButtons = 0;
                }
                PerformLayout();
            }
        }

        /// <summary>
        /// The currently selected button on the SideBar.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public new SideBarItem SelectedItem
        {
            get { return (SideBarItem) base.SelectedItem; }
            set { base.SelectedItem = value; }
        }

        /// <summary>
        /// The SideBarPanelHostWindow that is visible during the Collapsed.PaneHovering or Collapsed.PanePopup states.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public SideBarPanelHostWindow NavigationPaneWindow
        {
            get { return pNavigationPaneWindow; }
        }

        /// <summary>
        /// The actual number of buttons in the button stack.
        /// </summary>
        [Browsable(false)]
        public int ActualNumberOfStackButtons
        {
            get { return pActualNumberOfStackButtons; }
        }

        #endregion

        #region Public events

        /// <summary>
        /// Occurs when a button on the SideBar is selected.
        /// </summary>
        [Description("Occurs when a button is selected.")]
        [Category("Action")]
        public event SideBarItemEventHandler ItemSelected
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { pItemSelected = (SideBarItemEventHandler)Delegate.Combine(pItemSelected, value); }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { pItemSelected = (SideBarItemEventHandler)Delegate.Remove(pItemSelected, value); }
        }

        /// <summary>
        /// Occurs when a navigation pane of the collapsed SideBar is clicked.
        /// </summary>
        [Description("Occurs when the navigation pane of a collapsed SideBar is clicked.")]
        [Category("Action")]
        public event SideBarItemEventHandler NavigationPaneClicked
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { pNavigationPaneClicked = (SideBarItemEventHandler)Delegate.Combine(pNavigationPaneClicked, value); }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { pNavigationPaneClicked = (SideBarItemEventHandler)Delegate.Remove(pNavigationPaneClicked, value); }
        }

        /// <summary>
        /// Occurs when the mouse moves onto a button.
        /// </summary>
        [Description("Occurs when the mouse moves onto a button.")]
        [Category("Action")]
        public event SideBarItemEventHandler ItemHot
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { pItemHot = (SideBarItemEventHandler)Delegate.Combine(pItemHot, value); }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { pItemHot = (SideBarItemEventHandler)Delegate.Remove(pItemHot, value); }
        }

        /// <summary>
        /// Occurs when the mouse move off a button.
        /// </summary>
        [Description("Occurs when the mouse move off a button.")]
        [Category("Action")]
        public event SideBarItemEventHandler ItemCold
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { pItemCold = (SideBarItemEventHandler)Delegate.Combine(pItemCold, value); }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { pItemCold = (SideBarItemEventHandler)Delegate.Remove(pItemCold, value); }
        }

        /// <summary>
        /// Occurs when the SideBar starts to collapse.
        /// </summary>
        [Description("Occurs when the SideBar starts to collapse.")]
        [Category("Behavior")]
        public event EventHandler BarCollapsing
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { pBarCollapsing = (EventHandler) Delegate.Combine(pBarCollapsing, value); }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { pBarCollapsing = (EventHandler) Delegate.Remove(pBarCollapsing, value); }
        }

        /// <summary>
        /// Occurs when the SideBar starts to expand.
        /// </summary>
        [Description("Occurs when the SideBar starts to expand.")]
        [Category("Behavior")]
        public event EventHandler BarExpanding
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { pBarExpanding = (EventHandler) Delegate.Combine(pBarExpanding, value); }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { pBarExpanding = (EventHandler) Delegate.Remove(pBarExpanding, value); }
        }

        /// <summary>
        /// Occurs when the SideBar has finished collapsing.
        /// </summary>
        [Description("Occurs when the SideBar has finished collapsing.")]
        [Category("Behavior")]
        public event EventHandler BarCollapsed
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { pBarCollapsed = (EventHandler) Delegate.Combine(pBarCollapsed, value); }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { pBarCollapsed = (EventHandler) Delegate.Remove(pBarCollapsed, value); }
        }

        /// <summary>
        /// Occurs when the SideBar has finished expanding.
        /// </summary>
        [Description("Occurs when the SideBar has finished expanding.")]
        [Category("Behavior")]
        public event EventHandler BarExpanded
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { pBarExpanded = (EventHandler) Delegate.Combine(pBarExpanded, value); }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { pBarExpanded = (EventHandler) Delegate.Remove(pBarExpanded, value); }
        }

        #endregion

        #region Public methods
        
        /// <summary>
        /// Select the SideBar item at the specified index.
        /// </summary>
        /// <param name="itemIndex">The specified index.</param>
        public void SelectItem(int itemIndex)
        {
            SideBarItem item = Items[itemIndex];
            SelectedItem = item;
        }

        /// <summary>
        /// Collapse the SideBar if it is collapsible and not currently collapsed.
        /// </summary>
        public void Collapse()
        {
            if (Collapsible && !Collapsed)
            {
                EventArgs ea = new EventArgs();
                // The state is set before the width changes, so OnSizeChanged sees a transition
                // and neither records nor forces a width. If the width already matches, no resize
                // happens, so layout is requested explicitly.
                pCollapsed = true;
                pBarSizeState = BarSizeState.Collapsing;
                if (!DesignMode)
                {
                    EventUtilities.FireEvent("BarCollapsing", pBarCollapsing, this, ea);
                }
                // Assigning the same Width raises no resize or layout, so this branch keeps the
                // layout in step with the new collapsed state.
                if(Width == pCollapsedWidth)
                {
                    PerformLayout();
                }
                else
                {
                    Width = pCollapsedWidth;
                }
                pBarSizeState = BarSizeState.Collapsed;
                if (!DesignMode)
                {
                    EventUtilities.FireEvent("BarCollapsed", pBarCollapsed, this, ea);
                }
                if (DesignMode)
                {
                    ISelectionService sel = (ISelectionService)GetService(typeof(ISelectionService));
                    if (sel != null)
                    {
                        DesignerSupport.RefreshComponentSection(this, sel);

                        // if the internal panel of the selected item of the collapsed sidebar is selected unselect it
                        if (SelectedItem != null && SelectedItem.InternalPanel != null && sel.GetComponentSelected(SelectedItem.InternalPanel))
                        {
                            sel.SetSelectedComponents(new Component[] { SelectedItem.InternalPanel }, SelectionTypes.Remove);
                        }
                    }
                }
            }
        } 

        /// <summary>
        /// Expand the SideBar if it is currently collapsed.
        /// </summary>
        public void Expand()
        {
            if (Collapsed)
            {
                EventArgs ea = new EventArgs();
                // The same ordering as Collapse: the transition state keeps OnSizeChanged from
                // snapping back to the collapsed width while the bar grows.
                pCollapsed = false;
                pBarSizeState = BarSizeState.Expanding;
                if (!DesignMode)
                {
                    EventUtilities.FireEvent("BarExpanding", pBarExpanding, this, ea);
                }
                if(Width == pExpandedWidth)
                {
                    PerformLayout();
                }
                else
                {
                    Width = ExpandedWidth;
                }
                pBarSizeState = BarSizeState.Expanded;
                if (!DesignMode)
                {
                    EventUtilities.FireEvent("BarExpanded", pBarExpanded, this, ea);
                }
                if (DesignMode)
                {
                    DesignerSupport.RefreshComponentSection(this);
                }
            }
        }

        /// <summary>
        /// Returns the button at a given location.
        /// Overrides base class method.
        /// </summary>
        /// <param name="point">The location in client co-ordinates.</param>
        /// <returns>The button at the given location on the SideBar, will return <see langword="null"/> if there is no button 
        /// at that location.</returns>
        public override BarItem ItemFromPoint(Point point)
        {
            foreach (SideBarItem item in pVisibleItems)
            {
                if (item.GraphicsItems.Length > 0 && item.GraphicsItems[0].Bounds.Contains(point))
                {
                    return item;
                }
            }
            return null;
        }

        /// <summary>
        /// Shows the NavigationPaneWindow for this SideBar.
        /// </summary>
        public void ShowNavigationPaneWindow()
        {
            // the NavigationPaneWindow does not support design mode
            if (Collapsed && !DesignMode)
            {
                // hide window if it is still visible
                if (NavigationPaneWindow != null && NavigationPaneWindow.Visible)
                {
                    // The panel is detached before the old window closes so closing it does not
                    // dispose the panel that the new window is about to host.
                    NavigationPaneWindow.DetachHostedPanel();
                    if (NavigationPaneWindow != null)
                    {
                        NavigationPaneWindow.Close();
                    }
                }

                // This assumes an item is selected, because its InternalPanel is handed to the new
                // window.
                pNavigationPaneWindow = new SideBarPanelHostWindow(this, SelectedItem.InternalPanel);
                pNavigationPaneWindow.FormClosing += OnNavigationPaneWindowClosing;
                pNavigationPaneWindow.Show();
                pNavigationPaneWindow.BringToFront();
            }
        }

        /// <summary>
        /// Closes the NavigationPaneWindow.
        /// </summary>
        public void CloseNavigationPaneWindow()
        {
            if (pNavigationPaneWindow != null && pNavigationPaneWindow.Visible)
            {
                pNavigationPaneWindow.Close();
            }
        }

        /// <summary>
        /// Shows the configuration dialog for the SideBar.
        /// </summary>
        public void Configure()
        {
            SideBarConfigurationDialog scd = new SideBarConfigurationDialog(this);
            scd.ShowDialog();
            scd.Dispose();
        }

        #endregion

        #region Protected Overriden Methods

        /// <summary>
        /// Processes keys that are pressed and determines what action to take.
        /// Overrides Control's <see cref="M:System.Windows.Forms.Control.ProcessDialogKey" />.
        /// For more details, see <see href="http://msdn.microsoft.com/en-us/library/z722tzz7.aspx">Control.ProcessDialogKey Method</see>.
        /// </summary>
        /// <param name="keyData">A <see cref="T:System.Windows.Forms.Keys" /> value representing the key that was pressed.</param>
        /// <returns><see langword="true" /> if the key was processed by the control; otherwise <see langword="false" />. </returns>
        /// <PermissionSet>
        /// 	<IPermission class="System.Security.Permissions.SecurityPermission, mscorlib, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b77a5c561934e089" version="1" Flags="UnmanagedCode" />
        /// 	<IPermission class="System.Security.Permissions.EnvironmentPermission, mscorlib, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b77a5c561934e089" version="1" Unrestricted="true" />
        /// 	<IPermission class="System.Security.Permissions.FileDialogPermission, System, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b77a5c561934e089" version="1" Unrestricted="true" />
        /// 	<IPermission class="System.Security.Permissions.GacIdentityPermission, System, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b77a5c561934e089" version="1" />
        /// </PermissionSet>
        protected override bool ProcessDialogKey(Keys keyData)
        {
            bool handled = false;
            try
            {
                // Escape moves focus to the bar itself and clears the active child control. It
                // counts as handled.
                if (keyData == Keys.Escape)
                {
                    Select();
                    ActiveControl = null;
                    handled = true;
                }
                else
                {
                    handled = base.ProcessDialogKey(keyData);
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
            return handled;
        }

        /// <summary>
        /// Raises the <see cref="E:System.Windows.Forms.Control.SizeChanged" /> event.
        /// Overrides Control's <see cref="M:SideBar.OnSizeChanged" />.
        /// For more details, see <see href="http://msdn.microsoft.com/en-us/library/system.windows.forms.control.onsizechanged.aspx">Control.OnSizeChanged method</see>.
        /// </summary>
        /// <param name="e">An <see cref="T:System.EventArgs" /> that contains the event data. </param>
        /// <PermissionSet>
        /// 	<IPermission class="System.Security.Permissions.SecurityPermission, mscorlib, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b77a5c561934e089" version="1" Flags="UnmanagedCode" />
        /// 	<IPermission class="System.Diagnostics.PerformanceCounterPermission, System, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b77a5c561934e089" version="1" Unrestricted="true" />
        /// 	<IPermission class="System.Diagnostics.EventLogPermission, System, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b77a5c561934e089" version="1" Unrestricted="true" />
        /// </PermissionSet>
        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            try
            {
                if (Initialised)
                {
                    if (pBarSizeState == BarSizeState.Expanded)
                    {
                        // The expanded width is tracked here only while the bar is fully expanded.
                        // This stops the width changes made during collapse or expand from
                        // overwriting the remembered width.
                        pExpandedWidth = Width; 
                    }
                    else if (pBarSizeState == BarSizeState.Collapsed)
                    {
                        // While collapsed, any external resize snaps back to the collapsed width.
                        // Setting Width here raises this event again, but by then the width is
                        // equal, so it stops.
                        Width = pCollapsedWidth;
                    }
                    // otherwise in transition
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Raises the <see cref="E:System.Windows.Forms.Control.Paint" /> event.
        /// Overrides Control's <see cref="M:SideBar.OnPaint" />.
        /// For more details, see <see href="http://msdn.microsoft.com/en-us/library/system.windows.forms.control.paint.aspx">Control.OnPaint method</see>.
        /// </summary>
        /// <param name="e">A <see cref="T:System.Windows.Forms.PaintEventArgs" /> that contains the event data. </param>
        /// <PermissionSet>
        /// 	<IPermission class="System.Security.Permissions.SecurityPermission, mscorlib, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b77a5c561934e089" version="1" Flags="UnmanagedCode" />
        /// 	<IPermission class="System.Diagnostics.PerformanceCounterPermission, System, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b77a5c561934e089" version="1" Unrestricted="true" />
        /// 	<IPermission class="System.Diagnostics.EventLogPermission, System, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b77a5c561934e089" version="1" Unrestricted="true" />
        /// </PermissionSet>
        protected override void OnPaint(PaintEventArgs e)
        {
            try
            {
                // Without a valid license at design time, the control paints itself red in place
                // of its content.
                if (DesignMode && License == null)
                {
                    e.Graphics.FillRectangle(Brushes.Red, ClientRectangle);
                }
                else if (Initialised && pSideBarVisible)
                {
                    e.Graphics.TextRenderingHint = TextRenderingHint;
                    Rectangle r = new Rectangle(pSideBarBounds.Left, pSideBarBounds.Top, pSideBarBounds.Width - 1, pSideBarBounds.Height - 1);
                    pSideBarVisualiser.PaintBorder(this, e.Graphics, r);
                    PaintHeader(e.ClipRectangle, e.Graphics);
                    PaintFooter(e.ClipRectangle, e.Graphics);
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }

            // The base painting draws the graphics items on top of the border, header and footer
            // painted above. In design mode, hidden items are then greyed over them.
            base.OnPaint(e);

            try
            {
                if (Initialised && pSideBarVisible && DesignMode)
                {
                    GrayHiddenSideBarItems(e);
                }
            }
            catch(Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Raises the <see cref="E:System.Windows.Forms.Control.Layout" /> event.
        /// Overrides Control's <see cref="M:SideBar.OnLayout" />.
        /// For more details, see <see href="http://msdn.microsoft.com/en-us/library/system.windows.forms.control.onlayout.aspx">Control.OnLayout method</see>.
        /// </summary>
        /// <param name="e">A <see cref="T:System.Windows.Forms.LayoutEventArgs" /> that contains the event data. </param>
        /// <PermissionSet>
        /// 	<IPermission class="System.Security.Permissions.SecurityPermission, mscorlib, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b77a5c561934e089" version="1" Flags="UnmanagedCode" />
        /// 	<IPermission class="System.Diagnostics.PerformanceCounterPermission, System, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b77a5c561934e089" version="1" Unrestricted="true" />
        /// 	<IPermission class="System.Diagnostics.EventLogPermission, System, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b77a5c561934e089" version="1" Unrestricted="true" />
        /// </PermissionSet>
        protected override void OnLayout(LayoutEventArgs e)
        {
            try
            {
                ProcessOnLayout();
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
            base.OnLayout(e);
        }

        /// <summary>
        /// Raises the <see cref="E:System.Windows.Forms.Control.DockChanged" /> event.
        /// Overrides Control's <see cref="M:SideBar.OnDockChanged" />.
        /// For more details, see <see href="http://msdn.microsoft.com/en-us/library/system.windows.forms.control.ondockchanged.aspx">Control.OnDockChanged method</see>.
        /// </summary>
        /// <param name="e">An <see cref="T:System.EventArgs" /> that contains the event data. </param>
        /// <PermissionSet>
        /// 	<IPermission class="System.Security.Permissions.SecurityPermission, mscorlib, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b77a5c561934e089" version="1" Flags="UnmanagedCode" />
        /// 	<IPermission class="System.Diagnostics.PerformanceCounterPermission, System, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b77a5c561934e089" version="1" Unrestricted="true" />
        /// 	<IPermission class="System.Diagnostics.EventLogPermission, System, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b77a5c561934e089" version="1" Unrestricted="true" />
        /// </PermissionSet>
        protected override void OnDockChanged(EventArgs e)
        {
            base.OnDockChanged(e);
            try
            {
                ProcessSetDock();
                PerformLayout();
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }
        #endregion

        #region Private methods

        /// <summary>
        /// Method called when the SideBar items collection changed. Lays out the control again.
        /// </summary>
        /// <param name="sender">The sender of the event.</param>
        /// <param name="args">Arguments for the event.</param>
        private void OnItemsChanged(object sender, BarItemCollectionChangedEventArgs args)
        {
            try
            {
                PerformLayout();
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Method called when the parent form is loaded.
        /// </summary>
        /// <param name="sender">The sender of the event.</param>
        /// <param name="e">Arguments for the event.</param>
        private void OnParentFormLoad(object sender, EventArgs e)
        {
            try
            {
                Items.SortOnIndex();
                // The reset state is captured after sorting and before the saved configuration is
                // applied. It therefore records the layout as designed, not the user's changes.
                StoreResetState();
                if (PersistConfiguration)
                {
                    // The configuration file is keyed by the parent form type and this control's
                    // Name, so two bars need different names to keep separate files.
                    string configFilename = Configuration<SideBarItem>.GetDefaultConfigurationFilename(ParentForm.GetType().FullName, Name);
                    if (File.Exists(configFilename))
                    {
                        Configuration<SideBarItem>.LoadConfiguration(this, pParentFormEventGenerator.Form, configFilename, Items);
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Method called when the form is closing.
        /// </summary>
        /// <param name="sender">The sender of the event.</param>
        /// <param name="e">The arguments of the event.</param>
        private void OnParentFormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                if (PersistConfiguration)
                {
                    string configFilename = Configuration<SideBarItem>.GetDefaultConfigurationFilename(ParentForm.GetType().FullName, Name);
                    Configuration<SideBarItem>.SaveConfiguration(pParentFormEventGenerator.Form, configFilename, this, Items);
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Calls when the navigation panel is closed. Detaches the host window.
        /// </summary>
        /// <param name="sender">The event sender.</param>
        /// <param name="e">The event arguments.</param>
        private void OnNavigationPaneWindowClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                if (NavigationPaneWindow != null)
                {
                    // The panel is detached on close so that it stays owned by its item and can be
                    // hosted again later.
                    NavigationPaneWindow.DetachHostedPanel();
                    pNavigationPaneWindow = null;
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Lays out the content of the SideBar.
        /// </summary>
        private void LayoutSideBar()
        {
            GraphicsItems.Clear();
            Items.SortOnIndex();
            pVisibleItems.Clear();

            //only take visible items
            foreach (SideBarItem item in Items)
            {
                // The designer lays out hidden items as well so they can still be selected. At run
                // time only visible items take space.
                if (item.Visible || DesignMode)
                {
                    pVisibleItems.Add(item);
                }
                item.ClearGraphicsItems();
            }

            // This is recomputed on every layout because the widest item image may have changed. A
            // collapsed bar is forced to this width before the bounds are measured.
            pCollapsedWidth = CalculateCollapsedWidth(InternalMargin);
            if (Collapsed)
            {
                Width = pCollapsedWidth;
            }

            // Padding is taken off the control size. Every other bound is derived from this
            // rectangle, so a zero or negative size makes the whole bar invisible and skips the
            // layout below.
            pSideBarBounds = new Rectangle(Padding.Left, Padding.Top, Width - Padding.Horizontal, Height - Padding.Vertical);
            pSideBarVisible = DrawingUtilities.Visible(pSideBarBounds);

            // The order matters. The footer must exist before the stack, which is placed from the
            // footer top. The stack top is used by the size bar, and the size bar top limits the
            // panels.
            if (pSideBarVisible)
            {
                LayoutHeader();
                LayoutFooter();
                LayoutButtons();
                LayoutFooterButtons();
                LayoutMenuButton();
                LayoutButtonStackSizeBar();
                LayoutPanels();

                if (Collapsed)
                {
                    LayoutCollapsedPanelPane();
                }
                // The focus is moved onto new instances because every graphics item was recreated
                // above. The collapse/expand button is added first, at index 0, and the menu
                // button comes just before the size bar, which is always last.
                if (FocusedItem is SideBarCollapseExpandButton)
                {
                    FocusedItem = GraphicsItems[0];
                }
                else if (FocusedItem is SideBarButtonMenu)
                {
                    // This index works only because LayoutButtonStackSizeBar runs right after
                    // LayoutMenuButton and adds exactly one item. Changing that order changes
                    // which item gets focus.
                    FocusedItem = GraphicsItems[GraphicsItems.Count - 2];
                }
            }
        }

        /// <summary>
        /// Layout the header of the SideBar.
        /// </summary>
        private void LayoutHeader()
        {
            int textHeight = LayoutUtility.GetTextHeight(TitleFont, pSideBarBounds.Width, "X", this);
            int headerHeight = Math.Max(textHeight, ExpandCollapseButtonSize);
            SideBarCollapseExpandButton collapseExpandButton = null;
            ControlSurfaceItemColor itemColor = new ControlSurfaceItemColor(Color.Transparent, HotTrackBackColor, PressedBackColor, Color.Transparent, ControlSurfaceState.Cold);

            //header rectangle, margin + icon height + margin
            pTitleBounds = new Rectangle(SideBarBounds.Left, SideBarBounds.Top, SideBarBounds.Width, InternalMargin + headerHeight + InternalMargin);

            if (Collapsed)
            {
                Rectangle buttonBounds = new Rectangle(TitleBounds.Left + (TitleBounds.Width - ExpandCollapseButtonSize) / 2, TitleBounds.Top + (TitleBounds.Height - ExpandCollapseButtonSize) / 2, ExpandCollapseButtonSize, ExpandCollapseButtonSize);
                collapseExpandButton = new SideBarCollapseExpandButton(this, null, buttonBounds, itemColor);

                pTitleTextBounds = Rectangle.Empty;
            }
            else if (Collapsible)
            {
                Rectangle buttonBounds = new Rectangle(TitleBounds.Left + TitleBounds.Width - ExpandCollapseButtonSize - InternalMargin, TitleBounds.Top + (TitleBounds.Height - ExpandCollapseButtonSize)/2, ExpandCollapseButtonSize, ExpandCollapseButtonSize);
                collapseExpandButton = new SideBarCollapseExpandButton(this, null, buttonBounds, itemColor);

                pTitleTextBounds = new Rectangle(
                    TitleBounds.Left + InternalMargin,
                    TitleBounds.Top + InternalMargin + (headerHeight - textHeight)/2,
                    collapseExpandButton.Bounds.Left - InternalMargin - InternalMargin - Padding.Left,
                    textHeight);
            }
            else
            {
                pTitleTextBounds = new Rectangle(
                    TitleBounds.Left + InternalMargin,
                    TitleBounds.Top + InternalMargin + (headerHeight - textHeight) / 2,
                    Width - Padding.Horizontal - InternalMargin - InternalMargin,
                    textHeight);
            }

            //add header items
            if (Collapsible)
            {
                GraphicsItems.Add(collapseExpandButton);
            }
        }

        /// <summary>
        /// Layout the footer of the SideBar.
        /// </summary>
        private void LayoutFooter()
        {
            // The footer is dropped when it would not fit under the title. An empty footer adds
            // zero height to the stack area calculation.
            if (pSideBarBounds.Height - pTitleBounds.Height >= FooterHeight)
            {
                pFooterBounds = new Rectangle(pSideBarBounds.Left + 1, pSideBarBounds.Bottom - FooterHeight, pSideBarBounds.Width - 2, FooterHeight - 1);
            }
            else
            {
                pFooterBounds = Rectangle.Empty;
            }
        }

        /// <summary>
        /// Layout the buttons (stack and footer).
        /// </summary>
        private void LayoutButtons()
        {
            pSideBarButtonHeight = CalculateButtonsHeight(InternalMargin);
            // The size bar is always reserved above the stack, even when no buttons are shown, so
            // the panel area never reaches the buttons.
            int stackArea = SideBarBounds.Height - TitleBounds.Height - FooterBounds.Height - pSizeBarHeight;
            int separatorHeight = 1;
            // Each button is budgeted with one separator line. With a stack area of 160 and
            // buttons 26 high, 160 / 27 = 5 buttons fit. A stack area below zero gives a negative
            // maximum, and the stack then holds no buttons.
            pMaximumNumberOfPanelButtons = stackArea / (pSideBarButtonHeight + separatorHeight);

            // Clamped first to what fits and then to the visible item count, so the value never
            // exceeds either. The items shown in the stack are always the first ones in
            // pVisibleItems.
            pActualNumberOfStackButtons = RequiredNumberOfStackButtons;
            if (pActualNumberOfStackButtons > pMaximumNumberOfPanelButtons)
            {
                pActualNumberOfStackButtons = pMaximumNumberOfPanelButtons;
            }

            if (pActualNumberOfStackButtons > pVisibleItems.Count)
            {
                pActualNumberOfStackButtons = pVisibleItems.Count;
            }

            // The stack is anchored to the footer top and grows upward: with footer top 300,
            // button height 26 and 3 buttons, top = 300 - 3*26 - 2*1 = 220, so only gaps between
            // buttons get a separator. When the footer is empty its Top is 0 and the stack starts
            // above the control.
            pButtonStackTop = FooterBounds.Top - ActualNumberOfStackButtons * SideBarButtonHeight - (ActualNumberOfStackButtons - 1) * separatorHeight;

            int top = pButtonStackTop;

            for (int loop = 0; loop < ActualNumberOfStackButtons; loop++)
            {
                SideBarItem item = pVisibleItems[loop];
                Rectangle bounds = new Rectangle(SideBarBounds.Left + 1, top, SideBarBounds.Width - 2, SideBarButtonHeight);
                ControlSurfaceState currentState = (SelectedItem == item) ? ControlSurfaceState.Checked : ControlSurfaceState.Cold;
                if (Collapsed)
                {
                    LayoutButtonCollapsed(bounds, item, currentState);
                }
                else
                {
                    LayoutButtonExpanded(bounds, item, currentState);
                }

                if (loop < ActualNumberOfStackButtons - 1)
                {
                    SideBarButtonSeparator separator = new SideBarButtonSeparator(this, null, new Rectangle(SideBarBounds.Left + 1, bounds.Bottom, SideBarBounds.Width - 3, separatorHeight), pButtonSeparatorColor);
                    GraphicsItems.Add(separator);
                }

                // update looping values
                top += SideBarButtonHeight + separatorHeight;
            }
        }

        /// <summary>
        /// Layout the footer buttons of the SideBar.
        /// </summary>
        private void LayoutFooterButtons()
        {
            //collapsed sidebar does not have any footer buttons
            if (Collapsed)
            {
                pNumberOfVisibleFooterButtons = 0;
                return;
            }

            int menuWidth = HasMenu ? MenuButtonWidth : 0;
            SideBarFooterButton footerButton;
            int buttonWidth = 26;

            // Footer buttons fill the width left of the menu button at 26 pixels each. A 198 wide
            // footer with a menu gives (198 - 20) / 26 = 6. The count is then capped by the
            // visible items that are not already in the stack.
            pNumberOfVisibleFooterButtons = (FooterBounds.Width - menuWidth) / buttonWidth;
            if (NumberOfVisibleFooterButtons > VisibleItems.Count - ActualNumberOfStackButtons)
            {
                pNumberOfVisibleFooterButtons = VisibleItems.Count - ActualNumberOfStackButtons;
            }

            // Footer buttons are right-aligned against the menu button, so any unused width is
            // left on the left side.
            int displaceX = FooterBounds.Right - menuWidth - NumberOfVisibleFooterButtons * buttonWidth;
            //draw buttons
            for (int loop = ActualNumberOfStackButtons; loop < ActualNumberOfStackButtons + NumberOfVisibleFooterButtons; loop++)
            {
                SideBarItem item = pVisibleItems[loop];

                Rectangle buttonBounds = new Rectangle(displaceX, FooterBounds.Top + 1, buttonWidth, FooterBounds.Height - 1);
                Rectangle imageBounds;
                SideBarFooterButton.LayoutButton(buttonBounds, out imageBounds);

                ControlSurfaceState currentState = ((SelectedItem == item) ? ControlSurfaceState.Checked : ControlSurfaceState.Cold);
                ControlSurfaceItemColor itemColor = new ControlSurfaceItemColor(item.ButtonForeColor, ButtonHotTrackForeColor, ButtonPressedForeColor, ButtonCheckedForeColor, currentState);
                ControlSurfaceItemColor footerButtonColor = new ControlSurfaceItemColor(SideBarVisualiser.GetFooterBackColor(this), ButtonHotTrackBackColor, ButtonPressedBackColor, ButtonCheckedBackColor, currentState);
                footerButton = new SideBarFooterButton(this, item, buttonBounds, imageBounds, itemColor, footerButtonColor);
                item.AddGraphicsItem(footerButton);
                GraphicsItems.Add(footerButton);
                displaceX += buttonWidth;
            }

        }

        /// <summary>
        /// Lay out the menu button of the SideBar.
        /// </summary>
        private void LayoutMenuButton()
        {
            if (HasMenu)
            {
                Rectangle menuButtonRectangle = new Rectangle(FooterBounds.Right - MenuButtonWidth, FooterBounds.Top + 1, MenuButtonWidth, FooterBounds.Height - 1);
                ControlSurfaceItemColor itemColor = new ControlSurfaceItemColor(ButtonForeColor, ButtonHotTrackForeColor, ButtonPressedForeColor, ButtonCheckedForeColor, ControlSurfaceState.Cold);
                ControlSurfaceItemColor footerButtonColor = new ControlSurfaceItemColor(pSideBarVisualiser.GetFooterBackColor(this), ButtonHotTrackBackColor, ButtonPressedBackColor, ButtonCheckedBackColor, ControlSurfaceState.Cold);
                SideBarButtonMenu menuButton = new SideBarButtonMenu(this, null, menuButtonRectangle, Rectangle.Empty, Rectangle.Empty, itemColor, footerButtonColor);
                GraphicsItems.Add(menuButton);
                // The menu opens at the footer's top right corner, in client coordinates. ShowMenu
                // converts this point to screen coordinates.
                pMenuPosition = new Point(Width - Padding.Right, FooterBounds.Top);
            }
            else
            {
                pMenuPosition = Point.Empty;
            }
        }

        /// <summary>
        /// Lays out the stack size bar of the SideBar.
        /// </summary>
        private void LayoutButtonStackSizeBar()
        {
            pSizeBarBounds = new Rectangle(SideBarBounds.Left + 1, pButtonStackTop - pSizeBarHeight, SideBarBounds.Width - 2, pSizeBarHeight);
            SideBarButtonStackSizeBarDragBehavior dragHandler = new SideBarButtonStackSizeBarDragBehavior(this);
            SideBarButtonStackSizeBar buttonStackSizeBar = new SideBarButtonStackSizeBar(this, null, pSizeBarBounds, Color, pBorderColor, dragHandler);
            GraphicsItems.Add(buttonStackSizeBar);
        }

        /// <summary>
        /// Layout the panels .
        /// </summary>
        private void LayoutPanels()
        {
            //panels always take up the same space
            pPanelBounds = new Rectangle(SideBarBounds.Left + 1, TitleBounds.Bottom, SideBarBounds.Width - 2, SizeBarBounds.Top - TitleBounds.Bottom);
            foreach (SideBarItem item in Items)
            {
                if (item.InternalPanel != null)
                {
                    // Only the selected item's panel is shown, and only while expanded. Bounds are
                    // set only when expanded, so collapsing keeps the last expanded size.
                    item.InternalPanel.Visible = !Collapsed && SelectedItem == item;

                    if (!Collapsed)
                    {
                        item.InternalPanel.Bounds = pPanelBounds;
                    }
                }
            }
        }

        /// <summary>
        /// Layout the NavigationPage and its button.
        /// </summary>
        private void LayoutCollapsedPanelPane()
        {
            ControlSurfaceItemColor itemColor = new ControlSurfaceItemColor(ButtonForeColor, ButtonHotTrackForeColor, ButtonPressedForeColor, ButtonCheckedForeColor, ControlSurfaceState.Cold);
            ControlSurfaceItemColor backColor = new ControlSurfaceItemColor(Color, ButtonHotTrackBackColor, ButtonPressedBackColor, ButtonCheckedBackColor, ControlSurfaceState.Cold);
            SideBarCollapsedPanel collapsedPane = new SideBarCollapsedPanel(this, pPanelBounds, itemColor, backColor);
            // The pane is inserted at index 1, right after the collapse/expand button, and not
            // appended. This keeps the index assumptions for focus and ordering that other code
            // relies on.
            GraphicsItems.Insert(1, collapsedPane);
        }

        /// <summary>
        /// Layout the buttons in the collapsed state.
        /// </summary>
        /// <param name="buttonBounds">The button's bounding rectangle.</param>
        /// <param name="item">The sidebarItem linked with this button.</param>
        /// <param name="currentState">The current state of the button.</param>
        private void LayoutButtonCollapsed(Rectangle buttonBounds, SideBarItem item, ControlSurfaceState currentState)
        {
            Rectangle imageBounds = Rectangle.Empty;
            if (item.ItemImage != null)
            {
                SideBarButtonCollapsed.LayoutButton(buttonBounds, item, out imageBounds);
            }

            ControlSurfaceItemColor itemColor = new ControlSurfaceItemColor(item.ButtonForeColor, ButtonHotTrackForeColor, ButtonPressedForeColor, ButtonCheckedForeColor, currentState);
            ControlSurfaceItemColor backColor = new ControlSurfaceItemColor(item.ButtonBackColor, ButtonHotTrackBackColor, ButtonPressedBackColor, ButtonCheckedBackColor, currentState);
            SideBarButton button = new SideBarButtonCollapsed(this, item, buttonBounds, imageBounds, itemColor, backColor);
            item.AddGraphicsItem(button);
            GraphicsItems.Add(button);
        }

        /// <summary>
        /// Layout the buttons in the expanded state.
        /// </summary>
        /// <param name="buttonBounds">The button's bounding rectangle.</param>
        /// <param name="item">The sidebarItem linked with this button.</param>
        /// <param name="currentState">The current state of the button.</param>
        private void LayoutButtonExpanded(Rectangle buttonBounds, SideBarItem item, ControlSurfaceState currentState)
        {
            //draw buttons
            Rectangle textBounds, imageBounds;
            ControlSurfaceItemColor itemColor = new ControlSurfaceItemColor(item.ButtonForeColor, ButtonHotTrackForeColor, ButtonPressedForeColor, ButtonCheckedForeColor, currentState);
            ControlSurfaceItemColor backColor = new ControlSurfaceItemColor(item.ButtonBackColor, ButtonHotTrackBackColor, ButtonPressedBackColor, ButtonCheckedBackColor, currentState);
            SideBarButtonExpanded.LayoutButton(buttonBounds, this, item, out textBounds, out imageBounds);
            SideBarButton button = new SideBarButtonExpanded(this, item, buttonBounds, textBounds, imageBounds, itemColor, backColor);
            item.AddGraphicsItem(button);
            GraphicsItems.Add(button);
        }

        /// <summary>
        /// Calculate the required width of the SideBar when collapsed.
        /// </summary>
        /// <param name="margin">The margin size around the collapse-expand button.</param>
        private int CalculateCollapsedWidth(int margin)
        {
            int buttonWidth = 0;
            int imageWidth = GetMaxButtonImageWidth();
            // The collapsed width is the larger of the expand button and the widest image, each
            // with a margin and a 1 pixel border on both sides. With no padding and a 32 pixel
            // image this gives 1+5+32+5+1 = 44; with small images it gives 1+5+18+5+1 = 30.
            int calculatedIconSize = Padding.Left + 1 + margin + ExpandCollapseButtonSize + margin + 1 + Padding.Right;
            {
                buttonWidth = Padding.Left + 1 + margin + imageWidth + margin + 1 + Padding.Right;
                if (buttonWidth < calculatedIconSize)
                    buttonWidth = calculatedIconSize;

                return buttonWidth;
            }
        }

        /// <summary>
        /// Calculate the height of the buttons in the stack.
        /// </summary>
        /// <param name="margin">The margin size around the images and text.</param>
        private int CalculateButtonsHeight(int margin)
        {
            int imageHeight = 0, textHeight = 0;

            // determine image and text height
            foreach (SideBarItem item in Items)
            {
                imageHeight = Math.Max((item.ItemImage != null) ? item.ItemImage.Height : 0, imageHeight);
                Size imageSize = Size.Empty;
                if (item.ItemImage != null)
                {
                    imageSize = item.ItemImage.Size;
                }
                // The text is measured at the expanded width even while the bar is collapsed, so
                // the button height does not change when the bar collapses.
                textHeight = Math.Max(LayoutUtility.CalculateTextHeight(this, TextImageRelation, false, ExpandedWidth, InternalMargin, item.Font, imageSize, item.Text), textHeight);
            }

            // calculate height of button
            int calculatedHeight = 0;
            int calculatedIconSize = margin + ImageDimension + margin;
            if (TextImageRelation == TextImageRelation.ImageAboveText || TextImageRelation == TextImageRelation.TextAboveImage)
            {
                // When image and text are stacked, their heights add with three margins. When they
                // sit side by side, the taller one decides. Either result is raised to at least 26
                // (5+16+5).
                calculatedHeight = margin + imageHeight + margin + textHeight + margin;
            }
            else
            {
                calculatedHeight = margin + Math.Max(imageHeight, textHeight) + margin;
            }
            if (calculatedHeight < calculatedIconSize)
                calculatedHeight = calculatedIconSize;

            return calculatedHeight;
        }

        /// <summary>
        /// Get the maximum width of the button images.
        /// </summary>
        private int GetMaxButtonImageWidth()
        {
            int width = 0;
            foreach (SideBarItem item in Items)
            {
                width = Math.Max((item.ItemImage != null) ? item.ItemImage.Width : 0, width);
            }

            return width;
        }

        /// <summary>
        /// Paint the header.
        /// </summary>
        /// <param name="clipRectangle">The clip rectangle.</param>
        /// <param name="graphics">The graphics-object of the control.</param>
        private void PaintHeader(Rectangle clipRectangle, Graphics graphics)
        {
            if (clipRectangle.IntersectsWith(TitleBounds))
            {
                pSideBarVisualiser.PaintHeader(this, graphics);
            }
        }

        /// <summary>
        /// Paint the footer.
        /// </summary>
        /// <param name="clipRectangle">Clipping area.</param>
        /// <param name="graphics">Graphic object.</param>
        private void PaintFooter(Rectangle clipRectangle, Graphics graphics)
        {
            if (clipRectangle.IntersectsWith(FooterBounds))
            {
                pSideBarVisualiser.PaintFooter(this, graphics);
            }
        }

        /// <summary>
        /// Calculates the drop-index for visible sidebaritem with the given mouse position on the footer.
        /// </summary>
        /// <param name="pt">The mouse position.</param>
        private int GetItemDropIndexOnFooter(Point pt)
        {
            int[] itemCenterPoints = new int[NumberOfVisibleFooterButtons];

            //get sidebar item center points to serve as marker where to drop item
            for (int loop = 0; loop < NumberOfVisibleFooterButtons; loop++)
            {
                SideBarItem item = pVisibleItems[loop + ActualNumberOfStackButtons];
                itemCenterPoints[loop] = (item.GraphicsItems[0].Bounds.Left + item.GraphicsItems[0].Bounds.Right) / 2;
            }

            //drop index is at the very end
            int dropIndex = ActualNumberOfStackButtons + NumberOfVisibleFooterButtons;

            // determine where to drop
            for (int innerLoop = 0; innerLoop < NumberOfVisibleFooterButtons; innerLoop++)
            {
                // The drop index is placed before the first footer button whose centre lies right
                // of the mouse. Past all of them, it goes after the last footer button.
                if (pt.X < itemCenterPoints[innerLoop])
                {
                    dropIndex = innerLoop + ActualNumberOfStackButtons;
                    break;
                }
            }
            return dropIndex;
        }

        /// <summary>
        /// Calculates the drop index of visible sidebar items with the given mouse positions on the body (buttonstack).
        /// </summary>
        /// <param name="pt">The mouse position.</param>
        private int GetItemDropIndexOnBody(Point pt)
        {
            int dropIndex = 0;

            if (ActualNumberOfStackButtons > 0)
            {
                //get sidebar item center points to serve as marker where to drop item
                int[] itemCenterPoints = new int[ActualNumberOfStackButtons];
                for (int loop = 0; loop < ActualNumberOfStackButtons; loop++)
                {
                    SideBarItem item = pVisibleItems[loop];
                    itemCenterPoints[loop] = (item.GraphicsItems[0].Bounds.Top + item.GraphicsItems[0].Bounds.Bottom) / 2;
                }

                // determine where to drop
                int innerLoop = 0;
                for (; innerLoop < ActualNumberOfStackButtons; innerLoop++)
                {
                    // The drop index is placed before the first stack button whose vertical centre
                    // lies below the mouse. An empty stack always gives 0.
                    if (pt.Y < itemCenterPoints[innerLoop])
                    {
                        break;
                    }
                }
                dropIndex = innerLoop;
            }

            return dropIndex;
        }
		
        /// <summary>
        /// Initialises the menu.
        /// </summary>
        private void InitialiseMenu()
        {
            pSideBarMenu = new ContextMenuStrip();
            pSideBarMenu.Opening += OnMenuOpening;
            ToolStripMenuItem menuItemShowMoreButtons = new ToolStripMenuItem("Show &More Buttons");
            ToolStripMenuItem menuItemShowFewerButtons = new ToolStripMenuItem("Show Fe&wer Buttons");
            ToolStripMenuItem menuItemSideBarOptions = new ToolStripMenuItem("Side Bar Options ...");
            ToolStripMenuItem menuItemAddOrRemoveButtons = new ToolStripMenuItem("&Add or Remove Buttons");

            Stream stream = null;
            Assembly thisAssembly = Assembly.GetAssembly(GetType());
            stream = thisAssembly.GetManifestResourceStream(GetType().Namespace + ".Resources.UpArrow.png");
            if (stream != null )
            {
                menuItemShowMoreButtons.Image = Image.FromStream(stream);
            }

            stream = thisAssembly.GetManifestResourceStream(GetType().Namespace + ".Resources.DownArrow.png");
            if (stream != null)
            {
                menuItemShowFewerButtons.Image = Image.FromStream(stream);
            }
            pSideBarMenu.Items.Add(menuItemShowMoreButtons);
            pSideBarMenu.Items.Add(menuItemShowFewerButtons);
            pSideBarMenu.Items.Add(menuItemSideBarOptions);
            pSideBarMenu.Items.Add(menuItemAddOrRemoveButtons);

            menuItemSideBarOptions.Click += OnMenuOptions;
            menuItemShowMoreButtons.Click += OnMenuShowMoreButtons;
            menuItemShowFewerButtons.Click += OnMenuShowFewerButtons;
        }

        /// <summary>
        /// Called when the user selects the "Show Fewer" menu item.
        /// </summary>
        /// <param name="sender">The event sender.</param>
        /// <param name="e">The event argument.</param>
        private void OnMenuShowFewerButtons(object sender, EventArgs e)
        {
            // This is based on the actual count, not the requested one. If the requested count was
            // larger than what fits, a single click still changes the visible stack.
            RequiredNumberOfStackButtons = pActualNumberOfStackButtons - 1;
        }

        /// <summary>
        /// Called when the user selects the "Show More" menu item.
        /// </summary>
        /// <param name="sender">The event sender.</param>
        /// <param name="e">The event argument.</param>
        private void OnMenuShowMoreButtons(object sender, EventArgs e)
        {
            RequiredNumberOfStackButtons = pActualNumberOfStackButtons + 1;
        }

        /// <summary>
        /// Handles the SideBar Options menu item.
        /// </summary>
        /// <param name="sender">The object raising the event.</param>
        /// <param name="e">Event parameters.</param>
        private void OnMenuOptions(object sender, EventArgs e)
        {
            Configure();
        }

        /// <summary>
        /// Called when the menu is about to open.
        /// </summary>
        /// <param name="sender">The sender of the event.</param>
        /// <param name="e">The arguments of the event.</param>
        private void OnMenuOpening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            UpdateMenu();
        }

        /// <summary>
        /// Updates the menu according to the state of the SideBar.
        /// </summary>
        private void UpdateMenu()
        {
            RemoveOptionalMenuItems();
            // Item indices 0 and 1 depend on the order of insertion in InitialiseMenu. "More" is
            // enabled only while there is both a hidden item and room for it.
            pSideBarMenu.Items[0].Enabled = (ActualNumberOfStackButtons < VisibleItems.Count) &&
                                            (ActualNumberOfStackButtons < MaximumNumberOfPanelButtons);
            pSideBarMenu.Items[1].Enabled = ActualNumberOfStackButtons > 0;

            AddAllItemsToVisibleMenu();
            AppendInaccessibleItems();
        }

        /// <summary>
        /// Add all items that are not directly accessible to the context menu.
        /// </summary>
        private void AppendInaccessibleItems()
        {
            // Only items that are neither in the stack nor in the footer are added, after a
            // separator.
            if (VisibleItems.Count > ActualNumberOfStackButtons + NumberOfVisibleFooterButtons)
            {
                pSideBarMenu.Items.Add(new ToolStripSeparator());
                for (int loop = ActualNumberOfStackButtons + NumberOfVisibleFooterButtons; loop < VisibleItems.Count; loop++)
                {
                    ToolStripMenuItem menuItem = new ToolStripMenuItem(VisibleItems[loop].Text, VisibleItems[loop].ItemSmallImage);
                    menuItem.Checked = (SelectedItem == VisibleItems[loop]);
                    menuItem.Tag = VisibleItems[loop];
                    menuItem.Click += OnItemSelectedOnMenu;
                    pSideBarMenu.Items.Add(menuItem);
                }
            }
        }

        /// <summary>
        /// Adds all SideBar items to the last menu item.
        /// </summary>
        private void AddAllItemsToVisibleMenu()
        {
            ContextMenuStrip addAndRemovePanelsMenu = new ContextMenuStrip();
            foreach (SideBarItem item in Items)
            {
                ToolStripMenuItem menuItem = new ToolStripMenuItem(item.Text, item.ItemSmallImage);
                menuItem.Checked = item.Visible;
                menuItem.Tag = item;
                menuItem.Click += OnItemVisibilityToggled;
                addAndRemovePanelsMenu.Items.Add(menuItem);
            }
            // Index 3 is the "Add or Remove Buttons" entry. Its drop-down is replaced on every
            // opening so its checkmarks match each item's Visible value.
            ToolStripMenuItem menuItemAddOrRemoveButtons = (ToolStripMenuItem)pSideBarMenu.Items[3];
            menuItemAddOrRemoveButtons.DropDown = addAndRemovePanelsMenu;
        }

        /// <summary>
        /// Removes the optional menu items from the SideBar menu.
        /// </summary>
        private void RemoveOptionalMenuItems()
        {
            // The first four entries are the fixed menu items. Everything after them is rebuilt
            // each time the menu opens, so it always matches the current layout.
            while (pSideBarMenu.Items.Count > 4)
            {
                pSideBarMenu.Items.RemoveAt(pSideBarMenu.Items.Count - 1);
            }
        }

        /// <summary>
        /// Displays the SideBar context menu.
        /// </summary>
        internal void ShowMenu()
        {
            pSideBarMenu.Show(PointToScreen(pMenuPosition));
        }

        /// <summary>
        /// Toggles the visibility of the SideBar item represented by the sender object.
        /// </summary>
        /// <param name="sender">The object which raised the event.</param>
        /// <param name="e">Parameters for the event.</param>
        private void OnItemVisibilityToggled(object sender, EventArgs e)
        {
            ToolStripMenuItem menuItem = sender as ToolStripMenuItem;
            if (menuItem != null)
            {
                SideBarItem item = menuItem.Tag as SideBarItem;
                if (item != null)
                {
                    item.Visible = !item.Visible;
                }
            }
        }

        /// <summary>
        /// Select the SideBar item represented by the sender object.
        /// </summary>
        /// <param name="sender">The object which raised the event.</param>
        /// <param name="e">Parameters for the event.</param>
        private void OnItemSelectedOnMenu(object sender, EventArgs e)
        {
            ToolStripMenuItem menuItem = sender as ToolStripMenuItem;
            if (menuItem != null)
            {
                SideBarItem item = menuItem.Tag as SideBarItem;
                if (item != null)
                {
                    item.FireClickEvent(null);
                    SelectedItem = item;
                    if (DesignMode)
                    {
                        ISelectionService ss = (ISelectionService)GetService(typeof(ISelectionService));
                        if ((ModifierKeys & Keys.Shift) == Keys.Shift)
                        {
                            ss.SetSelectedComponents(new Component[] { item }, SelectionTypes.Toggle);
                        }
                        else
                        {
                            ss.SetSelectedComponents(new Component[] { item });
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Processes the visibility of the external controls based on a changed item selection
        /// </summary>
        /// <param name="oldSideBarItem">the previous side bar item</param>
        /// <param name="newSideBarItem">the new side bar item</param>
        private void ProcessExternalControlVisibilityOnNewItemSelection(SideBarItem oldSideBarItem, SideBarItem newSideBarItem)
        {
            //show new control
            if (newSideBarItem != null && newSideBarItem.Control != null)
            {
                UpdateExternalControlZOrder(newSideBarItem.Control);
                newSideBarItem.Control.Show();
            }

            //hide control of previous item
            if (oldSideBarItem != null && Items.Contains(oldSideBarItem) && oldSideBarItem.Control != null)
            {
                oldSideBarItem.Control.Hide();
            }
        }

        /// <summary>
        /// Processes the visibility of the side bar internal panels based on a changed item selection
        /// </summary>
        /// <param name="oldSideBarItem">the previous side bar item</param>
        /// <param name="newSideBarItem">the new side bar item</param>
        private static void ProcessInternalPanelVisibilityOnNewItemSelection(SideBarItem oldSideBarItem, SideBarItem newSideBarItem)
        {
            //show internal panel
            if (newSideBarItem != null && newSideBarItem.InternalPanel != null)
            {
                newSideBarItem.InternalPanel.Show();
            }

            //hide internal panel
            if (oldSideBarItem != null && oldSideBarItem.InternalPanel != null)
            {
                oldSideBarItem.InternalPanel.Hide();
            }
        }

        /// <summary>
        /// Setup some tools for the drawing of the control.
        /// </summary>
        private void SetupToolTipDrawingTools()
        {
            if (ToolTipPen != null)
            {
                ToolTipPen.Dispose();
            }
            ToolTipPen = new Pen(ColorManagement.ModifyIntensity(Color, 0.6f));

            ToolTipBackColor = ButtonBackColor;
            ToolTipForeColor = ButtonForeColor;
        }

        /// <summary>
        /// Process the DockChanged event.
        /// </summary>
        private void ProcessSetDock()
        {
            if (Initialised)
            {
                // default behaviour of a sidebar inside a form resizing with panel1
                if (Dock == DockStyle.Fill)
                {
                    // A bar that fills its parent is made non-collapsible and is expanded.
                    // ProcessSetCollapsable undoes the Fill dock when Collapsible is turned back
                    // on, so the two settings never hold together.
                    Collapsible = false;
                    if (Collapsed)
                    {
                        Expand();
                    }
                }
            }
        }

        /// <summary>
        /// Process the CollapsableChanged event.
        /// </summary>
        private void ProcessSetCollapsable()
        {
            if (Initialised)
            {
                // Docking is switched away from Fill here, which in turn calls ProcessSetDock.
                // That call does nothing because Dock is no longer Fill, so the two cannot loop.
                if (Collapsible && Dock == DockStyle.Fill)
                {
                    Dock = DockStyle.None;
                }
                if (!Collapsible && Collapsed)
                {
                    Expand();
                }
            }
        }

        /// <summary>
        /// Refresh the selection of the side bar when necessary.
        /// </summary>
        private void UpdateInternalPanelDesignTimeSelection()
        {
            if (DesignMode)
            {
                ISelectionService sel = (ISelectionService)GetService(typeof(ISelectionService));
                foreach (SideBarItem item in Items)
                {
                    if (item.InternalPanel != null && item.InternalPanel.Visible)
                    {
                        if (sel.GetComponentSelected(item.InternalPanel))
                        {
                            DesignerSupport.RefreshComponentSection(item.InternalPanel, sel);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Gray out the SideBarItems where Visible is set to false.
        /// </summary>
        /// <param name="e">The event argument of the Paint event.</param>
        private void GrayHiddenSideBarItems(PaintEventArgs e)
        {
            Brush brush = new SolidBrush(Color.FromArgb(75, Color.Gray));
            foreach (SideBarItem item in VisibleItems)
            {
                // In design mode pVisibleItems also holds hidden items, so this is where the
                // designer shows them as greyed out.
                if (!item.Visible && item.GraphicsItems.Length>0)
                {
                    e.Graphics.FillRectangle(brush, item.GraphicsItems[0].Bounds);
                }
            }
        }

        /// <summary>
        /// Select another enabled item if applicable.
        /// </summary>
        /// <param name="item">The currently selected item of the collapsed SideBar.</param>
        private void SelectEnabledItem(BarItem item)
        {
            // The search goes downward first, then upward, skipping items that are disabled or
            // hidden. If no item qualifies, the index leaves the range and the selection is
            // cleared.
            int index = pVisibleItems.IndexOf((SideBarItem)item);
            if (index == 0)
            {
                index = LookBelowForEnabledItem(index);
            }
            else if (index == pVisibleItems.Count - 1)
            {
                index = LookAboveForEnabledItem(index);
            }
            else if (index > 0 && index < pVisibleItems.Count - 1)
            {
                // select item with lower index first if exists 
                int tmp = index;
                tmp = LookBelowForEnabledItem(index);
                // LookBelowForEnabledItem returns Count when nothing is found below, and this is
                // the signal to search upward.
                if (tmp >= pVisibleItems.Count)
                {
                    tmp = LookAboveForEnabledItem(index);
                }

                index = tmp;
            }

            if (index >= 0 && index < pVisibleItems.Count)
            {
                SelectedItem = pVisibleItems[index];
            }
            else
            {
                SelectedItem = null;
            }
        }

        /// <summary>
        /// Search for an enabled item above the specified index.
        /// </summary>
        /// <param name="index">The index of the item to be disabled.</param>
        /// <returns>The index of an enabled item if found, -1 otherwise.</returns>
        private int LookAboveForEnabledItem(int index)
        {
            while (index >= 0 && (!pVisibleItems[index].Enabled || !pVisibleItems[index].Visible))
            {
                index--;
            }

            return index;
        }

        /// <summary>
        /// Search for an enabled item below the specified index.
        /// </summary>
        /// <param name="index">The index of the item to be disabled.</param>
        /// <returns>The index of an enabled item if found, the number of visible items otherwise.</returns>
        private int LookBelowForEnabledItem(int index)
        {
            while (index < pVisibleItems.Count && (!pVisibleItems[index].Enabled || !pVisibleItems[index].Visible))
            {
                index++;
            }

            return index;
        }

        /// <summary>
        /// Save the reset state of the sidebaritems.
        /// </summary>
        private void StoreResetState()
        {
            SideBarItemResetStates.Clear();
            foreach(SideBarItem item in Items)
            {
                SideBarItemResetStates.Add(new BarItemResetState(item.Name, item.Index, item.Visible, item.GetType().Name));
            }
        }

        /// <summary>
        /// Process the layout.
        /// </summary>
        private void ProcessOnLayout()
        {
            if (Initialised && !DisableLayout && !Disposing && !IsDisposed)
            {
                pLightColor = ColorManagement.ModifyIntensity(pColor, 1.2f);
                pDarkColor = ColorManagement.ModifyIntensity(pColor, 0.8f);
                pBorderColor = ColorManagement.ModifyIntensity(Color, 0.75f);
                if (pBorderPen != null)
                {
                    pBorderPen.Dispose();
                }
                pBorderPen = new Pen(pBorderColor);
                pButtonSeparatorColor = ColorManagement.ModifyIntensity(ButtonBackColor, 0.75f);

                // layout sidebar
                LayoutSideBar();

                // Set up drawing tools for use when painting
                SetupToolTipDrawingTools();

                // Ensure control is redrawn
                Invalidate();

                // update selection if necessary
                UpdateInternalPanelDesignTimeSelection();
            }
        }
        #endregion

        #region Internal methods and properties

        /// <summary>
        /// The items on the SideBar that are visible.
        /// </summary>
        internal List<SideBarItem> VisibleItems
        {
            get { return pVisibleItems; }
        }

        /// <summary>
        /// The reset states of the SideBar items.
        /// </summary>
        internal List<BarItemResetState> SideBarItemResetStates
        {
            get { return pSideBarItemResetStates; }
        }

        /// <summary>
        /// Gets the bounding rectangle of the SideBar in Client Co-ordinates.
        /// </summary>
        internal Rectangle SideBarBounds
        {
            get { return pSideBarBounds; }
        }

        /// <summary>
        /// Gets the bounding rectangle of the title in Client Co-ordinates.
        /// </summary>
        internal Rectangle TitleBounds
        {
            get { return pTitleBounds; }
        }

        /// <summary>
        /// Gets the bounding rectangle of the title text in Client Co-ordinates.
        /// </summary>
        internal Rectangle TitleTextBounds
        {
            get { return pTitleTextBounds; }
        }

        /// <summary>
        /// Gets the bounding rectangle of the footer in Client Co-ordinates.
        /// </summary>
        internal Rectangle FooterBounds
        {
            get { return pFooterBounds; }
        }

        /// <summary>
        /// Gets the bounding rectangle of the size bar in Client Co-ordinates.
        /// </summary>
        internal Rectangle SizeBarBounds
        {
            get { return pSizeBarBounds; }
        }

        /// <summary>
        /// Gets the bounding rectangle of the panels in Client Co-ordinates.
        /// </summary>
        internal Rectangle PanelBounds
        {
            get { return pPanelBounds; }
        }

        /// <summary>
        /// The height of the buttons on the button stack.
        /// </summary>
        internal int SideBarButtonHeight
        {
            get { return pSideBarButtonHeight; }
        }

        /// <summary>
        /// The maximum number of panel buttons allowed by the current sizing of the SideBar.
        /// </summary>
        internal int MaximumNumberOfPanelButtons
        {
            get { return pMaximumNumberOfPanelButtons; }
        }

        /// <summary>
        /// The number of footer buttons that are visible.
        /// </summary>
        internal int NumberOfVisibleFooterButtons
        {
            get { return pNumberOfVisibleFooterButtons; }
        }

        /// <summary>
        /// The colour of the border rectangle.
        /// </summary>
        internal Color BorderColor
        {
            get { return pBorderColor; }
        }

        /// <summary>
        /// The pen used to draw the border rectangle.
        /// </summary>
        internal Pen BorderPen
        {
            get { return pBorderPen; }
        }

        /// <summary>
        /// Object that handles drawing of the sidebar
        /// </summary>
        internal ISideBarVisualiser SideBarVisualiser
        {
            get { return pSideBarVisualiser; }
        }

        /// <summary>
        /// Get the bounds of a SideBarItem's button.
        /// </summary>
        /// <param name="item">The SideBarItem to process.</param>
        /// <returns>The bounding rectangle of the SideBarItem's button if it is visible, Rectangle.Empty otherwise.</returns>
        internal override Rectangle GetItemBounds(BarItem item)
        {
            SideBarItem sideBarItem = (SideBarItem)item;
            foreach (SideBarItem visibleItem in pVisibleItems)
            {
                if (visibleItem == sideBarItem && sideBarItem.GraphicsItems.Length > 0)
                {
                    return sideBarItem.GraphicsItems[0].Bounds;
                }
            }

            return Rectangle.Empty;
        }

        /// <summary>
        /// Determine if the control requires the mouse to be captured when pressed at a given position.
        /// </summary>
        /// <param name="point">The mouse position.</param>
        /// <returns><see langword="true"/> if there is an active button at the mouse position, <see langword="false"/> otherwise.</returns>
        internal override bool MouseInputRequired(Point point)
        {
            IGraphicsItem item = GraphicsItemFromPoint(point);

            // The collapsed pane and the expand button do not capture the mouse.
            return item != null && 
                   (!(item is SideBarCollapsedPanel)) && 
                   (!(item is SideBarCollapseExpandButton));
        }

        /// <summary>
        /// Calculates the drop index of the sidebar item under the mouse position.
        /// </summary>
        /// <param name="pt">The mouse position.</param>
        internal override int GetItemDropIndex(Point pt)
        {
            // The footer is used only when some items lie beyond the stack. Otherwise drops are
            // resolved against the stack.
            if (FooterBounds.Contains(pt) && ActualNumberOfStackButtons < pVisibleItems.Count)
            {
                return GetItemDropIndexOnFooter(pt);
            }

            return GetItemDropIndexOnBody(pt);
        }

        /// <summary>
        /// Initialises the control and its items.
        /// </summary>
        internal override void InitialiseControl()
        {
            base.InitialiseControl();
            // set size bar state
            pBarSizeState = Collapsed ? BarSizeState.Collapsed : BarSizeState.Expanded;
            foreach (SideBarItem barItem in Items)
            {
                barItem.Initialise();
            }
            Items.SortOnIndex();
            StoreResetState();

            // The first item that is both visible and enabled becomes the initial selection. Items
            // are sorted first so the choice follows Index order.
            foreach (SideBarItem item in Items)
            {
                if (item.Visible && item.Enabled)
                {
                    SelectedItem = item;
                    break;
                }
            }
        }


        /// <summary>
        /// Call when the an item moves off an button.
        /// </summary>
        /// <param name="item">The item associated with the button.</param>
        internal override void OnItemCold(IGraphicsItem item)
        {
            base.OnItemCold(item);
            if (item.Item != null && !DesignMode)
            {
                SideBarItemEventArgs ssiea = new SideBarItemEventArgs((SideBarItem)item.Item);
                EventUtilities.FireEvent("ItemCold", pItemCold, this, ssiea);
            }
        }

        /// <summary>
        /// Call when an item moves onto a button.
        /// </summary>
        /// <param name="item">The item associated with the button.</param>
        internal override void OnItemHot(IGraphicsItem item)
        {
            base.OnItemHot(item);
            if (item.Item != null && !DesignMode)
            {
                SideBarItemEventArgs e = new SideBarItemEventArgs((SideBarItem)item.Item);
                EventUtilities.FireEvent("ItemHot", pItemHot, this, e);
            }
        }

        /// <summary>
        /// Process a change in an items "Enabled" state.
        /// </summary>
        /// <param name="item">The item whose property value has changed.</param>
        internal override void OnItemEnabled(BarItem item)
        {
            // if a collapsed sidebar item is disabled, look for another enabled item
            if (!DesignMode && (SelectedItem == item) && item.Enabled == false)
            {
                SelectEnabledItem(item);
            }
        }

        /// <summary>
        /// Process a change in an items "Visible" state.
        /// </summary>
        /// <param name="item">The item whose property value has changed.</param>
        internal override void OnItemVisible(BarItem item)
        {
            if (!DesignMode && (SelectedItem == item) && item.Visible == false)
            {
                SelectEnabledItem(item);
            }

            base.OnItemVisible(item);
        }

        /// <summary>
        /// Updates the item images when the image list changes.
        /// </summary>
        internal override void OnImageListChanged()
        {
            // set image list images of all button
            foreach (SideBarItem item in Items)
            {
                item.SetItemImage();
            }

            // refresh
            PerformLayout();
        }

        /// <summary>
        /// Raise the NavigationPanelClicked event.
        /// </summary>
        internal void RaiseNavigationPanelClicked()
        {
            SideBarItemEventArgs ssiea = new SideBarItemEventArgs(SelectedItem);
            EventUtilities.FireEvent("NavigationPanelClicked", pNavigationPaneClicked, this, ssiea);
        }

        /// <summary>
        /// Called when a drag behavior should be created.
        /// </summary>
        /// <param name="graphicsItem">The IGraphicsItem that will be the target of the behavior.</param>
        /// <returns>The IDragBehavior.</returns>
        internal override IDragBehavior CreateBarItemDragBehavior(IGraphicsItem graphicsItem)
        {
            if (graphicsItem is SideBarButtonCollapsed ||
                graphicsItem is SideBarButtonExpanded ||
                graphicsItem is SideBarFooterButton)
            {
                return new SideBarItemDragBehavior(this);
            }

            return null;
        }

        /// <summary>
        /// Processes a change of the selected item and does the colour transition.
        /// </summary>
        /// <param name="oldItem">The previously selected item.</param>
        /// <param name="newItem">The newly selected item.</param>
        internal override void OnSelectedItemChanged(BarItem oldItem, BarItem newItem)
        {
            SideBarItem oldSideBarItem = (SideBarItem)oldItem;
            SideBarItem newSideBarItem = (SideBarItem)newItem;

            // An empty collection skips all work, including the ItemSelected event.
            if (Items.Count == 0)
            {
                return;
            }

            // Layout is turned off so that showing and hiding panels and controls does not rebuild
            // the graphics items that are being colour-transitioned below. The finally block turns
            // it back on even if a handler throws.
            DisableLayout = true;
            try
            {
                // Internal panels are shown only while expanded. When collapsed, the selected
                // panel appears in the navigation pane window.
                if (!Collapsed)
                {
                    ProcessInternalPanelVisibilityOnNewItemSelection(oldSideBarItem, newSideBarItem);
                }
                ProcessExternalControlVisibilityOnNewItemSelection(oldSideBarItem, newSideBarItem);
                if (oldSideBarItem != null)
                {
                    if (oldSideBarItem.GraphicsItems.Length > 0)
                    {
                        TransitionColor(oldSideBarItem.GraphicsItems[0], ControlSurfaceState.Cold);
                    }
                }
                if (newSideBarItem != null)
                {
                    if (newSideBarItem.GraphicsItems.Length > 0)
                    {
                        TransitionColor(newSideBarItem.GraphicsItems[0], newItem.IsHot ? ControlSurfaceState.Hot : ControlSurfaceState.Checked);
                    }
                }

                if (Collapsed)
                {
                    Invalidate(PanelBounds);
                }
                else
                {
                    Invalidate(TitleBounds);
                }

                if (!DesignMode)
                {
                    SideBarItemEventArgs ve = new SideBarItemEventArgs(newSideBarItem);
                    EventUtilities.FireEvent("ItemSelected", pItemSelected, this, ve);
                }
            }
            finally
            {
                DisableLayout = false;
            }
        }
        #endregion
    }
}
