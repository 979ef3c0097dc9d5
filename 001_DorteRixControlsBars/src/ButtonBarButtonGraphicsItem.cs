/*
 * Paints one button of a ButtonBar and handles clicks on it. The constructor fixes the image, text
 * and menu-arrow rectangles and builds the expand and move effects, which the bar reads back
 * through ExpandEffects, MoveEffects and ControlSurfaceItemColors. Draw shifts the image and text
 * by the move effect's current offset each time it paints. A click reaches Perform through
 * GetOperation; Perform updates attached-control visibility and may open the button's menu. The
 * static drawing helpers take the button as a parameter, so DrawDragButton can reuse them for a
 * faded drag image.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
	internal class ButtonBarButtonGraphicsItem: GraphicsItemBase, IControlSurfaceItemContainer, IExpandEffectContainer, IMoveEffectContainer, IClickOperation
	{
		// Fields...
		#region Fields...

		ControlSurfaceItemColor pForeColor;
		ControlSurfaceItemColor pBackColor;
		Rectangle pImageBounds;
		Rectangle pTextBounds;

		/// <summary>
		/// Holds the fore and back colours in that order and is returned unchanged by
		/// ControlSurfaceItemColors.
		/// </summary>
		private ControlSurfaceItemColor[] pControlSurfaceItems;
		private ExpandEffect pImageExpandEffect;
		private ExpandEffect[] pExpandEffects;
		private MoveEffect pMoveEffect;
		private MoveEffect[] pMoveEffects;
		Rectangle pMenuIndicatorBounds;

		#endregion

		// Constructor...
		#region Constructor...

		public ButtonBarButtonGraphicsItem(ButtonBar buttonBar, ControlSurfaceItemColor foreColor, ControlSurfaceItemColor backColor, Rectangle imageBounds, Rectangle textBounds, Rectangle menuIndicatorBounds, ButtonBarItem item, Rectangle bounds):
			base(buttonBar, item, bounds)
		{
			pImageBounds = imageBounds;
			pTextBounds = textBounds;
			pMenuIndicatorBounds = menuIndicatorBounds;
			pForeColor = foreColor;
			pBackColor = backColor;
			pControlSurfaceItems = new ControlSurfaceItemColor[] { foreColor, backColor };
			// The image expand effect starts from the unexpanded image rectangle. Draw always
			// reads its ExpandedRectangle, even when animation is off and the effect is not listed
			// in ExpandEffects.
			pImageExpandEffect = new ExpandEffect();
			pImageExpandEffect.Rectangle = pImageBounds;

			// Setup expand effects
			if (buttonBar.Animate)
			{
				// With animation on, the image effect is published so the bar can drive it. The
				// move effect is told whether the button starts in the Checked state.
				pExpandEffects = new ExpandEffect[] { pImageExpandEffect };
				pMoveEffect = new MoveEffect(1, 1, (backColor.State == ControlSurfaceState.Checked), 2, 4);
			}
			else
			{
				// Without animation an empty array is published, so ExpandEffects returns no
				// effect for the bar to drive.
				pExpandEffects = new ExpandEffect[] { };
				pMoveEffect = new MoveEffect(1, 1, (backColor.State == ControlSurfaceState.Checked), 1, 1);
			}
			pMoveEffects = new MoveEffect[] { pMoveEffect };
		}

		#endregion

		// Overriden - GraphicsItemBase...
		#region Overriden - GraphicsItemBase...

		public override bool Selectable
		{
			// Buttons are never selectable. Only focus follows the item's Enabled state.
			get
			{
				return false;
			}
		}

		public override bool Focusable
		{
			get
			{
				return Item.Enabled;
			}
		}

		public override string Tip
		{
			get
			{
				return (Item as ButtonBarButton).Tip;
			}
		}

		public override void Draw(Point MouseLocation, Rectangle clipRectangle, Graphics graphics)
		{
			// Nothing is painted when the clip region misses this button.
			if (clipRectangle.IntersectsWith(Bounds))
			{
				ButtonBar buttonBar = Bar as ButtonBar;
				ButtonBarButton button = Item as ButtonBarButton;

				// Make new text bounds
				Rectangle textBounds = pTextBounds;
				// The local copies are offset so the stored bounds stay the same between paints.
				// For example, an offset of (1,1) draws the image and the label one pixel right
				// and one pixel down.
				Rectangle imageBounds = pImageExpandEffect.ExpandedRectangle;

				// Offset rectangles
				imageBounds.Offset(pMoveEffect.Offset.X, pMoveEffect.Offset.Y);

					textBounds.Offset(pMoveEffect.Offset.X, pMoveEffect.Offset.Y);

				// Paint the button
				buttonBar.Visualiser.DrawButton(graphics, button);

				// Draw the image
				if (button.ItemImage != null)
				{
					// The visualiser paints the button background first, so the image, label,
					// arrow and overlays all paint over it. Here the image is drawn fully opaque
					// (255).
					DrawImage(button, graphics, clipRectangle, imageBounds, 255);
				}

				// Draw the text
				if (button.ButtonLabel != "")
				{
					// The brush uses the fore colour's current value and is disposed straight
					// after the label is drawn.
					SolidBrush brush = new SolidBrush(pForeColor.CurrentColor);
					DrawText(button, graphics, brush, button.Font, textBounds);

					// Cleanup
					brush.Dispose();
				}

				// Draw the menu indicator
				if (pMenuIndicatorBounds != Rectangle.Empty)
				{
					// The arrow's direction comes from the bar's MenuPosition. It gets the same
					// move offset, passed as a Size, so it moves together with the label.
					DrawingUtilities.DrawArrowHead(graphics, pMenuIndicatorBounds, pForeColor.CurrentColor,
						buttonBar.MenuPosition, new Size(pMoveEffect.Offset.X, pMoveEffect.Offset.Y));
				}

				// Do the GDI for design time...
				if (buttonBar.IsDesignMode)
				{
					// Design-time selection is shown as an 80-alpha white wash plus a focus
					// rectangle around the whole button.
					if (button.DesignTimeSelected)
					{
						// Draw over the top
						graphics.FillRectangle(new SolidBrush(Color.FromArgb(80, Color.White)), Bounds);

						// Draw focus rectangle...
						ControlPaint.DrawFocusRectangle(graphics, Bounds);
					}

					if (!button.Visible)
					{
						// Hidden buttons still paint in the designer, dimmed by a 50-alpha black
						// layer.
						graphics.FillRectangle(new SolidBrush(Color.FromArgb(50, Color.Black)), Bounds);
					}
				}
				else
				{
					// At run time the focus cue needs both focus and the bar's ShowFocus setting.
					// It is drawn around the offset label, or around the offset image when the
					// label is empty.
					if ((Focused) && (buttonBar.ShowFocus))
					{
						if (button.ButtonLabel != "")
							ControlPaint.DrawFocusRectangle(graphics, textBounds);
						else
							ControlPaint.DrawFocusRectangle(graphics, imageBounds);
					}
				}
			}
		}

		#endregion

		// Static methods...
		#region Static methods...

		public static void DrawDragButton(Graphics graphics, Rectangle clipRectangle, ButtonBarButton item, Rectangle itemBounds, Rectangle textBounds, Rectangle imageBounds)
		{
			// Draws a faded copy of the button for drag feedback: a 110-alpha white wash over the
			// item bounds, then the label in the item's fore colour and the image, both at 110
			// alpha. No effects or offsets are applied, so the given bounds are used as they are.
			SolidBrush brush1 = new SolidBrush(Color.FromArgb(110, Color.White));
			SolidBrush brush2 = new SolidBrush(Color.FromArgb(110, item.ForeColor));

			graphics.FillRectangle(brush1, itemBounds);

			// Draw the text
			if (item.ButtonLabel != "")
			{
				DrawText(item, graphics, brush2, item.Font, textBounds);
			}

			// Draw the image
			if (item.ItemImage != null)
			{
				DrawImage(item, graphics, clipRectangle, imageBounds, 110);
			}

			// Both brushes are created here and released once drawing is done.
			brush2.Dispose();
			brush1.Dispose();
		}

		#endregion

		// Implementation - IExpandEffectContainer...
		#region Implementation - IExpandEffectContainer...

		#region ControlSurfaceItemColors

		public ControlSurfaceItemColor[] ControlSurfaceItemColors { get { return pControlSurfaceItems; } }

		#endregion

		#region ExpandEffects

		public ExpandEffect[] ExpandEffects { get { return pExpandEffects; } }

		#endregion

		#region MoveEffects

		public MoveEffect[] MoveEffects { get { return pMoveEffects; } }

		#endregion

		#endregion

		// Implementation - IClickOperation...
		#region Implementation - IClickOperation...

		public override object GetOperation(Type requiredOperationType)
		{
			// Only click handling is offered. Any other requested operation type returns null.
			if (requiredOperationType == typeof(IClickOperation))
				return this;
			else
				return null;
		}

		public void Perform(Bar bar)
		{
			// Setup state
			ButtonBar buttonBar = bar as ButtonBar;
			ButtonBarButton button = Item as ButtonBarButton;
			// Attached-control visibility is updated on every click, whether or not a menu opens.
			buttonBar.ProcessAttachedControlVisibility(button);

			// Show menu...
			if ((!buttonBar.IsDesignMode) &&
				(button.Menu != null) &&
				(button.Menu.Items.Count > 0) &&
				(!button.SubButton) &&
				(Control.ModifierKeys == 0))
			{
				// The menu opens only at run time, only when it has at least one item, only for a
				// button that is not a sub button, and only when no Shift, Ctrl or Alt key is
				// held.
				button.ShowMenu();
			}
		}

		#endregion

		#region Internal properties...

		// Placed functions that take a ButtonBarButton parameter instead of here
		// for use when drawing button in the outlook style drag/drop effect.

		private static void DrawText(ButtonBarButton button, Graphics graphics, Brush brush, Font font, Rectangle textBounds)
		{
			if (DrawingUtilities.Visible(textBounds))
			{
				// Ellipsis trimming cuts a label that overflows textBounds and ends it with an
				// ellipsis character.
				StringFormat format = new StringFormat(StringFormat.GenericTypographic);
				format.Trimming = StringTrimming.EllipsisCharacter;
				// Disabled buttons ignore the supplied brush and use the system grey text brush,
				// so a disabled button's drag copy does not get the 110-alpha label.
				if (button.Enabled)
				{
					graphics.DrawString(button.ButtonLabel, font, brush, textBounds, format);
				}
				else
				{
					graphics.DrawString(button.ButtonLabel, font, SystemBrushes.GrayText, textBounds, format);
				}
			}
		}

		private static void DrawImage(ButtonBarButton button, Graphics graphics,
					Rectangle clipRectangle, Rectangle imageBounds, int opacity)
		{
			// Opacity is passed on in both branches: 255 from Draw and 110 from DrawDragButton.
			if (button.Enabled)
				DrawingUtilities.DrawTransparentImage(opacity, clipRectangle, graphics, imageBounds, button.ItemImage);
			else
				DrawingUtilities.DrawDisabledImage(opacity, imageBounds, graphics, imageBounds, button.ItemImage);
		}

		internal ControlSurfaceItemColor ForeColor { get { return pForeColor; } }

		internal ControlSurfaceItemColor BackColor { get { return pBackColor; } }

		/// <summary>
		/// These return the bounds as laid out, without the expansion or move offset that Draw
		/// applies.
		/// </summary>
		internal Rectangle ImageBounds { get { return pImageBounds; } }

		internal Rectangle TextBounds { get { return pTextBounds; } }

		#endregion
	}
}
