using DorteRix.Common.Licensing;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Collections;
using System.Reflection;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Text;


namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// The base bar class.
    /// </summary>
    public abstract class Bar : ContainerControl, IMouseEventProcessor, ISupportInitialize
    {
        private const int WM_KEYDOWN = 0x0100;
        private const int WM_KEYUP = 0x0101;

        // ////////////////////////////////////////////////
        [NonSerialized]
        List<IGraphicsItem> pGraphicsItems = new List<IGraphicsItem>();

        private ImageList pImageList;

        // Tip
        private TipAppearance pTipAppearance = TipAppearance.Gradient;

        private ToolTip pToolTip = new ToolTip();

        // Rendering
        TextRenderingHint pTextRenderingHint;

        // if set to true will fade graphic item states over time 
        private bool pAnimate;

        // == Gurantee BarItem collection modification is only via PropertyDescriptors ==
        // Helps the item counting process for troubleshooting this error
        private int pNumberOfDesignTimeItems;

        // The item currently being deleted is accessed by add, insert etc
        internal enum BarItemOperation
        {
            Idle,                  // no adding or deleting occuring
            Adding,                // adding to the bar or a container
            Deleting,              // deleting from the bar or a container
            Clearing,              // collection being clear
            DeletingParentBar      // collection being clear because it's parent being cleared
        }
        // The current collection modification operation in progress
        private BarItemOperation pCurrentBarItemOperation;
        // ////////////////////////////////////////////////

        // If NULL no BarItem is part of an operation
        private IGraphicsItem pCurrentGraphicsItem;

        private bool pShowFocus = true;

        // Mouse
        private bool pInitialised;      // set to true when initialisation is finished

        private bool pDisableLayout;
        private System.Drawing.Point pMouseDownLocation = new System.Drawing.Point();

        // ToolTip
        private System.Drawing.Pen pToolTipPen;
        private System.Drawing.Color pToolTipBackColor;
        private System.Drawing.Color pToolTipForeColor;

        // Focus
        private IGraphicsItem pFocusedItem;
        // The previously focused item maintained when control looses focus
        private IGraphicsItem pPreviousFocusedItem;

        // prevents a mouse down and up from clicking immediately if an item 
        // moves under the cursor
        private MouseUpEnableSwitch pMouseUpEnableSwitch;

        // License    
        private DorteRixLicense pLicense;

        [NonSerialized]
        private BarItem pSelectedItem;

        // Initialisation
        // Initial layout occurs in the OnLayout event
        private bool pControlInitialised;

        // Mouse Drag Behavior ---------------            
        // True if the left mouse button is currently being held down.
        private bool pMouseDown;

        // Hold the current issued drag behavior.
        private IDragBehavior pCurrentDragBehavior;

        // The graphic item that drag processing is taking place.
        private IGraphicsItem pDraggedItem;

        private BarItem pHotItem;
        // --------------------------------

        // Provides pulsing timer to update effects
        private Animator pAnimator;
        private ParentFormEventGenerator pParentFormEventGenerator;

        // True if a ket was pressed on the last preprocess message, if 
        // false when a Keyup is pressed the KeyPressProcessing is not done.
        private bool pKeyDown;

        // Design Time Support
        // Designer Host can be update when InTransaction becomes true. 
        private IDesignerHost pCurrentDesignerHost;

        #region Abstract members

        /// <summary>
        /// Gets the BarItem at the supplied point.
        /// </summary>
        /// <param name="point">The point to test.</param>
        /// <returns>The BarItem at the point, or null.</returns>
        public abstract BarItem ItemFromPoint(Point point);

        /// <summary>
        /// Gets the bounds of the supplied BarItem.
        /// </summary>
        internal abstract Rectangle GetItemBounds(BarItem item);

        /// <summary>
        /// Gets the index at which an item dropped at the supplied point is inserted.
        /// </summary>
        internal abstract int GetItemDropIndex(Point point);

        /// <summary>
        /// Creates the drag behavior used to move an item on the bar.
        /// </summary>
        internal abstract IDragBehavior CreateBarItemDragBehavior(IGraphicsItem graphicsItem);

        /// <summary>
        /// Called when the selected item changes.
        /// </summary>
        internal abstract void OnSelectedItemChanged(BarItem oldItem, BarItem newItem);

        #endregion Abstract members

        #region Properties - public

        /// <summary>
        /// Gets or sets the image to be displayed in the ImageList.
        /// </summary>
        /// <remarks>
        /// The ImageList containing the images displayed on the ToolBarButtons.
        /// </remarks>
        [DefaultValue(null)]
        [Category("Appearance")]
        [Browsable(true)]
        [Description("The ImageList containing the images displayed on the BarItems.")]
        public ImageList ImageList
        {
            get
            { return pImageList; }
            set
            {

                pImageList = value;
                OnImageListChanged();
            }
        }

        /// <summary>
        /// The appearance of the tooltips for the Bar containers such as the 
        /// QATPopup.
        /// </summary>
        [DefaultValue(TipAppearance.Gradient)]
        [Category("Appearance")]
        [Browsable(true)]
        [Description("Sets in the tips are displayed on a standard or gradient ToolTip.")]
        [StyleProperty]
        public TipAppearance TipAppearance
        {
            get { return pTipAppearance; }
            set { SetTipAppearance(value); }
        }

        /// <summary>
        /// True if a border is drawn around focused BarItems.
        /// </summary>
        [StyleProperty]
        [DefaultValue(true)]
        [Category("Appearance")]
        [Browsable(true)]
        [Description("Sets if the item with the input focus is highlighted in some way.")]
        public bool ShowFocus
        {
            get { return pShowFocus; }
            set { pShowFocus = value; }
        }

        /// <summary>
        /// Gets or sets the rendering mode of the text in the bar control.
        /// </summary>
        [DefaultValue(TextRenderingHint.SystemDefault)]
        [StyleProperty]
        [Category("Appearance")]
        [Browsable(true)]
        [Description("Sets the quality of all text displayed on the Bar.")]
        public TextRenderingHint TextRenderingHint
        {
            get { return pTextRenderingHint; }
            set { pTextRenderingHint = value; Invalidate(); }
        }


        /// <summary>
        /// Gets or sets the cursor to use when working with the mouse.
        /// </summary>
        [Category("Appearance")]
        [Description("The cursor that appears when the pointer moves over the control.")]
        public override Cursor Cursor
        {
            get
            {
                return ProcessGetCursor();
            }
            set
            { base.Cursor = value; }
        }

        /// <summary>
        /// Gets or sets if mouse hot-tracking effects are to be animated.
        /// </summary>
        [DefaultValue(false)]
        [Category("Behavior")]
        [Browsable(true)]
        [Description("Sets if visual transitions are abrupt or a smooth fade.")]
        [StyleProperty]
        public bool Animate
        {
            get { return pAnimate; }
            set { pAnimate = value; PerformLayout(); }
        }

        /// <summary>
        /// Control interior spacing.
        /// </summary>
        [Category("Layout")]
        [Browsable(true)]
        [Description("Specifies the interior spacing of the control.")]
        public new Padding Padding
        {
            get
            {
                return base.Padding;
            }
            set
            {
                base.Padding = value;
            }
        }

        private void ResetPadding()
        {
            this.Padding = new Padding(0, 0, 0, 0);
        }
        /// <value>
        /// Gets or sets the number of BarItems on the Bar at Design Time. This must be correct 
        /// for the control to initialise properly otherwise it will not be displayed.
        /// This is set internally.
        /// </value>
        [Browsable(false)]
        public int NumberOfDesignTimeItems
        {
            set { pNumberOfDesignTimeItems = value; }
            get
            {
                int count = 0;

                // Find the collection Items via reflection to see if most currently
                // added to the bar.
                PropertyInfo pi = GetType().GetProperty("Items");

                if (pi != null)
                {
                    ICollection items = (ICollection)pi.GetValue(this, null);
                    count = items.Count;
                }
                return count;
            }
        }
        #endregion Properties - public
        #region Events

        void OnDrawToolTip(object sender, DrawToolTipEventArgs e)
        {
            try
            {
                // Force ForeColour on in case windows XP theme in use
                pToolTip.ForeColor = ToolTipForeColor;

                DrawingUtilities.DrawGradientTip(e, ToolTipPen, ToolTipBackColor);
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        #endregion Events
        #region Event Handlers - These are registered from the control itself.

        internal void OnItemAdded(int numberOfItems)
        {
            try
            {
                if (this.DesignMode)
                {
                    // Initialisation waits until the count of added items equals the design-time
                    // count set by the serialiser.
                    if (numberOfItems == pNumberOfDesignTimeItems)
                    {
                        if (pControlInitialised == false)
                        {
                            PerformControlInitialisation();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        void OnFormLoaded(object sender, EventArgs args)
        {
            try
            {
                // The flag guards every initialisation path, so only the first of form load,
                // EndInit and the designer events initialises.
                if (pControlInitialised == false)
                {
                    PerformControlInitialisation();
                }
            }
            catch (Exception e)
            {
                ExceptionHandler.Process(e);
            }
        }


        void OnTransactionClosed(object sender, DesignerTransactionCloseEventArgs e)
        {
            try
            {
                // The handler is one-shot; it unsubscribes before initialising.
                pCurrentDesignerHost.TransactionClosed -= OnTransactionClosed;

                // The transaction can close after the bar is disposed, for example when an undo
                // removes it.
                if ((IsDisposed == false && Disposing == false) && pControlInitialised == false)
                {
                    PerformControlInitialisation();
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }



        void OnLoadComplete(object sender, EventArgs e)
        {
            try
            {
                IDesignerHost host = (IDesignerHost)GetService(typeof(IDesignerHost));
                // The handler is one-shot and unsubscribes before initialising.
                host.LoadComplete -= OnLoadComplete;

                if (pControlInitialised == false)
                {
                    PerformControlInitialisation();
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        void OnFormClosing(object sender, FormClosingEventArgs args)
        {
        }
        #endregion Event Handlers

        #region Constructors and Destructors

        /// <summary>
        /// Constructors the base Bar.
        /// </summary>
        public Bar()
        {

            pSelectedItem = null;

            pMouseDown = false;

            // Gradient is the default appearance, so the initial tooltip is owner-drawn to match.
            pToolTip.OwnerDraw = true;
            pToolTip.Draw += new DrawToolTipEventHandler(OnDrawToolTip);

            pMouseUpEnableSwitch = new MouseUpEnableSwitch(this);
            pAnimator = new Animator(this, 25);
            pParentFormEventGenerator = new ParentFormEventGenerator(this, new EventHandler(OnFormLoaded), new FormClosingEventHandler(OnFormClosing));

        }

        /// <summary>
        /// Recommended destructor pattern for base classes.
        /// </summary>
        /// <param name="disposing">If true called from Dispose</param>
        protected override void Dispose(bool disposing)
        {

            try
            {
                // The licence is released and cleared before base disposal, so a second Dispose
                // call skips it.
                if (this.License != null)
                {
                    this.License.Dispose();
                    this.License = null;
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }

            base.Dispose(disposing);
        }

        #region Initialisation
        /// <summary>
        /// Sent when the designer starts adding the items to the bar.
        /// </summary>
        public virtual void BeginInit()
        {
            Initialised = false;
            pControlInitialised = false;
        }

        /// <summary>
        /// Sent when the designer has completed populatating the control with it's
        /// child items.
        /// </summary>
        public virtual void EndInit()
        {
            try
            {
                if (DesignMode)
                {
                    IDesignerHost host = (IDesignerHost)GetService(typeof(IDesignerHost));

                    if (host.InTransaction)
                    {
                        // Any earlier host subscription is removed first, so repeated EndInit
                        // calls never leave duplicate handlers.
                        if (pCurrentDesignerHost != null)
                        {
                            pCurrentDesignerHost.TransactionClosed -= OnTransactionClosed;
                        }

                        pCurrentDesignerHost = host;

                        pCurrentDesignerHost.TransactionClosed += OnTransactionClosed;

                        // if back is Empty then there are no items in the collection and it is 
                        // necessary to wait until the Items property is initialised before handling
                        // laid out the bar.
                        Initialised = true;
                        return;
                    }

                    // Outside a transaction, the designer initialises here only when no items are
                    // expected. Otherwise OnItemAdded does it once the expected count has been
                    // added.
                    if ((pNumberOfDesignTimeItems == 0) && pControlInitialised == false)
                    {
                        PerformControlInitialisation();
                    }
                }
                else
                {
                    // Runtime - don't have to postpone initialisation.
                    PerformControlInitialisation();
                }

                if (pControlInitialised == true)
                {
                    Initialised = true;
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        public void InitializeLicense(System.Type baseType)
        {
            License = License = System.ComponentModel.LicenseManager.Validate(
                baseType, this) as DorteRixLicense;
        }

        #endregion Initialisation


        #endregion Constructors and Destructors
        #region Events - protected events and overrides

        /// <summary>
        /// Handles the arrow keys to move the focus between items and the space
        /// and return keys to press the focused item.
        /// </summary>
        public override bool PreProcessMessage(ref Message msg)
        {
            try
            {
                if (Focused)
                {
                    if (msg.Msg == WM_KEYDOWN)
                    {
                        // The flag pairs a key-up with a key-down seen while focused. A key-up
                        // whose key-down went elsewhere only refreshes the focused item's visuals.
                        pKeyDown = true;
                        Keys key = (Keys)(int)msg.WParam;

                        if (key == Keys.Left || key == Keys.Up)
                        {
                            // Arrow keys are taken only with no modifiers, so combinations like
                            // Shift+arrow reach normal processing.
                            if (ModifierKeys == Keys.None)
                            {
                                FocusPreviousItem();
                                return true;
                            }
                        }
                        else if (key == Keys.Right || key == Keys.Down)
                        {
                            if (ModifierKeys == Keys.None)
                            {
                                FocusNextItem();
                                return true;
                            }
                        }
                        else if (key == Keys.Space || key == Keys.Return)
                        {
                            // Space and Return press the item on key down and click it on key up,
                            // like a mouse press and release.
                            ProcessKeyDownEvent(key);
                            return true;
                        }
                    }
                    else if (msg.Msg == WM_KEYUP)
                    {
                        if (pKeyDown)
                        {
                            pKeyDown = false;
                            Keys key = (Keys)(int)msg.WParam;

                            if (key == Keys.Space || key == Keys.Return)
                            {
                                ProcessKeyUpEvent(key);
                                return true;
                            }
                        }
                        else if (FocusedItem != null)
                        {
                            UpdateBarItemGraphics(FocusedItem);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }

            return base.PreProcessMessage(ref msg);
        }

        protected override void OnLayout(LayoutEventArgs e)
        {

            base.OnLayout(e);
            try
            {
                if (DesignMode)
                {
                    DesignerSupport.RefreshComponentSection(this);
                    DesignerSupport.RefreshDesignerActionList(this);
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }

        }
        /// <summary>
        /// Control onPaint
        /// </summary>
        /// <param name="e">Populated with the clip region that is to be repainted</param>
        protected override void OnPaint(System.Windows.Forms.PaintEventArgs e)
        {
            try
            {
                foreach (IGraphicsItem graphicsItem in pGraphicsItems)
                {
                    // e is a paint event and not the original mouse down and is generally
                    // caused by another app invalidating most likely.
                    e.Graphics.SmoothingMode = SmoothingMode.None;
                    e.Graphics.PixelOffsetMode = PixelOffsetMode.None;

                    // Items whose bounds are not visible are skipped. Each drawn item gets the
                    // current pointer position for its hot appearance.
                    if (DrawingUtilities.Visible(graphicsItem.Bounds) == true)
                        graphicsItem.Draw(PointToClient(Control.MousePosition), e.ClipRectangle, e.Graphics);

                }

                // Drag feedback is painted after all items so it appears on top.
                if (pCurrentDragBehavior != null)
                    // Perform any additional drawing required by the current drag behavior.
                    pCurrentDragBehavior.Paint(e.Graphics, e.ClipRectangle);
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }

            base.OnPaint(e);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);

            try
            {

                pMouseDown = true;
                // Must preceed a call to ProcessMouseMove as that is where drag behavior is initialised
                pMouseDownLocation = e.Location;

                // Ensure the current graphic item is set regardless of mouse move event processing                
                ProcessMouseMove(e);

                // The drag behavior decides on left clicks etc. Generally any itmes with a drag behavior
                // also have a Clicked event such as TextBoxes but since a drag behavior in invoked
                // if the mouse does not move then the PerformMouseDownGraphicsItemMoveEffect and
                // clicked event logic will be driven.
                if (DesignMode == false)
                {
                    if (pCurrentGraphicsItem != null && ItemEnabled(pCurrentGraphicsItem))
                    {
                        DrawButtonPressed(pCurrentGraphicsItem);
                    }
                }
                else
                {
                    // pCurrentGraphicsItem can be null when pMouseDown is the event succeeding an item being deleted
                    // but is supplied a clicked event by the run time
                    if (pCurrentGraphicsItem != null && pCurrentGraphicsItem.Item != null)
                        ProcessDesignTimeSelection(pCurrentGraphicsItem.Item);
                }

                // Button clicked logic                
                // ----------------------------------
                // MenuItem Clicked can show it's child ResolvedToolBar    
                // ResolvedToolBar.VisibleChanged()  can operate the corresponding MenuItem
                if (pCurrentGraphicsItem != null && ItemEnabled(pCurrentGraphicsItem) && (ModifierKeys & Keys.Control) != Keys.Control)
                {                    
                    PerformMouseDownActions(pCurrentGraphicsItem);
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        ///	Process the mouse up event
        /// </summary>
        /// <param name="e">Information on the key</param>
        protected override void OnMouseUp(MouseEventArgs e)
        {
            // Called prior to OnClick
            base.OnMouseUp(e);

            try
            {
                pMouseDown = false;

                // The item is captured before any click processing, because the click handlers may
                // change pCurrentGraphicsItem.
                IGraphicsItem currentItem = pCurrentGraphicsItem;

                // Mouse up follows on from a potential mouse down drag behavior being activated.
                if (pCurrentDragBehavior != null)
                {
                    // Ctrl compares equal only when Ctrl is the sole modifier held. A release
                    // outside the client area also cancels the drag.
                    if ((ModifierKeys == Keys.Control) || !ClientRectangle.Contains(e.Location))
                    {
                        // If the Ctrl key is being held down, or the mouse is no longer
                        // inside the Bar when the mouse button is released,
                        // cancel the drag operation.
                        pCurrentDragBehavior.Cancel();
                        Invalidate();
                    }
                    else
                        pCurrentDragBehavior.End();

                    // Clearing the behaviour ends drag mode, so the next press starts fresh; a
                    // finished drag never also produces a click.
                    pCurrentDragBehavior = null;
                }
                else
                {
                    if (ItemEnabled(currentItem))
                        DistributeClick(currentItem);
                }

                if (currentItem != null)
                {
                    // While DistributeClick runs, the switch is off, and the visuals are left to
                    // whatever the click handlers set.
                    if (pMouseUpEnableSwitch.Enabled == true)
                        UpdateBarItemGraphics(currentItem);
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        protected override void OnMouseEnter(EventArgs e)
        {
            base.OnMouseEnter(e);

            try
            {
                pCurrentGraphicsItem = null;

                // The state is reset and hit testing is rerun at the current pointer position, so
                // an item under the pointer on entry turns hot without waiting for a move.
                Point location = this.PointToClient(Cursor.Position);
                MouseEventArgs mouseArgs = new MouseEventArgs(MouseButtons.None, 0, location.X, location.Y, 0);
                ProcessMouseMove(mouseArgs);
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Called when the mouse is moved at control level.
        /// </summary>
        /// <param name="e">Information about the mouse event.</param>
        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);

            try
            {
                if (pMouseDown)
                {
                    ProcessDragging(e);
                }
                else
                {
                    ProcessMouseMove(e);
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        // Invoke the IClickOperation for the control but only at DesignTime.
        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);

            try
            {
                // The double-click acts on the focused item, which the preceding mouse down
                // focused.
                BarItem barItem = (FocusedItem == null) ? null : FocusedItem.Item;

                if (DesignMode)
                {
                    if (barItem != null)
                    {
                        IDesignerHost host =
                        (IDesignerHost)GetService(typeof(IDesignerHost));

                        ComponentDesigner designer =
                        (ComponentDesigner)host.GetDesigner(barItem);

                        if (designer != null)
                            designer.DoDefaultAction();
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }


        protected override void OnEnter(EventArgs e)
        {
            base.OnEnter(e);

            try
            {
                // Focus returns to the item focused when the bar was left, or to the first
                // focusable item if there is none.
                FocusedItem = pPreviousFocusedItem;

                if (FocusedItem == null)
                    FocusFirstItem();
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        protected override void OnLeave(EventArgs e)
        {
            base.OnLeave(e);

            try
            {
                // FocusedItem is cleared through SetFocusedItem, which also clears the previous
                // item. The saved value is therefore restored afterwards, so OnEnter can bring it
                // back.
                IGraphicsItem currentFocusedItem = FocusedItem;

                FocusedItem = null;

                pPreviousFocusedItem = currentFocusedItem;
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);

            try
            {
                Invalidate();
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }


        protected override void OnLostFocus(EventArgs e)
        {
            base.OnLostFocus(e);

            try
            {
                Invalidate();
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        protected override void OnKeyUp(KeyEventArgs e)
        {
            base.OnKeyUp(e);

            try
            {
                // Every key-up reaching OnKeyUp is processed. Space and Return already handled in
                // PreProcessMessage return true there and do not arrive here.
                ProcessKeyUpEvent(e.KeyCode);
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        #endregion Events - protected events and overrides

        #region Properties - internal

        internal BarItemOperation CurrentBarItemOperation
        {
            get { return pCurrentBarItemOperation; }
            set { pCurrentBarItemOperation = value; }
        }

        /// <value>
        /// Gets the current BarItem.
        /// </value>
        internal IGraphicsItem CurrentGraphicsItem
        {
            get { return pCurrentGraphicsItem; }
        }

        /// <summary>
        /// Gets a value indicating if the Bar is in DesignMode.
        /// </summary>
        internal bool IsDesignMode
        {
            get { return DesignMode; }
        }

        /// <value>
        /// Boolean that indicates whether the control has been fully initialised
        /// sufficient to display itself
        /// </value>
        internal bool Initialised
        {
            set { pInitialised = value; }
            get { return pInitialised; }
        }

        internal bool DisableLayout
        {
            set { pDisableLayout = value; }
            get { return pDisableLayout; }
        }

        internal System.Drawing.Point MouseDownLocation
        {
            get { return pMouseDownLocation; }
        }

        internal System.Drawing.Pen ToolTipPen
        {
            get { return pToolTipPen; }
            set { pToolTipPen = value; }
        }

        internal System.Drawing.Color ToolTipBackColor
        {
            get { return pToolTipBackColor; }
            set { pToolTipBackColor = value; }
        }

        internal System.Drawing.Color ToolTipForeColor
        {
            get { return pToolTipForeColor; }
            set { pToolTipForeColor = value; }
        }

        internal IGraphicsItem FocusedItem
        {
            get { return pFocusedItem; }
            set { SetFocusedItem(value); }
        }

        internal IGraphicsItem PreviousFocusedItem
        {
            get { return pPreviousFocusedItem; }
            set { pPreviousFocusedItem = value; }
        }

        internal MouseUpEnableSwitch MouseUpEnableSwitch
        {
            get { return pMouseUpEnableSwitch; }
        }

        internal DorteRixLicense License
        {
            get { return pLicense; }
            set { pLicense = value; }
        }

        /// <summary>
        /// Gets or sets the selected item.
        /// </summary>
        internal BarItem SelectedItem
        {
            set
            {
                if (pSelectedItem != value)
                {
                    BarItem old = pSelectedItem;
                    pSelectedItem = value;
                    OnSelectedItemChanged(old, pSelectedItem);
                }
            }
            get { return pSelectedItem; }
        }

        /// <value>
        /// Gets the BarItem list.
        /// This exposed internal since it can be used for re-sizing pertinent items on a start, hit test etc.. 
        /// passing the Parent through the Accessibility writer as a parameter.
        /// </value>        
        internal List<IGraphicsItem> GraphicsItems
        {
            get { return pGraphicsItems; }
        }

        #endregion Properties - internal

        #region Functions - Interface Implementations - IMouseEventProcessor

        void IMouseEventProcessor.ProcessUpEvent()
        {
            bool hot = IsGraphicsItemHot(pCurrentGraphicsItem);
            GraphicsItemMouseMoveProcessing(pCurrentGraphicsItem, hot);
            PerformMouseUpGraphicsItemMoveEffect(pCurrentGraphicsItem);
        }

        void IMouseEventProcessor.ProcessOnMouseLeaveEvent()
        {
            pMouseDown = false;

            if (DesignMode == false)
            {
                if (pCurrentGraphicsItem != null)
                {
                    PerformMouseUpGraphicsItemMoveEffect(pCurrentGraphicsItem);

                    Point location = this.PointToClient(Cursor.Position);
                    // A synthetic move with no buttons re-runs hit testing so hot tracking matches
                    // the real pointer position after leaving.
                    ProcessMouseMove(new MouseEventArgs(MouseButtons.None, 0, location.X, location.Y, 0));
                }
                pToolTip.SetToolTip(this, "");
            }
        }


        /// <value>
        /// Gets a value indicating whether the bar is disposed or being disposed.
        /// </value>
        bool IMouseEventProcessor.IsDispose
        {
            get
            {
                return IsDisposed || Disposing;
            }
        }

        /// <value>
        /// The Mouse Leave event.
        /// </value>
        event EventHandler IMouseEventProcessor.MouseLeave
        {
            add { MouseLeave += value; }
            remove { MouseLeave -= value; }
        }

        internal object GetDesignTimeService(Type type)
        {
            return GetService(type);
        }
        #endregion Functions - Interface Implementations - IMouseEventProcessor  

        #region Functions - Internal

        /// <summary>
        /// Gets graphic item at the supplied point.
        /// </summary>
        /// <param name="point">Current cursor position.</param>
        /// <returns>The <see cref="GraphicsItem"/> at the supplied point.</returns>
        internal IGraphicsItem GraphicsItemFromPoint(Point point)
        {
            IGraphicsItem item = null;

            foreach (IGraphicsItem graphicsItem in GraphicsItems)
            {
                if (graphicsItem.ContainsPoint(point) == true)
                {
                    item = graphicsItem;
                    break;
                }
            }
            return item;
        }

        /// <summary>
        /// Searches the graphics item collection and returns the first item that 
        /// matches the supplied type.
        /// </summary>
        /// <param name="type">The object type to search for.</param>
        /// <returns>The item of the supplied type if found otherwise null.</returns>
        internal IGraphicsItem GraphicsItemFromType(System.Type type)
        {
            foreach (IGraphicsItem item in GraphicsItems)
            {
                if (item.GetType() == type)
                    return item;
            }

            return null;
        }


        /// <summary>
        /// For each item stored in the item colour collection, the state for the item colour is set. 
        /// </summary>
        /// <param name="graphicsItem">The item to have the control colours transitioned.</param>
        /// <param name="state">The item state to transition the item colours to.</param>

        internal void TransitionColor(IGraphicsItem graphicsItem, ControlSurfaceState state)
        {
            IControlSurfaceItemContainer itemColorContainer = graphicsItem as IControlSurfaceItemContainer;

            if (itemColorContainer != null)
            {
                foreach (ControlSurfaceItemColor itemColor in itemColorContainer.ControlSurfaceItemColors)
                {
                    TransitionControlSurfaceColour(graphicsItem, itemColor, state);
                }
            }
        }

        /// <summary>
        /// For the supplied item colours, the state for the item colour is set. 
        /// </summary>
        /// <param name="graphicsItem">Potentially, the item to have the Invalided area redrawn.</param>
        /// <param name="itemColor">The item colour to transition.</param>
        /// <param name="state">The state to transition the item colour to.</param>

        internal void TransitionControlSurfaceColour(IGraphicsItem graphicsItem, ControlSurfaceItemColor itemColor, ControlSurfaceState state)
        {
            // Save current state
            ControlSurfaceState currentState = itemColor.State;

            // Transition 
            itemColor.SetState(state);

            // If the control state is pressed, transition without animation as there is no zone changing
            // and jumping straight to the new colour is better because new areas are brought into view
            // like the drop-down of CheckableToolBarButton
            if (Animate == true)
            {
                // Each colour change becomes an effect driven by the animator, which was created
                // with an interval of 25.
                GraphicsItemEffect graphicsItemEffect = new GraphicsItemEffect(graphicsItem.Bounds, itemColor);

                // If either the previous or current state is checked or pressed
                if (currentState == ControlSurfaceState.Checked ||
                    currentState == ControlSurfaceState.Pressed ||
                    state == ControlSurfaceState.Checked ||
                    state == ControlSurfaceState.Pressed)
                {
                    graphicsItemEffect.ItemEffect.FastForward();
                }
                pAnimator.AddAnimationEffect(graphicsItemEffect);
            }
            else
            {
                // Transition within one cycle
                itemColor.End();

                // The rectangle is inflated by one pixel on each side so edges drawn just outside
                // the bounds are also repainted.
                Rectangle invalidRectangle = graphicsItem.Bounds;
                invalidRectangle.Inflate(1, 1);
                Invalidate(invalidRectangle, false);
            }
        }


        /// <summary>
        /// Processes and expand type transition for all available ToolBarButtonImage.ExpandEffect.
        /// </summary>
        /// <param name="barItem">The item to presess the Expand effect for.</param>
        /// <param name="expand"></param>
        internal void TransitionExpand(BarItem barItem, bool expand)
        {

            if (barItem.GraphicsItems.Length > 0)
            {
                // For multiple button images do only a single image save performance
                IGraphicsItem graphicsItem = barItem.GraphicsItems[0];

                // Note that only visible items support the Expand transition.
                IExpandEffectContainer effectContainer = graphicsItem as IExpandEffectContainer;
                if (effectContainer != null)
                {
                    foreach (ExpandEffect expandEffect in effectContainer.ExpandEffects)
                    {

                        // This sets the end state
                        expandEffect.Expand = expand;

                        pAnimator.AddAnimationEffect(new GraphicsItemEffect(graphicsItem.Bounds, expandEffect));
                    }
                }
            }
        }
        /// <summary>
        /// Processes a move type transition for all available MoveEffect.
        /// </summary>
        /// <param name="graphicsItem">The item to have the move effect transition processed.</param>
        /// <param name="pressed">If true transitions to the pressed position.</param>
        internal void TransitionMove(IGraphicsItem graphicsItem, bool pressed)
        {
            IMoveEffectContainer container = graphicsItem as IMoveEffectContainer;

            if (container != null)
            {
                foreach (MoveEffect moveEffect in container.MoveEffects)
                {
                    moveEffect.Move = pressed;
                    pAnimator.AddAnimationEffect(new GraphicsItemEffect(graphicsItem.Bounds, moveEffect));
                }
            }
        }
        /// <summary>
        /// Moves the supplied <see cref="BarItem"/> to the supplied insertIndex in the supplied barItems collection.
        /// </summary>
        /// <param name="bar">The bar that holds the items.</param>
        /// <param name="draggedItem">The <see cref="BarItem"/> that is being dragged.</param>
        /// <param name="dropIndex">The index that the item will be moved to.</param>
        /// <param name="barItems">The collection of <i>BarItems</i>.</param>        
        /// <remarks>
        /// This method moves the supplied draggedItem to the index specified by the <i>dropIndex</i> in the
        /// supplied barItems collection.
        /// <para>
        /// If the <i>draggedItem</i> is dropped on itself or one position after its current position
        /// the bar is only invalidated. </para>
        /// </remarks>
        internal void MoveBarItem(Bar bar, BarItem draggedItem, int dropIndex, IList barItems)
        {
            int currentIndex = barItems.IndexOf(draggedItem);
            ArrayList list = new ArrayList(barItems);

            // Dropping on its own slot or the slot just after it leaves the order unchanged, so
            // only a repaint is needed. Example: an item at index 2 dropped at index 2 or 3 stays
            // at index 2.
            if (currentIndex != dropIndex && dropIndex != currentIndex + 1)
            {
                DesignerTransaction transaction = null;


                bar.SuspendLayout();
                // Create the Transaction.

                if (DesignMode)
                {
                    IDesignerHost host = (IDesignerHost)GetService(typeof(IDesignerHost));
                    // A nested transaction is not opened when the host is already in one, so the
                    // move becomes part of the outer operation and is committed by it.
                    if (host.InTransaction == false)
                        transaction = host.CreateTransaction("Move " + draggedItem.Name);

                }

                list.RemoveAt(currentIndex);

                // The drop index was measured before the dragged item was removed, so an index
                // beyond the old position shifts down by one. Example: item at 1 dropped at 4 is
                // removed, then inserted at 3, which is still just before the item that was at 4.
                if (dropIndex > currentIndex)
                    dropIndex--;

                list.Insert(dropIndex, draggedItem);

                // Every item's Index is rewritten through its PropertyDescriptor so the designer
                // records each change inside the transaction; setting the list alone would not
                // reach the items.
                for (int i = 0; i < list.Count; i++)
                {
                    PropertyDescriptor pd = TypeDescriptor.GetProperties(list[i])["Index"];
                    pd.SetValue(list[i], i);
                }

                // Commit the Transaction.
                if (transaction != null)
                    transaction.Commit();

                // GraphicsItems[0] is read only after checking the length, because an item may
                // have no graphics items.
                if (draggedItem.GraphicsItems.Length > 0)
                {
                    if (draggedItem.GraphicsItems[0].Selectable)
                        SelectedItem = draggedItem;
                }
                // Layout is resumed without an immediate layout and then forced once, so the
                // reorder produces a single layout pass.
                bar.ResumeLayout(false);
                bar.PerformLayout();
            }
            else
                bar.Invalidate();
        }

        /// <summary>
        /// Processes the mouse move event.
        /// </summary>
        /// <param name="e">Information about the mouse event.</param>
        internal void ProcessMouseMove(MouseEventArgs e)
        {
            IGraphicsItem graphicsItem = GraphicsItemFromPoint(e.Location);

            // If the cursor has found another graphics item
            if (pCurrentGraphicsItem != graphicsItem)
            {
                // If we are now hot tracking a different button, revert
                // the previous button.
                if (pCurrentGraphicsItem != null)
                {
                    GraphicsItemGoesCold();
                }

                pCurrentGraphicsItem = graphicsItem;

                if (pCurrentGraphicsItem != null && ItemEnabled(pCurrentGraphicsItem))
                {
                    BarItem item = graphicsItem.Item;
                    // Handle case where GraphicItem does not have parent item
                    if (item == null || item.Enabled == true)
                    {
                        GraphicsItemGoesHot();
                    }
                }

                if (DesignMode == false)
                {
                    if (pCurrentGraphicsItem != null)
                    {
                        // The tip is cleared before the new one is set, so the tooltip refreshes
                        // even when two adjacent items share the same text.
                        pToolTip.SetToolTip(this, "");
                        pToolTip.SetToolTip(this, pCurrentGraphicsItem.Tip);
                    }
                    else
                    {
                        pToolTip.SetToolTip(this, "");
                    }
                }
            }

            // At DesignTime the cursor cannot be set via the events since these only fire when                
            if (DesignMode == true)
            {
                if (pCurrentGraphicsItem != null)
                {
                    Point pos = PointToClient(Cursor.Position);
                    Cursor.Current = pCurrentGraphicsItem.GetCursor(pos);
                }
            }
        }

        /// <summary>
        /// Done when the mouse leaves the bar.
        /// </summary>
        internal void ProcessMouseLeave()
        {
            if (pCurrentGraphicsItem != null)
            {

                GraphicsItemGoesCold();
            }

            pCurrentGraphicsItem = null;
        }

        // If item is marked.Checked and item.CheckOnClick is set resets the
        // Checked value on the item.
        internal void CheckableItemClickedProcessing(BarItem item)
        {
            ICheckable checkableItem = item as ICheckable;
            if (checkableItem != null)
            {
                if (checkableItem.CheckOnClick == true)
                {
                    if (checkableItem.Checked == true)
                    {
                        // A checked item in a group is unchecked on click only when the group
                        // allows unchecking. This stops the last checked member of a radio-style
                        // group from being cleared.
                        if (checkableItem.CheckGroupIdentifier == "" || checkableItem.EnableGroupUncheck == true)
                        {
                            // The value is set through the design-time property path so the
                            // designer sees and serialises the change.
                            PropertyUtilities.SetDesignTimePropertyValue(checkableItem, "Checked", false);
                        }
                    }
                    else
                    {
                        PropertyUtilities.SetDesignTimePropertyValue(checkableItem, "Checked", true);
                    }
                }
            }
        }


        /// <summary>
        /// True if the point is over a BarItem that taks mouse input.
        /// </summary>
        internal virtual bool MouseInputRequired(Point point)
        {
            foreach (IGraphicsItem item in GraphicsItems)
            {
                // Only free graphics items with a click operation count here; items belonging to a
                // BarItem are ignored.
                if (item.Item == null && item is IClickOperation)
                {
                    if (item.Bounds.Contains(point) == true)
                        return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Allow parent objects to do control initialisation.
        /// </summary>        
        internal virtual void InitialiseControl()
        {
            pControlInitialised = true;
        }

        internal virtual List<Type> GetResetTypes()
        {
            return new List<Type>();
        }

        internal virtual void OnSaveConfiguration(ConfigurationInformation configuration)
        {
        }

        internal virtual void OnLoadConfiguration(ConfigurationInformation configuration)
        {
        }

        /// <summary>
        /// Called when a item is uncolded.
        /// </summary>
        /// <param name="item">The item that went cold.</param>
        internal virtual void OnItemCold(IGraphicsItem item)
        {
            if (item.Item != null)
                item.Item.IsHot = false;
        }

        /// <summary>
        /// Called when a item is hot.
        /// </summary>
        /// <param name="item">The item that went hot.</param>
        internal virtual void OnItemHot(IGraphicsItem item)
        {
            if (item.Item != null)
                item.Item.IsHot = true;
        }

        /// <summary>
        /// Called when a item is clicked.
        /// </summary>
        /// <param name="item">The item that was clicked.</param>
        internal virtual void OnItemClicked(IGraphicsItem item)
        {
        }


        /// <summary>
        /// Called when a item is changes it's Enabled state.
        /// </summary>
        /// <param name="item">The item that changed.</param>
        internal virtual void OnItemEnabled(BarItem item)
        {
        }

        /// <summary>
        /// Called when a item is changes it's Visible state.
        /// </summary>
        /// <param name="item">The item that changed.</param>
        internal virtual void OnItemVisible(BarItem item)
        {
            this.PerformLayout();
        }

        internal virtual void OnImageListChanged()
        {
        }

        #endregion Functions - Internal
        #region Functions - Protected

        /// <summary>
        /// Gets the ccurrent cursor.
        /// </summary>
        internal System.Windows.Forms.Cursor CursorBase
        {
            get { return base.Cursor; }
        }

        protected void UpdateExternalControlZOrder(Control externalControl)
        {
            // A fill-docked control is brought to the front so that, with z-order based docking,
            // it fills only the space other docked controls leave.
            if (externalControl.Dock == DockStyle.Fill)
            {
                externalControl.BringToFront();
            }
        }
        #endregion

        #region Functions - Private

        /// <summary>
        /// Performs item selection for the following design-time selection behaviors:
        /// <list type="table">
        ///		<listheader>
        ///			<term>Behavior</term>
        ///			<description></description>
        ///		</listheader>
        ///		<item>
        ///			<term>General selection.</term> 
        ///			<description>General selection by the current ISelectionService.</description>
        ///		</item>
        ///		<item>
        ///			<term>General selection toggle.</term> 
        ///			<description>General selection toggle via the <i>Shift</i> key by the current
        ///			ISelectionService.</description>
        ///		</item>
        /// </list>
        /// </summary>
        private void ProcessDesignTimeSelection(BarItem item)
        {
            // Trap for special toggle selection logic
            ISelectionService selectionService = (ISelectionService)GetService(typeof(ISelectionService));

            // Shift toggles the item in the designer's selection set; otherwise the item becomes
            // the sole selection.
            if ((ModifierKeys & Keys.Shift) == Keys.Shift)
            {
                // Toggle the selected item to the current selection set.
                selectionService.SetSelectedComponents(new IComponent[] { item }, SelectionTypes.Toggle);
            }
            else
            {
                // Just select item.
                selectionService.SetSelectedComponents(new IComponent[] { item });
            }
        }


        private void ProcessDragging(MouseEventArgs e)
        {
            if (pCurrentDragBehavior != null)
                // Update the current drag behavior.
                pCurrentDragBehavior.Update(e.Location);
            else if (LayoutUtility.Distance(e.Location, pMouseDownLocation) >= 5)
            {
                // Mouse has moved 5 pixels since the initial location.
                // Find the GraphicsItem in the original mouse down location.

                pDraggedItem = GraphicsItemFromPoint(pMouseDownLocation);

                // Request any drag behaviors from the graphics item dragged
                if (pDraggedItem != null)
                {
                    pCurrentDragBehavior = (IDragBehavior)pDraggedItem.GetOperation(typeof(IDragBehavior));

                    // If the item does not have it's own drag behaviour, supply one provided by
                    // the Bar that can move the item.
                    if (pCurrentDragBehavior == null && pDraggedItem.Item != null)
                        pCurrentDragBehavior = CreateBarItemDragBehavior(pDraggedItem);

                    if (pCurrentDragBehavior != null)
                        // Start the supplied drag behaviour.
                        pCurrentDragBehavior.Start(pDraggedItem, pMouseDownLocation);
                }
            }
        }
        /// <summary>
        /// Holds the animation code that handles highlighting current graphics area.
        /// </summary>
        private void GraphicsItemGoesHot()
        {

            if (DesignMode == false)
            {
                GraphicsItemMouseMoveProcessing(pCurrentGraphicsItem, true);
                ProcessButtonImageExpandEffect(pCurrentGraphicsItem);

                if (ItemEnabled(pCurrentGraphicsItem) == true)
                {
                    OnItemHot(pCurrentGraphicsItem);
                    BarItem item = pCurrentGraphicsItem.Item;
                    if (item != null)
                        item.FireHotEvent();
                }
            }
        }
        private void GraphicsItemGoesCold()
        {
            if (DesignMode == false)
            {
                GraphicsItemMouseMoveProcessing(pCurrentGraphicsItem, false);
                ProcessButtonImageExpandEffect(null);

                if (ItemEnabled(pCurrentGraphicsItem) == true)
                {
                    OnItemCold(pCurrentGraphicsItem);
                    BarItem item = pCurrentGraphicsItem.Item;
                    if (item != null)
                        item.FireColdEvent();
                }
            }
        }

        private void ProcessButtonImageExpandEffect(IGraphicsItem graphicsItem)
        {
            BarItem item = null;
            if (graphicsItem != null)
                item = graphicsItem.Item;

            // Expand runs only when the hot BarItem changes. Moving between graphics items of the
            // same BarItem does not collapse and re-expand it.
            if (pHotItem != item)
            {
                // turn expand of for items regardless
                if (pHotItem != null)
                {
                    TransitionExpand(pHotItem, false);
                }

                // null if new control is not an item that requires mouse tracking
                pHotItem = item;

                // hot if only a new control
                if (pHotItem != null)
                {
                    TransitionExpand(pHotItem, true);
                }
            }
        }


        private ControlSurfaceState GetGraphicsItemState(bool hot, IGraphicsItem currentItem, IGraphicsItem graphicsItem)
        {
            ControlSurfaceState state = ControlSurfaceState.Cold;
            // When hot, Checked or selected items show as Pressed. The item under the pointer
            // shows as Hot, and its sibling parts show as Default.
            if (hot == true)
            {
                // Changes style of checked items when the drop-down is invoked
                if (ItemChecked(graphicsItem) == true)
                    state = ControlSurfaceState.Pressed;
                else
                    state = (currentItem == graphicsItem) ? ControlSurfaceState.Hot : ControlSurfaceState.Default;
            }
            else
            {
                if (ItemChecked(graphicsItem) == true)
                    state = ControlSurfaceState.Checked;
                else
                    state = ControlSurfaceState.Cold;
            }
            return state;
        }

        private bool ItemChecked(IGraphicsItem graphicsItem)
        {
            // The selected item counts as checked, so the selection is drawn like a checked
            // button.
            return (SelectedItem != null && (SelectedItem == graphicsItem.Item)) ||
            ((graphicsItem.Item is ICheckable) && (((ICheckable)graphicsItem.Item).Checked == true));

        }

        private void FocusFirstItem()
        {
            // Clear any current focused item.
            ResetFocusedItems();

            int itemIndex = 0;

            // Find the first focusable item.
            while (itemIndex < pGraphicsItems.Count && pGraphicsItems[itemIndex].Focusable == false)
                itemIndex++;

            // If the itemIndex is less than the number of graphic items in the collection
            // there was a focusable item.
            if (itemIndex < pGraphicsItems.Count)
            {
                pFocusedItem = pGraphicsItems[itemIndex];
                pFocusedItem.Focused = true;
            }
        }

        /// <summary>
        /// Clears any current Focused item.
        /// </summary>
        private void ResetFocusedItems()
        {
            // Clear any current focused item.
            for (int j = 0; j < pGraphicsItems.Count; j++)
            {
                if (pGraphicsItems[j].Focusable == true)
                    pGraphicsItems[j].Focused = false;
            }

            pFocusedItem = null;
        }

        /// <summary>
        /// Sets the graphic item corresponding to the previous focusable item in the
        /// sequence.
        /// <remarks>
        /// These items are set when the items registers for mouse events via the IMouseEventProcessor
        /// interface item parameter in the RegisterInterest method.
        /// </remarks>
        /// </summary>
        private void FocusPreviousItem()
        {
            // Find the current index.
            int currentIndex = pGraphicsItems.IndexOf(pFocusedItem);

            // Find the previous graphic item that is focusable.
            int itemIndex = currentIndex - 1;
            // An index of -1 from an unfocused bar makes the search start at -2, so Left or Up
            // does nothing until some item has focus.
            while (itemIndex >= 0 && pGraphicsItems[itemIndex].Focusable == false)
                itemIndex--;

            // At either end focus stays where it is; navigation does not wrap.
            if (itemIndex >= 0)
            {
                // Clear any current focus.
                if (pFocusedItem != null)
                    pFocusedItem.Focused = false;

                pFocusedItem = pGraphicsItems[itemIndex];
                pFocusedItem.Focused = true;
            }
        }

        /// <summary>
        /// Sets the next graphic item that is Focusable in the sequence.
        /// </summary>
        private void FocusNextItem()
        {
            // Find the current index.
            int currentIndex = pGraphicsItems.IndexOf(pFocusedItem);

            // Find the next graphic item that is focusable.
            int itemIndex = currentIndex + 1;

            // With no focused item, IndexOf gives -1, so the search starts at index 0 and Right or
            // Down focuses the first focusable item.
            while (itemIndex < pGraphicsItems.Count && pGraphicsItems[itemIndex].Focusable == false)
                itemIndex++;

            if (itemIndex < pGraphicsItems.Count)
            {
                // Clear any current focus.
                if (pFocusedItem != null)
                    pFocusedItem.Focused = false;

                pFocusedItem = pGraphicsItems[itemIndex];
                pFocusedItem.Focused = true;
            }
        }

        /// <summary>
        /// Processes the click event for the supplied item.
        /// </summary>
        private void ProcessItemClicked(IGraphicsItem item)
        {
            BarItem barItem = item.Item;

            if (barItem != null)
            {
                OnItemClicked(item);
                barItem.FireClickEvent(item);
            }
        }

        /// <summary>
        /// Performs mouse hot tracking encompassing simple transition moves and colour changes.
        /// </summary>
        /// <param name="currentGraphicsItem"> current item that has the cursor over it. If null it is assumed that mouse no longer over bar.</param>
        private void DrawButtonPressed(IGraphicsItem currentGraphicsItem)
        {
            // If it is the first item then the colours etc have to be set for all on the button.
            bool firstItem = (currentGraphicsItem.Item != null) && (currentGraphicsItem.Item.GraphicsItems[0] == currentGraphicsItem);
            // Pressing the first graphics item presses the whole BarItem. This assumes the BarItem
            // has at least one graphics item.
            if (firstItem)
            {
                BarItem item = currentGraphicsItem.Item;
                foreach (IGraphicsItem g in item.GraphicsItems)
                {
                    TransitionColor(g, ControlSurfaceState.Pressed);
                    TransitionMove(g, true);
                }
            }
            else
            {
                // If the item has a parent check for, parent and transition all other items
                BarItem item = currentGraphicsItem.Item;
                if (item != null)
                {
                    // Pressed item state, default for the others
                    foreach (IGraphicsItem g in item.GraphicsItems)
                    {
                        // Pressing any other part presses only that part; its siblings go to
                        // Default and do not move.
                        TransitionColor(g, ((g == currentGraphicsItem) ? ControlSurfaceState.Pressed : ControlSurfaceState.Default));
                        TransitionMove(g, (g == currentGraphicsItem) ? true : false);
                    }
                }
                else
                {
                    TransitionColor(currentGraphicsItem, ControlSurfaceState.Pressed);
                    TransitionMove(currentGraphicsItem, true);
                } // else 
            }
        }

        /// <summary>
        /// Performs the action required when a key is pressed either for 
        /// spacebar or return.
        /// </summary>
        private void ProcessKeyDownEvent(Keys key)
        {
            if (FocusedItem != null)
                DrawButtonPressed(FocusedItem);
        }

        /// <summary>
        /// Performs the action required when a key is unpressed either for 
        /// spacebar or return and then passes any other keys to the current
        /// BarItem that implements the IKeyPressOperation interface for 
        /// processing.
        /// </summary>
        private void ProcessKeyUpEvent(Keys key)
        {
            IGraphicsItem currentItem = FocusedItem;

            if (currentItem != null)
            {
                if (key == Keys.Space || key == Keys.Return)
                {
                    // Process this as mouse click so it will update the screen etc.
                    DistributeClick(currentItem);
                }
                else
                {
                    // Keys other than Space and Return go to the focused item's key operation, if
                    // it has one.
                    IKeyPressOperation keyPressOperation =
                        (IKeyPressOperation)currentItem.GetOperation(typeof(IKeyPressOperation));

                    if (keyPressOperation != null)
                        keyPressOperation.Perform(ModifierKeys, key);
                }

                UpdateBarItemGraphics(currentItem);
            }
        }

        /// <summary>
        /// Performs any actions required to display the selected BarItem correctly.
        /// </summary>
        private void PerformMouseDownActions(IGraphicsItem graphicsItem)
        {

            // From the active child item back sets focus to the QATPopup for example
            FocusGraphicsItem(graphicsItem);
        }

        private void DistributeClick(IGraphicsItem graphicsItem)
        {
            BarItem item = graphicsItem.Item;

            // The switch stays off for the whole click so an item moving under the cursor during
            // the click is not refreshed or clicked again. It is re-enabled only if no step
            // throws.
            this.MouseUpEnableSwitch.Enabled = false;
            SelectGraphicsItem(graphicsItem);

            if (item != null)
                CheckableItemClickedProcessing(item);

            IClickOperation clickOperation = (IClickOperation)graphicsItem.GetOperation(typeof(IClickOperation));

            if (clickOperation != null)
            {
                if (item == null || item.Enabled == true)
                    clickOperation.Perform(this);
            }
            // The clicked event must not occur at design time as this indicates it is the
            // users code that generates the click
            if (DesignMode == false)
                ProcessItemClicked(graphicsItem);

            this.MouseUpEnableSwitch.Enabled = true;

        }

        private bool ItemEnabled(IGraphicsItem graphicsItem)
        {
            return graphicsItem != null && ((graphicsItem.Item == null) || (graphicsItem.Item.Enabled == true));
        }

        private void SetTipAppearance(TipAppearance value)
        {
            string text = "";
            pTipAppearance = value;
            // If the value has been set after the instantiated the control     
            if (pToolTip != null)
            {
                text = pToolTip.GetToolTip(this);

                // The handler is detached before disposal, and a new ToolTip is built each time.
                // The current tip text is carried over.
                pToolTip.Draw -= OnDrawToolTip;
                pToolTip.Dispose();
            }

            pToolTip = new ToolTip();
            pToolTip.ShowAlways = true;
            pToolTip.OwnerDraw = false;
            pToolTip.SetToolTip(this, text);

            // Only Gradient uses owner drawing; other values use the standard ToolTip look.
            if (pTipAppearance == TipAppearance.Gradient)
            {
                pToolTip.OwnerDraw = true;
                pToolTip.Draw += new DrawToolTipEventHandler(OnDrawToolTip);
            }
        }

        private static bool KeyAlreadyProcessedByPreProcessMessage(KeyEventArgs e)
        {
            return e.KeyCode == Keys.Return || e.KeyCode == Keys.Space;
        }

        private void SelectGraphicsItem(IGraphicsItem graphicsItem)
        {
            if (graphicsItem != null)
            {
                BarItem barItem = graphicsItem.Item;

                if (graphicsItem.Selectable == true && barItem != null && barItem.Enabled == true)
                    SelectedItem = barItem;
            }
        }

        private void FocusGraphicsItem(IGraphicsItem graphicsItem)
        {
            // graphicsItem may be null

            BarItem barItem = graphicsItem == null ? null : graphicsItem.Item;

            if (graphicsItem == null || (graphicsItem.Focusable == true))
            {
                // Disabled items can take focus in the designer so they can still be selected
                // there.
                if ((barItem == null) || (barItem.Enabled == true || DesignMode == true))
                    FocusedItem = graphicsItem;
            }
        }
        private void SetFocusedItem(IGraphicsItem graphicsItem)
        {
            // Removes focus from the the focused item.
            if (pFocusedItem != null)
                pFocusedItem.Focused = false;

            // Sets the new focused item and the previous item to the new focus item.
            pFocusedItem = graphicsItem;
            // The previous item is always kept equal to the current one, so OnEnter can restore
            // the last focused item.
            pPreviousFocusedItem = pFocusedItem;

            if (pFocusedItem != null)
            {
                // Sets focus to the new focused item.
                pFocusedItem.Focused = true;

                // Focus the active container if not focused already
                this.Focus();
            }
        }


        private void GraphicsItemMouseMoveProcessing(IGraphicsItem item, bool hot)
        {
            if (item != null)
            {
                if (item.Item != null)
                {
                    foreach (IGraphicsItem subItem in item.Item.GraphicsItems)
                    {
                        ControlSurfaceState state = GetGraphicsItemState(hot, item, subItem);
                        TransitionColor(subItem, state);
                    }
                }
                else
                {
                    ControlSurfaceState state = GetGraphicsItemState(hot, item, item);
                    TransitionColor(item, state);
                }
            }
        }


        private void PerformMouseUpGraphicsItemMoveEffect(IGraphicsItem currentGraphicsItem)
        {
            pMouseDown = false;

            if (DesignMode == false && currentGraphicsItem != null)
            {

                // This mirrors DrawButtonPressed. The first part releases every sibling, and other
                // parts release only themselves. A checked item stays in the pressed position.
                bool firstItem = (currentGraphicsItem.Item != null) && (currentGraphicsItem.Item.GraphicsItems[0] == currentGraphicsItem);

                // All items might not be parent as { item //button image} item is currentParent //button image}
                ICheckable checkableItem = currentGraphicsItem.Item as ICheckable;
                bool itemChecked = checkableItem != null && checkableItem.Checked;

                if (firstItem)
                {
                    BarItem item = currentGraphicsItem.Item;
                    foreach (IGraphicsItem g in item.GraphicsItems)
                        TransitionMove(g, itemChecked);
                }
                else
                    TransitionMove(currentGraphicsItem, itemChecked);
            }
        }


        /// <summary>
        /// Provides the Design-Time initialisation code.
        /// </summary>
        private void PerformControlInitialisation()
        {
            BarItem focusedItem = null;
            try
            {
                // The focusItem.Item is recordered in order to change the focusedItem back to this 
                // Item after the new controls are added. 
                SuspendLayout();

                InitialiseControl();

                if (FocusedItem != null)
                {
                    // The BarItem is saved rather than its graphics item, because initialisation
                    // may rebuild the graphics items.
                    focusedItem = FocusedItem.Item;
                }

                Initialised = true;
            }
            finally
            {
                ResumeLayout(false);
            }

            PerformLayout();

            if (focusedItem != null)
            {
                // Focus moves to the first graphics item of the saved BarItem, which is assumed to
                // still have at least one.
                FocusedItem = focusedItem.GraphicsItems[0];
            }
            else
            {
                // Without a saved item, the first graphics item gets focus only if the bar itself
                // has focus. It is not checked for being focusable.
                if (Focused == true && GraphicsItems.Count > 0)
                {
                    FocusedItem = GraphicsItems[0];
                }
            }
        }

        private void UpdateBarItemGraphics(IGraphicsItem graphicsItem)
        {
            if (this.MouseUpEnableSwitch.Enabled == true)
            {
                bool hot = IsGraphicsItemHot(graphicsItem);
                GraphicsItemMouseMoveProcessing(graphicsItem, hot);
                PerformMouseUpGraphicsItemMoveEffect(graphicsItem);
            }
        }

        private bool IsGraphicsItemHot(IGraphicsItem graphicsItem)
        {
            bool enabled = graphicsItem.Item == null || graphicsItem.Item.Enabled;
            // An item counts as hot only while the bar has focus and the pointer is inside the
            // item's bounds.
            return enabled && Focused && graphicsItem.Bounds.Contains(PointToClient(Cursor.Position));

        }

        private Cursor ProcessGetCursor()
        {
            if (DesignMode == true)
                return base.Cursor;
            Point location = this.PointToClient(Cursor.Position);

            // During a drag the dragged item sets the cursor even when the pointer is over another
            // item.
            if (pCurrentDragBehavior != null && pDraggedItem != null)
                return pDraggedItem.GetCursor(location);

            if (pCurrentGraphicsItem != null && ItemEnabled(pCurrentGraphicsItem))
                return (pCurrentGraphicsItem.GetCursor(location));

            // Default to parent's cursor
            return base.Cursor;
        }

        #endregion Functions - Private
    }
}
