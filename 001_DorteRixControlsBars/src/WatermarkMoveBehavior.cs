/*
 * Design-time behaviour that drags a watermark rectangle by its move glyph. Mouse down records the
 * start point, hides the glyph and snapshots the current rectangle. Each move offsets that
 * snapshot by the mouse travel, writes it to the property and repaints the control. Mouse up
 * commits through SetWatermarkBounds with both the original and the new rectangle, then shows the
 * glyph again.
 */
using System;
using System.Windows.Forms;
using System.Windows.Forms.Design.Behavior;
using System.ComponentModel.Design;
using System.Drawing;

#region DorteRix.Behaviors.Bars
namespace DorteRix.Controls.Bars
{
   internal class WatermarkMoveBehavior : Behavior
   {
      private RectangleProperty pRectangleProperty;
      private IComponentChangeService pChangeService;
      public Boolean pMouseDown;
      public Point pStartDrag;
      public Rectangle pOriginalWatermarkRectangle;
      public Rectangle pNewWatermarkRectangle;
      private GlyphVisible pGlyphVisible;

      public WatermarkMoveBehavior(GlyphVisible glyphVisible, RectangleProperty rectangleProperty, IComponentChangeService changeService)
      {
         this.pGlyphVisible = glyphVisible;
         this.pRectangleProperty = rectangleProperty;
         this.pChangeService = changeService;
      }

      public override Boolean OnMouseDown(Glyph g, MouseButtons button, Point mouseLoc)
      {
         this.pMouseDown = true;
         this.pStartDrag = mouseLoc;
         WatermarkMoveGlyph moveGlyph = g as WatermarkMoveGlyph;
         if (moveGlyph != null)
         {
            this.pGlyphVisible.Visible = false;
            // Both fields start from the current value, so a press and release without movement
            // commits an unchanged rectangle.
            this.pNewWatermarkRectangle = this.pOriginalWatermarkRectangle = this.pRectangleProperty.Value;            
         }
         // Reports the press as handled even when the glyph is not a move glyph.
         return true;
      }

      public override Boolean OnMouseUp(Glyph g, MouseButtons button)
      {
         if (pMouseDown)
         {
            this.pMouseDown = false;
            this.pRectangleProperty.SetWatermarkBounds(this.pOriginalWatermarkRectangle, this.pNewWatermarkRectangle);
            WatermarkMoveGlyph moveGlyph = g as WatermarkMoveGlyph;
            if (moveGlyph != null)
            {
               this.pGlyphVisible.Visible = true;
            }
            return true;
         }
         return false;
      }

      public override Boolean OnMouseMove(Glyph g, MouseButtons button, Point mouseLoc)
      {
         if (this.pMouseDown)
         {
            WatermarkMoveGlyph g2 = g as WatermarkMoveGlyph;
            if (g2 != null)
            {
               // Size stays fixed and only the origin shifts: original (10, 20, 100, 50), drag
               // start (30, 40) and mouse at (45, 35) give (25, 15, 100, 50).
               this.pNewWatermarkRectangle = new Rectangle(this.pOriginalWatermarkRectangle.Left + (mouseLoc.X - this.pStartDrag.X), this.pOriginalWatermarkRectangle.Top + (mouseLoc.Y - this.pStartDrag.Y), this.pOriginalWatermarkRectangle.Width, this.pOriginalWatermarkRectangle.Height);

               // Temporarily set the new rectangle.
               this.pRectangleProperty.Value = this.pNewWatermarkRectangle;

               // Force the control to redraw the background immediatly.
               this.pRectangleProperty.Control.Refresh();
            }

            return true;
         }
         else
         {
            return base.OnMouseMove(g, button, mouseLoc);
         }
      }
   }
}
#endregion
