using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms.Design;
using System.Windows.Forms;
using System.Timers;
using DorteRix.Common.Licensing;

namespace DorteRix.Controls.Bars
{
	/// <summary>
	/// A styled button, with optional image and dropdown, which raises an event when clicked.
	/// </summary>
	[ProductInformation("ICBARS", "070401")]
	[LicenseProvider(typeof(ButtonsAndBarsLicenseProvider))]
	[Description("A styled button, with optional image and dropdown, which raises an event when clicked.")]
	[Designer(typeof(DorteRix.Controls.Bars.CommandButtonDesigner))]
	public class CommandButton : CommandItem
	{
		private ButtonStyle					  pButtonStyle = ButtonStyle.Standard;
		private IButtonVisualiser			  pButtonVisualiser = null;
        private Position					  pSubButtonPosition;
		private System.Drawing.Color          pBackColor      = SystemColors.Control;
		private System.ComponentModel.IContainer components = null;


		#region Properties
		[Category("Colors")]
		[Description("Specifies the colour of the background.")]
		[StyleProperty]
        [Browsable(true)]
		public override System.Drawing.Color BackColor
		{
			get { return pBackColor;  }
			set 
			{
				pBackColor = value;
				ButtonColorsChanged();
				FireBackColorChangedEvent();
			}
		}

		private void ResetBackColor()
		{
			BackColor = SystemColors.Control;
		}

		[Category("Appearance")]
		[DefaultValue(ButtonStyle.Standard)]
		[StyleProperty]
		[Description("Specifies the appearance of the CommandButton.")]
		public ButtonStyle ButtonStyle
		{
			get { return pButtonStyle; }
			set 
			{
				pButtonStyle = value;
				// The visualiser is rebuilt on every assignment, even if the style hasn't changed.
				// This keeps the drawing delegates in step with the style.
				pButtonVisualiser = CommandButtonVisualisers.GetVisualiser(value);
				InitialiseEffects();
				PerformLayout();
			}
		}

		[Category("Appearance")]
		[DefaultValue(Position.None)]
		[Description("The position of the sub button relative to the CommandButton.")]
		public Position SubButtonPosition
		{
			get { return pSubButtonPosition; }
			set 
			{
				pSubButtonPosition = value;
				PerformLayout();
			}
		}

		#endregion

        #region Constructors
		/// <summary>
		/// Initialised stays false while the defaults are set, so the setters can tell construction
		/// from later changes. It becomes true only after the style and sub-button position are
		/// assigned.
		/// </summary>
		public CommandButton() : base()
		{
			License = LicenseManager.Validate(typeof(CommandButton), this) as DorteRixLicense;
			Initialised = false;
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

			ResetBackColor();
			// Assigning the style here, rather than relying on the field initialiser, creates the
			// first visualiser. Without it pButtonVisualiser would stay null and the draw methods
			// would throw.
			ButtonStyle = ButtonStyle.Standard;
			SubButtonPosition = Position.None;
			Initialised = true;
		}
        #endregion

        #region WindowsFormsDesignerSupport
		/// <summary>
		/// Start to layout when all the fields are initialised
		/// </summary>
		public override void BeginInit()
		{
			base.BeginInit();
			// Layout is held off while the designer sets properties in bulk. EndInit re-enables it
			// and performs one layout.
			Initialised = false;
		}

		/// <summary>
		/// End of layout when all the fields are initialised
		/// </summary>
		public override void EndInit()
		{
			// Errors during EndInit go to ExceptionHandler instead of propagating to the designer
			// or form loader.
			try
			{
				base.EndInit();
				Initialised = true;
				PerformLayout();
			}
			catch(Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
		}
        #endregion

        #region InheritedFromCommandItem
		/// <summary>
		/// Returns the visual border width of the CommandButton.
		/// </summary>
		/// <returns>The visual border width of the CommandButton.</returns>
		internal override int GetBorderWidth()
		{
			// Before a visualiser exists, the border width is reported as 0.
			if (pButtonVisualiser != null)
				return pButtonVisualiser.BorderWidth;
			return 0;
		}

		/// <summary>
		/// The menu indicator is the little sub-button that can display the CommandMenuBar.
		/// This method allows the CommandButton to return the size and position of this
		/// sub-button.
		/// </summary>
		/// <param name="subButtonPosition">Returns the menu sub button's position.</param>
		/// <param name="size">Returns the menu sub button's size.</param>
		/// <param name="offset">Returns any offset that should be given
		/// to the sub button.</param>
		internal override void GetMenuIndicatorSizeAndPosition(out Position subButtonPosition, out int size, out Size offset)
		{
			subButtonPosition = SubButtonPosition;

			// With no visualiser, the sub-button has zero size and no offset.
			if (pButtonVisualiser != null)
				size = pButtonVisualiser.GetSubButtonSize(SubButtonPosition, out offset);
			else
			{
				size = 0;
				offset = Size.Empty;
			}
		}

		internal override bool PointInPressRegion(Point point)
		{
            // The whole item client rectangle counts as the press region, including any sub-button
            // inside it.
            if (ItemClientRectangle.Contains(point.X, point.Y))
				return true;

			return false;
		}

        #endregion

        #region VisualRepresentation
		/// <summary>
		/// Delegates drawing of the background to the current visualiser.
		/// </summary>
		/// <param name="e">PaintEventArgs for drawing.</param>
		/// <param name="state">Current state of the CommandButton.</param>
		/// <param name="backColor">Background color.</param>
		internal override void DrawCommandItemBackground(PaintEventArgs e, CommandItemState state, 
			Color backColor, Color backColorStart, Color backColorEnd)
		{
			// These delegates assume a visualiser exists. The constructor makes sure of this by
			// assigning ButtonStyle.
			pButtonVisualiser.DrawBackground(e.ClipRectangle, e.Graphics, this, state, 
				backColor, backColorStart, backColorEnd);
		}

		/// <summary>
		/// Delegates drawing of the main button background to the current visualiser.
		/// </summary>
		/// <param name="e">PaintEventArgs for drawing.</param>
		/// <param name="itemBounds">Bounding rectangle of the main button.</param>
		/// <param name="state">Current state of the CommandButton.</param>
		/// <param name="backColor">Background color of the main button.</param>
		/// <param name="backColorStart">Start value for LinearGradient of background color of the main button.</param>
		/// <param name="backColorEnd">End value for LinearGradient of background color of the main button.</param>
		internal override void DrawMainButtonBackground(PaintEventArgs e, Rectangle itemBounds, 
			CommandItemState state, Color backColor, Color backColorStart, Color backColorEnd)
		{
			pButtonVisualiser.DrawMainButtonBackground(e.ClipRectangle, e.Graphics, this, itemBounds, 
				state, backColor, backColorStart, backColorEnd);
		}


		/// <summary>
		/// Delegates drawing of the sub button background to the current visualiser.
		/// </summary>
		/// <param name="e">PaintEventArgs for drawing.</param>
		/// <param name="itemBounds">Bounding rectangle of the sub button.</param>
		/// <param name="mainBackColor">Background color of the main button part of the CommandButton.</param>
		/// <param name="mainBackStartColor">Start value for LinearGradient of background color of the main 
		/// button part of the CommandButton.</param>
		/// <param name="mainBackEndColor">End value for LinearGradient of background color of the main 
		/// button part of the CommandButton.</param>
		/// <param name="state">Current state of the CommandButton.</param>
		internal override void DrawSubButtonBackground(PaintEventArgs e, Rectangle itemBounds, 
			Color mainBackColor, Color mainBackStartColor, Color mainBackEndColor,
			CommandItemState state, Color backColor, Color backColorStart, Color backColorEnd)
		{
			pButtonVisualiser.DrawSubButtonBackground(e.ClipRectangle, e.Graphics, this, itemBounds, 
				mainBackColor, mainBackStartColor, mainBackEndColor, state, 
				backColor, backColorStart, backColorEnd);
		}

		/// <summary>
		/// Delegates drawing of the CommandButton to the current visualiser.
		/// </summary>
		/// <param name="e">PaintEventArgs for drawing.</param>
		/// <param name="foreColor">Foreground color.</param>
		internal override void DrawCommandItem(PaintEventArgs e, bool hot, Rectangle imageRectangle,
			int xOffset, int yOffset, Color foreColor)
		{
			// Adornments are drawn first, so the image and text paint over them.
			pButtonVisualiser.DrawAdornments(e.ClipRectangle, e.Graphics, this);

			if (ItemImage != null)
			{
				// The image and text are only drawn when their bounds meet the clip rectangle.
				// Repaints of other regions skip them.
				if (DrawingUtilities.Visible(e.ClipRectangle, ImageBounds))
					DrawImage(e, hot, imageRectangle, xOffset, yOffset);
			}
			if (Text != "" && 
                DrawingUtilities.Visible(e.ClipRectangle, TextBounds))
			{
				DrawText(e, hot, xOffset, yOffset, foreColor);
			}
		}

		private void DrawText(PaintEventArgs e, bool hot, int xOffset, int yOffset, Color foreColor)
		{
			Rectangle textRectangle = TextRectangle;
			textRectangle.Offset(xOffset, yOffset);

			// Disabled buttons always use GrayText, whatever foreColor is passed in.
			// CurrentOpacity sets the alpha in both cases.
			Brush foreBrush = new SolidBrush(Color.FromArgb(CurrentOpacity, (Enabled) 
				? foreColor : SystemColors.GrayText));
			e.Graphics.TextRenderingHint = TextRenderingHint;
            // The focus rectangle surrounds only the text area. It is drawn before the text, so
            // the text sits on top.
            if (Focused)
            {
                ControlPaint.DrawFocusRectangle(e.Graphics, textRectangle);
            }

			// A copy of GenericTypographic is taken so that setting Alignment does not change the
			// shared instance.
			StringFormat stringFormat = new StringFormat(StringFormat.GenericTypographic);

			if (TextJustification == Justification.Left)
				stringFormat.Alignment = StringAlignment.Near;
			else if (TextJustification == Justification.Right)
				stringFormat.Alignment = StringAlignment.Far;
			else
				stringFormat.Alignment = StringAlignment.Center;

			e.Graphics.DrawString(Text, Font, foreBrush, textRectangle, stringFormat);
			foreBrush.Dispose();
		}

		private void DrawImage(PaintEventArgs e, bool hot, Rectangle imageRectangle,
			int xOffset, int yOffset)
		{
			Rectangle bounds = imageRectangle;
			bounds.Offset(xOffset, yOffset);

			// Disabled buttons draw the image with DrawDisabledImage; both branches apply
			// CurrentOpacity.
			if (Enabled)
				DrawingUtilities.DrawTransparentImage(CurrentOpacity, e.ClipRectangle, e.Graphics, 
					bounds, ItemImage);
			else
				DrawingUtilities.DrawDisabledImage(CurrentOpacity, e.ClipRectangle, e.Graphics,
					bounds, ItemImage);
        }
        #endregion

		#region Cleanup
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			try
			{
				if( disposing )
				{
					if(components != null)
					{
						components.Dispose();
					}
				}
				base.Dispose( disposing );
			}
			catch(Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
		}
		#endregion

        #region DesignerCode
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
		}
        #endregion
	}
}
