using System.Drawing;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars {
  /// <summary>
  /// Modern.
  /// </summary>
  internal class ButtonBarVisualiserModern : IButtonBarVisualiser {

    #region Components

    /// <summary>
    /// Corner radius of the outer border; the inner border and the fill use one less so they sit
    /// inside it.
    /// </summary>
    private const int ROUNDING = 3;

    #endregion

    #region Private Properties

    private ButtonBar pButtonBar;
    private Brush pBackgroundBrush;
    private Rectangle pChevronRectangle;

    #endregion

    #region Public Properties

    /// <summary>
    /// Gets the top gutter.
    /// </summary>
    /// <value>The top gutter.</value>
    public int TopGutter {

      get {
        return 2;
      }
    }

    /// <summary>
    /// Gets the bottom gutter.
    /// </summary>
    /// <value>The bottom gutter.</value>
    public int BottomGutter {

      get {
        return 2;
      }
    }

    /// <summary>
    /// Gets the button gutter.
    /// </summary>
    /// <value>The button gutter.</value>
    public int ButtonGutter {

      get {
        // Animation adds one pixel of gutter around each button.
        if (pButtonBar.Animate) {
          return 5;
        }
        else {
          return 4;
        }
      }
    }

    /// <summary>
    /// Gets the button spacing.
    /// </summary>
    /// <value>The button spacing.</value>
    public int ButtonSpacing {

      get {
        return 3;
      }
    }

    /// <summary>
    /// Gets the dimension of the separator.
    /// </summary>
    /// <value>The dimension.</value>
    public int SeparatorDimension {

      get {
        return 5;
      }
    }

    /// <summary>
    /// Gets the button overflow indicator dimension.
    /// </summary>
    /// <value>The button overflow indicator dimension.</value>
    public int ButtonOverflowIndicatorDimension {

      get {
        return 19;
      }
    }

    /// <summary>
    /// Gets a value indicating whether [overflow indicator at end].
    /// </summary>
    /// <value>
    /// 	<c>true</c> if [overflow indicator at end]; otherwise, <c>false</c>.
    /// </value>
    public bool OverflowIndicatorAtEnd {

      get {
        return true;
      }
    }

    #endregion

    #region Public Implementation

    /// <summary>
    /// Attaches the button bar.
    /// </summary>
    /// <param name="buttonBar">The button bar.</param>
    public void AttachButtonBar(ButtonBar buttonBar) {
      pButtonBar = buttonBar;
    }

    /// <summary>
    /// Initialises this instance.
    /// </summary>
    public void Initialise() {
      if (pBackgroundBrush != null) {
        pBackgroundBrush.Dispose();
      }

      // The brush is rebuilt from the current BackColor on each Initialise, and the previous brush
      // is disposed first so no GDI handle leaks.
      pBackgroundBrush = new SolidBrush(pButtonBar.BackColor);
      pChevronRectangle = Rectangle.Empty;

      // Only the first overflow indicator is used; its chevron is a 6x6 box centred in the
      // indicator bounds. If there is no indicator the rectangle stays empty.
      foreach (IGraphicsItem graphicsItem in pButtonBar.GraphicsItems) {
        ButtonBarOverflowIndicatorGraphicsItem item = graphicsItem as ButtonBarOverflowIndicatorGraphicsItem;
        if (item != null) {
          pChevronRectangle = LayoutUtility.LayoutItem(ContentAlignment.MiddleCenter, new Size(6, 6), item.Bounds);
          break;
        }
      }
    }

    /// <summary>
    /// Draws the background.
    /// </summary>
    /// <param name="graphics">The graphics.</param>
    /// <param name="buttonBar">The button bar.</param>
    public void DrawBackground(Graphics graphics, ButtonBar buttonBar) {
      if (buttonBar.BackColor != Color.Transparent) {
        graphics.FillRectangle(pBackgroundBrush, buttonBar.ButtonBarBounds);
      }
    }

    /// <summary>
    /// Draws the button.
    /// </summary>
    /// <param name="graphics">The graphics.</param>
    /// <param name="button">The button.</param>
    public void DrawButton(Graphics graphics, ButtonBarButton button) {
      // A button's main graphics item is at index 0 and its sub-button item at index 1.
      ButtonBarButtonGraphicsItem graphicsItem = (ButtonBarButtonGraphicsItem)button.GraphicsItems[0];
      DrawGraphicsItem(graphics, button.SubButton, false, graphicsItem.BackColor, graphicsItem);
    }

    /// <summary>
    /// Paints the subbutton.
    /// </summary>
    /// <param name="graphics">The graphics.</param>
    /// <param name="button">The button.</param>
    public void DrawSubButton(Graphics graphics, ButtonBarButton button) {
      ButtonBarSubButtonGraphicsItem graphicsItem = (ButtonBarSubButtonGraphicsItem)button.GraphicsItems[1];
      DrawGraphicsItem(graphics, false, true, graphicsItem.BackColor, graphicsItem);
    }

    /// <summary>
    /// Draws the separator.
    /// </summary>
    /// <param name="graphics">The graphics.</param>
    /// <param name="separator">The separator.</param>
    public void DrawSeparator(Graphics graphics, ButtonBarSeparator separator) {
      ButtonBarSeparatorGraphicsItem graphicsItem = (ButtonBarSeparatorGraphicsItem)separator.GraphicsItems[0];

      // A transparent bar draws no separator at run time; in design mode a placeholder is drawn so
      // the separator can still be seen.
      if (pButtonBar.BackColor != Color.Transparent) {
        graphics.DrawLine(Pens.Black, graphicsItem.StartPoint, graphicsItem.EndPoint);
      }
      else if (pButtonBar.IsDesignMode) {
        DrawingUtilities.DrawDesignTimeSeparator(graphics, pButtonBar.ButtonBarPosition, graphicsItem.StartPoint, graphicsItem.EndPoint);
      }
    }

    /// <summary>
    /// Draws the button bar overflow indicator.
    /// </summary>
    /// <param name="graphics">The graphics.</param>
    /// <param name="graphicsItem">The overflow indicator.</param>
    public void DrawOverflowIndicator(Graphics graphics, ButtonBarOverflowIndicatorGraphicsItem graphicsItem) {
      DrawGraphicsItem(graphics, false, false, graphicsItem.BackColor, graphicsItem);

      // The chevron opacity never falls below 80, so it stays visible while the indicator
      // background is idle.
      int opacity = System.Math.Max(80, graphicsItem.BackColor.CurrentOpacity);
      Orientation chevronOrientation = pButtonBar.Orientation == ButtonBarOrientation.Horizontal ? Orientation.Right : Orientation.Bottom;
      DrawingUtilities.DrawChevron(graphics, pChevronRectangle, Color.FromArgb(opacity, Color.Black), chevronOrientation);
    }

    #endregion

    #region Private Implementation

    /// <summary>
    /// Draws the graphics item.
    /// </summary>
    /// <param name="graphics">The graphics.</param>
    private static void DrawGraphicsItem(Graphics graphics, bool hasSubButton, bool isSubButton, ControlSurfaceItemColor color, IGraphicsItem graphicsItem) {
      Brush backgroundBrush;
      Pen outerBorderPen;
      Pen innerBorderPen;

      // The gradient brush is always 100 wide; it is vertical, so only the top and height decide
      // the gradient.
      Rectangle brushBounds = new Rectangle(graphicsItem.Bounds.Left, graphicsItem.Bounds.Top, 100, graphicsItem.Bounds.Height);
      GetDrawingTools(color.CurrentOpacity, brushBounds, color, out backgroundBrush, out outerBorderPen, out innerBorderPen);
      // The background is filled before the border so the border lines stay on top.
      DrawGraphicsItemBackground(graphics, hasSubButton, isSubButton, graphicsItem, backgroundBrush);

      DrawGraphicsItemBorder(graphics, hasSubButton, isSubButton, graphicsItem, outerBorderPen, innerBorderPen);

      backgroundBrush.Dispose();
      outerBorderPen.Dispose();
      innerBorderPen.Dispose();
    }

    /// <summary>
    /// Draws the graphics item border.
    /// </summary>
    /// <param name="graphics">The graphics.</param>
    /// <param name="hasSubButton">If set to <c>true</c> [has sub button].</param>
    /// <param name="isSubButton">If set to <c>true</c> [is sub button].</param>
    /// <param name="graphicsItem">The graphics item.</param>
    /// <param name="outerBorderPen">The outer border pen.</param>
    /// <param name="innerBorderPen">The inner border pen.</param>
    private static void DrawGraphicsItemBorder(Graphics graphics, bool hasSubButton, bool isSubButton, IGraphicsItem graphicsItem, Pen outerBorderPen, Pen innerBorderPen) {
      graphics.SmoothingMode = SmoothingMode.AntiAlias;
      graphics.PixelOffsetMode = PixelOffsetMode.None;

      Rectangle bounds;
      Rectangle innerBounds;

      if (isSubButton) {
        // Height is reduced by one so the bottom edge of the stroked path stays inside the item.
        bounds = new Rectangle(graphicsItem.Bounds.Left, graphicsItem.Bounds.Top, graphicsItem.Bounds.Width, graphicsItem.Bounds.Height - 1);
        // A sub-button's inner border has no left inset, so it joins the main button's border
        // without a gap.
        innerBounds = new Rectangle(bounds.Left, bounds.Top + 1, bounds.Width - 1, bounds.Height - 2);
      }
      else {
        bounds = new Rectangle(graphicsItem.Bounds.Left, graphicsItem.Bounds.Top, graphicsItem.Bounds.Width, graphicsItem.Bounds.Height - 1);
        innerBounds = new Rectangle(bounds.Left + 1, bounds.Top + 1, bounds.Width - 2, bounds.Height - 2);
      }

      GraphicsPath outerBorderPath = null;
      GraphicsPath innerBorderPath = null;

      // A button with a sub-button is rounded only on the left, and the sub-button only on the
      // right, so together they look like one rounded shape.
      if (hasSubButton) {
        outerBorderPath = DrawingUtilities.RoundedRectangle(false, bounds, ROUNDING, 0, 0, ROUNDING);
        innerBorderPath = DrawingUtilities.RoundedRectangle(false, innerBounds, ROUNDING - 1, 0, 0, ROUNDING - 1);
      }
      else if (isSubButton) {
        outerBorderPath = DrawingUtilities.ThreeSidedRoundedRectangle(false, bounds, 0, ROUNDING, ROUNDING, 0, RectangleEdge.Left);
        innerBorderPath = DrawingUtilities.ThreeSidedRoundedRectangle(false, innerBounds, 0, ROUNDING - 1, ROUNDING - 1, 0, RectangleEdge.Left);
      }
      else {
        outerBorderPath = DrawingUtilities.RoundedRectangle(false, bounds, ROUNDING, ROUNDING, ROUNDING, ROUNDING);
        innerBorderPath = DrawingUtilities.RoundedRectangle(false, innerBounds, ROUNDING - 1, ROUNDING - 1, ROUNDING - 1, ROUNDING - 1);
      }

      graphics.DrawPath(outerBorderPen, outerBorderPath);
      graphics.DrawPath(innerBorderPen, innerBorderPath);
    }

    /// <summary>
    /// Draws the graphics item background.
    /// </summary>
    /// <param name="graphics">The graphics.</param>
    /// <param name="hasSubButton">If set to <c>true</c> [has sub button].</param>
    /// <param name="isSubButton">If set to <c>true</c>    [is sub button].</param>
    /// <param name="graphicsItem">The graphics item.</param>
    /// <param name="backgroundBrush">The background brush.</param>
    private static void DrawGraphicsItemBackground(Graphics graphics, bool hasSubButton, bool isSubButton, IGraphicsItem graphicsItem, Brush backgroundBrush) {
      graphics.SmoothingMode = SmoothingMode.None;
      // The fill uses no smoothing and a half-pixel offset so the edges line up with the
      // antialiased border drawn after it.
      graphics.PixelOffsetMode = PixelOffsetMode.Half;

      Rectangle innerBounds;

      if (isSubButton) {
        innerBounds = new Rectangle(graphicsItem.Bounds.Left, graphicsItem.Bounds.Top + 1, graphicsItem.Bounds.Width - 1, graphicsItem.Bounds.Height - 2);
      }
      else {
        innerBounds = new Rectangle(graphicsItem.Bounds.Left + 1, graphicsItem.Bounds.Top + 1, graphicsItem.Bounds.Width - 2, graphicsItem.Bounds.Height - 2);
      }

      GraphicsPath backgroundPath = null;

      if (hasSubButton) {
        backgroundPath = DrawingUtilities.RoundedRectangle(true, innerBounds, ROUNDING - 1, 0, 0, ROUNDING - 1);
      }
      else if (isSubButton) {
        backgroundPath = DrawingUtilities.RoundedRectangle(true, innerBounds, 0, ROUNDING - 1, ROUNDING - 1, 0);
      }
      else {
        backgroundPath = DrawingUtilities.RoundedRectangle(true, innerBounds, ROUNDING - 1, ROUNDING - 1, ROUNDING - 1, ROUNDING - 1);
      }

      graphics.FillPath(backgroundBrush, backgroundPath);
    }

    /// <summary>
    /// Gets the drawing tools.
    /// </summary>
    /// <param name="opacity">The opacity.</param>
    /// <param name="brushBounds">The brush bounds.</param>
    /// <param name="color">The color.</param>
    /// <param name="backgroundBrush">The background brush.</param>
    /// <param name="outerBorderPen">The outer border pen.</param>
    /// <param name="innerBorderPen">The inner border pen.</param>
    private static void GetDrawingTools(int opacity, Rectangle brushBounds, ControlSurfaceItemColor color, out Brush backgroundBrush, out Pen outerBorderPen, out Pen innerBorderPen) {
      LinearGradientBrush gradientBrush = new LinearGradientBrush(brushBounds, Color.FromArgb(color.CurrentOpacity, Color.White), color.CurrentColor, 90.0f);

      bool pressed = color.IsDepressed;
      // When pressed, the blend factors are higher, so the button looks darker and the light band
      // at the top is weaker.
      float componentLight = pressed ? 0.3f : 0.0f;
      float componentDark = pressed ? 0.6f : 0.3f;
      Color outerBorderColor = pressed ? Color.Black : Color.DarkGray;
      Color innerBorderColor = pressed ? Color.LightGray : Color.White;

      Blend blend = new Blend();
      // The sharp step between 0.48 and 0.52 gives the glassy split across the middle of the
      // button.
      blend.Factors = new float[] { componentLight, componentDark, 1.0f, 0.7f };
      blend.Positions = new float[] { 0.0f, 0.48f, 0.52f, 1.0f };
      gradientBrush.Blend = blend;
      backgroundBrush = gradientBrush;
      // Borders use two thirds of the item's opacity; for example, 255 gives 170, and an idle item
      // with opacity 0 gets invisible borders.
      outerBorderPen = new Pen(Color.FromArgb(opacity * 2 / 3, outerBorderColor));
      innerBorderPen = new Pen(Color.FromArgb(opacity * 2 / 3, innerBorderColor));
    }

    #endregion

  }

}
