/*
 * Provides the shared behaviour of a clickable bar item that may carry a separate sub button and a
 * drop-down ContextMenuStrip, and leaves border width, menu indicator placement, hit region and
 * drawing to descendants through abstract members. Property setters feed either PerformLayout,
 * where LayoutItem sizes the control and computes the text, image, main and sub rectangles, or
 * SetButtonEffects. Mouse, keyboard, focus and programmatic presses set the pHot, pPressed and
 * pSubPressed flags. The colour getters turn those flags into a CommandItemState and a colour, and
 * a changed state queues colour, move and image-expand effects on pAnimator. OnPaint reads the
 * current effect values and hands them to the abstract drawing methods, while ProcessClick raises
 * Click or SubClick, pushes DialogResult to the top-level form and shows the menu, with
 * MouseUpEnableSwitch holding back the mouse-up reset until the menu closes.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Text;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Runtime.CompilerServices;
using DorteRix.Common.Licensing;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Visual state derived from the hot, pressed and checked flags by GetBackgroundColor and
    /// GetSubButtonBackgroundColor; SetButtonEffects compares it with the cached state to decide
    /// whether any effect must start. Undefined is only the starting value inside those getters,
    /// since every branch replaces it. Active marks a part that lies inside the hot region while
    /// the pointer is not over that part's own bounds, and Pressed or Checked makes SetupMoveEffect
    /// shift the content.
    /// </summary>
    internal enum CommandItemState
    {
        Undefined,
        Normal,
        Active,
        Hot,
        Pressed,
        Checked
    }

    /// <summary>
    /// Abstract base control for bar command items: descendants supply GetBorderWidth,
    /// GetMenuIndicatorSizeAndPosition, PointInPressRegion and the drawing methods, and sizing, hot
    /// tracking, state colours, animation and click handling are shared here. IButtonControl lets a
    /// form use it as an accept or cancel button, ISupportInitialize lets EndInit rebuild image and
    /// effects after the designer loads properties, and IMouseEventProcessor supplies leave and up
    /// handling, whose ProcessUpEvent also serves OnKeyUp.
    /// </summary>
    public abstract class CommandItem : Control, IButtonControl, ISupportInitialize, IMouseEventProcessor
    {
        private Justification pTextJustification = Justification.Center;
        private ContentAlignment pTextAlign = ContentAlignment.MiddleCenter;
        private ContentAlignment pImageAlign = ContentAlignment.MiddleCenter;
        private TextImageRelation pTextImageRelation = TextImageRelation.ImageBeforeText;
        private bool pChecked = false;
        private TipAppearance pTipAppearance;
        /// <summary>
        /// Image, ImageIndex and ImageKey are kept mutually exclusive by their setters;
        /// SetItemImage resolves whichever is set into pItemImage.
        /// </summary>
        private Image pImage = null;
        private ImageList pImageList = null;
        /// <summary>
        /// -1 means no index selected, and an empty pImageKey likewise means no key.
        /// </summary>
        private int pImageIndex = -1;
        private string pImageKey = "";
        /// <summary>
        /// Opacity pair stored after ClipOpacity; CurrentOpacity picks the hot-track value while
        /// pHot is set, and DrawCommandItemBackground scales every alpha by it.
        /// </summary>
        private int pOpacity = 255;
        private int pOpacityHotTrack = 255;
        private TextRenderingHint pTextRenderingHint;
        /// <summary>
        /// Color.Empty here means inherit, and the ForeColor getter then returns the parent's
        /// ForeColor.
        /// </summary>
        private Color pForeColor = Color.Empty;
        /// <summary>
        /// Hot, checked and pressed colours start as Color.Empty; the Get...Color helpers skip any
        /// that DrawingUtilities.Visible does not accept and fall back along a chain ending at
        /// ForeColor or BackColor.
        /// </summary>
        private Color pHotTrackForeColor = Color.Empty;
        private Color pHotTrackBackColor = Color.Empty;
        private Color pHotTrackActiveBackColor;
        private Color pCheckedForeColor;
        private Color pCheckedBackColor;
        private Color pPressedForeColor = Color.Empty;
        private Color pPressedBackColor = Color.Empty;
        /// <summary>
        /// Drop-down shown by ProcessClick; the Menu setter moves the Closed subscription onto
        /// whichever strip is current.
        /// </summary>
        private ContextMenuStrip pMenu = null;
        private Position pMenuPosition = Position.None;
        private bool pCheckOnClick = false;
        private DialogResult pDialogResult = DialogResult.None;
        private bool pAnimate = true;
        /// <summary>
        /// Setting AutomaticSize or AutomaticHeight to true clears the other, so SetControlSize
        /// applies at most one of them.
        /// </summary>
        private bool pAutomaticSize = true;
        private bool pAutomaticHeight = false;
        /// <summary>
        /// Handler lists for the events re-declared with new; they are separate from Control's own
        /// event storage, so FireEvent here reaches only handlers added through this class's
        /// events.
        /// </summary>
        private EventHandler pBackColorChangedHandler;
        private EventHandler pForeColorChangedHandler;
        private EventHandler pClickHandler;
        private EventHandler pSubClickHandler;
        /// <summary>
        /// Inset between the drawing bounds and the content, recomputed by LayoutItem as
        /// GetBorderWidth() + 5.
        /// </summary>
        private int pBorderMargin;
        /// <summary>
        /// Gap inserted between image and text, and only when both are present.
        /// </summary>
        private int pInternalMargin = 4;
        private Image pItemImage;
        /// <summary>
        /// Created once by InitialiseEffects and kept across later rebuilds, so the Rectangle
        /// assigned by LayoutImage survives them.
        /// </summary>
        private ExpandEffect pImageExpandEffect = null;
        /// <summary>
        /// Layout results written by LayoutItem: the drawing bounds, those bounds inset by
        /// BorderMargin and the indicator strip, the text and image slots, and the final text
        /// rectangle aligned inside its slot.
        /// </summary>
        private Rectangle pItemClientRectangle = Rectangle.Empty;
        private Rectangle pItemContentRectangle = Rectangle.Empty;
        private Rectangle pTextBounds = Rectangle.Empty;
        private Rectangle pImageBounds = Rectangle.Empty;
        private Rectangle pTextRectangle = Rectangle.Empty;
        private MoveEffect pItemMoveEffect;
        /// <summary>
        /// pHot follows PointInPressRegion or focus; pPressed and pSubPressed are set by a
        /// left-button or key press and cleared by an up event.
        /// </summary>
        private bool pHot;
        private bool pPressed;
        private bool pSubPressed;
        /// <summary>
        /// Gate checked by OnMouseUp: ProcessClick closes it, and it reopens when a click ends
        /// without a menu or when the menu closes.
        /// </summary>
        private MouseUpEnableSwitch pMouseUpEnableSwitch;
        /// <summary>
        /// Disposed and cleared in Dispose.
        /// </summary>
        private DorteRixLicense pLicense;
        /// <summary>
        /// Replaced by SetTipAppearance during construction, which carries the tip text over to the
        /// new instance.
        /// </summary>
        private ToolTip pToolTip = new ToolTip();
        /// <summary>
        /// False while the constructor runs, so OnLayout and SetControlSize do nothing before the
        /// effects and animator exist.
        /// </summary>
        private bool pInitialised;
        /// <summary>
        /// Cursor that was current when the item became hot, restored by SetMouseCursor once it is
        /// no longer hot.
        /// </summary>
        private Cursor pOriginalCursor;

        /// <summary>
        /// Constructor.
        /// </summary>
        public CommandItem()
        {
            this.InitializeComponent();
            // Initialised stays false until the last constructor step, so layout requests raised
            // by the setup below are ignored by OnLayout.
            this.Initialised = false;
            // SupportsTransparentBackColor has to be on before BackColor is set to
            // Color.Transparent below, which Control would otherwise reject; UserPaint with
            // AllPaintingInWmPaint routes all drawing through OnPaint, and OptimizedDoubleBuffer
            // draws off-screen first.
            base.SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
            base.SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            base.SetStyle(ControlStyles.UserPaint, true);
            base.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            base.UpdateStyles();
            this.pMenu = null;
            this.pMenuIndicatorPosition = Position.None;
            this.pMenuIndicatorSize = 0;
            // pAnimator must exist before Checked or any colour setter runs, because
            // SetupColorEffect queues effects on it.
            this.pAnimator = new Animator(this, 20);
            base.Cursor = Cursors.Default;
            // Assigning base.BackColor instead of this.BackColor skips ButtonColorsChanged, which
            // would use the colour effects that InitialiseEffects has not created yet.
            base.BackColor = Color.Transparent;
            base.Text = "";
            // Goes through SetTipAppearance, which disposes the ToolTip from the field initializer
            // and creates an owner-drawn one for the gradient look.
            this.TipAppearance = TipAppearance.Gradient;
            // Builds the colour, move and image effects from the current state; OnPaint
            // dereferences them, so they must exist before the first paint.
            this.InitialiseEffects();
            this.pMouseUpEnableSwitch = new MouseUpEnableSwitch(this);
            this.Initialised = true;
        }

        #region Attributes

        [
        Browsable(true),
        Category("Appearance"),
        DefaultValue(false),
        Description("Set the checked state.")
        ]
        public bool Checked
        {
            get
            {
                return this.pChecked;
            }
            set
            {
                // Fast-forwarded so a programmatic change, including the CheckOnClick toggle,
                // takes effect promptly; effects start only if the derived state changes, e.g.
                // checking a hot item moves it from Hot to Pressed.
                this.pChecked = value;
                this.SetButtonEffects(true);
            }
        }

        [
        Browsable(true),
        StyleProperty,
        Category("Appearance"),
        DefaultValue(Justification.Center),
        Description("Specifies the justification of the text displayed on the control.")
        ]
        public Justification TextJustification
        {
            get
            {
                return pTextJustification;
            }
            set
            {
                pTextJustification = value;
                this.PerformLayout();
            }
        }


        [
            Browsable(true),
            StyleProperty,
            Category("Appearance"),
            DefaultValue(ContentAlignment.MiddleCenter),
            Description("Specifies the position of the text displayed on the control.")
        ]
        public ContentAlignment TextAlign
        {
            get
            {
                return pTextAlign;
            }
            set
            {
                this.pTextAlign = value;
                this.PerformLayout();
            }
        }

        [
            Browsable(true),
            StyleProperty,
            Category("Appearance"),
            DefaultValue(ContentAlignment.MiddleCenter),
            Description("Specifies the position of the image displayed on the control.")
        ]
        public ContentAlignment ImageAlign
        {
            get
            {
                return pImageAlign;
            }
            set
            {
                this.pImageAlign = value;
                this.PerformLayout();
            }
        }

        [
            Browsable(true),
            StyleProperty,
            Category("Appearance"),
            DefaultValue(TextImageRelation.ImageBeforeText),
            Description("Specifies the position of the text relative to the image.")
        ]
        public TextImageRelation TextImageRelation
        {
            get
            {
                return pTextImageRelation;
            }
            set
            {
                // Decides whether CalculateWidth adds image and text widths side by side or takes
                // the larger one, and the same for height when stacked.
                this.pTextImageRelation = value;
                this.PerformLayout();
            }
        }

        [
        Browsable(true),
        DefaultValue(""),
        Category("Appearance"),
        Description("The text displayed on the control.")
        ]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public override string Text
        {
            get
            {
                return base.Text;
            }
            set
            {
                // Text affects both the measured size and the empty-content fallback, so layout
                // runs after every change; an empty string measures as zero.
                base.Text = value;
                this.PerformLayout();
            }
        }

        [
        Browsable(true),
        Category("Appearance"),
        DefaultValue(""),
        Description("The text on the ToolTip displayed when the cursor hover over the control.")
        ]
        public string Tip
        {
            get
            {
                // Reads through pToolTip, so it returns the tip carried over when SetTipAppearance
                // replaces the ToolTip.
                return this.pToolTip.GetToolTip(this);
            }
            set
            {
                this.pToolTip.SetToolTip(this, value);
            }
        }

        [
        StyleProperty,
        Category("Appearance"),
        DefaultValue(TipAppearance.Gradient),
        Description("The appearance of the ToolTip displayed when the cursor hovers over the control.")
        ]
        public TipAppearance TipAppearance
        {
            get
            {
                return pTipAppearance;
            }
            set
            {
                this.SetTipAppearance(value);
            }
        }

        [
            Browsable(true),
            Category("Appearance"),
            DefaultValue(null),
            Description("The image displayed on the control.")
        ]
        public Image Image
        {
            get
            {
                return this.pImage;
            }
            set
            {
                this.pImage = value;
                // A non-null Image clears index and key so SetItemImage cannot pick a list image;
                // setting null leaves index and key untouched.
                if (this.pImage != null)
                {
                    this.pImageIndex = -1;
                    this.pImageKey = "";
                }
                this.SetItemImage();
            }
        }

        [
            Browsable(true),
            Category("Appearance"),
            DefaultValue(null),
            Description("The ImageList containing the image displayed on the control.")
        ]
        public ImageList ImageList
        {
            get
            {
                return this.pImageList;
            }
            set
            {
                this.pImageList = value;
                // Changing the list re-resolves pItemImage with the current index or key; an empty
                // list yields no image unless Image is set.
                this.SetItemImage();
            }
        }

        [
        Browsable(true),
        Category("Appearance"),
        DefaultValue(-1),
        TypeConverter(typeof(System.Windows.Forms.ImageIndexConverter)),
        Editor("System.Windows.Forms.Design.ImageIndexEditor", typeof(System.Drawing.Design.UITypeEditor)),
        Description("The index of the ImageList image displayed on the control.")
        ]
        public int ImageIndex
        {
            get
            {
                return this.pImageIndex;
            }
            set
            {
                this.pImageIndex = value;
                // Any index other than -1 wins over Image and ImageKey by clearing them; e.g.
                // setting a key and then index 2 leaves only index 2.
                if (this.pImageIndex != -1)
                {
                    this.pImage = null;
                    this.pImageKey = "";
                }
                this.SetItemImage();
            }
        }

        [
            Browsable(true),
            Category("Appearance"),
            DefaultValue(""),
            TypeConverter(typeof(System.Windows.Forms.ImageKeyConverter)),
            Editor("System.Windows.Forms.Design.ImageIndexEditor", typeof(System.Drawing.Design.UITypeEditor)),
            Description("The key of the ImageList image displayed on the control.")
        ]
        public string ImageKey
        {
            get
            {
                return this.pImageKey;
            }
            set
            {
                this.pImageKey = value;
                if (this.pImageKey != "")
                {
                    this.pImage = null;
                    this.pImageIndex = -1;
                }
                this.SetItemImage();
            }
        }
        
        [
        Browsable(true),
        StyleProperty,
        Category("Appearance"),
        DefaultValue(255),
        Description("The opacity of the control, where 0 is transparent and 255 opaque.")
        ]
        public int Opacity
        {
            get
            {
                return pOpacity;
            }
            set
            {
                // Opacity is applied only at paint time in DrawCommandItemBackground, hence the
                // Invalidate.
                this.pOpacity = ColorManagement.ClipOpacity(value);
                this.Invalidate();
            }
        }

        [
        Browsable(true),
        StyleProperty,
        Category("Appearance"),
        DefaultValue(255),
        Description("The opacity of the control when hot. 0 is transparent and 255 opaque.")
        ]
        public int OpacityHotTrack
        {
            get
            {
                return pOpacityHotTrack;
            }
            set
            {
                // Takes effect the next time the control paints while hot, through CurrentOpacity.
                this.pOpacityHotTrack = ColorManagement.ClipOpacity(value);
            }
        }

        [
        StyleProperty,
        Category("Appearance"),
        DefaultValue(TextRenderingHint.SystemDefault),
        Description("The render quality of the text displayed on the control.")
        ]
        public TextRenderingHint TextRenderingHint
        {
            get
            {
                return pTextRenderingHint;
            }
            set
            {
                this.pTextRenderingHint = value;
                this.Invalidate();
            }
        }

        [
        Browsable(true),
        StyleProperty,
        Category("Colors"),
        Description("The colour of the background.")
        ]
        public override Color BackColor
        {
            get
            {
                return base.BackColor;
            }
            set
            {
                // Stored on the base control, then the effects snap to the recomputed colours
                // without animation, and this class's own BackColorChanged event fires.
                base.BackColor = value;
                this.ButtonColorsChanged();
                this.FireBackColorChangedEvent();
            }
        }

        [
        Browsable(true),
        StyleProperty,
        Category("Colors"),
        AmbientValue(typeof(Color), ""),
        Description("The colour of the text displayed on the control.")
        ]
        public override Color ForeColor
        {

            get
            {
                Color color = Color.Empty;

                // Color.Empty means inherit: with a parent the parent's ForeColor is returned,
                // without one the result is Color.Empty; e.g. unset under a panel with black text
                // gives black.
                if (this.pForeColor == System.Drawing.Color.Empty)
                {
                    if (this.Parent != null)
                    {
                        color = this.Parent.ForeColor;
                    }
                }
                else
                {
                    color = pForeColor;
                }
                return color;
            }
            set
            {
                // Storing Color.Empty restores inheritance; ButtonColorsChanged pushes the new
                // colour into the fore colour effect at once.
                this.pForeColor = value;
                this.ButtonColorsChanged();
                EventUtilities.FireEvent("ForeColorChanged", this.pForeColorChangedHandler, this, new EventArgs());
            }
        }

        /// <summary>
        /// Designer hook: ForeColor is written to generated code only when set explicitly, not when
        /// inherited.
        /// </summary>
        private bool ShouldSerializeForeColor()
        {
            return pForeColor != Color.Empty;
        }


        [
        Browsable(true),
        StyleProperty,
        Category("Colors"),
        DefaultValue(typeof(Color), ""),
        Description("The colour of the text when the control is hot.")
        ]
        public Color HotTrackForeColor
        {
            get
            {
                return pHotTrackForeColor;
            }
            // Hot-track and pressed colours are read only when the state next changes, through
            // SetButtonEffects.
            set
            {
                this.pHotTrackForeColor = value;
            }
        }

        [
        Browsable(true),
        StyleProperty,
        Category("Colors"),
        DefaultValue(typeof(Color), ""),
        Description("The colour of the background when the control is hot.")
        ]
        public Color HotTrackBackColor
        {
            get
            {
                return pHotTrackBackColor;
            }
            set
            {
                this.pHotTrackBackColor = value;
            }
        }

        [
        Browsable(true),
        StyleProperty,
        Category("Colors"),
        DefaultValue(typeof(Color), ""),
        Description("The colour of the background when the control is active.")
        ]
        public Color HotTrackActiveBackColor
        {
            get
            {
                return pHotTrackActiveBackColor;
            }
            set
            {
                // Used for the Active state, and as the second choice for the hot colour when
                // HotTrackBackColor is not accepted as visible.
                this.pHotTrackActiveBackColor = value;
            }
        }

        [
        Browsable(true),
        StyleProperty,
        Category("Colors"),
        DefaultValue(typeof(Color), ""),
        Description("The colour of the text when the control is Checked.")
        ]
        public Color CheckedForeColor
        {
            get
            {
                return pCheckedForeColor;
            }
            set
            {
                // Checked colours are pushed into the effects immediately through
                // ButtonColorsChanged.
                pCheckedForeColor = value;
                ButtonColorsChanged();
            }
        }

        [
        Browsable(true),
        StyleProperty,
        Category("Colors"),
        DefaultValue(typeof(Color), ""),
        Description("The colour of the background when the control is Checked.")
        ]
        public Color CheckedBackColor
        {
            get
            {
                return pCheckedBackColor;
            }
            set
            {
                pCheckedBackColor = value;
                ButtonColorsChanged();
            }
        }

        [
        Browsable(true),
        StyleProperty,
        Category("Colors"),
        DefaultValue(typeof(Color), ""),
        Description("The colour of the text when the control is depressed.")
        ]
        public Color PressedForeColor
        {
            get
            {
                return pPressedForeColor;
            }
            set
            {
                this.pPressedForeColor = value;
            }
        }

        [
        Browsable(true),
        StyleProperty,
        Category("Colors"),
        DefaultValue(typeof(Color), ""),
        Description("The colour of the background when the control is depressed.")
        ]
        public Color PressedBackColor
        {
            get
            {
                return pPressedBackColor;
            }
            set
            {
                this.pPressedBackColor = value;
            }
        }

        [
            Browsable(true),
            StyleProperty,
            Category("Behavior"),
            DefaultValue(true),
            Description("Specifies if appearance changes are abruptly or a smooth fade.")
        ]
        public bool Animate
        {
            get
            {
                return pAnimate;
            }
            set
            {
                // Layout reruns because GetImageSize reserves room for the expanded image only
                // while animating, so turning this off can shrink the control.
                this.pAnimate = value;
                this.PerformLayout();
            }
        }

        [
            Browsable(true),
            Category("Behavior"),
            DefaultValue(null),
            Description("The ContextMenuStrip displayed when the button or sub button is clicked.")
        ]
        public ContextMenuStrip Menu
        {
            get
            {
                return pMenu;
            }
            set
            {
                // The Closed handler comes off the old strip before the swap, so closing a
                // replaced strip no longer reopens this item's mouse-up gate.
                if (pMenu != null)
                {
                    pMenu.Closed -= new ToolStripDropDownClosedEventHandler(OnMenuClosed);
                }
                pMenu = value;
                if (pMenu != null)
                {
                    pMenu.Closed += new ToolStripDropDownClosedEventHandler(OnMenuClosed);
                }
            }
        }

        [
            Browsable(true),
            Category("Behavior"),
            DefaultValue(Position.None),
            Description("The position of the Menu relative to the control.")
        ]
        public Position MenuPosition
        {
            get
            {
                return pMenuPosition;
            }
            set
            {
                // Consulted only when the descendant reports no indicator of its own; it then
                // decides the indicator strip, the arrow direction and where ShowMenu places the
                // strip, and None means no strip.
                this.pMenuPosition = value;
                this.PerformLayout();
            }
        }

        [
            Browsable(true),
            Category("Behavior"),
            DefaultValue(false),
            Description("Specifies if Checked is toggled when the control is clicked.")
        ]
        public bool CheckOnClick
        {
            get
            {
                return pCheckOnClick;
            }
            set
            {
                this.pCheckOnClick = value;
            }
        }

        [
            Browsable(true),
            Category("Behavior"),
            DefaultValue(DialogResult.None),
            Description("The dialog-box result produced in a modal form by clicking the control.")
        ]
        public DialogResult DialogResult
        {
            get
            {
                return pDialogResult;
            }
            set
            {
                // Copied to the top-level Form by ProcessClick on every main press, including
                // None.
                this.pDialogResult = value;
            }
        }

        [
            Browsable(true),
            Category("Layout"),
            DefaultValue(true),
            Description("Specifies if the control resizes to fit its content.")
        ]
        public bool AutomaticSize
        {
            get
            {
                return pAutomaticSize;
            }
            set
            {
                // With AutomaticSize the control takes CalculateWidth by CalculateHeight(false);
                // with AutomaticHeight only the height follows, measured with the text wrapped to
                // the current width.
                this.pAutomaticSize = value;
                if (value)
                {
                    this.pAutomaticHeight = false;
                }
                this.PerformLayout();
            }
        }

        [
            Browsable(true),
            Category("Layout"),
            DefaultValue(false),
            Description("Specifies if the height is adjusted to fit the content.")
        ]
        public bool AutomaticHeight
        {
            get
            {
                return this.pAutomaticHeight;
            }
            set
            {
                this.pAutomaticHeight = value;
                if (value)
                {
                    this.pAutomaticSize = false;
                }
                this.PerformLayout();
            }
        }

        [
            Browsable(true),
            Category("Layout"),
            Description("Specifies the interior spacing of the control.")
        ]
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
            // Designer reset hook paired with Padding, restoring zero padding on every side.
            this.Padding = new Padding(0, 0, 0, 0);
        }

        [Browsable(false)]
        public override Image BackgroundImage
        {
            get
            {
                // Always null and assignments are discarded, because the item paints its own
                // background through the abstract drawing methods.
                return null;
            }
            set
            {
            }
        }

        [Browsable(false)]
        public override ImageLayout BackgroundImageLayout
        {
            get
            {
                return ImageLayout.None;
            }
            set
            {
            }
        }


        #endregion

        #region Events

        [Description("Occurs when the BackColor changes.")]
        public new event EventHandler BackColorChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                // Synchronized add and remove lock the instance while combining delegates; these
                // new events hide Control's own, so handlers added through a plain Control
                // reference land in separate storage.
                pBackColorChangedHandler = (EventHandler)Delegate.Combine(pBackColorChangedHandler, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                pBackColorChangedHandler = (EventHandler)Delegate.Remove(pBackColorChangedHandler, value);
            }
        }

        [Description("Occurs when the ForeColor changes.")]
        public new event EventHandler ForeColorChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                pForeColorChangedHandler = (EventHandler)Delegate.Combine(pForeColorChangedHandler, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                pForeColorChangedHandler = (EventHandler)Delegate.Remove(pForeColorChangedHandler, value);
            }
        }

        [Description("Occurs when the control is clicked.")]
        public new event EventHandler Click
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                // Raised from ProcessClick only for a main press; base.OnClick still runs first
                // and raises the hidden Control.Click list.
                pClickHandler = (EventHandler)Delegate.Combine(pClickHandler, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                pClickHandler = (EventHandler)Delegate.Remove(pClickHandler, value);
            }
        }

        [
            Category("Action"),
            Description("Occurs when the sub button is clicked.")
        ]
        public event EventHandler SubClick
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                // Fires only when the sub part alone was pressed on an item whose descendant
                // reports a sub button.
                pSubClickHandler = (EventHandler)Delegate.Combine(pSubClickHandler, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                pSubClickHandler = (EventHandler)Delegate.Remove(pSubClickHandler, value);
            }
        }

        #endregion

        #region Implementation

        #region Properties

        internal int BorderMargin
        {
            get
            {
                return this.pBorderMargin;
            }
            set
            {
                // Set only by LayoutItem; e.g. a border width of 1 gives 6.
                this.pBorderMargin = value;
            }
        }
        internal int InternalMargin
        {
            get
            {
                return pInternalMargin;
            }
        }

        /// <summary>
        /// Image resolved by SetItemImage from Image, ImageIndex or ImageKey, or null when none
        /// resolves.
        /// </summary>
        internal System.Drawing.Image ItemImage
        {
            get
            {
                return pItemImage;
            }
        }

        internal Rectangle ItemClientRectangle
        {
            get
            {
                return pItemClientRectangle;
            }
        }

        internal Rectangle ItemContentRectangle
        {
            get
            {
                return pItemContentRectangle;
            }
        }

        internal Rectangle TextBounds
        {
            get
            {
                return pTextBounds;
            }
        }

        internal Rectangle ImageBounds
        {
            get
            {
                return pImageBounds;
            }
        }

        internal Rectangle TextRectangle
        {
            get
            {
                return pTextRectangle;
            }
        }

        internal ExpandEffect ImageExpandEffect
        {
            get
            {
                return pImageExpandEffect;
            }
        }

        internal MoveEffect MoveEffect
        {
            get
            {
                return pItemMoveEffect;
            }
        }

        internal bool Hot
        {
            get
            {
                return pHot;
            }
        }

        internal bool Pressed
        {
            get
            {
                return pPressed;
            }
        }

        internal bool SubPressed
        {
            get
            {
                return pSubPressed;
            }
        }

        internal MouseUpEnableSwitch MouseUpEnableSwitch
        {
            get
            {
                return pMouseUpEnableSwitch;
            }
        }

        /// <summary>
        /// Focus also sets pHot in SetHotItems, so a focused item uses OpacityHotTrack even with
        /// the pointer elsewhere.
        /// </summary>
        internal int CurrentOpacity
        {
            get
            {
                if (this.Hot)
                {
                    return this.OpacityHotTrack;
                }
                else
                {
                    return this.Opacity;
                }
            }
        }

        internal DorteRixLicense License
        {
            get
            {
                return pLicense;
            }
            set
            {
                pLicense = value;
            }
        }

        #endregion
        
        /// <summary>
        /// Sets License to null when validation returns something other than an DorteRixLicense. In
        /// design mode a null License makes OnPaint fill the control in red.
        /// </summary>
        public void InitializeLicense(Type baseType)
        {

            // LicenseManager.Validate throws a LicenseException when no license can be granted, so
            // this call either stores a license, stores null for another license type, or
            // propagates the exception to the caller.
            License = System.ComponentModel.LicenseManager.Validate(baseType, this) as DorteRixLicense;
        }

        /// <summary>
        /// Perform a click of the main button.
        /// </summary>
        public void Press()
        {
            // Flags are forced for ProcessClick and restored afterwards; SetButtonEffects is not
            // called, so the look does not change. Without a sub button the menu, if it has items,
            // opens because pPressed is true.
            bool wasPressed = this.pPressed;
            bool wasSubPressed = this.pSubPressed;
            this.pPressed = true;
            this.pSubPressed = false;
            try
            {
                this.ProcessClick();
            }
            finally
            {
                this.pPressed = wasPressed;
                this.pSubPressed = wasSubPressed;
            }
        }

        /// <summary>
        /// Perform a click of the sub button.
        /// </summary>
        public void PressSub()
        {
            // With pPressed false, ProcessClick raises SubClick and opens the menu only when the
            // descendant reports a sub button; otherwise nothing fires and the mouse-up gate
            // simply reopens.
            bool wasPressed = this.pPressed;
            bool wasSubPressed = this.pSubPressed;
            this.pPressed = false;
            this.pSubPressed = true;
            try
            {
                this.ProcessClick();
            }
            finally
            {
                this.pPressed = wasPressed;
                this.pSubPressed = wasSubPressed;
            }
        }

        /// <summary>
        /// Recomputes colours for the current flags and sets them with animate false, so a colour
        /// property change shows at once; cached states are not updated, so the next
        /// SetButtonEffects still compares against the previous state.
        /// </summary>
        internal void ButtonColorsChanged()
        {
            Color foreColor;
            Color backColor;
            Color subBackColor;

            CommandItemState ignoredItemState;
            CommandItemState ignoredSubItemState;
            
            foreColor = this.GetForeColor();
            backColor = this.GetBackgroundColor(out ignoredItemState);
            subBackColor = GetSubButtonBackgroundColor(out ignoredSubItemState);
            
            this.SetupColorEffect(this.pItemForeEffect, false, false, foreColor);
            this.SetupColorEffect(this.pItemBackEffect, false, false, backColor);
            this.SetupColorEffect(this.pSubItemBackEffect, false, false, subBackColor);
        }

        /// <summary>
        /// Perform command item initailisation on start up. 
        /// </summary>
        public virtual void BeginInit()
        {
        }

        /// <summary>
        /// Perform command item initailisation on start up. 
        /// </summary>
        public virtual void EndInit()
        {
            // Runs after the designer has assigned all properties: re-resolves the image, then
            // rebuilds the effects from the loaded colours and states. Failures go to
            // ExceptionHandler instead of propagating.
            try
            {

                this.SetItemImage();
                this.InitialiseEffects();

            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Paint the control client area
        /// </summary>
        /// <param name="e">information about the PaintEvent</param>
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);

            try
            {

                // The red fill replaces all normal drawing; otherwise colours come from the
                // effects, so a transition in progress is drawn at its current blend.
                if (this.DesignMode && this.License == null)
                {
                    e.Graphics.FillRectangle(Brushes.Red, this.ClientRectangle);
                }
                else
                {
                    // Get current drawing colors
                    Color foreColor = this.pItemForeEffect.Color;

                    Color backColor = this.pItemBackEffect.Color;
                    Color backLightColor = this.pItemBackEffect.LightColor;
                    Color backDarkColor = this.pItemBackEffect.DarkColor;
                    
                    Color subBackColor = this.pSubItemBackEffect.Color;
                    Color subLightBackColor = this.pSubItemBackEffect.LightColor;
                    Color subDarkBackColor = this.pSubItemBackEffect.DarkColor;
                    
                    // Background first, then the content at the main move offset, then the menu
                    // arrow, so content and arrow sit on top of the background.
                    this.DrawCommandItemBackground(e, this.pItemState, this.pSubItemState, foreColor, backColor, backLightColor, backDarkColor, subBackColor, subLightBackColor, subDarkBackColor);

                    this.DrawCommandItem(e, this.pHot, this.ImageExpandEffect.ExpandedRectangle, this.pItemMoveEffect.Offset.X, this.pItemMoveEffect.Offset.Y, foreColor);

                    // pMenuPosition holds the indicator position chosen by
                    // SetupSubButtonAndMenuIndicator, which may come from the descendant rather
                    // than MenuPosition.
                    if (this.pMenuPosition != Position.None)
                    {
                        this.DrawMenuIndicator(e.Graphics, this.pSubItemBounds, this.pSubItemMoveEffect.Offset.X, this.pSubItemMoveEffect.Offset.Y, foreColor);
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Raises the Layout event.
        /// </summary>
        /// <param name="levent">A LayoutEventArgs that contains the event data.</param>
        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);

            try
            {

                // Skipped during construction and disposal; LayoutItem may resize the control, and
                // if it does the designer selection is refreshed so the new size shows.
                if (this.Initialised && !this.Disposing && !this.IsDisposed)
                {
                    Size oldSize = this.Size;
                    
                    this.LayoutItem();
                    this.Invalidate();
                    if (this.Size != oldSize)
                    {
                        DesignerSupport.RefreshComponentSection(this, (ISelectionService)this.GetService(typeof(ISelectionService)));
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Raises the MouseMove event.
        /// </summary>
        /// <param name="e">An MouseMove that contains the event data.</param>
        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);

            try
            {
            
                // Hot tracking freezes while a press is in progress, so dragging off the item
                // keeps the pressed look until the up event.
                if (this.Enabled && !this.pPressed && !this.pSubPressed)
                {
                    this.SetHotItems(e.Location);
                    this.SetButtonEffects(false);
                    this.SetMouseCursor();
                }

            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Raises the MouseDown event.
        /// </summary>
        /// <param name="mevent">An MouseDown that contains the event data.</param>
        protected override void OnMouseDown(MouseEventArgs mevent)
        {
            base.OnMouseDown(mevent);

            try
            {

                if (this.Enabled)
                {

                    // Only the left button presses the item.
                    if ((mevent.Button & MouseButtons.Left) == MouseButtons.Left)
                    {

                        // Pressing the main part sets both flags, and pressing only the sub strip
                        // sets just pSubPressed; e.g. a down in the sub strip gives pPressed false
                        // and pSubPressed true, which ProcessClick treats as a sub click.
                        if (this.pSubButton)
                        {
                            // Click is in or on top of main button
                            this.pPressed = this.pMainItemBounds.Contains(mevent.Location);
                            // Click is in or on top of main button or sub button
                            this.pSubPressed = this.pPressed || this.pSubItemBounds.Contains(mevent.Location);
                        }
                        else
                        {
                            // Without a sub button both flags mirror a hit anywhere in the drawing
                            // bounds.
                            this.pSubPressed = this.pPressed = this.pItemClientRectangle.Contains(mevent.Location);
                        }

                        this.SetButtonEffects(true);

                        // Focus is taken only on a hit, so a down outside the drawing bounds
                        // leaves focus where it was.
                        if (this.pPressed || this.pSubPressed)
                        {
                            this.Focus();
                        }
                    }

                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Raises the MouseUp event.
        /// </summary>
        /// <param name="e">An MouseUp that contains the event data.</param>
        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);

            try
            {

                // While ProcessClick has closed the gate, the up event leaves the flags set;
                // OnMenuClosed reopens the gate.
                if (this.MouseUpEnableSwitch.Enabled)
                {
                    this.pPressed = false;
                    this.pSubPressed = false;
                    this.SetButtonEffects(true);
                }

            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Raises the Click event.
        /// </summary>
        /// <param name="e">An EventArgs that contains the event data.</param>
        protected override void OnClick(EventArgs e)
        {
            // base.OnClick raises Control's own Click list; ProcessClick then uses the flags set
            // in OnMouseDown to choose Click, SubClick and the menu.
            base.OnClick(e);

            try
            {
                this.ProcessClick();
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Raises the KeyDown event.
        /// </summary>
        /// <param name="e">A KeyEventArgs that contains the event data.</param>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);

            try
            {

                if (this.Enabled)
                {
                    if ((e.KeyCode == Keys.Space) || (e.KeyCode == Keys.Return))
                    {

                        // Ctrl with Space or Return presses only the sub part when a sub button
                        // exists; otherwise both flags are set, so ProcessClick raises Click and
                        // opens the menu only for items without a sub button.
                        if (e.Control && pSubButton)
                        {
                            // Pressed sub button
                            pPressed = false;
                            pSubPressed = true;
                        }
                        else
                        {
                            // Pressed everything
                            this.pPressed = true;
                            this.pSubPressed = true;
                        }
                        this.SetButtonEffects(true);
                        this.ProcessClick();
                    }
                }

            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Raises the KeyUp event.
        /// </summary>
        /// <param name="e">A KeyEventArgs that contains the event data.</param>
        protected override void OnKeyUp(KeyEventArgs e)
        {
            base.OnKeyUp(e);

            try
            {

                // Goes through ProcessUpEvent, clearing both flags whichever key was released.
                if (this.Enabled)
                {
                    ((IMouseEventProcessor)this).ProcessUpEvent();
                }

            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Raises the GotFocus event.
        /// </summary>
        /// <param name="e">An EventArgs that contains the event data.</param>
        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);

            try
            {
                // A focused item is reported hot by SetHotItems, so keyboard focus shows the hot
                // look.
                this.SetHotItems(this.PointToClient(Cursor.Position));
                this.SetButtonEffects(false);
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Raises the LostFocus event.
        /// </summary>
        /// <param name="e">An EventArgs that contains the event data.</param>
        protected override void OnLostFocus(EventArgs e)
        {
            base.OnLostFocus(e);

            try
            {

                // A press still in progress when focus leaves is handed to the mouse-up gate as
                // pending, and hot state is then recomputed without the focus override.
                if (this.pPressed || this.pSubPressed)
                {
                    this.pMouseUpEnableSwitch.SetUpEventPending();
                }
                this.SetHotItems(this.PointToClient(Cursor.Position));
                this.SetButtonEffects(false);

            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Raises the ParentChanged event.
        /// </summary>
        /// <param name="e">An EventArgs that contains the event data.</param>
        protected override void OnParentChanged(EventArgs e)
        {
            base.OnParentChanged(e);

            try
            {
                // ForeColor may be inherited from the new parent, so the effects are rebuilt from
                // the resolved colours.
                this.InitialiseEffects();
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Raises the ParentForeColorChanged event.
        /// </summary>
        /// <param name="e">An EventArgs that contains the event data.</param>
        protected override void OnParentForeColorChanged(EventArgs e)
        {
            base.OnParentForeColorChanged(e);

            try
            {
                this.InitialiseEffects();
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        /// <summary>
        /// Check if the control has been initialised.
        /// </summary>
        protected bool Initialised
        {
            get
            {
                return pInitialised;
            }
            set
            {
                pInitialised = value;
            }
        }

        /// <summary>
        /// Initialise special effects.
        /// </summary>
        protected void InitialiseEffects()
        {
            // Update layout
            this.SetupSubButtonAndMenuIndicator();

            // Initialise image effect
            if (this.pImageExpandEffect == null)
            {
                this.pImageExpandEffect = new ExpandEffect();
            }

            // Initialise move effects
            this.pItemMoveEffect = new MoveEffect(1, 1, false, 2, 3);
            // Move effects are recreated, so a rebuild starts with unshifted content.
            this.pSubItemMoveEffect = new MoveEffect(1, 1, false, 2, 3);
            
            CommandItemState state;
            CommandItemState subState;
            // The sub button flag must be current before GetBackgroundColor, which branches on
            // pSubButton; the states are cached so SetButtonEffects reacts only to later changes.
            Color backColor = this.GetBackgroundColor(out state);
            Color foreColor = this.GetForeColor();
            Color subBackColor = this.GetSubButtonBackgroundColor(out subState);

            this.pItemState = state;
            this.pSubItemState = subState;

            // Fresh colour effects start at the resolved colours with nothing queued on the
            // animator.
            this.pItemForeEffect = new TransitionColorEffect(foreColor);
            this.pItemBackEffect = new TransitionColorEffect(backColor);
            this.pSubItemBackEffect = new TransitionColorEffect(subBackColor);
        }
        
        /// <summary>
        /// Fire the back color changed event.
        /// </summary>
        protected void FireBackColorChangedEvent()
        {

            EventUtilities.FireEvent("BackColorChanged", this.pBackColorChangedHandler, this, new EventArgs());
        }

        private void OnMenuClosed(object sender, ToolStripDropDownClosedEventArgs e)
        {
            try
            {
                // Reopens the mouse-up gate that ProcessClick left pending when it showed the
                // menu.
                this.MouseUpEnableSwitch.Enabled = true;
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        private void OnDrawToolTip(object sender, DrawToolTipEventArgs e)
        {
            try
            {
                // Set the ToolTip font color
                this.pToolTip.ForeColor = this.ForeColor;

                // Draw the ToolTip gradient background
                Pen borderPen = new Pen(Color.FromArgb(50, 0, 0, 0));
                // Tip text uses the item's resolved ForeColor and the gradient is built from its
                // BackColor; the border pen is black at alpha 50 and is disposed after drawing.
                DrawingUtilities.DrawGradientTip(e, borderPen, this.BackColor);
                borderPen.Dispose();
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        #region Layout

        private void LayoutItem()
        {

            // Initialise sub button variables.
            this.pMenuIndicatorPosition = Position.None;
            this.pMenuIndicatorSize = 0;
            this.pMenuIndicatorOffset = Size.Empty;

            // Border width plus 5; e.g. a border of 1 gives BorderMargin 6 on every side.
            this.BorderMargin = this.GetBorderWidth() + 5;
            this.SetupSubButtonAndMenuIndicator();

            // SetControlSize may change Width and Height, so it runs before the drawing bounds are
            // taken from the control.
            this.SetControlSize();
            this.pItemClientRectangle = LayoutUtility.GetDrawingBounds(this);
            this.pItemContentRectangle = this.pItemClientRectangle;

            // Update sub rectangle position
            LayoutUtility.GetItemBounds(this.pItemContentRectangle, this.pMenuIndicatorPosition, this.pMenuIndicatorSize, out this.pMainItemBounds, out this.pSubItemBounds);

            // Main and sub bounds were split from the full drawing bounds before this inset, so
            // the sub strip reaches the edge while content sits BorderMargin inside and clear of
            // the indicator strip.
            this.pItemContentRectangle.Inflate(-this.BorderMargin, -this.BorderMargin);
            this.pItemContentRectangle = this.AdjustItemContentRectangleForMenuIndicator(this.pMenuIndicatorPosition, this.pMenuIndicatorSize, this.pItemContentRectangle);
            
            Size imageSize, imageExpandedSize;
            // Resting image size and the slot size reserved for it; they are equal unless Animate
            // is on.
            this.GetImageSize(out imageSize, out imageExpandedSize);
            // With AutomaticHeight the text is measured wrapped to the available width, otherwise
            // on one line.
            Size textSize = this.GetTextSize(this.AutomaticHeight);

            // Calcuate the image and text bounds
            LayoutUtility.CalculateImageAndTextBounds(this.pItemContentRectangle, this.TextImageRelation, this.ImageAlign, imageExpandedSize, this.TextAlign,
                textSize, this.InternalMargin, out this.pTextBounds, out this.pImageBounds);

            // Text and image are then positioned inside the slots computed above.
            this.LayoutText();
            this.LayoutImage(ref imageSize, ref imageExpandedSize);
        }

        private void GetImageSize(out Size imageSize, out Size imageExpandedSize)
        {

            imageSize = Size.Empty;
            imageExpandedSize = Size.Empty;
            if (this.ItemImage != null)
            {

                imageSize = this.ItemImage.Size;
                // Reserving the expanded size keeps the layout steady while the hover expansion
                // runs.
                if (this.Animate)
                {
                    // Image is set to maximum possible expanded size to allow space.
                    imageExpandedSize = imageSize + ExpandEffect.GetExpansion(imageSize);
                }
                else
                {
                    imageExpandedSize = imageSize;
                }
            }
        }

        private Size GetItemImageSize()
        {
            Size imageSize;
            Size imageExpandedSize;

            this.GetImageSize(out imageSize, out imageExpandedSize);
            return imageExpandedSize;
        }

        private Size GetTextSize(bool usingControlWidth)
        {
            Size textSize = new Size(0, 0);

            if (this.Text != "")
            {

                if (usingControlWidth)
                {
                    // E.g. Width 100, no padding and BorderMargin 6 give 88; a 16 px image beside
                    // the text takes 16 + 4 more, leaving 68 for wrapping.
                    int textWidth = this.Width - this.Padding.Horizontal - 2 * BorderMargin;

                    Size imageSize = this.GetItemImageSize();
                    if (imageSize.Width > 0)
                    {

                        // Only take off the image width if the image and text are alongside, 
                        // not when one is above the other.
                        if (this.TextImageRelation == TextImageRelation.ImageBeforeText || this.TextImageRelation == TextImageRelation.TextBeforeImage)
                        {
                            textWidth -= this.GetItemImageSize().Width + InternalMargin;
                        }
                    }

                    textSize = LayoutUtility.GetTextSize(this.Font, textWidth, this.Text, this);
                }
                else
                {
                    textSize = LayoutUtility.GetTextSize(this.Font, this.Text, this);
                }
            }
            return textSize;
        }

        private bool SetControlSize()
        {

            bool sizeHasChanged = false;

            if (this.Initialised)
            {
                if (this.AutomaticSize)
                {

                    int width;
                    int height;

                    width = this.CalculateWidth();
                    height = this.CalculateHeight(false);
                    // With neither text nor image the computed size is replaced by a fixed 60 by
                    // 25.
                    if (this.Text == "" && this.ItemImage == null)
                    {
                        width = 60;
                        height = 25;
                    }

                    // Assigns only on a difference, so an unchanged size starts no further layout;
                    // e.g. CalculateWidth 72 and CalculateHeight 28 turn the default 133 by 33
                    // into 72 by 28.
                    sizeHasChanged = (this.Width != width || this.Height != height);
                    if (sizeHasChanged)
                    {
                        this.Width = width;
                        this.Height = height;
                    }
                }
                else if (this.AutomaticHeight)
                {

                    int height;

                    height = this.CalculateHeight(true);
                    if (this.Text == "" && this.ItemImage == null)
                    {
                        height = 25;
                    }
                    
                    sizeHasChanged = (this.Height != height);
                    if (sizeHasChanged)
                    {
                        this.Height = height;
                    }
                }
            }
            return sizeHasChanged;
        }

        private int CalculateHeight(bool usingControlWidth)
        {

            int imageHeight;
            int textHeight;
            int sizeHeight;

            Size imageSize = this.GetItemImageSize();
            imageHeight = imageSize.Height;
            textHeight = this.GetTextSize(usingControlWidth).Height;

            // Stacked: BorderMargin + image + InternalMargin (only when both exist) + text +
            // BorderMargin; e.g. 6 + 16 + 4 + 13 + 6 = 45. Side by side gives 2 × 6 + max(16, 13)
            // = 28.
            if (this.TextImageRelation == TextImageRelation.ImageAboveText || this.TextImageRelation == TextImageRelation.TextAboveImage)
            {
                // Calculate necessary height.
                sizeHeight = BorderMargin;
                // Only add extra internal margin and text height if there is text or an image to display.
                sizeHeight += imageHeight;
                if (imageHeight > 0 && textHeight > 0)
                {
                    sizeHeight += this.InternalMargin;
                }
                sizeHeight += textHeight;
                sizeHeight += BorderMargin;
            }
            else
            {
                sizeHeight = 2 * BorderMargin + Math.Max(imageHeight, textHeight);
            }

            // A top or bottom indicator strip adds its size, e.g. 12 for the MenuPosition
            // fallback, and vertical padding comes last.
            if (this.pMenuIndicatorPosition== Position.Top || this.pMenuIndicatorPosition == Position.Bottom)
            {
                sizeHeight += this.pMenuIndicatorSize;
            }

            return sizeHeight + this.Padding.Vertical;
        }

        private int CalculateWidth()
        {

            int imageWidth, textWidth;
            int sizeWidth;

            Size imageSize = this.GetItemImageSize();
            imageWidth = imageSize.Width;
            // Text width is measured on one line here, even when AutomaticHeight wraps it.
            textWidth = LayoutUtility.GetTextSize(this.Font, this.Text, this).Width;
            sizeWidth = 0;

            // Calculate necessary width.
            if (this.TextImageRelation == TextImageRelation.ImageBeforeText || this.TextImageRelation == TextImageRelation.TextBeforeImage)
            {
                // E.g. border 6, image 16 and text 40 side by side give 6 + 16 + 4 + 40 + 6 = 72;
                // with no image the margin is skipped, giving 6 + 40 + 6 = 52.
                sizeWidth = BorderMargin;
                // Only add extra internal margin and text width if there is text or an image to display.
                sizeWidth += imageWidth;
                if (imageWidth > 0 && textWidth > 0)
                {
                    sizeWidth += this.InternalMargin;
                }
                sizeWidth += textWidth;
                sizeWidth += BorderMargin;
            }
            else
            {
                sizeWidth = 2 * BorderMargin + Math.Max(imageWidth, textWidth);
            }

            // A left or right strip widens the item, e.g. 72 + 12 = 84, before horizontal padding
            // is added.
            if (this.pMenuIndicatorPosition == Position.Left || this.pMenuIndicatorPosition == Position.Right)
            {
                sizeWidth += this.pMenuIndicatorSize;
            }

            return sizeWidth + this.Padding.Horizontal; ;
        }

        private void SetupSubButtonAndMenuIndicator()
        {
            // Retrieve sub button properties
            this.GetMenuIndicatorSizeAndPosition(out this.pMenuIndicatorPosition, out this.pMenuIndicatorSize, out this.pMenuIndicatorOffset);

            // See if command has own sub button
            if (this.pMenuIndicatorPosition != Position.None)
            {

                // A non-None position from the descendant marks a real split button with its own
                // size and offset.
                this.pSubButton = true;
            }
            else 
            {

                // Check if sub button needed for context menu
                this.pMenuIndicatorPosition = this.MenuPosition;
                // Fallback: the indicator follows MenuPosition at the fixed size of 12 and is
                // nudged inward by the border width, e.g. Right with border 1 gives offset (-1,
                // 0). pSubButton stays false, so clicks treat the whole item as one button.
                this.pMenuIndicatorSize = MenuPositionIndicatorSize;
                int borderWidth = this.GetBorderWidth();

                switch (this.pMenuIndicatorPosition)
                {
                    case Position.None:
                        this.pMenuIndicatorOffset = new Size(0,0);
                        break;
                    case Position.Top:
                        this.pMenuIndicatorOffset = new Size(0, borderWidth);
                        break;
                    case Position.Bottom:
                        this.pMenuIndicatorOffset = new Size(0, -borderWidth);
                        break;
                    case Position.Left:
                        this.pMenuIndicatorOffset = new Size(borderWidth, 0);
                        break;
                    case Position.Right:
                        this.pMenuIndicatorOffset = new Size(-borderWidth, 0);
                        break;
                }

                this.pSubButton = false;
            }
        }

        private Rectangle AdjustItemContentRectangleForMenuIndicator(Position position, int size, Rectangle itemRectangle)
        {
            // Removes the indicator strip from the side it occupies; e.g. Left with size 12 turns
            // (6, 6, 72, 16) into (18, 6, 60, 16), and None returns the rectangle unchanged.
            Rectangle resultRectangle = itemRectangle;

            switch (position)
            {
                case Position.Left:
                    resultRectangle = new Rectangle(
                        itemRectangle.Left + size,
                        itemRectangle.Top,
                        itemRectangle.Width - size,
                        itemRectangle.Height);
                    break;
                case Position.Right:
                    resultRectangle = new Rectangle(
                        itemRectangle.Left,
                        itemRectangle.Top,
                        itemRectangle.Width - size,
                        itemRectangle.Height);
                    break;
                case Position.Top:
                    resultRectangle = new Rectangle(
                        itemRectangle.Left,
                        itemRectangle.Top + size,
                        itemRectangle.Width,
                        itemRectangle.Height - size);
                    break;
                case Position.Bottom:
                    resultRectangle = new Rectangle(
                        itemRectangle.Left,
                        itemRectangle.Top,
                        itemRectangle.Width,
                        itemRectangle.Height - size);
                    break;
            }
            return resultRectangle;
        }

        private void LayoutImage(ref Size imageSize, ref Size imageExpandedSize)
        {

            // Calculate item rectangle to display image.
            Rectangle expandedimageRectangle;
            if (this.ItemImage != null)
            {
                // Calculate max. rectangle available to display image (allow for expanded image)
                expandedimageRectangle = LayoutUtility.LayoutItem(this.ImageAlign, imageExpandedSize, this.pImageBounds);

                // The expanded-size slot is aligned by ImageAlign and the resting image is centred
                // in it, leaving room for expansion on every side; with no image the effect
                // rectangle is emptied, which also stops SetupImageEffect.
                this.pImageExpandEffect.Rectangle = LayoutUtility.LayoutItem(ContentAlignment.MiddleCenter, imageSize, expandedimageRectangle);

            }
            else
            {
                this.pImageExpandEffect.Rectangle = Rectangle.Empty;
            }
        }

        /// <summary>
        /// Measures the text wrapped to its slot width and aligns that size by TextAlign inside the
        /// slot; empty text gives an empty rectangle.
        /// </summary>
        private void LayoutText()
        {

            // Calculate item rectangle to display text.
            if (this.Text != "")
            {
                // Calcualte rectangle of text.
                this.pTextRectangle = LayoutUtility.LayoutItem(this.TextAlign, LayoutUtility.GetTextSize(this.Font, this.pTextBounds.Width, this.Text, this), this.pTextBounds);
            }
            else
            {
                this.pTextRectangle = Rectangle.Empty;
            }
        }

        private void SetItemImage()
        {
            // Priority: an explicit Image, then an ImageList entry by index, then by key; an empty
            // list, or neither index nor key, leaves no image. Layout follows every time because
            // image size drives the control size.
            this.pItemImage = null;
            // Priority of image.
            if (this.pImage != null)
            {
                this.pItemImage = this.Image;
            }
            else if (this.ImageList != null && this.ImageList.Images.Count > 0)
            {
                if (this.ImageIndex != -1)
                {
                    this.pItemImage = this.pImageList.Images[this.pImageIndex];
                }
                else if (this.ImageKey != "")
                {
                    this.pItemImage = this.pImageList.Images[this.pImageKey];
                }
            }

            this.PerformLayout();
        }

        #endregion

        #region General Command Interaction

        private void ShowMenu()
        {
            int x = 0;
            int y = 0;

            // Coordinates are relative to the drawing bounds: Bottom opens at its bottom-left
            // corner, and Top subtracts the strip's current Height so it ends at the top edge;
            // None leaves (0, 0). The point is converted to screen coordinates for Show.
            switch (this.MenuPosition)
            {
                case Position.Bottom:
                    x = this.pItemClientRectangle.Left;
                    y = this.pItemClientRectangle.Bottom;
                    break;
                case Position.Top:
                    x = this.pItemClientRectangle.Left;
                    y = this.pItemClientRectangle.Top - this.Menu.Height;
                    break;
                case Position.Left:
                    x = this.pItemClientRectangle.Left - this.Menu.Width;
                    y = this.pItemClientRectangle.Top;
                    break;
                case Position.Right:
                    x = this.pItemClientRectangle.Right;
                    y = this.pItemClientRectangle.Top;
                    break;
            }

            // Show context menu
            this.Menu.Show(this.PointToScreen(new Point(x, y)));
        }

        private void SetMouseCursor()
        {
            Point pos = this.PointToClient(Cursor.Position);

            // While hot the current cursor is saved and the item's Cursor applied; once not hot
            // the saved cursor is restored and forgotten.
            if (this.Enabled && this.pHot)
            {
                this.pOriginalCursor = Cursor.Current;
                Cursor.Current = this.Cursor;
            }
            else
            {
                if (this.pOriginalCursor != null)
                {
                    Cursor.Current = this.pOriginalCursor;
                    this.pOriginalCursor = null;
                }
            }
        }

        private void SetupColorEffect(TransitionColorEffect effect, bool animate, bool fastForward, Color color)
        {

            // Transition sets the target colour, fastForward calls FastForward and a false animate
            // calls End; each call registers the effect with pAnimator over the client rectangle,
            // even when ended at once.
            effect.Transition(color);
            if (fastForward)
            {
                effect.FastForward();
            }

            if (animate == false)
            {
                effect.End();
            }
            
            this.pAnimator.AddAnimationEffect(new GraphicsItemEffect(this.ItemClientRectangle, effect));

        }

        private void SetupImageEffect()
        {

            // Expansion follows pHot and is queued only when the wanted state differs, so repeated
            // mouse moves add nothing.
            if (this.Animate && this.pImageExpandEffect.Rectangle != Rectangle.Empty)
            {
                if (this.pImageExpandEffect.Expand != this.pHot)
                {
                    this.pImageExpandEffect.Expand = this.pHot;
                    this.pAnimator.AddAnimationEffect(new GraphicsItemEffect(this.ItemClientRectangle, this.pImageExpandEffect));
                }
            }
        }

        private void SetupMoveEffect(CommandItemState itemState, MoveEffect moveEffect)
        {

            // Check if item should be moved.
            bool move = itemState == CommandItemState.Pressed || itemState == CommandItemState.Checked;
            // E.g. a mouse down turns Hot into Pressed, Move becomes true and the effect is
            // queued; returning to Hot after release sets it back. Without Animate it is ended at
            // once.
            if (move != moveEffect.Move)
            {
                moveEffect.Move = move;

                if (!this.Animate)
                {
                    moveEffect.End();
                }

                this.pAnimator.AddAnimationEffect(new GraphicsItemEffect(this.ItemClientRectangle, moveEffect));
            }
        }

        private void SetButtonEffects(bool fastForward)
        {
            Color foreColor = Color.Empty;
            Color backColor = Color.Empty;
            Color subBackColor = Color.Empty;

            CommandItemState itemState = CommandItemState.Undefined;
            CommandItemState subItemState = CommandItemState.Undefined;

            foreColor = this.GetForeColor();
            backColor = this.GetBackgroundColor(out itemState);
            subBackColor = this.GetSubButtonBackgroundColor(out subItemState);

            // Nothing happens unless the main or sub state differs from the cached one, which is
            // why colour-only changes go through ButtonColorsChanged. Background, foreground and
            // sub background are queued, then image and move effects follow the new states.
            if (itemState != this.pItemState || subItemState != this.pSubItemState)
            {
                this.pItemState = itemState;
                this.pSubItemState = subItemState;
                
                this.SetupColorEffect(this.pItemBackEffect, this.Animate, fastForward, backColor);
                this.SetupColorEffect(this.pItemForeEffect, this.Animate, fastForward, foreColor);
                this.SetupColorEffect(this.pSubItemBackEffect, this.Animate, fastForward, subBackColor);

                this.SetupImageEffect();
                this.SetupMoveEffect(this.pItemState, this.pItemMoveEffect);
                this.SetupMoveEffect(this.pSubItemState, this.pSubItemMoveEffect);
            }
        }

        private Color GetForeColor()
        {
            Color foreColor = Color.Empty;

            // Precedence: hot and pressed or checked use the pressed colour, hot alone the
            // hot-track colour, then pressed, then checked, then ForeColor; a checked item that is
            // hot therefore shows the pressed colour, not CheckedForeColor.
            if (this.pHot)
            {
                if (this.Pressed || this.Checked)
                {
                    foreColor = this.GetPressedForeColor();
                }
                else
                {
                    foreColor = this.GetHotTrackForeColor();
                }
            }
            else if (this.Pressed)
            {
                foreColor = this.GetPressedForeColor();
            }
            else if (this.Checked)
            {
                foreColor = this.GetCheckedForeColor();
            }
            else
            {
                foreColor = this.ForeColor;
            }

            return foreColor;
        }

        private Color GetBackgroundColor(out CommandItemState state)
        {
            Color backColor = Color.Empty;
            // E.g. on a split button with the pointer over the sub strip, pHot is true but
            // pMainHot false, so the main part drops to the second branch and shows Active with
            // the active colour.
            state = CommandItemState.Undefined;

            // Use "MainHot" as the main button is source of drawing if there is a sub button.
            if ((this.pSubButton && this.pMainHot) || (!this.pSubButton && this.Hot))
            {
                if (this.Pressed || this.Checked)
                {
                    backColor = this.GetPressedBackColor();
                    state = CommandItemState.Pressed;
                }
                else
                {
                    backColor = this.GetHotTrackBackColor();
                    state = CommandItemState.Hot;
                }
            }
            else if (this.Hot)
            {
                // Part of a button bar
                if (this.Pressed || this.Checked)
                {
                    backColor = this.GetPressedBackColor();
                    state = CommandItemState.Pressed;
                }
                else
                {
                    backColor = this.GetHotTrackActiveBackColor();
                    state = CommandItemState.Active;
                }
            }
            else if (this.Checked)
            {
                // When not hot, Checked wins over Pressed, so dragging a pressed, checked item off
                // keeps the checked colour.
                backColor = this.GetCheckedBackColor();
                state = CommandItemState.Checked;
            }
            else if (this.Pressed)
            {
                backColor = this.GetPressedBackColor();
                state = CommandItemState.Pressed;
            }
            else
            {
                backColor = this.BackColor;
                state = CommandItemState.Normal;
            }

            return backColor;
        }

        private Color GetSubButtonBackgroundColor(out CommandItemState state)
        {

            Color backColor = Color.Empty;
            state = CommandItemState.Undefined;

            // Mirrors the main-part logic for the sub strip, but pSubPressed also counts; a
            // sub-only press therefore shows Pressed on the sub strip while the main part stays
            // Hot or Active.
            if (this.pSubHot)
            {
                if (this.pPressed || this.pSubPressed || this.pChecked)
                {
                    backColor = this.GetPressedBackColor();
                    state = CommandItemState.Pressed;
                }
                else
                {
                    backColor = this.GetHotTrackBackColor();
                    state = CommandItemState.Hot;
                }
            }
            else if (this.pHot)
            {
                if (this.pPressed || this.pSubPressed || this.pChecked)
                {
                    backColor = this.GetPressedBackColor();
                    state = CommandItemState.Pressed;
                }
                else
                {
                    backColor = this.GetHotTrackActiveBackColor();
                    state = CommandItemState.Active;
                }
            }
            else if (this.Checked)
            {
                backColor = this.GetCheckedBackColor();
                state = CommandItemState.Checked;
            }
            else if (this.Pressed || this.SubPressed)
            {
                backColor = this.GetPressedBackColor();
                state = CommandItemState.Pressed;
            }
            else
            {
                backColor = this.BackColor;
                state = CommandItemState.Normal;
            }

            return backColor;
        }

        /// <summary>
        /// Draws the sub button menu indicator.
        /// </summary>
        /// <param name="graphics">The Graphics canvas to draw on.</param>
        /// <param name="bounds">The bounds to draw the indicator in.</param>
        /// <param name="xOffset">The extra horizontal offset to apply when drawing.</param>
        /// <param name="yOffset">The extra vertical offset to apply when drawing.</param>
        /// <param name="color">The color to use.</param>
        private void DrawMenuIndicator(Graphics graphics, Rectangle bounds, int xOffset, int yOffset, Color color)
        {
            // Arrow offset is the indicator offset plus the sub move effect's current shift, so
            // the arrow moves with a pressed sub part; it is drawn in pSubItemBounds pointing by
            // MenuPosition.
            graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
            Size offset = new Size(this.pMenuIndicatorOffset.Width + xOffset, 
                this.pMenuIndicatorOffset.Height + yOffset);

            DrawingUtilities.DrawArrowHead(graphics, this.pSubItemBounds, color, this.MenuPosition, offset);
        }

        private Color GetHotTrackForeColor()
        {

            // Falls back to ForeColor when HotTrackForeColor is not accepted by
            // DrawingUtilities.Visible.
            if (DrawingUtilities.Visible(this.HotTrackForeColor))
            {
                return this.HotTrackForeColor;
            }
            else
            {
                return this.ForeColor;
            }
        }

        private Color GetHotTrackBackColor()
        {

            // Hot backgrounds try HotTrackBackColor, then HotTrackActiveBackColor, then BackColor;
            // GetHotTrackActiveBackColor tries the same two in the opposite order, so setting
            // either one colours both hot states.
            if (DrawingUtilities.Visible(this.HotTrackBackColor))
            {
                return this.HotTrackBackColor;
            }
            else if (DrawingUtilities.Visible(this.HotTrackActiveBackColor))
            {
                return this.HotTrackActiveBackColor;
            }
            else
            {
                return this.BackColor;
            }
        }

        private Color GetHotTrackActiveBackColor()
        {
            if (DrawingUtilities.Visible(this.HotTrackActiveBackColor))
            {
                return this.HotTrackActiveBackColor;
            }
            else if (DrawingUtilities.Visible(this.HotTrackBackColor))
            {
                return this.HotTrackBackColor;
            }
            else
            {
                return this.BackColor;
            }
        }

        private Color GetPressedForeColor()
        {
            // Pressed colours fall back to the hot-track colour, then the normal one; e.g. with
            // only HotTrackForeColor set, pressed text uses it.
            if (DrawingUtilities.Visible(this.PressedForeColor))
            {
                return this.PressedForeColor;
            }
            else if (DrawingUtilities.Visible(this.HotTrackForeColor))
            {
                return this.HotTrackForeColor;
            }
            else
            {
                return this.ForeColor;
            }
        }

        private Color GetPressedBackColor()
        {
            if (DrawingUtilities.Visible(this.PressedBackColor))
            {
                return this.PressedBackColor;
            }
            else if (DrawingUtilities.Visible(this.HotTrackBackColor))
            {
                return this.HotTrackBackColor;
            }
            else
            {
                return this.BackColor;
            }
        }

        private Color GetCheckedForeColor()
        {

            // Checked colours fall back to the pressed chain, so with only PressedBackColor set a
            // checked item shows the pressed background.
            if (DrawingUtilities.Visible(this.CheckedForeColor))
            {
                return this.CheckedForeColor;
            }
            else
            {
                return this.GetPressedForeColor();
            }
        }

        private Color GetCheckedBackColor()
        {

            if (DrawingUtilities.Visible(this.CheckedBackColor))
            {
                return this.CheckedBackColor;
            }
            else
            {
                return this.GetPressedBackColor();
            }
        }

        private Form GetParentForm()
        {
            Control parent = this;
            
            // Find top level parent
            while (parent.Parent != null)
            {
                parent = parent.Parent;
            }

            // The topmost ancestor is returned only if it is a Form; an unparented item, or one
            // whose top ancestor is not a Form, gives null.
            return parent as Form;
        }

        /// <summary>
        /// Default-button notifications are accepted and ignored, so no default look is drawn.
        /// </summary>
        void IButtonControl.NotifyDefault(bool defaultButton)
        {
        }

        void IButtonControl.PerformClick()
        {
            if (this.Enabled)
            {
                // Used by a form for its accept or cancel button, or by callers: both flags are
                // set as for a key press, the pressed look is shown and ProcessClick runs. The
                // flags are not cleared here, and the up event is marked pending on the switch
                // instead.
                this.pPressed = true;
                this.pSubPressed = true;
                this.SetButtonEffects(true);
                this.ProcessClick();
                this.pMouseUpEnableSwitch.SetUpEventPending();
            }
    
        }

        private void ProcessClick()
        {
            if (this.Enabled)
            {
                // Disable mouse up processing until context menu closes.
                this.MouseUpEnableSwitch.Enabled = false;

                // A main press toggles Checked when CheckOnClick is set, copies DialogResult to
                // the top-level form and raises Click; on a modal form a non-None result closes
                // the dialog.
                if (this.pPressed)
                {
                    if (this.CheckOnClick)
                    {
                        // Toggle checked state of button control
                        this.Checked = !this.Checked;
                    }

                    // Pass the dialog result to the parent form
                    Form parentForm = this.GetParentForm();
                    if (parentForm != null)
                    {
                        parentForm.DialogResult = this.DialogResult;
                    }

                    // Raise control click event.
                    EventUtilities.FireEvent("Click", this.pClickHandler, this, new EventArgs());
                }
                else if (this.pSubPressed && this.pSubButton)
                {
                    EventUtilities.FireEvent("SubClick", this.pSubClickHandler, this, new EventArgs());
                }

                // Context menu allocated and it has items?
                if ((this.pSubButton && this.pSubPressed && !this.pPressed) || 
                    (!this.pSubButton && this.pPressed))
                {
                    // The menu opens for a sub-only press on a split button or any press on a
                    // plain one, and only if it has items, leaving the gate pending until
                    // OnMenuClosed; every other path reopens the gate at once.
                    if (this.Menu != null && this.Menu.Items.Count > 0)
                    {
                        // Disable further mouse processing until context menu closes.
                        this.ShowMenu();
                        this.MouseUpEnableSwitch.SetUpEventPending();
                    }
                    else
                    {
                        this.MouseUpEnableSwitch.Enabled = true;
                    }
                }
                else
                {
                    this.MouseUpEnableSwitch.Enabled = true;
                }
            }
        }

        /// <summary>
        /// Recomputes the hot flags from the current cursor position, so leaving clears hot unless
        /// the item has focus.
        /// </summary>
        void IMouseEventProcessor.ProcessOnMouseLeaveEvent()
        {
            this.SetHotItems(this.PointToClient(Cursor.Position));
            this.SetButtonEffects(false);
            this.SetMouseCursor();
        }

        void IMouseEventProcessor.ProcessUpEvent()
        {
            // Ensure our button reset even if context menu wasn't displayed.
            this.pPressed = false;
            this.pSubPressed = false;
            this.SetButtonEffects(true);
        }

        #endregion

        #region Drawing

        private void SetTipAppearance(TipAppearance value)
        {
            string tip = "";


            this.pTipAppearance = value;
            // The old ToolTip is unhooked and disposed after its text for this control is read,
            // and the new one receives that text, so Tip survives the swap; only Gradient sets
            // OwnerDraw and hooks OnDrawToolTip.
            if (this.pToolTip != null)
            {
                // Store current ToolTip
                pToolTip.Draw -= new DrawToolTipEventHandler(this.OnDrawToolTip);
                tip = this.pToolTip.GetToolTip(this);
                pToolTip.Dispose();
            }

            // Create new ToolTip and restore tip
            pToolTip = new ToolTip();
            pToolTip.ShowAlways = true;
            pToolTip.SetToolTip(this, tip);
            if (this.pTipAppearance == TipAppearance.Gradient)
            {
                pToolTip.OwnerDraw = true;
                pToolTip.Draw += new DrawToolTipEventHandler(this.OnDrawToolTip);
            }
        }

        /// <summary>
        /// Draw the command item background.
        /// </summary>
        /// <param name="e">The PaintEventArgs information for the Graphics to draw to.</param>
        /// <param name="itemState">The current overall state of the command item.</param>
        /// <param name="subItemState">The current sub item state of the command item.</param>
        /// <param name="foreColor">The current color used to draw the command item in.</param>
        /// <param name="backColor">The command item current background base color.</param>
        /// <param name="backLightColor">The command item current background tinted light color.</param>
        /// <param name="backDarkColor">The command item current background tinted dark color.</param>
        /// <param name="subBackColor">The sub button current background base color.</param>
        /// <param name="subLightBackColor">The sub button current background tinted light color.</param>
        /// <param name="subDarkBackColor">The sub button current background tinted dark color.</param>
        private void DrawCommandItemBackground(PaintEventArgs e, CommandItemState itemState, CommandItemState subItemState, Color foreColor, 
            Color backColor, Color backLightColor, Color backDarkColor, Color subBackColor, Color subLightBackColor, Color subDarkBackColor)
        {

            int itemOpacity = this.CurrentOpacity;

            // Make sure opacity is applied to colors, where opacity ie 0 (transparent) to 255 (opaque).
            if (itemOpacity != 255)
            {
                // Alpha is scaled, not replaced, so partly transparent colours stay proportionally
                // fainter; e.g. opacity 128 turns alpha 255 into 128 and alpha 200 into 128 × 200
                // / 255 = 100 with integer division.
                foreColor = Color.FromArgb((itemOpacity * foreColor.A) / 255, foreColor);
                backColor = Color.FromArgb((itemOpacity * backColor.A) / 255, backColor);
                backLightColor = Color.FromArgb((itemOpacity * backLightColor.A) / 255, backLightColor);
                backDarkColor = Color.FromArgb((itemOpacity * backDarkColor.A) / 255, backDarkColor);
                
                subBackColor = Color.FromArgb((itemOpacity * subBackColor.A) / 255, subBackColor);
                subLightBackColor = Color.FromArgb((itemOpacity * subLightBackColor.A) / 255, subLightBackColor);
                subDarkBackColor = Color.FromArgb((itemOpacity * subDarkBackColor.A) / 255, subDarkBackColor);
            }

            // Draw background for normal or button
            if (!this.pSubButton)
            {

                // A plain item draws one background; a split item draws main and sub parts
                // separately, and the sub part also receives the main colours.
                this.DrawCommandItemBackground(e, itemState, backColor, backLightColor, backDarkColor);
            }
            else
            {

                // Draw background for sub button and back
                this.DrawMainButtonBackground(e, this.pMainItemBounds, itemState, backColor, backLightColor, backDarkColor);
                this.DrawSubButtonBackground(e, this.pSubItemBounds, backColor, backLightColor, backDarkColor, 
                    subItemState, subBackColor, subLightBackColor, subDarkBackColor);
            }
        }

        private void SetHotItems(Point mouseClientLocation)
        {

            // pHot comes from the descendant's PointInPressRegion while main and sub hot test the
            // split bounds; a focused item is forced hot on its main part, but pSubHot is never
            // forced.
            this.pHot = this.PointInPressRegion(mouseClientLocation);
            this.pMainHot = this.pMainItemBounds.Contains(mouseClientLocation);
            this.pSubHot = this.pSubItemBounds.Contains(mouseClientLocation);
            if (pHot == false)
            {
                if (this.Focused)
                {
                    pHot = true;
                    pMainHot = true;
                }
            }
        }

        #endregion

        #region IMouseEventProcessor Members

        bool IMouseEventProcessor.IsDispose
        {
            get { return this.IsDisposed || this.Disposing; }
        }

        /// <summary>
        /// Forwards subscriptions to the control's own MouseLeave event.
        /// </summary>
        event EventHandler IMouseEventProcessor.MouseLeave
        {
            add
            {
                this.MouseLeave += value;
            }
            remove
            {
                this.MouseLeave -= value;
            }
        }

        #endregion

        #endregion

        #region Component Designer generated code
        /// <summary> 
        /// Dispose. 
        /// </summary>
        /// <param name="disposing">Dispose</param>
        protected override void Dispose(bool disposing)
        {

            // The license is disposed whether disposing is true or false, then designer components
            // and the base control follow; failures go to ExceptionHandler instead of propagating.
            try
            {
                // Release license if held
                if (this.License != null)
                {
                    this.License.Dispose();
                    this.License = null;
                }

                if (disposing)
                {
                    if (components != null)
                    {
                        components.Dispose();
                    }
                }
                base.Dispose(disposing);
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        #region Component initialisation

        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Initialise component.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();

            // 
            // CommandItem
            // 
            this.Name = "CommandItem";
            this.Size = new System.Drawing.Size(133, 33);
            this.ResumeLayout(false);
        }
        
        #endregion

        #endregion

        #region Effects

        /// <summary>
        /// Runs the effects queued by SetupColorEffect, SetupImageEffect and SetupMoveEffect.
        /// </summary>
        private DorteRix.Controls.Bars.Animator pAnimator;
        /// <summary>
        /// Colour effects whose Color, LightColor and DarkColor OnPaint reads on each paint.
        /// </summary>
        private TransitionColorEffect pItemBackEffect;
        private TransitionColorEffect pSubItemBackEffect;
        private TransitionColorEffect pItemForeEffect;
        /// <summary>
        /// Sub part move effect, which drives the menu arrow offset.
        /// </summary>
        private MoveEffect pSubItemMoveEffect;

        #endregion

        #region Sub button properties

        /// <summary>
        /// Indicator position, size and offset from the descendant, or from MenuPosition when the
        /// descendant reports none.
        /// </summary>
        private Position pMenuIndicatorPosition;
        private int pMenuIndicatorSize;
        private Size pMenuIndicatorOffset;

        /// <summary>
        /// Split of the drawing bounds into main and sub parts by LayoutUtility.GetItemBounds, used
        /// for hit tests in OnMouseDown and SetHotItems.
        /// </summary>
        private Rectangle pMainItemBounds = Rectangle.Empty;
        private Rectangle pSubItemBounds = Rectangle.Empty;
        /// <summary>
        /// True only when the descendant reports an indicator; switches click, colour and drawing
        /// logic to the split-button paths.
        /// </summary>
        private bool pSubButton;
        private bool pMainHot;
        private bool pSubHot;

        /// <summary>
        /// Last states applied by SetButtonEffects or InitialiseEffects and passed to the drawing
        /// methods.
        /// </summary>
        private CommandItemState pItemState;
        private CommandItemState pSubItemState;

        /// <summary>
        /// Border width drives BorderMargin (plus 5) and the fallback indicator offset.
        /// </summary>
        internal abstract int GetBorderWidth();
        /// <summary>
        /// Returning a position other than None turns the item into a split button with the
        /// returned size and offset.
        /// </summary>
        internal abstract void GetMenuIndicatorSizeAndPosition(out Position subButtonPosition, out int size, out Size offset);
        /// <summary>
        /// Indicator size used with MenuPosition when the descendant reports none, adding 12 to
        /// width or height.
        /// </summary>
        internal const int MenuPositionIndicatorSize = 12;

        #endregion

        #region Methods to be implemented by descendants.

        // Code specialisation using abstract classes.
        // 
        // While descendants could override base virtual
        // methods like OnPaint, OnLayout, etc to intervene
        // in how the command item is handled, base processing
        // is still required so that drawing and layout,
        // navigation, etc is consistent and shared.
        //
        // This technique of using abstract local methods allows
        // the base class to handle common function, while letting
        // descendants to override how to draw, hot indication zone, etc.

        internal abstract bool PointInPressRegion(Point point);
        /// <summary>
        /// Background for an item without a sub button; the three colours are the effect's base,
        /// light and dark tints after opacity scaling.
        /// </summary>
        internal abstract void DrawCommandItemBackground(PaintEventArgs e, 
            CommandItemState state, Color backColor, Color backColorStart, Color backColorEnd);
        /// <summary>
        /// Main part background of a split item, drawn inside itemBounds.
        /// </summary>
        internal abstract void DrawMainButtonBackground(PaintEventArgs e, Rectangle itemBounds, 
            CommandItemState state, Color backColor, Color backColorStart, Color backColorEnd);
        /// <summary>
        /// Sub part background, which receives the main colours as well as its own state and tints.
        /// </summary>
        internal abstract void DrawSubButtonBackground(PaintEventArgs e, Rectangle itemBounds, 
            Color mainBackColor, Color mainBackColorStart, Color mainBackColorEnd, 
            CommandItemState state, Color backColor, Color backColorStart, Color backColorEnd);
        /// <summary>
        /// Content drawing: imageRectangle is the image expand effect's current rectangle, and the
        /// offsets come from the main move effect.
        /// </summary>
        internal abstract void DrawCommandItem(PaintEventArgs e, bool hot, Rectangle imageRectangle,
            int xOffset, int yOffset, Color foreColor);

        #endregion



    }
}
