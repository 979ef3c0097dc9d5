/*
 * Design-time behaviour that resizes a watermark rectangle by dragging one of its edge or corner
 * glyphs. SizeMode selects which edges follow the mouse. Mouse down records the start point, hides
 * the glyph and snapshots the rectangle. Each move rebuilds the rectangle from that snapshot and
 * the total mouse travel, enforces a 5-pixel minimum, then writes it to the property. Mouse up
 * commits through SetWatermarkBounds with the original and the new rectangle, then shows the glyph
 * again.
 */
using System;
using System.Windows.Forms;
using System.Windows.Forms.Design.Behavior;
using System.ComponentModel.Design;
using System.Drawing;

#region DorteRix.Behaviors.Bars
namespace DorteRix.Controls.Bars
{
   internal class WatermarkSizeBehavior : Behavior
   {
      private SizeMode pSizeMode;
      public RectangleProperty pRectangleProperty;
      public Boolean pMouseDown;
      public Point pStartDrag;
      public Rectangle pOriginalWatermarkRectangle;
      public Rectangle pNewWatermarkRectangle;
      private GlyphVisible pGlyphVisible;
      private IComponentChangeService pChangeService;

      /// <summary>
      /// Chooses the dragged edge or corner and must be set before the drag starts; a value
      /// matching no case leaves the new rectangle as it was.
      /// </summary>
      public SizeMode SizeMode
      {
         get
         {
            return this.pSizeMode;
         }
         set
         {
            this.pSizeMode = value;
         }
      }

      public WatermarkSizeBehavior(GlyphVisible glyphVisible, RectangleProperty rectangleProperty, IComponentChangeService changeService)
      {
         this.pGlyphVisible = glyphVisible;
         this.pRectangleProperty = rectangleProperty;
         this.pChangeService = changeService;
      }

      public override Boolean OnMouseDown(Glyph g, MouseButtons button, Point mouseLoc)
      {
         this.pMouseDown = true;
         this.pStartDrag = mouseLoc;
         WatermarkSizeGlyph resizeG = g as WatermarkSizeGlyph;
         if (resizeG != null)
         {
            this.pGlyphVisible.Visible = false;
            this.pNewWatermarkRectangle = this.pOriginalWatermarkRectangle = this.pRectangleProperty.Value;
         }
         // Unlike the move behaviour, this reports the press as not handled.
         return false;
      }

      public override Boolean OnMouseUp(Glyph g, MouseButtons button)
      {
         if (pMouseDown)
         {
            this.pMouseDown = false;
            this.pRectangleProperty.SetWatermarkBounds(this.pOriginalWatermarkRectangle, this.pNewWatermarkRectangle);
            WatermarkSizeGlyph resizeG = g as WatermarkSizeGlyph;
            if (resizeG != null)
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
            WatermarkSizeGlyph g2 = g as WatermarkSizeGlyph;
            if (g2 != null)
            {
               // Top and left drags move the origin by the mouse delta and shrink the size by the
               // same amount, so the opposite edge stays put. For Top, original (10, 20, 100, 50),
               // start y 40 and mouse y 30 give top 10 and height 60, with the bottom still at 70.
               switch (this.SizeMode)
               {
                  case SizeMode.Top:
                     this.pNewWatermarkRectangle = new Rectangle(this.pOriginalWatermarkRectangle.Left, this.pOriginalWatermarkRectangle.Top + (mouseLoc.Y - this.pStartDrag.Y), this.pOriginalWatermarkRectangle.Width, this.pOriginalWatermarkRectangle.Height + this.pStartDrag.Y - mouseLoc.Y);
                     break;
                  case SizeMode.Bottom:
                     this.pNewWatermarkRectangle = new Rectangle(this.pOriginalWatermarkRectangle.Left, this.pOriginalWatermarkRectangle.Top, this.pOriginalWatermarkRectangle.Width, this.pOriginalWatermarkRectangle.Height + mouseLoc.Y - this.pStartDrag.Y);
                     break;
                  case SizeMode.Left:
                     this.pNewWatermarkRectangle = new Rectangle(this.pOriginalWatermarkRectangle.Left + mouseLoc.X - this.pStartDrag.X, this.pOriginalWatermarkRectangle.Top, this.pOriginalWatermarkRectangle.Width + this.pStartDrag.X - mouseLoc.X, this.pOriginalWatermarkRectangle.Height);
                     break;
                  case SizeMode.Right:
                     this.pNewWatermarkRectangle = new Rectangle(this.pOriginalWatermarkRectangle.Left, this.pOriginalWatermarkRectangle.Top, this.pOriginalWatermarkRectangle.Width + mouseLoc.X - this.pStartDrag.X, this.pOriginalWatermarkRectangle.Height);
                     break;
                  case SizeMode.TopLeft:
                     this.pNewWatermarkRectangle = new Rectangle(this.pOriginalWatermarkRectangle.Left + mouseLoc.X - this.pStartDrag.X, this.pOriginalWatermarkRectangle.Top + (mouseLoc.Y - this.pStartDrag.Y), this.pOriginalWatermarkRectangle.Width + this.pStartDrag.X - mouseLoc.X, this.pOriginalWatermarkRectangle.Height + this.pStartDrag.Y - mouseLoc.Y);
                     break;
                  case SizeMode.TopRight:
                     this.pNewWatermarkRectangle = new Rectangle(this.pOriginalWatermarkRectangle.Left, this.pOriginalWatermarkRectangle.Top + (mouseLoc.Y - this.pStartDrag.Y), this.pOriginalWatermarkRectangle.Width + mouseLoc.X - this.pStartDrag.X, this.pOriginalWatermarkRectangle.Height + this.pStartDrag.Y - mouseLoc.Y);
                     break;
                  case SizeMode.BottomLeft:
                     this.pNewWatermarkRectangle = new Rectangle(this.pOriginalWatermarkRectangle.Left + mouseLoc.X - this.pStartDrag.X, this.pOriginalWatermarkRectangle.Top, this.pOriginalWatermarkRectangle.Width + this.pStartDrag.X - mouseLoc.X, this.pOriginalWatermarkRectangle.Height + mouseLoc.Y - this.pStartDrag.Y);
                     break;
                  case SizeMode.BottomRight:
                     this.pNewWatermarkRectangle = new Rectangle(this.pOriginalWatermarkRectangle.Left, this.pOriginalWatermarkRectangle.Top, this.pOriginalWatermarkRectangle.Width + mouseLoc.X - this.pStartDrag.X, this.pOriginalWatermarkRectangle.Height + mouseLoc.Y - this.pStartDrag.Y);
                     break;
               }

               // Enforce min width and height for watermark box.
               if (this.pNewWatermarkRectangle.Width < 5) this.pNewWatermarkRectangle.Width = 5;
               if (this.pNewWatermarkRectangle.Height < 5) this.pNewWatermarkRectangle.Height = 5;

               // Every move writes the value from the original snapshot, never from the previous
               // move, so deltas do not accumulate.
               this.pRectangleProperty.Value = this.pNewWatermarkRectangle;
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
