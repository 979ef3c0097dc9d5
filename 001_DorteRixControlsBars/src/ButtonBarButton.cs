/*
 * A button item for a ButtonBar that holds appearance, check, menu and linked-control state. When
 * colour and font are unset, they are taken from the parent bar. Image, ImageIndex and ImageKey
 * are mutually exclusive sources for one picture. Setting any of them, or changing the parent,
 * calls SetItemImage, which rebuilds the cached item and menu images. Checked goes through
 * SetChecked, which passes the button to the bar for group handling and for the visibility of the
 * attached control, and every setter ends by raising a property-changed notification.
 */
namespace DorteRix.Controls.Bars {
  using System;
  using System.ComponentModel;
  using System.ComponentModel.Design;
  using System.Drawing;
  using System.Drawing.Design;
  using System.Security.Permissions;
  using System.Windows.Forms;
  using System.Xml.Schema;

  [Designer(typeof(ButtonBarButtonDesigner))]
  public class ButtonBarButton : ButtonBarItem, ICheckable {
    private Color pForeColor;
    private Color pBackColor;
    private string pText;
    private string pMenuText;
    private Image pImage;
    private int pImageIndex;
    private string pImageKey;
    private TextImageRelation pTextImageRelation;
    private bool pSubButton;
    private Font pFont;
    private string pTip;
    /// <summary>
    /// An empty identifier means the button belongs to no check group.
    /// </summary>
    private string pCheckGroupIdentifier = "";
    private bool pChecked;
    private bool pCheckOnClick;
    private bool pEnableGroupUncheck;
    private ContextMenuStrip pMenu;
    private Control pControl;
    private EventHandler pSubButtonClick;

    /// <summary>
    /// The two cached images are excluded from serialization because SetItemImage rebuilds them
    /// from the image source and the parent bar.
    /// </summary>
    [NonSerialized()]
    private Image pItemImage;

    [NonSerialized()]
    private Image pMenuImage;

    [Category("Appearance")]
    [Description("The colour of the text on the ButtonBarButton when in the idle state.")]
    [Browsable(true)]
    [AmbientValue(typeof(Color), "Empty")]
    public Color ForeColor {
      get {
        ButtonBar buttonBar = (ButtonBar)Parent;

        // Color.Empty means the colour is unset, so the bar's ForeColor is returned. With no
        // parent, Empty itself comes back.
        if(pForeColor == Color.Empty && buttonBar != null) {
          return buttonBar.ForeColor;
        }
        else {
          return pForeColor;
        }
      }
      set {
        pForeColor = value;
        RaisePropertyChanged("ForeColor");
      }
    }

    [Category("Appearance")]
    [Description("The background colour of the ButtonBarButton when in the idle state.")]
    [Browsable(true)]
    [AmbientValue(typeof(Color), "Empty")]
    public Color BackColor {
      get {
        ButtonBar buttonBar = (ButtonBar)Parent;

        // The fallback is the bar's ButtonBackColor, not its BackColor.
        if(pBackColor == Color.Empty && buttonBar != null) {
          return buttonBar.ButtonBackColor;
        }
        else {
          return pBackColor;
        }
      }
      set {
        pBackColor = value;
        RaisePropertyChanged("BackColor");
      }
    }

    [Description("The text displayed on the ButtonBarButton.")]
    [Browsable(true)]
    [Category("Appearance")]
    [DefaultValue("")]
    public string Text {
      get {
        return pText;
      }
      set {
        pText = value;
        RaisePropertyChanged("Text");
      }
    }

    [Browsable(true)]
    [Description("The text of the menu item representing the ButtonBarButton.")]
    [Category("Appearance")]
    [DefaultValue("")]
    public string MenuText {
      get {
        return pMenuText;
      }
      set {
        pMenuText = value;
        RaisePropertyChanged("MenuText");
      }
    }

    [DefaultValue(null)]
    [Browsable(true)]
    [Category("Appearance")]
    [Description("The image displayed on the ButtonBarButton.")]
    public Image Image {
      get {
        return pImage;
      }
      set {
        pImage = value;
        // A non-null Image clears the index to -1 and the key to "". Assigning null leaves the
        // index and key untouched.
        if(pImage != null) {
          pImageIndex = -1;
          pImageKey = "";
        }
        SetItemImage();
        RaisePropertyChanged("Image");
      }
    }

    [Category("Appearance")]
    [TypeConverter(typeof(BarItemImageIndexConverter))]
    [Editor(typeof(BarItemImageIndexEditor), typeof(UITypeEditor))]
    [Browsable(true)]
    [Description("The ImageList index for the image displayed on the ButtonBar.")]
    [DefaultValue(-1)]
    public int ImageIndex {
      get {
        return pImageIndex;
      }
      set {
        pImageIndex = value;
        // For example, ImageIndex = 3 drops any Image and key. Assigning -1 clears nothing.
        if(pImageIndex != -1) {
          pImage = null;
          pImageKey = "";
        }
        SetItemImage();
        RaisePropertyChanged("ImageIndex");
      }
    }

    [DefaultValue("")]
    [TypeConverter(typeof(BarItemImageKeyConverter))]
    [Browsable(true)]
    [Description("The ImageList key of the image displayed on the ButtonBar.")]
    [Category("Appearance")]
    [Editor(typeof(BarItemImageIndexEditor), typeof(UITypeEditor))]
    public string ImageKey {
      get {
        return pImageKey;
      }
      set {
        pImageKey = value;
        // Any non-empty key overrides both the Image and the index.
        if(pImageKey != "") {
          pImage = null;
          pImageIndex = -1;
        }
        SetItemImage();
        RaisePropertyChanged("ImageKey");
      }
    }

    [Browsable(true)]
    [DefaultValue(TextImageRelation.ImageBeforeText)]
    [Description("The position of the Text relative to the Image on the ButtonBarButton.")]
    [Category("Appearance")]
    public TextImageRelation TextImageRelation {
      get {
        return pTextImageRelation;
      }
      set {
        pTextImageRelation = value;
        RaisePropertyChanged("TextImageRelation");
      }
    }

    [Category("Appearance")]
    [Description("Specifies if the ButtonBarButton has a subordinate button.")]
    [DefaultValue(false)]
    [Browsable(true)]
    public bool SubButton {
      get {
        return pSubButton;
      }
      set {
        pSubButton = value;
        RaisePropertyChanged("SubButton");
      }
    }

    [Description("Specifies the font of the texted displayed on the ButtonBarButton.")]
    [Category("Appearance")]
    [Browsable(true)]
    [AmbientValue((string)null)]
    public Font Font {
      get {
        // Resolution order is the button's own font, then the parent bar's font, then the system
        // default font.
        if(pFont == null) {
          if(Parent != null) {
            return Parent.Font;
          }
          else {
            return SystemFonts.DefaultFont;
          }
        }
        else {
          return pFont;
        }
      }
      set {
        pFont = value;
        RaisePropertyChanged("Font");
      }
    }

    [Category("Appearance")]
    [DefaultValue("")]
    [Browsable(true)]
    [Description("Specifies the text on the ToolTip displayed when the cursor hovers over the ButtonBarButton.")]
    public string Tip {
      get {
        return pTip;
      }
      set {
        pTip = value;
        RaisePropertyChanged("Tip");
      }
    }

    [Browsable(true)]
    [Category("Behavior")]
    [DefaultValue("")]
    [Description("Identifies the check group to which the ButtonBarButton belongs.")]
    public string CheckGroupIdentifier {
      get {
        return pCheckGroupIdentifier;
      }
      set {
        pCheckGroupIdentifier = value;

        // If the button is already checked when it joins a group, the bar's group processing runs
        // at once with this button under the new identifier.
        if(CheckGroupIdentifier != "" && Checked) {
          ButtonBar buttonBar = (ButtonBar)Parent;
          if(buttonBar != null) {
            buttonBar.ProcessGroupedButtonChecked(CheckGroupIdentifier, this);
          }
        }
        RaisePropertyChanged("CheckGroupIdentifier");
      }
    }

    [Category("Behavior")]
    [Description("Specifies if the ButtonBarButton is checked.")]
    [DefaultValue(false)]
    [Browsable(true)]
    public bool Checked {
      get {
        return pChecked;
      }
      set {
        // Routing through SetChecked ensures that group processing and attached-control visibility
        // run before the notification.
        SetChecked(value);
        RaisePropertyChanged("Checked");
      }
    }

    [Category("Behavior")]
    [DefaultValue(false)]
    [Browsable(true)]
    [Description("Specifies if the Checked property is automatically toggled when the ButtonBarButton is clicked.")]
    public bool CheckOnClick {
      get {
        return pCheckOnClick;
      }
      set {
        pCheckOnClick = value;
        RaisePropertyChanged("CheckOnClick");
      }
    }

    [Browsable(true)]
    [DefaultValue(false)]
    [Description("Specifies if the button, belonging to a check group, can be unchecked.")]
    [Category("Behavior")]
    public bool EnableGroupUncheck {
      get {
        return pEnableGroupUncheck;
      }
      set {
        pEnableGroupUncheck = value;
        RaisePropertyChanged("EnableGroupUncheck");
      }
    }

    [Category("Behavior")]
    [Browsable(true)]
    [Description("The ContextMenuStrip displayed when the button or sub button, if present, is clicked.")]
    [DefaultValue(null)]
    public ContextMenuStrip Menu {
      get {
        return pMenu;
      }
      set {
        SetMenu(value);
        RaisePropertyChanged("Menu");
      }
    }

    [Description("The control whose visibility is controlled by the ButtonBarButton.")]
    [DefaultValue(null)]
    [Browsable(true)]
    [Category("Behavior")]
    public Control Control {
      get {
        return pControl;
      }
      set {
        // Linking to the parent bar or to its form throws. The check runs only when both the value
        // and the parent are non-null, so a button without a parent accepts any control.
        if(value != null && Parent != null) {
          if((object)value == (object)Parent) {
            throw (new ApplicationException("The ButtonBarButton cannot be linked to its Parent through the Control property."));
          }
          if((object)value == (object)Parent.FindForm()) {
            throw (new ApplicationException("The ButtonBarButton cannot be linked to the Form through the Control property."));
          }
        }
        pControl = value;
        // Visibility is re-evaluated only once the bar reports Initialised. Before that, the
        // reference is just stored.
        if(Parent != null && Parent.Initialised) {
          ButtonBar buttonBar = (ButtonBar)Parent;
          buttonBar.ProcessAttachedControlVisibility(this);
        }
        RaisePropertyChanged("Control");
      }
    }

    [Browsable(false)]
    public override Bar Parent {
      get {
        return base.Parent;
      }
      set {
        // pPasteParent is a one-shot flag: when it is set, this assignment is dropped, the flag is
        // cleared, and the parent stays as it was.
        if(pPasteParent) {
          pPasteParent = false;
          return;
        }
        base.Parent = value;
        // The images must be recomputed because the image lists and the small-image choice both
        // come from the parent.
        SetItemImage();
      }
    }

    public ButtonBarButton() {
      SetDefaults();
    }

    /// <summary>
    /// Text and Image are assigned through their setters, so a non-null image clears the index and
    /// key defaults and the cached images are built.
    /// </summary>
    public ButtonBarButton(string text, Image image):
        this() {
      Text = text;
      Image = image;
    }

    [Description("Occurs when the sub button is clicked.")]
    public event EventHandler SubButtonClick {
      add {
        pSubButtonClick += value;
      }
      remove {
        pSubButtonClick -= value;
      }
    }

    internal void SetChecked(bool isChecked) {
      // Force an update if the checked property has been changed for only
      // a single button. This may happen if the mouse up is disabled by,
      // for instance, showing a context menu.
      bool update = !(pChecked == isChecked);

      // The field is stored before the bar is called, so the bar's group processing sees the new
      // state.
      ButtonBar buttonBar = (ButtonBar)Parent;
      pChecked = isChecked;

      // Only checking a button that is in a group reaches group processing. Unchecking never does.
      if(CheckGroupIdentifier != "" && Checked && buttonBar != null) {
        buttonBar.ProcessGroupedButtonChecked(CheckGroupIdentifier, this);
      }

      // A button without a parent only stores the value. Checked-changed processing runs only on a
      // real change, but attached-control visibility is re-evaluated on every call.
      if(buttonBar != null) {
        if(update) {
          buttonBar.ProcessBarButtonCheckedChanged(this);
        }
        buttonBar.ProcessAttachedControlVisibility(this);
      }
    }

    /// <summary>
    /// Places the menu around GraphicsItemsBounds according to the bar's MenuPosition, with None
    /// treated like Bottom. With bounds at (10,20) and size 80x24, Bottom gives (11,44), Right
    /// gives (90,21), Top gives (11, 20 minus the menu height) and Left gives (10 minus the menu
    /// width, 21).
    /// </summary>
    internal void ShowMenu() {
      if(Menu != null) {
        ButtonBar buttonBar = (ButtonBar)Parent;
        Point point = Point.Empty;
        Rectangle bounds = GraphicsItemsBounds;

        switch(buttonBar.MenuPosition) {
        case Position.None:
        case Position.Bottom:
          point = new Point(bounds.Left + 1, bounds.Bottom);
          break;
        case Position.Top:
          point = new Point(bounds.Left + 1, bounds.Top - Menu.Height);
          break;
        case Position.Right:
          point = new Point(bounds.Right, bounds.Top + 1);
          break;
        case Position.Left:
          point = new Point(bounds.Left - Menu.Width, bounds.Top + 1);
          break;
        }
        // Mouse-up handling in the bar is switched off while the menu is open. OnMenuClosed turns
        // it back on.
        buttonBar.MouseUpEnableSwitch.Enabled = false;
        Menu.Show(buttonBar, point);
        // The Closed handler is attached on each showing and removed by the handler itself, so it
        // stays subscribed only once per showing.
        Menu.Closed += new ToolStripDropDownClosedEventHandler(OnMenuClosed);
      }
    }

    /// <summary>
    /// Exceptions are passed to ExceptionHandler.Process rather than escaping from the event.
    /// </summary>
    private void OnMenuClosed(object sender, ToolStripDropDownClosedEventArgs e) {
      try {
        ButtonBar buttonBar = (ButtonBar)Parent;
        // Removing a freshly created delegate works because delegates compare equal by target and
        // method.
        Menu.Closed -= new ToolStripDropDownClosedEventHandler(OnMenuClosed);
        buttonBar.MouseUpEnableSwitch.Enabled = true;
      }
      catch(Exception ex) {
        ExceptionHandler.Process(ex);
      }
    }

    internal Image ItemImage {
      get {
        return pItemImage;
      }
    }

    internal Image MenuImage {
      get {
        return pMenuImage;
      }
    }

    internal string ButtonLabel {
      get {
        return GetButtonLabel();
      }
    }

    /// <summary>
    /// Falls back to Text when MenuText is empty.
    /// </summary>
    internal string MenuLabel {
      get {
        if(MenuText != "") {
          return MenuText;
        }
        else {
          return Text;
        }
      }
    }

    /// <summary>
    /// The menu indicator needs a menu with at least one item. An empty menu shows none.
    /// </summary>
    internal bool ShowMenuIndicator {
      get {
        return(Menu != null && Menu.Items.Count > 0);
      }
    }

    internal void Initialise() {
      SetItemImage();
    }

    /// <summary>
    /// The item image uses the small list only when the bar sets SmallImages. The menu image always
    /// requests the small list, and GetImageList falls back to the large one.
    /// </summary>
    internal void SetItemImage() {
      ButtonBar buttonBar = (ButtonBar)Parent;

      bool smallImage = (buttonBar != null && buttonBar.SmallImages);
      pItemImage = GetImage(smallImage);
      pMenuImage = GetImage(true);
    }

    /// <summary>
    /// The linked control is shown again so that it does not stay hidden once the button that
    /// switched it is deleted.
    /// </summary>
    internal override void ItemDeletedAtDesignTime() {
      base.ItemDeletedAtDesignTime();
      if(Control != null) {
        Control.Show();
      }
    }

    /// <summary>
    /// A null item or the first graphics item counts as a normal click. Any other graphics item is
    /// the sub button and raises SubButtonClick.
    /// </summary>
    internal override void FireClickEvent(IGraphicsItem graphicsItem) {
      if(graphicsItem == null || (object)graphicsItem == (object)GraphicsItems[0]) {
        base.FireClickEvent(graphicsItem);
      }
      else {
        EventUtilities.FireEvent("SubButtonClick", pSubButtonClick,
                                 this, new EventArgs());
      }
    }

    private void SetDefaults() {
      pForeColor = Color.Empty;
      pBackColor = Color.Empty;
      pText = "";
      pMenuText = "";
      pImage = null;
      pImageIndex = -1;
      pImageKey = "";
      pTextImageRelation = TextImageRelation.ImageBeforeText;
      pSubButton = false;
      pFont = null;
      pTip = "";
      pCheckGroupIdentifier = "";
      pChecked = false;
      pCheckOnClick = false;
      pEnableGroupUncheck = false;
      pMenu = null;
      pControl = null;
      AttachMenuEvents();
    }

    /// <summary>
    /// Returns null without a parent. When small images are requested but ImageSmallList is null,
    /// ImageList is used instead.
    /// </summary>
    private ImageList GetImageList(bool smallImages) {
      ImageList imageList = null;
      ButtonBar buttonBar = (ButtonBar)Parent;

      if(buttonBar != null) {
        if(smallImages) {
          imageList = buttonBar.ImageSmallList;
        }
        if(imageList == null) {
          imageList = buttonBar.ImageList;
        }
      }
      return imageList;
    }

    #region Persistence methods
    
    /// <summary>
    /// The designer finds these methods by name, so a colour or font is persisted only when set
    /// explicitly, never when inherited.
    /// </summary>
    private bool ShouldSerializeForeColor() {
      return pForeColor != Color.Empty;
    }

    private bool ShouldSerializeBackColor() {
      return pBackColor != Color.Empty;
    }

    private bool ShouldSerializeFont() {
      return !(pFont == null);
    }

    /// <summary>
    /// Handlers are detached from the old menu first, so later changes to it no longer trigger
    /// layout of this bar.
    /// </summary>
    private void SetMenu(ContextMenuStrip value) {
      DetachMenuEvents();
      pMenu = value;
      AttachMenuEvents();
    }

    /// <summary>
    /// Adding or removing a menu item can change ShowMenuIndicator, so the bar lays itself out
    /// again.
    /// </summary>
    void OnMenuItemAdded(object sender, ToolStripItemEventArgs e) {
      if(Parent != null) {
        Parent.PerformLayout();
      }
    }

    void OnMenuItemRemoved(object sender, ToolStripItemEventArgs e) {
      if(Parent != null) {
        Parent.PerformLayout();
      }
    }

    private void AttachMenuEvents() {
      if(pMenu != null) {
        pMenu.ItemAdded += new ToolStripItemEventHandler(OnMenuItemAdded);
        pMenu.ItemRemoved += new ToolStripItemEventHandler(OnMenuItemRemoved);
      }
    }

    private void DetachMenuEvents() {
      if(pMenu != null) {
        pMenu.ItemAdded -= new ToolStripItemEventHandler(OnMenuItemAdded);
        pMenu.ItemRemoved -= new ToolStripItemEventHandler(OnMenuItemRemoved);
      }
    }

    #endregion Persistence methods

    /// <summary>
    /// ShowNoText gives "", ShowSelectiveText gives only Text, and ShowText uses MenuText when Text
    /// is empty. For example, with Text "" and MenuText "Open", ShowText yields "Open" while
    /// ShowSelectiveText yields "". Without a parent the result is "".
    /// </summary>
    private string GetButtonLabel() {
      string text = "";

      ButtonBar buttonBar = (ButtonBar)Parent;
      if(buttonBar != null) {
        switch(buttonBar.TextOptions) {
        case ButtonBarTextOptions.ShowNoText:
          break;
        case ButtonBarTextOptions.ShowSelectiveText:
          text = Text;
          break;
        case ButtonBarTextOptions.ShowText:
          text = Text != "" ? Text : MenuText;
          break;
        }
      }
      return text;
    }

    /// <summary>
    /// Priority is the Image, then the list index, then the list key. A list is used only when it
    /// has at least one image. An index of -1 with an empty key gives null.
    /// </summary>
    private Image GetImage(bool smallImage) {
      Image image = null;
      if(Image != null) {
        image = Image;
      }
      else {
        ImageList imageList = GetImageList(smallImage);

        if(imageList != null && imageList.Images.Count > 0) {
          if(pImageIndex != -1) {
            image = imageList.Images[pImageIndex];
          }
          else if(pImageKey != "") {
            image = imageList.Images[pImageKey];
          }
        }
      }
      // MakeTransparent changes the Bitmap object that is returned.
      if(image != null && image is Bitmap) {
        ((Bitmap)image).MakeTransparent();
      }

      return image;
    }
  }
}
