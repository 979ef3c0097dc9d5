/*
 * Provides a hyperlink-style command item. It has no border, no menu indicator and no button face,
 * and paints only its image and text, underlining the text while hot. A press counts only over the
 * text rectangle or the expanded image rectangle. Its BackColor is kept apart from the base
 * control's, which is set to transparent, and is painted as a flat fill. Initialised is false
 * during construction and between BeginInit and EndInit; EndInit sets it and lays out again.
 */
#region usings

using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.ComponentModel;

using DorteRix.Common.Licensing;

#endregion

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// A CommandItem lacking any border, such that only the image and 
    /// text are visible.
    /// </summary>
    [Description("A hyperlink, with optional image and dropdown, which raises an event when clicked.")]
    [ProductInformation("ICBARS", "070401")]
    [Designer(typeof(CommandItemDesigner))]
    [LicenseProvider(typeof(ButtonsAndBarsLicenseProvider))]
    public class CommandLink : CommandItem
    {
        #region Constants And Fields

        #region Fields

        /// <summary>
        /// Color painted by DrawCommandItemBackground; the BackColor setter here leaves the base
        /// control's color untouched.
        /// </summary>
        private Color pBackColor = Color.Transparent;

        // required for the designer
        private IContainer components;

        #endregion

        #endregion

        #region Constructors

        /// <summary>
        /// Initialises a new instance of the CommandLink class
        /// </summary>
        public CommandLink()
        {
            // License validation runs first. LicenseManager.Validate throws when no valid license
            // is granted, so construction stops there, and the cast yields null for a license of
            // another type.
            License = LicenseManager.Validate(typeof(CommandLink), this) as DorteRixLicense;
            // Initialised stays false while the rest of the constructor sets properties, and
            // becomes true only after that setup is done.
            Initialised = false;
            InitializeComponent();

            Cursor = Cursors.Hand;
            // The underlying control color is set to transparent, while this class's BackColor
            // property keeps its own separate value.
            base.BackColor = Color.Transparent;

            Initialised = true;
        }

        #endregion

        #region Methods

        #region Public

        /// <summary>Begins the initialization of the control.</summary>
        public override void BeginInit()
        {
            base.BeginInit();
            Initialised = false;
        }

        /// <summary>Ends the initialization of the control.</summary>
        public override void EndInit()
        {
            try
            {
                base.EndInit();
                Initialised = true;
                // Layout is repeated once Initialised is true, because property changes made
                // during initialisation happened while it was false.
                PerformLayout();
            }
            catch (Exception ex)
            {
                // Any exception from ending initialisation goes to ExceptionHandler.Process
                // instead of reaching the caller.
                ExceptionHandler.Process(ex);
            }
        }

        #endregion

        #region Methods - Internal

        internal override int GetBorderWidth()
        {
            // A link has no border, so no space is reserved for one.
            return 0;
        }

        internal override void GetMenuIndicatorSizeAndPosition(
            out Position subButtonPosition, out int size, out Size offset)
        {
            // No dropdown arrow is laid out, which means no position, zero size and no offset.
            subButtonPosition = Position.None;
            size = 0;
            offset = Size.Empty;
        }

        internal override bool PointInPressRegion(Point point)
        {
            // use overridden bounds - text may have been expanded
            Rectangle textRectangle = TextRectangle;
            // Only the text and the image, as expanded by ImageExpandEffect, respond to presses;
            // the rest of the control's area does not.
            return textRectangle.Contains(point.X, point.Y) ||
                   ImageExpandEffect.ExpandedRectangle.Contains(point.X, point.Y);
        }

        #endregion

        #region Methods - Internal - Drawing

        internal override void DrawCommandItemBackground(
            PaintEventArgs e, CommandItemState state, Color backColor, Color backColorStart, Color backColorEnd)
        {
            // Fills with the passed backColor whatever the state is; the gradient start and end
            // colors are not used.
            e.Graphics.FillRectangle(new SolidBrush(backColor), ItemClientRectangle);
        }

        /// <summary>
        /// Left empty so no button face is drawn under the link.
        /// </summary>
        internal override void DrawMainButtonBackground(PaintEventArgs e, Rectangle itemBounds, CommandItemState state,
                                                        Color backColor, Color backColorStart, Color backColorEnd)
        {
        }

        internal override void DrawSubButtonBackground(PaintEventArgs e, Rectangle itemBounds, Color mainBackColor,
                                                       Color mainBackColorStart, Color mainBackColorEnd,
                                                       CommandItemState state, Color backColor, Color backColorStart,
                                                       Color backColorEnd)
        {
        }

        internal override void DrawCommandItem(PaintEventArgs e, bool hot, Rectangle imageRectangle, int xOffset,
                                               int yOffset, Color foreColor)
        {
            // Each part is drawn only when it has content and its bounds intersect the clip
            // rectangle, so partial repaints skip parts that did not change.
            if (ItemImage != null && DrawingUtilities.Visible(e.ClipRectangle, ImageBounds))
            {
                DrawImage(e, hot, imageRectangle);
            }

            if (Text != "" && DrawingUtilities.Visible(e.ClipRectangle, TextBounds))
            {
                DrawText(e, hot, foreColor);
            }
        }

        private void DrawText(PaintEventArgs e, bool hot, Color foreColor)
        {
            Rectangle textRectangle = TextRectangle;

            // The text alpha follows CurrentOpacity, and a disabled link uses the system gray text
            // color instead of foreColor.
            Brush textBrush =
                new SolidBrush(Color.FromArgb(CurrentOpacity, Enabled ? foreColor : SystemColors.GrayText));

            e.Graphics.TextRenderingHint = TextRenderingHint;

            if (Focused)
            {
                // Focus is shown as a dotted rectangle around the text rather than around the
                // whole control.
                ControlPaint.DrawFocusRectangle(e.Graphics, textRectangle);
            }

            // A new StringFormat is built from GenericTypographic so its alignment can be set
            // without changing the shared instance.
            StringFormat stringFormat = new StringFormat(StringFormat.GenericTypographic);

            // Left maps to Near and Right maps to Far; any other justification centres the text.
            if (TextJustification == Justification.Left)
            {
                stringFormat.Alignment = StringAlignment.Near;
            }
            else if (TextJustification == Justification.Right)
            {
                stringFormat.Alignment = StringAlignment.Far;
            }
            else
            {
                stringFormat.Alignment = StringAlignment.Center;
            }

            Font font = null;

            // A hot link is drawn with an underlined variant of its font.
            if (hot)
                font = new Font(Font, FontStyle.Underline);
            else
                font = Font;

            e.Graphics.DrawString(Text, font, textBrush, textRectangle, stringFormat);

            textBrush.Dispose();
        }

        private void DrawImage(PaintEventArgs e, bool hot, Rectangle imageRectangle)
        {
            // A disabled link draws a disabled rendering of the image; both branches apply
            // CurrentOpacity.
            if (Enabled)
            {
                DrawingUtilities.DrawTransparentImage(CurrentOpacity, e.ClipRectangle, e.Graphics, imageRectangle,
                                                      ItemImage);
            }
            else
            {
                DrawingUtilities.DrawDisabledImage(CurrentOpacity, e.ClipRectangle, e.Graphics, imageRectangle,
                                                   ItemImage);
            }
        }

        #endregion

        #region Methods - Protected

        /// <summary>Releases the unmanaged resources used by the class and optionally releases the managed resources.</summary>
        /// <param name="disposing">
        /// If true, releases both managed and unmanaged resources, otherwise only unmanaged resources should be released</param>
        protected override void Dispose(Boolean disposing)
        {
            try
            {
                if (disposing && components != null)
                    components.Dispose();
                base.Dispose(disposing);
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        #endregion

        #region Methods - Private

        // required for the designer
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
        }

        #endregion

        #endregion

        #region Properties

        #region Properties - Public

        /// <summary>The background color of the CommandLink.</summary>
        [Category("Colors")]
        [DefaultValue(typeof (Color), "Transparent")]
        [Description("The background color of the CommandLink.")]
        [Browsable(true)]
        [StyleProperty]
        public override Color BackColor
        {
            set
            {
                // Stores the value, then lets the item refresh its colors and raises the
                // back-color-changed event.
                pBackColor = value;
                ButtonColorsChanged();
                FireBackColorChangedEvent();
            }
            get { return pBackColor; }
        }

        /// <summary>
        /// The appearance of the cursor when it is over the CommandLink.
        /// </summary>
        [Description("The appearance of the cursor when it is over the CommandLink.")]
        [DefaultValue(typeof (Cursor), "Hand")]
        public new Cursor Cursor
        {
            // Redeclared with new so the designer sees Hand as the default, matching the
            // constructor; the behaviour is the base property's.
            get { return base.Cursor; }
            set { base.Cursor = value; }
        }

        #endregion

        #endregion
    }
}
