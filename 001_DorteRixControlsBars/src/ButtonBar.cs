/*
 * Lays out a row or column of buttons and separators taken from Items, moves whatever does not fit
 * into an overflow context menu, and draws through a visualiser chosen by Style. Almost every
 * property setter stores its value and calls PerformLayout. OnLayout then runs LayoutButtonBar,
 * which rebuilds each item's graphics items, resizes the bar when AutoFit is on, and fills the
 * visible-item list and count that drag-and-drop and hit testing read afterwards. Hover and click
 * callbacks from the Bar base class become the ItemSelected, SubItemSelected, ItemHot and ItemCold
 * events. A button can own an external Control, and only one of those is shown at a time. Hooks on
 * the parent form's Load and FormClosing take a reset snapshot and load or save the persisted
 * configuration, and the Initialised flag keeps all of this from running during construction.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.IO;
using System.Runtime.CompilerServices;
using DorteRix.Common.Licensing;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Class representing the implementation of a user control that supports a stack of buttons.
    /// </summary>
    [Designer(typeof(ButtonBarDesigner)), DefaultEvent("ItemSelected"), Description("A horizontal or vertical stack of buttons and separators. The buttons include text, an image, and dropdown."), LicenseProvider(typeof(ButtonsAndBarsLicenseProvider)), ProductInformation("ICBARS", "070401")]
    public class ButtonBar : Bar
    {
        #region "Fields"

        /// <summary>
        /// Starts at the enum's default value, and the constructor picks its first visualiser from
        /// that value before any setter runs.
        /// </summary>
        private ButtonBarStyle pStyle;
        private ButtonBarTextOptions pTextOptions = ButtonBarTextOptions.ShowSelectiveText;
        private bool pSmallImages;
        private ImageList pImageSmallList;
        /// <summary>
        /// Shadows the base colour, which the constructor sets to Transparent. This field is what
        /// the BackColor property returns, and SetupToolTipDrawingTools derives the tooltip colours
        /// from it.
        /// </summary>
        private Color pBackColor = Color.FromArgb(173, 209, 255);
        private Color pButtonBackColor = Color.Transparent;
        /// <summary>
        /// This colour and the state colours after it are handed to every ControlSurfaceItemColor
        /// that layout builds for buttons, sub-buttons and the overflow indicator. Changing one
        /// triggers a full layout so the new colour reaches those objects.
        /// </summary>
        private Color pActiveForeColor = Color.FromArgb(8, 55, 166);
        private Color pHotForeColor = Color.FromArgb(8, 55, 166);
        private Color pPressedForeColor = Color.FromArgb(8, 55, 166);
        private Color pCheckedForeColor = Color.Black;
        private Color pActiveBackColor = Color.FromArgb(255, 195, 80);
        private Color pHotBackColor = Color.FromArgb(255, 215, 103);
        private Color pPressedBackColor = Color.FromArgb(251, 140, 60);
        private Color pCheckedBackColor = Color.FromArgb(255, 171, 63);
        /// <summary>
        /// Owned by this control. Its Changed event is wired to OnItemsChanged, and SetItems moves
        /// that subscription whenever the collection is replaced.
        /// </summary>
        private BarItemCollection<ButtonBarItem> pItems;
        private bool pPersistConfiguration;
        private bool pAutoFit = true;
        private Position pMenuPosition = Position.Bottom;
        private ButtonBarPosition pButtonBarPosition = ButtonBarPosition.Top;

        /// <summary>
        /// Backing delegates for the four public events. The custom accessors combine and remove
        /// handlers here, and EventUtilities.FireEvent invokes them.
        /// </summary>
        private ButtonBarButtonEventHandler pItemSelected;
        private ButtonBarButtonEventHandler pSubItemSelected;
        private ButtonBarButtonEventHandler pItemHot;
        private ButtonBarButtonEventHandler pItemCold;

        /// <summary>
        /// The client area inside Padding. LayoutButtonBar recomputes it on every layout, and all
        /// item positions and overflow limits are measured against it.
        /// </summary>
        private Rectangle pButtonBarBounds = Rectangle.Empty;
        /// <summary>
        /// Supplies the gutters, spacing, separator and overflow-indicator sizes used by layout,
        /// and draws the background. It is replaced and re-attached whenever Style changes.
        /// </summary>
        private IButtonBarVisualiser pVisualiser;
        /// <summary>
        /// Items taking part in layout, in index order, with hidden items included in design mode.
        /// GetVisibleItems rebuilds it at the start of every layout.
        /// </summary>
        private List<ButtonBarItem> pVisibleItems = new List<ButtonBarItem>();
        /// <summary>
        /// How many items the last layout actually placed on the bar. Items sent to the overflow
        /// menu or dropped are not counted, and the drop-index methods only look at this many
        /// entries of pVisibleItems.
        /// </summary>
        private int pNumberOfVisibleItems;
        /// <summary>
        /// Rebuilt on every visible layout. Overflowed items are added to it, and a Configure entry
        /// is always added last.
        /// </summary>
        private ContextMenuStrip pOverflowMenu;
        /// <summary>
        /// Pixel gap between image and text, and between the content and a menu indicator.
        /// </summary>
        private int pInternalSpacing = 4;
        /// <summary>
        /// Snapshot of each item's name, index, visibility and type name, taken by StoreResetState.
        /// ResetButtonBar restores items from it.
        /// </summary>
        private List<BarItemResetState> pButtonBarItemResetStates;
        /// <summary>
        /// The attached control currently shown. ProcessAttachedControlVisibility compares against
        /// it so that the previous control can be hidden when another button is activated.
        /// </summary>
        private Control pCurrentExternalControl;
        /// <summary>
        /// Whether the last layout found ButtonBarBounds drawable. It gates item placement,
        /// visualiser initialisation and painting.
        /// </summary>
        private bool pButtonBarVisible;
        private ParentFormEventGenerator pParentFormEventGenerator;
        /// <summary>
        /// The TextOptions and SmallImages values captured with the reset snapshot. ResetButtonBar
        /// writes them back.
        /// </summary>
        private ButtonBarTextOptions pTextOptionsResetValue;
        private bool pSmallImagesResetValue;
        #endregion

        #region "Constructor and Destructor"

        /// <summary>
        /// Initializes a new instance of the ButtonBar class.
        /// </summary>
        public ButtonBar()
        {
            // Stays false while the constructor runs, so OnLayout, OnItemsChanged and the Dock and
            // ButtonBarPosition setters skip their side effects during construction. For example,
            // setting Dock to Top below does not run ProcessSetDock.
            Initialised = false;
            // The result is kept in License. OnPaint checks it at design time.
            License = LicenseManager.Validate(typeof(ButtonBar), this) as DorteRixLicense;

            // Transparent back colour support must be enabled before base.BackColor is set to
            // Transparent. Without it, WinForms rejects a transparent back colour with an
            // ArgumentException.
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            // UserPaint with AllPaintingInWmPaint sends all drawing through OnPaint. Background
            // erasing does not paint separately, and OptimizedDoubleBuffer removes flicker.
            SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            SetStyle(ControlStyles.UserPaint, true);
            SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
            UpdateStyles();

            // Sets the base control's colour. The BackColor property declared in this class hides
            // it and returns pBackColor instead.
            base.BackColor = Color.Transparent;
            Dock = DockStyle.Top;
            Size = new Size(350, 25);

            // The visualiser must exist before any layout, because LayoutButtonBar reads its
            // gutters and spacing. AttachButtonBar gives it a reference back to this bar.
            pVisualiser = ButtonBarVisualisers.GetVisualiser(pStyle);
            pVisualiser.AttachButtonBar(this);
            
            // The collection is created with this control as its owner and subscribed before any
            // items are added. This way later additions trigger OnItemsChanged.
            pItems = new BarItemCollection<ButtonBarItem>(this);
            pItems.Changed += new BarItemCollectionChangedEventHandler(OnItemsChanged);

            pButtonBarItemResetStates = new List<BarItemResetState>();
            
            // Calls OnParentFormLoad and OnParentFormClosing for the form that hosts the bar. Its
            // Form property is used when configuration is loaded or saved.
            pParentFormEventGenerator = new ParentFormEventGenerator(this, new EventHandler(OnParentFormLoad), new FormClosingEventHandler(OnParentFormClosing));

            // From here on, property setters and collection changes trigger layout and the
            // position mappings.
            Initialised = true;
        }
        #endregion

        #region "Public Properties"

        /// <summary>
        /// Gets or sets specifying the appearance of the ButtonBar.
        /// </summary>
        [StyleProperty, Description("Specifies the appearance of the ButtonBar."), Browsable(true), Category("Appearance"), DefaultValue(ButtonBarStyle.Standard)]
        public ButtonBarStyle Style
        {
            get
            {
                return pStyle;
            }
            set
            {
                // A new visualiser is fetched and attached before layout runs, so the next layout
                // measures with the new style's gutters, spacing and indicator sizes.
                pStyle = value;
                pVisualiser = ButtonBarVisualisers.GetVisualiser(pStyle);
                pVisualiser.AttachButtonBar(this);
                PerformLayout();
            }
        }
        
        /// <summary>
        /// Gets or sets specifying the source of the text displayed on the buttons.
        /// </summary>
        [StyleProperty, Description("Specifies the source of the text displayed on the buttons."), Browsable(true), Category("Appearance"), DefaultValue(ButtonBarTextOptions.ShowSelectiveText)]
        public ButtonBarTextOptions TextOptions
        {
            get
            {
                return pTextOptions;
            }
            set
            {
                // Only stores the value and re-lays out. The effect on button text comes from how
                // the buttons and visualiser read this property.
                pTextOptions = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// Gets or sets a value specifying if the buttons display a small version of the images.
        /// </summary>
        [StyleProperty, Description("Specifies if the buttons display a small version of the images."), Browsable(true), Category("Appearance"), DefaultValue(false)]
        public bool SmallImages
        {
            get
            {
                return pSmallImages;
            }
            set
            {
                // UpdateButtonImages must run before layout, because button sizes are measured
                // from each button's current ItemImage.
                pSmallImages = value;
                UpdateButtonImages();
                PerformLayout();
            }
        }

        /// <summary>
        /// Gets or sets the ImageList containing the small version of the Images.
        /// </summary>
        [Description("The ImageList containing the small version of the Images."), Browsable(true), Category("Appearance"), DefaultValue(null)]
        public ImageList ImageSmallList
        {
            get
            {
                return pImageSmallList;
            }
            set
            {
                // Swapping the small image list also refreshes every button image before layout,
                // so button sizes reflect the new images.
                pImageSmallList = value;
                UpdateButtonImages();
                PerformLayout();
            }
        }

        /// <summary>
        /// Gets or sets the colour of the text on the buttons.
        /// </summary>
        [Description("The colour of the text on the buttons."), Browsable(true), Category("Color"), DefaultValue(typeof(SystemColors), "ControlText"), StyleProperty]
        public override Color ForeColor
        {
            get
            {
                return base.ForeColor;
            }
            set
            {
                // Sets the inherited ForeColor and re-lays out. The overflow indicator and
                // tooltips read this colour.
                base.ForeColor = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// Gets or sets the background colour of the ButtonBar.
        /// </summary>
        [Description("The background colour of the ButtonBar."), Browsable(true), Category("Color"), DefaultValue(typeof(Color), "173,209,255"), StyleProperty]
        public new Color BackColor
        {
            get
            {
                return pBackColor;
            }
            set
            {
                // The 'new' modifier hides Control.BackColor only when the bar is used through a
                // ButtonBar reference. Code holding it as a plain Control still gets the
                // transparent base colour.
                pBackColor = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// Gets or sets the background colour of the buttons.
        /// </summary>
        [Description("The background colour of the buttons."), Browsable(true), Category("Color"), DefaultValue(typeof(Color), "Transparent"), StyleProperty]
        public Color ButtonBackColor
        {
            get
            {
                return pButtonBackColor;
            }
            set
            {
                // Used as the cold background of the overflow indicator. Buttons use their own
                // BackColor for that state.
                pButtonBackColor = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// Gets or sets the colour of the text on an active button.
        /// </summary>
        [Description("The colour of the text on an active button."), Browsable(true), Category("Color"), DefaultValue(typeof(Color), "8,55,166"), StyleProperty]
        public Color ActiveForeColor
        {
            get
            {
                return pActiveForeColor;
            }
            set
            {
                // Each state colour goes into the ControlSurfaceItemColor objects created during
                // layout, which is why the setter lays out again and does not just repaint.
                pActiveForeColor = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// Gets or sets the colour of the text on a hot button.
        /// </summary>
        [Description("The colour of the text on a hot button."), Browsable(true), Category("Color"), DefaultValue(typeof(Color), "8,55,166"), StyleProperty]
        public Color HotForeColor
        {
            get
            {
                return pHotForeColor;
            }
            set
            {
                pHotForeColor = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// Gets or sets the colour of the text on a pressed button.
        /// </summary>
        [Description("The colour of the text on a pressed button."), Browsable(true), Category("Color"), DefaultValue(typeof(Color), "8,55,166"), StyleProperty]
        public Color PressedForeColor
        {
            get
            {
                return pPressedForeColor;
            }
            set
            {
                pPressedForeColor = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// Gets or sets the colour of the text on an checked button.
        /// </summary>
        [Description("The colour of the text on an checked button."), Browsable(true), Category("Color"), DefaultValue(typeof(Color), "Black"), StyleProperty]
        public Color CheckedForeColor
        {
            get
            {
                return pCheckedForeColor;
            }
            set
            {
                pCheckedForeColor = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// Gets or sets the background colour of an active button.
        /// </summary>
        [Description("The background colour of an active button."), Browsable(true), Category("Color"), DefaultValue(typeof(Color), "255, 195, 80"), StyleProperty]
        public Color ActiveBackColor
        {
            get
            {
                return pActiveBackColor;
            }
            set
            {
                // The back-colour counterparts of the state fore colours. They are passed in the
                // same order to every ControlSurfaceItemColor constructor.
                pActiveBackColor = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// Gets or sets the background colour of a hot button.
        /// </summary>
        [Description("The background colour of a hot button."), Browsable(true), Category("Color"), DefaultValue(typeof(Color), "255,215,103"), StyleProperty]
        public Color HotBackColor
        {
            get
            {
                return pHotBackColor;
            }
            set
            {
                pHotBackColor = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// Gets or sets the background colour of a pressed button.
        /// </summary>
        [Description("The background colour of a pressed button."), Browsable(true), Category("Color"), DefaultValue(typeof(Color), "251,140,60"), StyleProperty]
        public Color PressedBackColor
        {
            get
            {
                return pPressedBackColor;
            }
            set
            {
                pPressedBackColor = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// Gets or sets the background colour of a checked button.
        /// </summary>
        [Description("The background colour of a checked button."), Browsable(true), Category("Color"), DefaultValue(typeof(Color), "255,171,63"), StyleProperty]
        public Color CheckedBackColor
        {
            get
            {
                return pCheckedBackColor;
            }
            set
            {
                pCheckedBackColor = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// Gets or sets the buttons and separators on the ButtonBar.
        /// </summary>
        [Description("The buttons and separators on the ButtonBar."), Browsable(true), Category("Behavior"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Editor(typeof(ButtonBarItemsCollectionEditor), typeof(UITypeEditor))]
        public BarItemCollection<ButtonBarItem> Items
        {
            get
            {
                return pItems;
            }
            set
            {
                // Replacing the collection goes through SetItems, so the Changed subscription
                // follows the new collection.
                SetItems(value);
            }
        }

        /// <summary>
        /// Uses the ResetPropertyName naming pattern that the designer finds by reflection. It
        /// installs an empty collection owned by this bar.
        /// </summary>
        private void ResetItems()
        {
            SetItems(new BarItemCollection<ButtonBarItem>(this));
        }

        /// <summary>
        /// Gets or sets a value specifying if the configuration of the ButtonBar should be persisted.
        /// </summary>
        [Category("Behavior"), Browsable(true), Description("Specifies if the configuration of the ButtonBar should be persisted."), DefaultValue(false)]
        public bool PersistConfiguration
        {
            get
            {
                return pPersistConfiguration;
            }
            set
            {
                // OnParentFormLoad is the only place that reads this flag. OnParentFormClosing
                // saves the configuration without checking it.
                pPersistConfiguration = value;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether the height of the ButtonBar automatically is adjusted according to the buttons content.
        /// </summary>
        [Description("Determines if the height of the ButtonBar is automatically adjusted according to the buttons content."), DefaultValue(true), Browsable(true), Category("Layout")]
        public bool AutoFit
        {
            get
            {
                return pAutoFit;
            }
            set
            {
                // When true, LayoutButtonBar sets Height (horizontal) or Width (vertical) from the
                // measured buttons. When false, button sizes are taken from the client rectangle.
                pAutoFit = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// Gets or sets specifying the position of the menu relative to the button.
        /// </summary>
        [Description("Specifies the position of the menu relative to the button."), DefaultValue(Position.Bottom), Browsable(true), Category("Layout")]
        public Position MenuPosition
        {
            get
            {
                return pMenuPosition;
            }
            set
            {
                // Stored only. It is also set indirectly whenever ButtonBarPosition changes after
                // construction.
                pMenuPosition = value;
                PerformLayout();
            }
        }

        /// <summary>
        /// Gets or sets specifying the position of the ButtonBar relative to its parent.
        /// </summary>
        [Description("Specifies the position of the ButtonBar relative to its parent."), DefaultValue(ButtonBarPosition.Top), Browsable(true), Category("Layout")]
        public ButtonBarPosition ButtonBarPosition
        {
            get
            {
                return pButtonBarPosition;
            }
            set
            {
                // This value alone decides Orientation: Top and Bottom give a horizontal bar, Left
                // and Right a vertical one.
                pButtonBarPosition = value;
                if (Initialised)
                {
                    // Sets MenuPosition to the opposite side of the bar. That setter runs its own
                    // PerformLayout before the one below.
                    ProcessSetButtonBarPosition();
                }

                PerformLayout();
            }
        }

        /// <summary>
        /// Gets or sets specifying which borders of the ButtonBar are bound to its container.
        /// </summary>
        [Description("Specifies which borders of the ButtonBar are bound to its container."), DefaultValue(DockStyle.Top), Browsable(true), Category("Layout")]
        public override DockStyle Dock
        {
            get
            {
                return base.Dock;
            }
            set
            {
                // The base Dock is applied first, so ProcessSetDock reads the new value.
                base.Dock = value;
                if (Initialised)
                {
                    // Top, Bottom, Left and Right are copied into ButtonBarPosition, which in turn
                    // sets MenuPosition. Fill and None leave the position unchanged.
                    ProcessSetDock();
                }
            }
        }
        #endregion

        #region "Events"

        /// <summary>
        /// Occurs when a button is clicked.
        /// </summary>
        [Description("Occurs when a button is clicked."), Category("Action")]
        public event ButtonBarButtonEventHandler ItemSelected
        {
            // Synchronized locks on the instance for each add and remove, so concurrent
            // subscriptions do not lose each other's Delegate.Combine result.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                pItemSelected = (ButtonBarButtonEventHandler)Delegate.Combine(pItemSelected, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                pItemSelected = (ButtonBarButtonEventHandler)Delegate.Remove(pItemSelected, value);
            }
        }

        /// <summary>
        /// Occurs when a sub button is clicked.
        /// </summary>
        [Description("Occurs when a sub button is clicked."), Category("Action")]
        public event ButtonBarButtonEventHandler SubItemSelected
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                pSubItemSelected = (ButtonBarButtonEventHandler)Delegate.Combine(pSubItemSelected, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                pSubItemSelected = (ButtonBarButtonEventHandler)Delegate.Remove(pSubItemSelected, value);
            }
        }

        /// <summary>
        /// Occurs when the cursor moves onto a button.
        /// </summary>
        [Description("Occurs when the cursor moves onto a button."), Category("Action")]
        public event ButtonBarButtonEventHandler ItemHot
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                pItemHot = (ButtonBarButtonEventHandler)Delegate.Combine(pItemHot, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                pItemHot = (ButtonBarButtonEventHandler)Delegate.Remove(pItemHot, value);
            }
        }

        /// <summary>
        /// Occurs when the cursor moves off a button.
        /// </summary>
        [Description("Occurs when the cursor moves off a button."), Category("Action")]
        public event ButtonBarButtonEventHandler ItemCold
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                pItemCold = (ButtonBarButtonEventHandler)Delegate.Combine(pItemCold, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                pItemCold = (ButtonBarButtonEventHandler)Delegate.Remove(pItemCold, value);
            }
        }
        #endregion

        #region "Public Methods"

        /// <summary>
        /// Displays the configure dialog.
        /// </summary>
        public void Configure()
        {
            // Opens modally and returns when the user closes the dialog. At design time, the
            // overflow menu's Configure entry reaches the same dialog inside a designer
            // transaction.
            ButtonBarConfigurationDialog dlg = new ButtonBarConfigurationDialog(this);
            dlg.ShowDialog();
        }

        /// <summary>
        /// Returns the ButtonBarItem above the point specified.
        /// </summary>
        /// <param name="point">Specifies the point to check.</param>
        /// <returns>The ButtonBarItem above the point or null if no ButtonBarItem is there</returns>
        public override BarItem ItemFromPoint(Point point)
        {
            // Walks all Items, not just the placed ones, and tests only the first graphics item,
            // which is the main button. The sub-button area therefore never matches here.
            foreach (BarItem item in Items)
            {
                // Items whose graphics items were cleared during layout, such as those moved into
                // the overflow menu, have an empty array and are skipped.
                if ((item.GraphicsItems.Length > 0) && (item.GraphicsItems[0].Bounds.Contains(point)))
                {
                    return item;
                }
            }

            // Returned when the point is over a sub-button, a separator gap, the overflow
            // indicator or empty space.
            return null;
        }
        #endregion

        #region "Overriden Events"

        /// <summary>
        /// Raises the Layout event.
        /// </summary>
        /// <param name="e">A LayoutEventArgs that contains the event data.</param>
        protected override void OnLayout(LayoutEventArgs e)
        {
            try
            {
                // Skips layout during construction and once disposal has begun, because layout
                // uses the visualiser and reads item state.
                if ((Initialised == true) && (!Disposing) && (!IsDisposed))
                {
                    // Rebuilds every graphics item and may resize the bar. Everything below
                    // depends on pButtonBarVisible, which this call sets.
                    LayoutButtonBar();

                    // When ButtonBarBounds is not drawable, the tooltip pen and visualiser
                    // initialisation are skipped. The bar still invalidates.
                    if (pButtonBarVisible == true)
                    {
                        SetupToolTipDrawingTools();
                        pVisualiser.Initialise();
                    }

                    Invalidate();
                }
            }
            catch (Exception ex)
            {
                // Exceptions go to ExceptionHandler instead of escaping the layout pass, and
                // base.OnLayout still runs afterwards.
                ExceptionHandler.Process(ex);
            }

            base.OnLayout(e);
        }
        
        /// <summary>
        /// Raises the Paint event.
        /// </summary>
        /// <param name="e">A PaintEventArgs that contains the event data.</param>
        protected override void OnPaint(PaintEventArgs e)
        {
            try
            {
                // At design time without a license, the whole client area is filled red and the
                // bar itself is not drawn.
                if ((DesignMode == true) && (License == null))
                {
                    e.Graphics.FillRectangle(Brushes.Red, ClientRectangle);
                }
                else if ((Initialised == true) && (pButtonBarVisible))
                {
                    // The visualiser draws through the Graphics object with the bar's text
                    // rendering hint. Nothing is drawn when the last layout found the bar
                    // invisible.
                    e.Graphics.TextRenderingHint = TextRenderingHint;
                    pVisualiser.DrawBackground(e.Graphics, this);
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }

            base.OnPaint(e);
        }
        #endregion

        #region "Event Handlers"

        private void OnOverflowMenuItemClicked(object sender, EventArgs e)
        {
            try
            {
                ToolStripMenuItem menuItem = (ToolStripMenuItem)sender;
                // AddItemToOverflowMenu stores the item in Tag, and only buttons get clickable
                // entries. The type check also ignores the Configure entry, whose Tag is never
                // set.
                if (menuItem.Tag is ButtonBarButton)
                {
                    ButtonBarButton button = (ButtonBarButton)menuItem.Tag;

                    // Activates the button's attached control and applies its checked logic, just
                    // as a click on the bar would.
                    ProcessAttachedControlVisibility(button);
                    CheckableItemClickedProcessing(button);

                    // In the designer, choosing an overflow entry selects the button component
                    // instead of running it. Holding Shift toggles the button in the current
                    // selection.
                    if (DesignMode)
                    {
                        ISelectionService selectionService = (ISelectionService)GetService(typeof(ISelectionService));
                        if ((ModifierKeys & Keys.Shift) == Keys.Shift)
                        {
                            selectionService.SetSelectedComponents(new Component[] { button }, SelectionTypes.Toggle);
                        }
                        else
                        {
                            selectionService.SetSelectedComponents(new Component[] { button });
                        }
                    }
                    else
                    {
                        // At run time the button's own Click fires first, then ItemSelected.
                        // Overflow entries never raise SubItemSelected.
                        button.FireClickEvent(null);

                        ButtonBarButtonEventArgs buttonEvent = new ButtonBarButtonEventArgs(button);
                        EventUtilities.FireEvent("ItemSelected", pItemSelected, this, buttonEvent);
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        private void OnOverflowMenuClosed(object sender, ToolStripDropDownClosedEventArgs e)
        {
            try
            {
                // Turns the MouseUpEnableSwitch back on once the overflow menu closes, whichever
                // way it closed.
                MouseUpEnableSwitch.Enabled = true;
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        private void OnParentFormLoad(object sender, EventArgs e)
        {
            try
            {
                // The reset snapshot is taken before any persisted configuration is applied, so
                // ResetButtonBar goes back to the designed layout rather than the saved one.
                StoreResetState();
                if (PersistConfiguration == true)
                {
                    // The file name comes from the form type's full name and this control's Name.
                    // Two bars with the same Name on the same form type therefore share one file.
                    string filename = Configuration<ButtonBarItem>.GetDefaultConfigurationFilename(ParentForm.GetType().FullName, Name);
                    if (File.Exists(filename))
                    {
                        // Only loads when the file already exists. The first run uses the designed
                        // configuration.
                        Configuration<ButtonBarItem>.LoadConfiguration(this, pParentFormEventGenerator.Form, filename, Items);
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        private void OnParentFormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                // Saves on every close of the parent form. Failures go to ExceptionHandler and do
                // not block the close.
                string filename = Configuration<ButtonBarItem>.GetDefaultConfigurationFilename(ParentForm.GetType().FullName, Name);
                Configuration<ButtonBarItem>.SaveConfiguration(pParentFormEventGenerator.Form, filename, this, Items);
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        #endregion

        #region "Internal Properties"

        /// <summary>
        /// Set by LayoutButtonBar. Read-only for the visualiser and other internal code.
        /// </summary>
        internal Rectangle ButtonBarBounds
        {
            get
            {
                return pButtonBarBounds;
            }
        }

        internal IButtonBarVisualiser Visualiser
        {
            get
            {
                return pVisualiser;
            }
        }

        /// <summary>
        /// The list object is reused and cleared on each layout, so callers holding it see it
        /// change.
        /// </summary>
        internal List<ButtonBarItem> VisibleItems
        {
            get
            {
                return pVisibleItems;
            }
        }

        internal int NumberOfVisibleItems
        {
            get
            {
                return pNumberOfVisibleItems;
            }
        }

        internal ContextMenuStrip OverflowMenu
        {
            get
            {
                return pOverflowMenu;
            }
        }

        /// <summary>
        /// Derived on every read from ButtonBarPosition and never stored.
        /// </summary>
        internal ButtonBarOrientation Orientation
        {
            get
            {
                if ((ButtonBarPosition == ButtonBarPosition.Top) || (ButtonBarPosition == ButtonBarPosition.Bottom))
                {
                    return ButtonBarOrientation.Horizontal;
                }
                else
                {
                    return ButtonBarOrientation.Vertical;
                }
            }
        }

        internal List<BarItemResetState> ButtonBarResetStates
        {
            get
            {
                return pButtonBarItemResetStates;
            }
        }
        #endregion

        #region "Internal Methods"

        internal override Rectangle GetItemBounds(BarItem item)
        {
            // Joins the bounds of all of an item's graphics items: for a button, the main part and
            // its sub-button. An item without graphics items gives Rectangle.Empty.
            Rectangle itemBounds = Rectangle.Empty;

            for (int i = 0; i < item.GraphicsItems.Length; i++)
            {
                itemBounds = LayoutUtility.Union(itemBounds, item.GraphicsItems[i].Bounds);
            }

            return itemBounds;
        }

        internal override int GetItemDropIndex(Point point)
        {
            // Chooses the axis that items flow along, so the drop index follows the bar's
            // orientation.
            if (Orientation == ButtonBarOrientation.Horizontal)
            {
                return GetHorizonalDropIndex(point);
            }
            else
            {
                return GetVerticalDropIndex(point);
            }
        }
        
        internal override IDragBehavior CreateBarItemDragBehavior(IGraphicsItem graphicsItem)
        {
            // Only main buttons and separators can be dragged. Sub-buttons, the overflow indicator
            // and other graphics items return null.
            if ((graphicsItem is ButtonBarButtonGraphicsItem) || (graphicsItem is ButtonBarSeparatorGraphicsItem))
            {
                return new ButtonBarItemDragBehavior(this);
            }

            return null;
        }

        internal override void InitialiseControl()
        {
            // Order matters: items are sorted by Index and buttons initialised before the attached
            // control is chosen. The reset snapshot is then taken from that settled state.
            base.InitialiseControl();

            Items.SortOnIndex();
            InitialiseButtons();

            InitialiseExternalControl();
            StoreResetState();
        }

        internal override void OnItemClicked(IGraphicsItem item)
        {
            // Separators and the overflow indicator give null here and raise nothing.
            ButtonBarButton button = item.Item as ButtonBarButton;
            if (button != null)
            {
                ButtonBarButtonEventArgs buttonEvent = new ButtonBarButtonEventArgs(button);

                // Layout always adds the main button's graphics item before the sub-button's.
                // Index 0 is therefore the main part, and any other graphics item of the button
                // counts as the sub-button.
                if (item == button.GraphicsItems[0])
                {
                    EventUtilities.FireEvent("ItemSelected", pItemSelected, this, buttonEvent);
                }
                else
                {
                    EventUtilities.FireEvent("SubItemSelected", pSubItemSelected, this, buttonEvent);
                }
            }
        }

        internal override void OnItemCold(IGraphicsItem item)
        {
            base.OnItemCold(item);
            
            // Hover events are suppressed in the designer. The base class still performs its own
            // cold handling first.
            if (item.Item is ButtonBarButton && DesignMode == false)
            {
                ButtonBarButtonEventArgs buttonEvent = new ButtonBarButtonEventArgs((ButtonBarButton)(item.Item));
                EventUtilities.FireEvent("ItemCold", pItemCold, this, buttonEvent);
            }
        }
        
        internal override void OnItemHot(IGraphicsItem item)
        {
            base.OnItemHot(item);
            
            if (item.Item is ButtonBarButton && DesignMode == false)
            {
                ButtonBarButtonEventArgs buttonEvent = new ButtonBarButtonEventArgs((ButtonBarButton)(item.Item));

                EventUtilities.FireEvent("ItemHot", pItemHot, this, buttonEvent);
            }
        }
        
        /// <summary>
        /// Has an empty body, so the call made from ProcessGroupedButtonChecked has no effect in
        /// this class.
        /// </summary>
        internal override void OnSelectedItemChanged(BarItem oldItem, BarItem newItem)
        {
        }
        
        internal override List<Type> GetResetTypes()
        {
            List<Type> list = base.GetResetTypes();
            // Appends the types of the two extra values in the same order OnSaveConfiguration
            // appends the values: TextOptions first, then SmallImages.
            list.Add(typeof(ButtonBarTextOptions));
            list.Add(typeof(bool)); // For the "Small image" property
            return list;
        }

        internal override void OnSaveConfiguration(ConfigurationInformation configuration)
        {
            base.OnSaveConfiguration(configuration);
            // The order must stay in step with OnLoadConfiguration, which reads these values back
            // by fixed positions 0 and 1.
            configuration.Items.Add(TextOptions);
            configuration.Items.Add(SmallImages);
        }

        internal override void OnLoadConfiguration(ConfigurationInformation configuration)
        {
            base.OnLoadConfiguration(configuration);

            // The casts throw if the stored values have other types. Each setter triggers a
            // layout, and the SmallImages setter also refreshes button images.
            TextOptions = (ButtonBarTextOptions)(configuration.Items[0]);
            SmallImages = (bool)(configuration.Items[1]);
        }

        internal void ProcessBarButtonCheckedChanged(ButtonBarButton button)
        {
            // Cursor.Position is in screen coordinates, so it is converted into this control's
            // client space to compare with graphics item bounds.
            Point cursorPosition = PointToClient(Cursor.Position);
            bool cursorInButton = false;

            foreach (IGraphicsItem graphicsItem in button.GraphicsItems)
            {
                // The cursor counts as inside the button when it is over any of the button's
                // graphics items, the main part or the sub-button.
                cursorInButton = cursorInButton | graphicsItem.Bounds.Contains(cursorPosition);
            }

            if (DesignMode == true)
            {
                // In the designer the cursor is always treated as outside, so graphics items only
                // settle in the Checked or Cold state.
                cursorInButton = false;
            }

            foreach (IGraphicsItem graphicsItem in button.GraphicsItems)
            {
                ControlSurfaceState state = ControlSurfaceState.Cold;
                // Inside and checked gives Pressed. Inside and unchecked gives Hot for the part
                // under the cursor and Active for the other part; for example, hovering the
                // sub-button of an unchecked button makes the main part Active. Outside gives
                // Checked when checked and Cold when not.
                if (cursorInButton == true)
                {
                    if (button.Checked == true)
                    {
                        state = ControlSurfaceState.Pressed;
                    }
                    else
                    {
                        state = graphicsItem.Bounds.Contains(cursorPosition) ? ControlSurfaceState.Hot : ControlSurfaceState.Active;
                    }
                }
                else
                {
                    if (button.Checked == true)
                    {
                        state = ControlSurfaceState.Checked;
                    }
                    else
                    {
                        state = ControlSurfaceState.Cold;
                    }
                }

                // Every graphics item of a button must implement IControlSurfaceItemContainer, or
                // this cast throws.
                IControlSurfaceItemContainer cont = (IControlSurfaceItemContainer)graphicsItem;
                foreach (ControlSurfaceItemColor csic in cont.ControlSurfaceItemColors)
                {
                    // Each colour set of the graphics item, foreground and background, moves
                    // towards the new state.
                    TransitionControlSurfaceColour(graphicsItem, csic, state);
                }
            }
            
            foreach (IGraphicsItem graphicsItem in button.GraphicsItems)
            {
                // Runs after all colour transitions have started, and passes the checked flag to
                // the move transition.
                TransitionMove(graphicsItem, button.Checked); //Move the ButtonBarButtonGraphicItem
            }
        }

        internal void ProcessGroupedButtonChecked(string groupIdentifier, ButtonBarItem checkedItem)
        {
            // Gives radio-style behaviour: every other checked button with the same
            // CheckGroupIdentifier is unchecked, so at most one stays checked per group.
            foreach (ButtonBarItem item in pItems)
            {
                ButtonBarButton button = item as ButtonBarButton;
                // checkedItem itself is skipped, so it keeps its new checked state.
                if (button != null && button.CheckGroupIdentifier == groupIdentifier && item != checkedItem && button.Checked == true)
                {
                    button.SetChecked(false);
                    OnSelectedItemChanged(button, checkedItem); //Indicate that button and checkedItem have changed
                }
            }
        }


        internal void ProcessAttachedControlVisibility(ButtonBarButton button)
        {
            // In design mode this runs even for a button with no Control, which hides the current
            // control. At run time a button without a Control leaves the current one visible.
            if (DesignMode == true || button.Control != null)
            {
                // Nothing happens when the button's control is already the current one, so
                // repeated clicks do not flicker it.
                if (pCurrentExternalControl != button.Control)
                {
                    if (button.Control != null)
                    {
                        // The z-order is updated before Show so the newly shown control comes out
                        // on top.
                        UpdateExternalControlZOrder(button.Control);
                        button.Control.Show();
                    }

                    // The previous control is only hidden while it is still alive. A disposed
                    // control is simply forgotten.
                    if (pCurrentExternalControl != null && !pCurrentExternalControl.IsDisposed && !pCurrentExternalControl.Disposing)
                    {
                        pCurrentExternalControl.Hide();
                    }

                    pCurrentExternalControl = button.Control;
                }
            }
        }

        internal override void OnImageListChanged()
        {
            // Images are refreshed from the changed list before layout measures them.
            UpdateButtonImages();
            PerformLayout();
        }

        internal void InitialiseExternalControl()
        {
            // In design mode as well as at run time, exactly one attached control ends up shown,
            // or none when no suitable button exists. All other buttons' attached controls are
            // hidden.
            ButtonBarButton firstVisibleEnabledButtonWithControl = GetFirstVisibleEnabledButtonWithControl();

            //Show the attached control attached the first visible enabled panel and hide all controls attached to panels that are not visible
            foreach (ButtonBarItem item in Items)
            {
                ButtonBarButton button = item as ButtonBarButton;
                if (button != null && button.Control != null)
                {
                    // The chosen button may be a group's checked button without its own Control.
                    // In that case no button matches, and every attached control is hidden.
                    if (button == firstVisibleEnabledButtonWithControl)
                    {
                        UpdateExternalControlZOrder(button.Control);
                        button.Control.Show();
                        pCurrentExternalControl = button.Control;
                    }
                    else
                    {
                        button.Control.Hide();
                    }
                }
            }
        }

        internal void ResetButtonBar()
        {
            // The two properties are restored first. Each setter performs its own layout before
            // layout is suspended below.
            TextOptions = pTextOptionsResetValue;
            SmallImages = pSmallImagesResetValue;
            try
            {
                // Suspended so that removing and re-adding separators does not lay out on every
                // collection change.
                SuspendLayout();
                // Separators are not matched by identity. All of them are removed and recreated
                // from the reset snapshot under their saved names, while buttons are kept.
                RemoveAllSeparators();

                AddSeparators();
                foreach (BarItemResetState resetState in ButtonBarResetStates)
                {
                    // Matched by Name. Items added after the snapshot keep their current index and
                    // visibility, and snapshot names with no matching item are skipped.
                    ButtonBarItem item = Items.Find(resetState.Name);
                    if (item != null)
                    {
                        item.Index = resetState.Index;
                        item.Visible = resetState.Visible;
                    }
                }
            }
            finally
            {
                // ResumeLayout(false) skips the pending layout, and the explicit PerformLayout
                // then runs exactly one pass with the restored state.
                ResumeLayout(false);
                PerformLayout();
            }
        }
        #endregion

        #region "Private Properties"

        private int MenuIndicatorWidth
        {
            get
            {
                // The menu indicator is always 9 pixels wide, whatever the style.
                return 9;
            }
        }

        private int SubButtonWidth
        {
            get
            {
                // The indicator with a gutter on each side. For example, a visualiser gutter of 3
                // gives 3 + 9 + 3 = 15 pixels.
                return pVisualiser.ButtonGutter + MenuIndicatorWidth + pVisualiser.ButtonGutter;
            }
        }

        #endregion

        #region "Private Methods"

        private void OnItemsChanged(object sender, BarItemCollectionChangedEventArgs args)
        {
            if (Initialised == true)
            {
                // A change of Checked does not affect sizes, so repainting is enough. Any other
                // property change can move items and needs a full layout.
                if (args.Property == "Checked")
                {
                    Invalidate(); //Repaint the ButtonBar
                }
                else
                {
                    PerformLayout();
                }
            }
        }

        private void LayoutButtonBar()
        {
            //Calculate how many items are too big to fit on the buttonbar
            int numberOfOverflowButtons = 0;

            //Reset
            pOverflowMenu = null;
            // The overflow menu was dropped above and the bar's graphics items are cleared here.
            // Nothing from the previous layout survives, except graphics items of items that are
            // no longer visible.
            GraphicsItems.Clear();
            // Sorting by Index first means placement order, overflow order and drop indices all
            // follow each item's Index.
            Items.SortOnIndex();
            GetVisibleItems();

            bool atLeastOneSubButton;
            bool atLeastOneMenuIndicator;
            // Scans all Items, including hidden ones, so the space reserved for sub-buttons and
            // indicators does not change when items are hidden.
            GetBarMenuIndicatorData(out atLeastOneSubButton, out atLeastOneMenuIndicator);

            int buttonBarMenuIndicatorWidth = 0;
            // A sub-button column takes precedence: when both kinds exist, the wider
            // SubButtonWidth is reserved instead of just MenuIndicatorWidth.
            if (atLeastOneSubButton == true)
            {
                buttonBarMenuIndicatorWidth += SubButtonWidth;
            }
            else if (atLeastOneMenuIndicator == true)
            {
                buttonBarMenuIndicatorWidth += MenuIndicatorWidth;
            }

            // Both maximums cover visible buttons only. Separators do not count, and with no
            // buttons both are 0.
            int buttonMaxHeight = CalculateMaximumButtonHeight();
            int buttonMaxWidthWithoutSub = CalculateMaximumButtonWidthWithoutSub();

            int buttonMaxWidth = buttonMaxWidthWithoutSub + buttonBarMenuIndicatorWidth;

            // A bar with no buttons still gets 16-pixel-high separators and indicator.
            if (buttonMaxHeight == 0)
            {
                buttonMaxHeight = 16;
            }

            // Only the cross-axis size is fitted: Height for a horizontal bar, Width for a
            // vertical one. The length along the flow axis is left to the container.
            if (AutoFit == true)
            {
                if (Orientation == ButtonBarOrientation.Horizontal)
                {
                    SetBarHeight(buttonMaxHeight);
                }
                else
                {
                    SetBarWidth(buttonMaxWidth);
                }
            }

            // The area inside Padding. For example, a 350x25 bar with Padding 2 on every side
            // gives (2, 2, 346, 21).
            pButtonBarBounds = new Rectangle(Padding.Left, Padding.Top, Width - Padding.Horizontal, Height - Padding.Vertical);
            pButtonBarVisible = DrawingUtilities.Visible(ButtonBarBounds);

            if (pButtonBarVisible == true)
            {
                int currentX = 0; //Where the next button will start
                int currentY = 0; //Where the next button will start
                bool overflow = false;
                bool startupOverflow = false;

                if (Orientation == ButtonBarOrientation.Horizontal)
                {
                    // Along the flow axis, the first item is inset by ButtonSpacing. Across it,
                    // the item is inset by the visualiser's TopGutter.
                    currentX = ButtonBarBounds.Left + pVisualiser.ButtonSpacing;
                    currentY = ButtonBarBounds.Top + pVisualiser.TopGutter;
                }
                else
                {
                    currentX = ButtonBarBounds.Left + pVisualiser.TopGutter;
                    currentY = ButtonBarBounds.Top + pVisualiser.ButtonSpacing;
                }

                // Reset before placement and then counted up for each item actually put on the
                // bar.
                pNumberOfVisibleItems = 0;
                for (int i = 0; i < pVisibleItems.Count; i++)
                {
                    ButtonBarItem item = pVisibleItems[i];
                    IGraphicsItem graphicsItem = null;
                    IGraphicsItem subGraphicsItem = null;
                    ButtonBarButton button = item as ButtonBarButton;

                    // Clears the item's old graphics items, because LayoutButton and
                    // LayoutSeparator add new ones to the item.
                    item.ClearGraphicsItems(); //Will rebuild the GraphicsItems for the item

                    // Once overflow has started, later items are not measured at all and go
                    // straight to the overflow branch.
                    if (overflow == false)
                    {
                        if (button != null)
                        {
                            // The main button is always laid out first, and its bounds decide
                            // where the sub-button goes.
                            ButtonBarButtonGraphicsItem buttonGraphicsItem = LayoutButton(atLeastOneSubButton, atLeastOneMenuIndicator, currentX, currentY, buttonMaxHeight, buttonMaxWidthWithoutSub, button);
                            if (button.SubButton == true)
                            {
                                subGraphicsItem = LayoutSubButton(button, buttonGraphicsItem);
                            }

                            graphicsItem = buttonGraphicsItem;
                        }
                        else
                        {
                            graphicsItem = LayoutSeparator(currentX, currentY, buttonMaxWidth, buttonMaxHeight, (ButtonBarSeparator)(item));
                        }

                        // The check uses the just-built bounds, including the sub-button, so a
                        // button that would run past the limit is rejected as a whole.
                        startupOverflow = MustStartOverflow(currentX, currentY, buttonMaxHeight, i, graphicsItem, subGraphicsItem);
                        if (startupOverflow == true)
                        {
                            // A rejected item must not keep bounds on the bar. Otherwise hit
                            // testing and GetItemBounds would still find it there.
                            item.ClearGraphicsItems();
                        }
                    }

                    if ((overflow == false) && (startupOverflow == false)) //Handle normal button/separator
                    {
                        pNumberOfVisibleItems++;

                        GraphicsItems.Add(graphicsItem);
                        if (subGraphicsItem != null)
                        {
                            GraphicsItems.Add(subGraphicsItem);
                        }
                        // Advances the position by the item's size plus ButtonSpacing, ready for
                        // the next item.
                        MoveCurrentXAndY(graphicsItem, subGraphicsItem, ref currentX, ref currentY);
                    }
                    else
                    {
                        // A separator that hits the limit before any button has overflowed is
                        // dropped: it is neither placed nor listed, and overflow does not start.
                        // Any other item starts the overflow, and every item after it goes to the
                        // menu.
                        if ((numberOfOverflowButtons > 0) || !(item is ButtonBarSeparator))
                        {
                            if (overflow == false)
                            {
                                // The overflow indicator is added only once, for the first
                                // overflowed item, at the position where that item would have
                                // gone, unless the visualiser pins it to the end.
                                graphicsItem = LayoutOverflowIndicator(buttonMaxWidth, buttonMaxHeight, currentX, currentY);
                                GraphicsItems.Add(graphicsItem);
                            }

                            AddItemToOverflowMenu(item);

                            numberOfOverflowButtons++;
                            overflow = true;
                        }
                    }
                }

                // Added after every visible layout, so the overflow menu always exists afterwards
                // and ends with Configure, even when nothing overflowed.
                AddConfigureItemToOverflowMenu();
            }
        }

        private void MoveCurrentXAndY(IGraphicsItem graphicsItem, IGraphicsItem subGraphicsItem, ref int currentX, ref int currentY)
        {
            if (Orientation == ButtonBarOrientation.Horizontal)
            {
                // In a horizontal bar, the sub-button sits to the right of the button and adds to
                // the advance. In a vertical bar it sits beside the button, so only the button's
                // height counts.
                currentX += graphicsItem.Bounds.Width;
            }
            else
            {
                currentY += graphicsItem.Bounds.Height;
            }

            if ((subGraphicsItem != null) && (Orientation == ButtonBarOrientation.Horizontal))
            {
                currentX += subGraphicsItem.Bounds.Width;
            }

            if (Orientation == ButtonBarOrientation.Horizontal)
            {
                currentX += pVisualiser.ButtonSpacing;
            }
            else
            {
                currentY += pVisualiser.ButtonSpacing;
            }
        }

        private void GetVisibleItems()
        {
            pVisibleItems.Clear();

            foreach (ButtonBarItem item in Items)
            {
                // In the designer, hidden items are laid out too, so they stay visible and
                // selectable there.
                if ((item.Visible == true) || (DesignMode))
                {
                    pVisibleItems.Add(item);
                }
            }
        }

        private void GetBarMenuIndicatorData(out bool atLeastOneSubButton, out bool atLeastOneMenuIndicator)
        {
            atLeastOneSubButton = false;
            atLeastOneMenuIndicator = false;

            foreach (ButtonBarItem item in pItems)
            {
                ButtonBarButton button = item as ButtonBarButton;
                if (button != null)
                {
                    // The flags only ever turn on. One button of each kind is enough to change the
                    // layout of every button.
                    atLeastOneSubButton |= button.SubButton;
                    atLeastOneMenuIndicator |= button.ShowMenuIndicator;
                }
            }
        }

        private bool MustStartOverflow(int currentX, int currentY, int buttonMaxHeight, int index, IGraphicsItem graphicsItem, IGraphicsItem subGraphicsItem)
        {
            bool overflowResult = false;

            if (Orientation == ButtonBarOrientation.Horizontal)
            {
                // The limit leaves room for the overflow indicator plus spacing unless the item is
                // the last one in Items. For example, with width 200, indicator 12 and spacing 2,
                // the limit is 200 - 14 - 2 = 184. A 40-pixel button at x = 150 reaches 190, which
                // is at or past 184, so it overflows.
                int lastPixel = ButtonBarBounds.Width - ((index < (Items.Count - 1)) ? pVisualiser.ButtonOverflowIndicatorDimension + pVisualiser.ButtonSpacing : 0) - pVisualiser.ButtonSpacing;
                
                int totalButtonGraphicItemsWidth = CalculateTotalButtonGraphicItemsWidth(graphicsItem, subGraphicsItem);
                overflowResult = (currentX + totalButtonGraphicItemsWidth) >= lastPixel;
            }
            else
            {
                int lastPixel = ButtonBarBounds.Height - ((index < (Items.Count - 1)) ? pVisualiser.ButtonOverflowIndicatorDimension + pVisualiser.ButtonSpacing : 0) - pVisualiser.ButtonSpacing;
                // Vertical check: only the button's height counts, because a sub-button sits
                // beside it and adds no height.
                overflowResult = (currentY + graphicsItem.Bounds.Height) >= lastPixel;
            }

            return overflowResult;
        }

        /// <summary>
        /// The space a button takes along a horizontal bar: the main part plus its sub-button, if
        /// it has one.
        /// </summary>
        private static int CalculateTotalButtonGraphicItemsWidth(IGraphicsItem graphicsItem, IGraphicsItem subGraphicsItem)
        {
            int totalWidth;

            Rectangle bounds = graphicsItem.Bounds;

            totalWidth = bounds.Width;
            if (subGraphicsItem != null)
            {
                totalWidth += subGraphicsItem.Bounds.Width;
            }

            return totalWidth;
        }

        /// <summary>
        /// The buttons in a different order have different regions
        /// Image.AboveText case
        /// +------------+
        /// | { Image }  |
        /// | { Text }   |
        /// +------------+
        ///
        /// Text.AboveImage case
        /// +------------+
        /// | { Text }   |
        /// | { Image }  |
        /// +------------+
        ///
        /// Image.BeforeText case
        /// +------------+
        /// | { Image,    |
        /// |   Text }  |
        /// +------------+
        /// 
        /// Text.BeforeImage case
        /// +------------+
        /// | { Text    |
        /// |   Image } |
        /// +------------+
        /// 
        /// Overlay case
        /// +------------+
        /// |  { Text    |
        /// |     Image } |
        /// +------------+
        /// </summary>
        private ButtonBarButtonGraphicsItem LayoutButton(bool atLeastOneSubButton, bool atLeastOneMenuIndicator, int currentX, int currentY, int buttonMaxHeight, int buttonMaxWidthWithoutMenuOrSub, ButtonBarButton button)
        {
            #region Calculate the image size
            // Includes the expansion margin when Animate is on, so the layout slot can hold the
            // enlarged image.
            Size imageExpandedSize = CalculateImageExpandedSize(button);

            int imageHeight = imageExpandedSize.Height;
            int imageWidth = imageExpandedSize.Width;
            #endregion

            #region Calculate the text size
            // The height is measured from the single character "X", so every labelled button in
            // the same font gets the same text height. An empty label counts as 0.
            int textHeight = (button.ButtonLabel == "") ? 0 : LayoutUtility.GetTextHeight(button.Font, "X", this);
            int textWidth = (button.ButtonLabel == "") ? 0 : LayoutUtility.GetTextSize(button.Font, button.ButtonLabel, this).Width;
            #endregion

            #region Calculate button size
            // Calculate the width of the button, not taking into account the gutters
            int buttonWidthWithoutGutter = (Orientation == ButtonBarOrientation.Horizontal) ? CalculateButtonWidthWithoutSubButton(button) : buttonMaxWidthWithoutMenuOrSub;

            // Calculate the height of the button, not taking into account the gutters
            int buttonHeightWithoutGutter = (Orientation == ButtonBarOrientation.Vertical) ? CalculateButtonHeight(button) : buttonMaxHeight;

            // In a fixed-size vertical bar without sub-buttons,
            // CalculateButtonWidthWithoutSubButton took off a sub-button column, and this adds it
            // back. With menu indicators, it adds back only what AdjustButtonBounds will not add.
            // For example, with gutter 3: +15 normally, or +15 - (9 + 4) = +2 with indicators.
            if ((AutoFit == false) && ((Orientation == ButtonBarOrientation.Vertical) && (atLeastOneSubButton == false)))
            {
                if (atLeastOneMenuIndicator == false)
                {
                    buttonWidthWithoutGutter += SubButtonWidth;
                }
                else
                {
                    buttonWidthWithoutGutter += SubButtonWidth - (MenuIndicatorWidth + pInternalSpacing);
                }
            }

            // The content width between the two gutters. The stacked and overlay layouts centre
            // within this width.
            int buttonWidth = buttonWidthWithoutGutter - (2 * pVisualiser.ButtonGutter);
            Rectangle buttonBounds = new Rectangle(currentX, currentY, buttonWidthWithoutGutter, buttonHeightWithoutGutter);
            #endregion

            #region Calculate layout

            Rectangle textBounds = Rectangle.Empty;
            Rectangle imageBounds = Rectangle.Empty;

            if ((AutoFit == false) && (Orientation == ButtonBarOrientation.Vertical))
            {
                // In a fixed-size vertical bar, the text width comes from the space left over
                // rather than from measurement, so long labels are confined to the button.
                textWidth = CalculateTextWidth(button, buttonWidth, imageWidth);
            }

            // Each case sets textBounds and imageBounds through ref parameters. A relation not
            // listed here leaves both empty.
            switch (button.TextImageRelation)
            {
                case TextImageRelation.Overlay:
                    {
                        LayoutButtonImageOverlay(currentX, currentY, button, imageHeight, imageWidth, textHeight, textWidth, buttonWidthWithoutGutter, buttonHeightWithoutGutter, ref textBounds, ref imageBounds);
                        break;
                    }
                case TextImageRelation.ImageAboveText:
                    {
                        LayoutButtonImageAboveText(currentX, currentY, button, imageHeight, imageWidth, textHeight, textWidth, buttonWidth, buttonHeightWithoutGutter, ref textBounds, ref imageBounds);
                        break;
                    }
                case TextImageRelation.TextAboveImage:
                    {
                        LayoutButtonTextAboveImage(currentX, currentY, button, imageHeight, imageWidth, textHeight, textWidth, buttonWidth, buttonHeightWithoutGutter, ref textBounds, ref imageBounds);
                        break;
                    }
                case TextImageRelation.ImageBeforeText:
                    {
                        LayoutButtonImageBeforeText(currentX, currentY, buttonHeightWithoutGutter, button, imageHeight, imageWidth, textHeight, textWidth, ref textBounds, ref imageBounds);
                        break;
                    }
                case TextImageRelation.TextBeforeImage:
                    {
                        LayoutButtonTextBeforeImage(currentX, currentY, buttonWidthWithoutGutter, buttonHeightWithoutGutter, button, imageHeight, imageWidth, textHeight, textWidth, ref textBounds, ref imageBounds);
                        break;
                    }
            }
            #endregion

            #region Create ControlSurfaceItemColours

            // Each button's own ForeColor and BackColor serve as the cold colours, and the bar's
            // colours serve for the other states. A checked button starts in the Checked state so
            // it is drawn checked straight after layout.
            ControlSurfaceItemColor graphicColor = new ControlSurfaceItemColor(button.ForeColor, ActiveForeColor, HotForeColor, PressedForeColor, CheckedForeColor, button.Checked ? ControlSurfaceState.Checked : ControlSurfaceState.Cold);
            ControlSurfaceItemColor backgroundColor = new ControlSurfaceItemColor(button.BackColor, ActiveBackColor, HotBackColor, PressedBackColor, CheckedBackColor, button.Checked ? ControlSurfaceState.Checked : ControlSurfaceState.Cold);

            #endregion

            #region Adjust the image bounds for the expansion effect
            if (button.ItemImage != null)
            {
                // The slot may include the animation expansion. The image is centred in it at its
                // real size, leaving room to grow evenly on all sides.
                imageBounds = LayoutUtility.LayoutItem(ContentAlignment.MiddleCenter, button.ItemImage.Size, imageBounds);
            }
            #endregion

            #region Adjust button bounds by adding a submenu indicator for vertical menus and a menu indicator for buttons that have a dropdown

            Rectangle menuIndicatorRectangle;

            // Widens the button for menu indicators and the sub-button column, and returns the
            // indicator rectangle. This happens after text and image placement, so the content
            // keeps its position.
            buttonBounds = AdjustButtonBounds(atLeastOneSubButton, atLeastOneMenuIndicator, buttonWidth, button, buttonBounds, out menuIndicatorRectangle);

            #endregion

            #region Create ButtonBarButtonGraphicsItem
            ButtonBarButtonGraphicsItem graphicsItem = new ButtonBarButtonGraphicsItem(this,
                                                                                        graphicColor,
                                                                                        backgroundColor,
                                                                                        imageBounds,
                                                                                        textBounds,
                                                                                        menuIndicatorRectangle,
                                                                                        button,
                                                                                        buttonBounds);
            // The button owns its graphics items. Adding the main part here, before
            // LayoutSubButton adds the sub-button, is what makes GraphicsItems[0] the main part.
            button.AddGraphicsItem(graphicsItem);
            #endregion
            return graphicsItem;
        }

        private int CalculateTextWidth(ButtonBarButton button, int buttonWidthWithoutGutter, int imageWidth)
        {
            int textWidth = 0;
            switch (button.TextImageRelation)
            {
                case TextImageRelation.Overlay:
                    {
                        textWidth = buttonWidthWithoutGutter;
                        break;
                    }
                case TextImageRelation.ImageAboveText:
                    {
                        textWidth = buttonWidthWithoutGutter;
                        break;
                    }
                case TextImageRelation.TextAboveImage:
                    {
                        textWidth = buttonWidthWithoutGutter;
                        break;
                    }
                case TextImageRelation.ImageBeforeText:
                    {
                        // In the side-by-side layouts, the image and the gap after it come out of
                        // the width. The gap is counted only when there is an image.
                        textWidth = buttonWidthWithoutGutter - (((imageWidth > 0) ? pInternalSpacing : 0) + imageWidth);
                        break;
                    }
                case TextImageRelation.TextBeforeImage:
                    {
                        textWidth = buttonWidthWithoutGutter - (((imageWidth > 0) ? pInternalSpacing : 0) + imageWidth);
                        break;
                    }
            }

            // A narrow button or a large image can make the result negative, so it is clamped to
            // 0.
            if (textWidth < 0)
            {
                textWidth = 0;
            }

            return textWidth;
        }

        private Rectangle AdjustButtonBounds(bool atLeastOneSubButton, bool atLeastOneMenuIndicator, int buttonWidthWithoutGutter, ButtonBarButton button, Rectangle bounds, out Rectangle menuIndicatorRectangle)
        {
            Rectangle buttonBounds = bounds;

            menuIndicatorRectangle = Rectangle.Empty;

            if (Orientation == ButtonBarOrientation.Vertical)
            {
                // In a vertical bar with sub-buttons, buttons without one are widened across the
                // sub-button column, so all rows end at the same right edge.
                if (atLeastOneSubButton == true)
                {
                    if (button.SubButton == false)
                    {
                        if (button.ShowMenuIndicator == true)
                        {
                            // When the indicator branch below will add indicator width and
                            // spacing, only the rest of the sub-button column is added here, to
                            // avoid counting the indicator twice.
                            buttonBounds = new Rectangle(buttonBounds.Left, buttonBounds.Top, buttonBounds.Width + SubButtonWidth - MenuIndicatorWidth - pInternalSpacing, buttonBounds.Height);
                        }
                        else
                        {
                            buttonBounds = new Rectangle(buttonBounds.Left, buttonBounds.Top, buttonBounds.Width + SubButtonWidth, buttonBounds.Height);
                        }
                    }
                }
                else if ((atLeastOneMenuIndicator == true) && (button.ShowMenuIndicator == false))
                {
                    // Shifting so we leave place for the menu indicator
                    buttonBounds = new Rectangle(buttonBounds.Left, buttonBounds.Top, buttonBounds.Width + pInternalSpacing + MenuIndicatorWidth, buttonBounds.Height);                        
                }
            }

            // This applies in both orientations. The indicator takes the 9 pixels just inside the
            // right gutter. For example, a 60-wide button at x = 10 with spacing 4 and gutter 3
            // becomes 73 wide, and its indicator starts at 83 - 3 - 9 = 71.
            if ((button.SubButton == false) && (button.ShowMenuIndicator == true))
            {
                buttonBounds = new Rectangle(buttonBounds.Left, buttonBounds.Top, buttonBounds.Width + pInternalSpacing + MenuIndicatorWidth, buttonBounds.Height);
                menuIndicatorRectangle = new Rectangle(buttonBounds.Right - pVisualiser.ButtonGutter - MenuIndicatorWidth, buttonBounds.Top, MenuIndicatorWidth, buttonBounds.Height);
            }

            return buttonBounds;
        }

        private ButtonBarSubButtonGraphicsItem LayoutSubButton(ButtonBarButton button, ButtonBarButtonGraphicsItem graphicsItem)
        {
            #region Calculate bounds
            // Placed directly against the right edge of the main button, with the same height and
            // SubButtonWidth as its width.
            Rectangle subButtonBounds = new Rectangle(graphicsItem.Bounds.Right, graphicsItem.Bounds.Top, SubButtonWidth, graphicsItem.Bounds.Height);
            #endregion

            #region Create ControlSurfaceItemColours

            // Colour sets built like the main button's, so both parts start in the same state.
            ControlSurfaceItemColor subButtonForeColor = new ControlSurfaceItemColor(button.ForeColor, ActiveForeColor, HotForeColor, PressedForeColor, CheckedForeColor, button.Checked ? ControlSurfaceState.Checked : ControlSurfaceState.Cold);
            ControlSurfaceItemColor subButtonBackColor = new ControlSurfaceItemColor(button.BackColor, ActiveBackColor, HotBackColor, PressedBackColor, CheckedBackColor, button.Checked ? ControlSurfaceState.Checked : ControlSurfaceState.Cold);
            #endregion

            #region Create ButtonBarSubButtonGraphicsItem
            ButtonBarSubButtonGraphicsItem subGraphicsItem = new ButtonBarSubButtonGraphicsItem(this, subButtonForeColor, subButtonBackColor, button, subButtonBounds);
            button.AddGraphicsItem(subGraphicsItem);
            #endregion
            return subGraphicsItem;
        }

        private IGraphicsItem LayoutSeparator(int currentX, int currentY, int buttonWidth, int buttonHeight, ButtonBarSeparator separator)
        {
            Rectangle separatorBounds;

            if (Orientation == ButtonBarOrientation.Horizontal)
            {
                // Horizontal separators are SeparatorDimension wide and as tall as the buttons.
                // Vertical ones are as wide as the widest button, including the indicator column,
                // and SeparatorDimension tall.
                separatorBounds = new Rectangle(currentX, currentY, Visualiser.SeparatorDimension, buttonHeight);
            }
            else
            {
                separatorBounds = new Rectangle(currentX, currentY, buttonWidth, Visualiser.SeparatorDimension);
            }

            ButtonBarSeparatorGraphicsItem separatorGraphicsItem = new ButtonBarSeparatorGraphicsItem(this, separator, separatorBounds);
            separator.AddGraphicsItem(separatorGraphicsItem);
            return separatorGraphicsItem;
        }

        private IGraphicsItem LayoutOverflowIndicator(int buttonWidth, int buttonHeight, int currentX, int currentY)
        {
            Rectangle indicatorBounds = Rectangle.Empty;


            if (Orientation == ButtonBarOrientation.Horizontal)
            {
                int lastButtonPixel = 0;

                // The visualiser decides whether the indicator is pinned to the far end of the bar
                // or placed where the first overflowing item would have gone. For example, with
                // Right 202, indicator 12 and spacing 2, the pinned x is 188.
                if (pVisualiser.OverflowIndicatorAtEnd)
                {
                    lastButtonPixel = ButtonBarBounds.Right - Visualiser.ButtonOverflowIndicatorDimension - pVisualiser.ButtonSpacing;
                }
                else
                {
                    lastButtonPixel = currentX;
                }

                indicatorBounds = new Rectangle(lastButtonPixel, ButtonBarBounds.Top + Visualiser.TopGutter, Visualiser.ButtonOverflowIndicatorDimension, buttonHeight);
            }
            else
            {
                int lastButtonPixel = 0;

                if (pVisualiser.OverflowIndicatorAtEnd)
                {
                    lastButtonPixel = ButtonBarBounds.Bottom - Visualiser.ButtonOverflowIndicatorDimension - pVisualiser.ButtonSpacing;
                }
                else
                {
                    lastButtonPixel = currentY;
                }

                indicatorBounds = new Rectangle(ButtonBarBounds.Left + pVisualiser.TopGutter, lastButtonPixel, buttonWidth, Visualiser.ButtonOverflowIndicatorDimension);
            }

            // The indicator uses the bar-level ForeColor and ButtonBackColor, and starts Cold
            // because it has no checked state.
            ControlSurfaceItemColor graphicColor = new ControlSurfaceItemColor(ForeColor, ActiveForeColor, HotForeColor, PressedForeColor, CheckedForeColor, ControlSurfaceState.Cold);
            ControlSurfaceItemColor backgroundColor = new ControlSurfaceItemColor(ButtonBackColor, ActiveBackColor, HotBackColor, PressedBackColor, CheckedBackColor, ControlSurfaceState.Cold);

            return new ButtonBarOverflowIndicatorGraphicsItem(this, graphicColor, backgroundColor, indicatorBounds);
        }

        private void AddItemToOverflowMenu(ButtonBarItem item)
        {
            // The menu is created lazily by whichever of the two adding methods runs first after a
            // layout.
            if (OverflowMenu == null)
            {
                CreateOverflowMenu();
            }

            if (item is ButtonBarButton)
            {
                ButtonBarButton button = (ButtonBarButton)item;
                // Hidden buttons, which only reach layout in the designer, get no menu entry.
                if (button.Visible == true)
                {
                    ToolStripMenuItem menu = new ToolStripMenuItem();
                    menu.CheckOnClick = false;
                    // The button's own dropdown becomes a submenu of the entry, so dropdown
                    // buttons keep their menu while in overflow.
                    menu.DropDown = button.Menu;
                    menu.Text = button.MenuLabel;
                    menu.Image = button.ItemImage;
                    menu.Tag = item;
                    // Disabled buttons stay clickable in the designer so they can still be
                    // selected.
                    menu.Enabled = button.Enabled || DesignMode;
                    menu.Click += OnOverflowMenuItemClicked;

                    OverflowMenu.Items.Add(menu);
                }
            }
            else
            {
                // A separator entry is added only when something is already listed and the
                // separator is not the last item in Items, so the menu never starts or ends with
                // one of these.
                if ((OverflowMenu.Items.Count > 0) && (LastItem(item) == false))
                {
                    ToolStripSeparator separator = new ToolStripSeparator();
                    OverflowMenu.Items.Add(separator);
                }
            }
        }

        private void AddConfigureItemToOverflowMenu()
        {
            if (OverflowMenu == null)
            {
                CreateOverflowMenu();
            }

            // A separator goes between the overflowed entries and Configure, but only when there
            // are overflowed entries.
            if (OverflowMenu.Items.Count > 0)
            {
                OverflowMenu.Items.Add(new ToolStripSeparator());
            }

            ToolStripMenuItem menuItem = new ToolStripMenuItem("Configure ...");
            menuItem.Click += OnConfigureMenuItemClicked;

            OverflowMenu.Items.Add(menuItem);
        }

        private void CreateOverflowMenu()
        {
            pOverflowMenu = new ContextMenuStrip();
            // Closed is hooked once, at creation, so it re-enables MouseUpEnableSwitch every time
            // this menu closes.
            pOverflowMenu.Closed += OnOverflowMenuClosed;
        }

        private bool LastItem(ButtonBarItem item)
        {
            // Position in the full Items collection, not among visible items. A hidden last item
            // can therefore make an earlier separator count as not last.
            return Items.IndexOf(item) == Items.Count - 1;
        }

        private void LayoutButtonImageOverlay(int currentX, int currentY, ButtonBarButton button, int imageHeight, int imageWidth, int textHeight, int textWidth, int buttonWidthWithoutGutter, int buttonHeightWithoutGutter, ref Rectangle textBounds, ref Rectangle imageBounds)
        {
            // The width passed in is the full button width, so both gutters are removed here
            // before centring. For example, width 60 and gutter 3 give 54; a 30-wide text then
            // starts at currentX + 3 + 12.
            int buttonWidthWithoutGutters = -pVisualiser.ButtonGutter + buttonWidthWithoutGutter - pVisualiser.ButtonGutter;

            textBounds = Rectangle.Empty;
            imageBounds = Rectangle.Empty;

            if (button.ButtonLabel != "") //The text is present
            {
                textBounds = new Rectangle(currentX + pVisualiser.ButtonGutter + ((buttonWidthWithoutGutters - textWidth) / 2), currentY + ((buttonHeightWithoutGutter - textHeight) / 2), textWidth, textHeight);
            }

            if (button.ItemImage != null) //The image is present
            {
                imageBounds = new Rectangle(currentX + pVisualiser.ButtonGutter + ((buttonWidthWithoutGutters - imageWidth) / 2), currentY + ((buttonHeightWithoutGutter - imageHeight) / 2), imageWidth, imageHeight);
            }
        }

        private void LayoutButtonTextBeforeImage(int currentX, int currentY, int buttonWidth, int buttonHeight, ButtonBarButton button, int imageHeight, int imageWidth, int textHeight, int textWidth, ref Rectangle textBounds, ref Rectangle imageBounds)
        {
            textBounds = Rectangle.Empty;
            imageBounds = Rectangle.Empty;

            if (button.ButtonLabel != "") //The text is present
            {
                // The text is placed at the left gutter and the image right-aligned against the
                // right gutter, both centred vertically in the full button height.
                textBounds = new Rectangle(currentX + pVisualiser.ButtonGutter, currentY + ((buttonHeight - textHeight) / 2), textWidth, textHeight);
            }

            if (button.ItemImage != null) //The image is present
            {
                imageBounds = new Rectangle(currentX + buttonWidth - pVisualiser.ButtonGutter - imageWidth, currentY + ((buttonHeight - imageHeight) / 2), imageWidth, imageHeight);
            }
        }

        private void LayoutButtonImageBeforeText(int currentX, int currentY, int buttonHeight, ButtonBarButton button, int imageHeight, int imageWidth, int textHeight, int textWidth, ref Rectangle textBounds, ref Rectangle imageBounds)
        {
            textBounds = Rectangle.Empty;
            imageBounds = Rectangle.Empty;

            if (button.ItemImage != null) //The image is present
            {
                // The image sits at the left gutter and the text follows it after
                // pInternalSpacing. Without an image, the text starts right at the gutter.
                imageBounds = new Rectangle(currentX + pVisualiser.ButtonGutter, currentY + ((buttonHeight - imageHeight) / 2), imageWidth, imageHeight);
            }

            if (button.ButtonLabel != "") //The text is present
            {
                int spacerWidth = imageWidth > 0 ? pInternalSpacing : 0;
                textBounds = new Rectangle(currentX + pVisualiser.ButtonGutter + (imageWidth + spacerWidth), currentY + ((buttonHeight - textHeight) / 2), textWidth, textHeight);
            }
        }

        private void LayoutButtonTextAboveImage(int currentX, int currentY, ButtonBarButton button, int imageHeight, int imageWidth, int textHeight, int textWidth, int buttonWidthWithoutGutter, int buttonHeight, ref Rectangle textBounds, ref Rectangle imageBounds)
        {
            textBounds = Rectangle.Empty;
            imageBounds = Rectangle.Empty;

            if (button.ButtonLabel != "") //The text is present
            {
                // Text hangs from the top gutter and the image sits on the bottom gutter, both
                // centred across the content width. Any extra height ends up between them.
                textBounds = new Rectangle(currentX + pVisualiser.ButtonGutter + ((buttonWidthWithoutGutter - textWidth) / 2), currentY + pVisualiser.ButtonGutter, textWidth, textHeight);
            }

            if (button.ItemImage != null) //The image is present
            {
                imageBounds = new Rectangle(currentX + pVisualiser.ButtonGutter + ((buttonWidthWithoutGutter - imageWidth) / 2), currentY + buttonHeight - pVisualiser.ButtonGutter - imageHeight, imageWidth, imageHeight);
            }
        }

        private void LayoutButtonImageAboveText(int currentX, int currentY, ButtonBarButton button, int imageHeight, int imageWidth, int textHeight, int textWidth, int buttonWidthWithoutGutter, int buttonHeight, ref Rectangle textBounds, ref Rectangle imageBounds)
        {
            textBounds = Rectangle.Empty;
            imageBounds = Rectangle.Empty;

            if (button.ItemImage != null) //The image is present
            {
                // The reverse of TextAboveImage: the image hangs from the top gutter and the text
                // sits on the bottom gutter.
                imageBounds = new Rectangle(currentX + pVisualiser.ButtonGutter + ((buttonWidthWithoutGutter - imageWidth) / 2), currentY + pVisualiser.ButtonGutter, imageWidth, imageHeight);
            }

            if (button.ButtonLabel != "") //The text is present
            {
                textBounds = new Rectangle(currentX + pVisualiser.ButtonGutter + ((buttonWidthWithoutGutter - textWidth) / 2), currentY + buttonHeight - pVisualiser.ButtonGutter - textHeight, textWidth, textHeight);
            }
        }

        /// <summary>
        /// Separators do not count. The result is 0 when there are no visible buttons, and
        /// LayoutButtonBar then falls back to 16.
        /// </summary>
        private int CalculateMaximumButtonHeight()
        {
            int maximum = 0;

            foreach (ButtonBarItem item in pVisibleItems)
            {
                ButtonBarButton button = item as ButtonBarButton;

                if (button != null)
                {
                    maximum = Math.Max(maximum, CalculateButtonHeight(button));
                }
            }

            return maximum;
        }

        private int CalculateMaximumButtonWidthWithoutSub()
        {
            int buttonMaxWidth = 0;

            foreach (ButtonBarItem item in pVisibleItems)
            {
                ButtonBarButton button = item as ButtonBarButton;

                if (button != null)
                {
                    buttonMaxWidth = Math.Max(buttonMaxWidth, CalculateButtonWidthWithoutSubButton(button));
                }
            }

            return buttonMaxWidth;
        }

        private void SetBarHeight(int buttonHeight)
        {
            // Counts buttons only, so a bar with nothing but separators gets the fixed fallback.
            // For example, with TopGutter 2, button height 22, BottomGutter 2 and no padding, the
            // bar becomes 26 high.
            if (GetNumberOfVisibleButtons() > 0)
            {
                int bestHeightForButtons = pVisualiser.TopGutter + buttonHeight + pVisualiser.BottomGutter;

                Height = Padding.Vertical + bestHeightForButtons;
            }
            else
            {
                // The fallback height when no buttons are visible: 24 pixels plus vertical
                // padding.
                Height = (Padding.Vertical + 24);
            }
        }

        private int GetNumberOfVisibleButtons()
        {
            int result = 0;

            foreach (ButtonBarItem item in VisibleItems)
            {
                if (item is ButtonBarButton)
                {
                    result++;
                }
            }

            return result;
        }

        private void SetBarWidth(int buttonWidth)
        {
            // Unlike SetBarHeight, any visible item, separators included, counts here. Only a
            // completely empty list gets the 45-pixel fallback.
            if (VisibleItems.Count == 0)
            {
                Width = Padding.Horizontal + 45;
            }
            else
            {
                // TopGutter and BottomGutter frame the button across the bar, which in a vertical
                // bar means its width.
                int bestWidthForButtons = pVisualiser.TopGutter + buttonWidth + pVisualiser.BottomGutter;

                Width = (Padding.Horizontal + bestWidthForButtons);
            }
        }

        private int CalculateButtonHeight(ButtonBarButton button)
        {
            int height = 0;

            //The height of a button is calculated depending on
            //a) whatever the button is autofitting or not
            //b) in which way we experience it, vertically or horizontally.
            if ((AutoFit == true) || (Orientation == ButtonBarOrientation.Vertical))
            {
                //If we are autofitting, the button height is the biggest height of its contents, i.e. either the height of the text or the height of the image.
                int imageHeight = CalculateImageExpandedSize(button).Height;
                int textHeight = (button.ButtonLabel == "") ? 0 : LayoutUtility.GetTextHeight(button.Font, "X", this);

                switch (button.TextImageRelation)
                {
                    case TextImageRelation.ImageAboveText: //Falls through, adding the text and image height and gutters
                    case TextImageRelation.TextAboveImage: //Falls through, adding the text and image height and gutters
                        {
                            // Stacked layouts add the two heights, and the gap counts only when
                            // both label and image exist. For example, gutter 3, image 16, spacing
                            // 4 and text 13 give 3 + 16 + 4 + 13 + 3 = 39.
                            int spacing = ((button.ButtonLabel != "") && (button.ItemImage != null)) ? pInternalSpacing : 0;
                            height = pVisualiser.ButtonGutter + imageHeight + spacing + textHeight + pVisualiser.ButtonGutter;
                            break;
                        }
                    case TextImageRelation.Overlay: //Falls through all for the rest of the options
                    case TextImageRelation.ImageBeforeText: //Falls through all for the rest of the options
                    case TextImageRelation.TextBeforeImage: //Falls through all for the rest of the options
                        {
                            // Side-by-side and overlay layouts take the taller part. With the same
                            // values: 3 + max(16, 13) + 3 = 22.
                            height = pVisualiser.ButtonGutter + Math.Max(imageHeight, textHeight) + pVisualiser.ButtonGutter;
                            break;
                        }
                }
            }
            else
            {
                //We are not autofitting, and we have the windows orientation. The height of a button is the client rectangle height (the "fixed" height for the control)
                height = ClientRectangle.Height - Padding.Vertical - pVisualiser.TopGutter - pVisualiser.BottomGutter;
            }

            return height;
        }

        private int CalculateButtonWidth(ButtonBarButton button)
        {
            // Adds the full sub-button column for a sub-button, or only the bare indicator width
            // without its spacing for a menu indicator.
            int width = CalculateButtonWidthWithoutSubButton(button);

            if (button.SubButton == true)
            {
                width += SubButtonWidth;
            }
            else if (button.ShowMenuIndicator == true)
            {
                width += MenuIndicatorWidth;
            }

            return width;
        }

        private int CalculateButtonWidthWithoutSubButton(ButtonBarButton button)
        {
            int buttonWidth = 0;
            //The width of a button is calculated depending on
            //a) whatever the button is autofitting or not
            //b) in which way we experience it, vertically or horizontally.
            if ((AutoFit == true) || (Orientation == ButtonBarOrientation.Horizontal))
            {
                //If we are autofitting, the button width is the widest width of its contents, i.e. either the width of the text or the width of the image.
                Size imageSize = CalculateImageExpandedSize(button);

                int imageWidth = imageSize.Width;
                int textWidth = LayoutUtility.GetTextSize(button.Font, button.ButtonLabel, this).Width;

                switch (button.TextImageRelation)
                {
                    case TextImageRelation.Overlay: //Falls through, since the smallest bounds are given by the maximum size of the text and the image 
                    case TextImageRelation.ImageAboveText: //Falls through, since the smallest bounds are given by the maximum size of the text and the image
                    case TextImageRelation.TextAboveImage: //Falls through, since the smallest bounds are given by the maximum size of the text and the image
                        {
                            // Stacked and overlay layouts need only the wider part plus two
                            // gutters.
                            buttonWidth = pVisualiser.ButtonGutter + Math.Max(imageWidth, textWidth) + pVisualiser.ButtonGutter;
                            break;
                        }
                    case TextImageRelation.ImageBeforeText: //Falls through, since the smallest bounds are given by the width of the image and text plus layout spacing
                    case TextImageRelation.TextBeforeImage: //Falls through, since the smallest bounds are given by the width of the image and text plus layout spacing
                        {
                            int spaceBetweenImageAndText = ((button.ButtonLabel != "") && (button.ItemImage != null)) ? pInternalSpacing : 0;
                            // Side-by-side layouts add both widths and the gap. For example,
                            // gutter 3, image 16, spacing 4 and text 40 give 3 + 16 + 4 + 40 + 3 =
                            // 66.
                            buttonWidth = pVisualiser.ButtonGutter + imageWidth + spaceBetweenImageAndText + textWidth + pVisualiser.ButtonGutter;
                            break;
                        }
                }
            }
            else
            {
                //We are not autofitting, and we have the vertical orientation, the button width is the client rectangle width minus the gutters.
                buttonWidth = ClientRectangle.Width - Padding.Horizontal - pVisualiser.TopGutter - pVisualiser.BottomGutter;

                // A sub-button column is always kept free in this mode. LayoutButton gives it back
                // to buttons when no sub-buttons exist.
                buttonWidth -= SubButtonWidth;

                // Clamped because a bar narrower than its gutters and sub-button column would
                // otherwise give a negative width.
                if (buttonWidth < 0)
                {
                    buttonWidth = 0;
                }
            }

            return buttonWidth;
        }

        private Size CalculateImageExpandedSize(ButtonBarButton button)
        {
            Size imageSize = Size.Empty;
            if (button.ItemImage != null) //The image is present
            {
                // With Animate on, the size includes ExpandEffect's margin, so that layout leaves
                // room for the image to grow.
                if (Animate == true)
                {
                    Size expansion = ExpandEffect.GetExpansion(button.ItemImage.Size);
                    imageSize = Size.Add(button.ItemImage.Size, expansion);
                }
                else
                {
                    imageSize = button.ItemImage.Size;
                }
            }

            // Size.Empty when the button has no image, so images add nothing to width or height.
            return imageSize;
        }

        private void InitialiseButtons()
        {
            foreach (ButtonBarItem item in Items)
            {
                ButtonBarButton button = item as ButtonBarButton;
                if (button != null)
                {
                    // Only buttons are initialised. Separators have nothing to prepare.
                    button.Initialise();
                }
            }
        }

        private void UpdateButtonImages()
        {
            foreach (ButtonBarItem item in Items)
            {
                ButtonBarButton button = item as ButtonBarButton;
                if (button != null)
                {
                    // Each button picks its image again. Callers run this whenever SmallImages,
                    // the small list or the image list changes.
                    button.SetItemImage();
                }
            }
        }

        private ButtonBarButton GetFirstVisibleEnabledButtonWithControl()
        {
            ButtonBarButton firstVisibleEnabledButton = null;

            foreach (ButtonBarItem item in Items)
            {
                ButtonBarButton button = item as ButtonBarButton;
                // Only buttons that have a Control, are visible and are enabled are candidates,
                // and they are taken in Items order.
                if ((button != null) && (button.Control != null) && (button.Visible == true) && (button.Enabled == true))
                {
                    // A grouped candidate stands for its group's checked button. If no button in
                    // the group is checked, the search moves on to later items.
                    if (button.CheckGroupIdentifier != "") //Get first checked visible enabled panel of the group
                    {
                        ButtonBarButton checkedButton = GetCheckedButton(button.CheckGroupIdentifier);
                        if (checkedButton != null)
                        {
                            firstVisibleEnabledButton = checkedButton;
                            // The checked button is not required to have a Control of its own.
                            break;
                        }
                    }
                    else //Get first visible enabled panel
                    {
                        firstVisibleEnabledButton = button;
                        break;
                    }
                }
            }

            return firstVisibleEnabledButton;
        }

        private ButtonBarButton GetCheckedButton(string checkGroupIdentifier)
        {
            // Returns the first checked button of the group that is visible and enabled, or null.
            foreach (ButtonBarItem item in Items)
            {
                ButtonBarButton button = item as ButtonBarButton;
                if ((button != null) && (button.Visible == true) && (button.Enabled == true) && (button.CheckGroupIdentifier == checkGroupIdentifier) && (button.Checked == true))
                {
                    return button;
                }
            }

            return null;
        }

        private int GetHorizonalDropIndex(Point point)
        {
            // Each placed item is reduced to the midpoint of its horizontal extent, read from the
            // first NumberOfVisibleItems entries of VisibleItems.
            int[] itemsLocations = new int[NumberOfVisibleItems];
            for (int i = 0; i < NumberOfVisibleItems; i++)
            {
                BarItem item = VisibleItems[i];
                itemsLocations[i] = (item.GraphicsItemsBounds.Left + item.GraphicsItemsBounds.Right) / 2;
            }

            int index = 0;
            // Returns the first item whose midpoint is at or past the point, or
            // NumberOfVisibleItems when the point is past all of them. For example, with midpoints
            // 20, 70 and 120, X = 80 gives index 2.
            for (; index < NumberOfVisibleItems; index++)
            {
                if (point.X <= itemsLocations[index])
                {
                    break;
                }
            }

            return index;
        }

        private int GetVerticalDropIndex(Point point)
        {
            // The vertical version uses the midpoint of each item's top and bottom.
            int[] itemsLocations = new int[NumberOfVisibleItems];
            for (int i = 0; i < NumberOfVisibleItems; i++)
            {
                BarItem item = VisibleItems[i];
                itemsLocations[i] = (item.GraphicsItemsBounds.Top + item.GraphicsItemsBounds.Bottom) / 2;
            }

            int index = 0;
            // The same search on Y. For example, with midpoints 15 and 45, Y = 10 gives index 0
            // and Y = 50 gives index 2.
            for (; index < NumberOfVisibleItems; index++)
            {
                if (point.Y <= itemsLocations[index])
                {
                    break;
                }
            }

            return index;
        }

        private void OnConfigureMenuItemClicked(object sender, EventArgs e)
        {
            ButtonBarConfigurationDialog dlg = new ButtonBarConfigurationDialog(this);

            DesignerTransaction dt = null;
            // In the designer, all changes made in the dialog are wrapped in one designer
            // transaction, so they form a single undoable unit.
            if (DesignMode)
            {
                IDesignerHost host = (IDesignerHost)GetService(typeof(IDesignerHost));
                dt = host.CreateTransaction("Configure ButtonBar " + Name + " options");
            }
            dlg.ShowDialog();
            if (dt != null)
            {
                // Committed after the dialog closes, whatever result the dialog returned.
                dt.Commit();
            }
        }

        private void StoreResetState()
        {
            // Replaces the previous snapshot. The type name is recorded so that AddSeparators can
            // recreate separators later.
            ButtonBarResetStates.Clear();
            pTextOptionsResetValue = TextOptions;
            pSmallImagesResetValue = SmallImages;
            foreach (ButtonBarItem item in Items)
            {
                ButtonBarResetStates.Add(new BarItemResetState(item.Name, item.Index, item.Visible, item.GetType().Name));
            }
        }

        private void SetupToolTipDrawingTools()
        {
            // The previous pen is disposed before it is replaced, because this runs on every
            // visible layout.
            if (ToolTipPen != null)
            {
                ToolTipPen.Dispose();
            }

            // The tooltip border is drawn with BackColor at a changed intensity (factor 0.6), and
            // the tooltip fill and text use the bar's own colours.
            ToolTipPen = new Pen(ColorManagement.ModifyIntensity(BackColor, 0.6f));
            ToolTipBackColor = BackColor;
            ToolTipForeColor = ForeColor;
        }

        private void SetItems(BarItemCollection<ButtonBarItem> value)
        {
            // Unsubscribes from the old collection first, so it can no longer trigger layout on
            // this bar. The new value may be null, in which case nothing is subscribed.
            if (pItems != null)
            {
                pItems.Changed -= new BarItemCollectionChangedEventHandler(OnItemsChanged);
            }

            pItems = value;

            if (pItems != null)
            {
                pItems.Changed += new BarItemCollectionChangedEventHandler(OnItemsChanged);
            }

            PerformLayout();
        }

        private void ProcessSetDock()
        {
            // Fill and None have no case here, so ButtonBarPosition keeps its current value.
            switch (Dock)
            {
                case DockStyle.Top:
                    {
                        //The docking was set to Top, so the position of the buttonbar must be set to be on Top.
                        ButtonBarPosition = ButtonBarPosition.Top;
                        break;
                    }
                case DockStyle.Bottom:
                    {
                        //The same case, but for Bottom
                        ButtonBarPosition = ButtonBarPosition.Bottom;
                        break;
                    }
                case DockStyle.Left:
                    {
                        //The same case, but for Left
                        ButtonBarPosition = ButtonBarPosition.Left;
                        break;
                    }
                case DockStyle.Right:
                    {
                        //The same case, but for Right
                        ButtonBarPosition = ButtonBarPosition.Right;
                        break;
                    }
            }
        }

        private void ProcessSetButtonBarPosition()
        {
            // The menu opens towards the inside of the parent: Top gives Bottom, Bottom gives Top,
            // Left gives Right, and Right gives Left.
            switch (ButtonBarPosition)
            {
                case Bars.ButtonBarPosition.Top:
                    {
                        MenuPosition = Position.Bottom;
                        break;
                    }
                case Bars.ButtonBarPosition.Bottom:
                    {
                        MenuPosition = Position.Top;
                        break;
                    }
                case Bars.ButtonBarPosition.Left:
                    {
                        MenuPosition = Position.Right;
                        break;
                    }
                case Bars.ButtonBarPosition.Right:
                    {
                        MenuPosition = Position.Left;
                        break;
                    }
            }
        }

        private void CreateNewSeparatorOnReset(BarItemResetState resetState)
        {
            // The recreated separator carries the saved name, so ResetButtonBar can find it by
            // name and restore its index and visibility.
            ButtonBarSeparator separator = new ButtonBarSeparator();
            separator.Name = resetState.Name;
            Items.Add(separator);
        }

        private void RemoveAllSeparators()
        {
            for (int i = 0; i < Items.Count; i++)
            {
                if (Items[i] is ButtonBarSeparator)
                {
                    // The loop index steps back after each removal, so the item that moves into
                    // slot i is also checked. For example, adjacent separators at positions 2 and
                    // 3 are both removed.
                    Items.RemoveAt(i);
                    i--;
                }
            }
        }

        private void AddSeparators()
        {
            foreach (BarItemResetState itemResetState in ButtonBarResetStates)
            {
                // Compares the simple type name recorded by StoreResetState, so only entries
                // snapshotted as separators are recreated.
                if (itemResetState.TypeName == typeof(ButtonBarSeparator).Name)
                {
                    CreateNewSeparatorOnReset(itemResetState);
                }
            }
        }
        #endregion
    }
}
