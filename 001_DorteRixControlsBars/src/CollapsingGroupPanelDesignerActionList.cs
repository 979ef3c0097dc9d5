using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace DorteRix.Controls.Bars {

  /// <summary>
  /// CollapsingGroupPanel designer action list.
  /// </summary>
  internal class CollapsingGroupPanelDesignerActionList : DesignerActionList {

    #region Private Properties

    /// <summary>
    /// The panel being edited; every property here reads from and writes to it.
    /// </summary>
    private CollapsingGroupPanel pCollapsingGroupPanel;

    #endregion

    #region Public Properties

    /// <summary>
    /// Gets or sets a value indicating whether this <see cref="CollapsingGroupPanel"/> is animate.
    /// </summary>
    /// <value><c>true</c> if animate; otherwise, <c>false</c>.</value>
    public bool Animate {

      get {
        return pCollapsingGroupPanel.Animate;
      }

      set {
        // Writes go through the design-time property helper, not straight to the control, so the
        // designer sees the change.
        PropertyUtilities.SetDesignTimePropertyValue(pCollapsingGroupPanel, "Animate", value);
      }
    }

    /// <summary>
    /// Gets or sets a value indicating how the CollapsingGroupPanel will be docked to its parent.
    /// </summary>
    /// <value>The dock.</value>
    public DockStyle Dock {
      get {
        return pCollapsingGroupPanel.Dock;
      }

      set {
        PropertyUtilities.SetDesignTimePropertyValue(pCollapsingGroupPanel, "Dock", value);
        // Dock, collapse direction and collapse state change which actions make sense, so the
        // component section and smart-tag panel are refreshed after the value is set.
        DesignerSupport.RefreshComponentSection(pCollapsingGroupPanel, this);
        RefreshSmartTagPanel();
      }
    }

    /// <summary>
    /// Gets or sets a value indicating the direction a CollapsingGroupPanel will collapse when the PaneCaption is clicked, if it is attached to a side of its parent container.
    /// </summary>
    /// <value>The collapse direction.</value>
    public CollapseDirection CollapseDirection {

      get {
        return pCollapsingGroupPanel.CollapseDirection;
      }

      set {
        PropertyUtilities.SetDesignTimePropertyValue(pCollapsingGroupPanel, "CollapseDirection", value);
        DesignerSupport.RefreshComponentSection(pCollapsingGroupPanel, this);
        RefreshSmartTagPanel();
      }
    }

    /// <summary>
    /// Gets or sets how the panel displays when it is collapsed.
    /// </summary>
    /// <value>The collapse mode.</value>
    public CollapseMode CollapseMode {

      get {
        return pCollapsingGroupPanel.CollapseMode;
      }

      set {
        PropertyUtilities.SetDesignTimePropertyValue(pCollapsingGroupPanel, "CollapseMode", value);
        RefreshSmartTagPanel();
      }
    }

    /// <summary>
    /// Gets or sets the padding within the control.
    /// </summary>
    /// <value>
    /// A <see cref="T:System.Windows.Forms.Padding"/> representing the control's interior padding.
    /// </value>
    public Padding Padding {

      get {
        return pCollapsingGroupPanel.Padding;
      }

      set {
        PropertyUtilities.SetDesignTimePropertyValue(pCollapsingGroupPanel, "Padding", value);
      }
    }

    /// <summary>
    /// Gets or sets a value indicating whether this <see cref="CollapsingGroupPanel"/> is collapsed.
    /// </summary>
    /// <value><c>true</c> if collapsed; otherwise, <c>false</c>.</value>
    public bool Collapsed {

      get {
        return pCollapsingGroupPanel.Collapsed;
      }

      set {
        PropertyUtilities.SetDesignTimePropertyValue(pCollapsingGroupPanel, "Collapsed", value);
        DesignerSupport.RefreshComponentSection(pCollapsingGroupPanel, this);
        RefreshSmartTagPanel();
      }
    }

    /// <summary>
    /// Gets or sets a value indicating whether [lock watermark].
    /// </summary>
    /// <value><c>true</c> if [lock watermark]; otherwise, <c>false</c>.</value>
    public bool LockWatermark {
      get {
        return pCollapsingGroupPanel.LockWatermark;
      }

      set {
        PropertyUtilities.SetDesignTimePropertyValue(pCollapsingGroupPanel, "LockWatermark", value);
      }
    }

    #endregion

    #region Constructors

    /// <summary>
    /// Initializes a new instance of the <see cref="CollapsingGroupPanelDesignerActionList"/> class.
    /// </summary>
    /// <param name="component">The component.</param>
    public CollapsingGroupPanelDesignerActionList(IComponent component)
      : base(component) {
      // The cast throws if the designer attaches this list to any component other than a
      // CollapsingGroupPanel.
      pCollapsingGroupPanel = (CollapsingGroupPanel)component;
    }

    #endregion

    #region Public Implementation

    /// <summary>
    /// Gets the sorted designer actions.
    /// </summary>
    /// <returns>The sorted designer action list.</returns>
    public override DesignerActionItemCollection GetSortedActionItems() {
      // Items appear in the order they are added below; each property or method item is linked to
      // its header by the category name, such as "Appearance" or "Layout".
      DesignerActionItemCollection collection = new DesignerActionItemCollection();

      //
      // Appearance
      //
      DesignerActionHeaderItem header = new DesignerActionHeaderItem("Appearance");
      // -- animate
      DesignerActionPropertyItem item = new DesignerActionPropertyItem("Animate", "Animate", "Appearance");
      // -- styles
      DesignerActionMethodItem styles = new DesignerActionMethodItem(this, "Styles", "Styles ...", "Appearance", true);
      // -- save style
      DesignerActionMethodItem saveStyle = new DesignerActionMethodItem(this, "SaveStyle", "Save style", "Appearance", true);
      // -- apply style
      DesignerActionMethodItem applyStyle = new DesignerActionMethodItem(this,
        "ApplyStyle",
        "Apply style " + StyleManager.GetStyleProviderName(this.pCollapsingGroupPanel),
        "Appearance", true);

      //
      // Layout and behavior
      //
      DesignerActionHeaderItem options = new DesignerActionHeaderItem("Layout and behavior", "Layout");
      // -- dock
      DesignerActionPropertyItem dock = new DesignerActionPropertyItem("Dock", "Dock:", "Layout");
      // -- collapse direction
      DesignerActionPropertyItem collapseDirection = new DesignerActionPropertyItem("CollapseDirection", "Collapse direction:", "Layout");
      // -- collapse mode
      DesignerActionPropertyItem collapseMode = new DesignerActionPropertyItem("CollapseMode", "Collapse mode:", "Layout");
      // -- padding
      DesignerActionPropertyItem padding = new DesignerActionPropertyItem("Padding", "Padding:", "Layout");
      // -- collapsed
      DesignerActionPropertyItem collapsed = new DesignerActionPropertyItem("Collapsed", "Collapsed", "Layout");
      // -- lock watermark
      DesignerActionPropertyItem watermark = new DesignerActionPropertyItem("LockWatermark", "LockWatermark", "Layout");

      //
      // About
      //
      // -- about
      DesignerActionMethodItem about = new DesignerActionMethodItem(this, "About", "About", "About", true);

      collection.Add(header);
      collection.Add(item);
      collection.Add(styles);
      collection.Add(saveStyle);
      collection.Add(applyStyle);
      collection.Add(options);
      collection.Add(dock);
      collection.Add(collapseDirection);
      collection.Add(collapseMode);
      collection.Add(padding);
      collection.Add(collapsed);
      collection.Add(watermark);
      collection.Add(about);

      return collection;
    }

    /// <summary>
    /// Show the style gallery dialog.
    /// </summary>
    public void Styles() {
      // Errors in design-time actions go to the shared handler, so a failure in a dialog does not
      // bring down the designer.
      try {
        CollapsingGroupPanelStyleGalleryDialog dialog = new CollapsingGroupPanelStyleGalleryDialog(pCollapsingGroupPanel);
        dialog.ShowDialog();
      }
      catch (System.Exception
       exception) {
        ExceptionHandler.Process(exception);
      }
    }

    /// <summary>
    /// Save the style to a style file.
    /// </summary>
    public void SaveStyle() {
      try {
        StyleManager.SaveStyle(pCollapsingGroupPanel);
      }
      catch (System.Exception
      exception) {
        ExceptionHandler.Process(exception);
      }
    }

    /// <summary>
    /// Apply the style from a style file.
    /// </summary>
    public void ApplyStyle() {
      try {
        IDesignerHost host = (IDesignerHost)GetService(typeof(IDesignerHost));
        // Once the style is applied, the callback reconnects brushes and pens to animation and
        // change notification.
        StyleManager.ApplyStyle(pCollapsingGroupPanel, host, new StyleManager.StyleAppliedCallback(OnStyleApplied));
      }
      catch (System.Exception
      exception) {
        ExceptionHandler.Process(exception);
      }
    }

    /// <summary>
    /// Show the about dialog.
    /// </summary>
    public void About() {
      try {
        AboutDialog dialog = new AboutDialog(pCollapsingGroupPanel.License);
        dialog.ShowDialog();
      }
      catch (System.Exception
             exception) {
        ExceptionHandler.Process(exception);
      }
    }

    #endregion

    #region Private Implementation

    /// <summary>
    /// Applying a style can replace the brush and pen objects, so each one is reconnected to the
    /// panel's animator and its PropertyChanged handler. Running this twice on the same objects
    /// adds a second handler to each.
    /// </summary>
    private void OnStyleApplied() {
      pCollapsingGroupPanel.HeaderBrush.InitialiseAnimationSupport(pCollapsingGroupPanel.Animator);
      pCollapsingGroupPanel.HeaderLineBrush.InitialiseAnimationSupport(pCollapsingGroupPanel.Animator);
      pCollapsingGroupPanel.BodyBrush.InitialiseAnimationSupport(pCollapsingGroupPanel.Animator);
      pCollapsingGroupPanel.FooterLineBrush.InitialiseAnimationSupport(pCollapsingGroupPanel.Animator);
      pCollapsingGroupPanel.FooterBrush.InitialiseAnimationSupport(pCollapsingGroupPanel.Animator);
      pCollapsingGroupPanel.HeaderBrush.PropertyChanged += new PropertyChangedEventHandler(pCollapsingGroupPanel.OnPropertyChanged);
      pCollapsingGroupPanel.HeaderLineBrush.PropertyChanged += new PropertyChangedEventHandler(pCollapsingGroupPanel.OnPropertyChanged);
      pCollapsingGroupPanel.BodyBrush.PropertyChanged += new PropertyChangedEventHandler(pCollapsingGroupPanel.OnPropertyChanged);
      pCollapsingGroupPanel.FooterLineBrush.PropertyChanged += new PropertyChangedEventHandler(pCollapsingGroupPanel.OnPropertyChanged);
      pCollapsingGroupPanel.FooterBrush.PropertyChanged += new PropertyChangedEventHandler(pCollapsingGroupPanel.OnPropertyChanged);
      pCollapsingGroupPanel.BorderPen.PropertyChanged += new PropertyChangedEventHandler(pCollapsingGroupPanel.OnPropertyChanged);
      pCollapsingGroupPanel.HeaderBorderPen.PropertyChanged += new PropertyChangedEventHandler(pCollapsingGroupPanel.OnPropertyChanged);
      pCollapsingGroupPanel.BodyBorderPen.PropertyChanged += new PropertyChangedEventHandler(pCollapsingGroupPanel.OnPropertyChanged);
      pCollapsingGroupPanel.FooterBorderPen.PropertyChanged += new PropertyChangedEventHandler(pCollapsingGroupPanel.OnPropertyChanged);
    }

    private void RefreshSmartTagPanel() {
      // The smart-tag panel does not update itself after a value is set here, so it has to be
      // refreshed explicitly.
      DesignerActionUIService designerActionUIService = (DesignerActionUIService)GetService(typeof(DesignerActionUIService));
      designerActionUIService.Refresh(this.pCollapsingGroupPanel);
    }

    #endregion

  }

}
