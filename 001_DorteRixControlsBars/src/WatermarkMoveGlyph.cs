/*
 * Marks a rectangle on a control in the designer and reports a move cursor over it. Its hit area
 * is the rectangle value offset by the control's position in the adorner window, and it is empty
 * when the rectangle is locked, a modifier key is held or there is no image. GetHitTest also reads
 * the shared GlyphVisible state, so while glyphs are hidden only the glyph that last claimed the
 * cursor keeps returning one. The adorner does the painting.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Windows.Forms.Design.Behavior;
using System.Windows.Forms.Design;

namespace DorteRix.Controls.Bars
{

    class WatermarkMoveGlyph : Glyph
    {

        #region  Fields 

        RectangleProperty pRectangleProperty;
        BehaviorService pBehaviorService;
        GlyphVisible pGlyphVisible;

        #endregion

        #region  Constructors 

        public WatermarkMoveGlyph(RectangleProperty rectangleProperty, Behavior behavior, BehaviorService behaviorService, GlyphVisible glyphVisible)
            : base(behavior)
        {
            pRectangleProperty = rectangleProperty;
            pBehaviorService = behaviorService;
            pGlyphVisible = glyphVisible;
        }

        #endregion

        #region  Properties 

        public override Rectangle Bounds
        {
            get
            {
                // Holding any modifier key empties the bounds, so the glyph is not hit while the
                // key is down.
                if (RectangleProperty.Locked || Control.ModifierKeys != Keys.None)
                {
                    return Rectangle.Empty;
                }
                else
                {
                    return GetBounds();
                }
            }
        }

        public RectangleProperty RectangleProperty
        {
            get { return pRectangleProperty; }
        }
        
        #endregion

        #region  Methods 

        /// <summary>
        /// Allow glyph to display the mouse cursor when over it's bounds.
        /// </summary>
        /// <param name="p"></param>
        /// <returns></returns>
        /// <remarks>Called regularly during design mode.</remarks>
        public override Cursor GetHitTest(Point p)
        {
            Cursor cursor = null;
            try
            {
                // check visibility
                IVisible visibleControl = pRectangleProperty.Control as IVisible;
                // A control implementing IVisible is judged by IsVisible, any other control by
                // Visible; && binds tighter than ||, so the two cases stay apart.
                if (visibleControl != null && !visibleControl.IsVisible || visibleControl == null && ! pRectangleProperty.Control.Visible)
                {
                    cursor = null;
                }
                // the glyph is not allowed to display a cursor
                else if (! pGlyphVisible.Visible && pGlyphVisible.CurrentGlyph != this)
                {
                    cursor = null;
                }
                // the glyph has a custom cursor pending removal
                else if (! pGlyphVisible.Visible && pGlyphVisible.CurrentGlyph == this)
                {
                    // Returns the stored cursor, the hand cursor saved when this glyph was last
                    // hit, not the move cursor.
                    cursor = pGlyphVisible.CurrentGlyphCursor;
                }
                else if (this.Bounds.Contains(p))
                {
                    // Claims the shared state, so if glyphs are later hidden this glyph alone
                    // still returns a cursor.
                    pGlyphVisible.CurrentGlyph = this;
                    pGlyphVisible.CurrentGlyphCursor = Cursors.Hand;
                    cursor = Cursors.SizeAll;
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
            // Null means the point is not over this glyph; the same result follows an exception
            // once it is reported.
            return cursor;
        }

        /// <summary>
        /// Does nothing as the adorner performs the painting.
        /// </summary>
        /// <param name="pe"></param>
        /// <remarks></remarks>
        public override void Paint(PaintEventArgs pe)
        {
        }

        private Rectangle GetBounds()
        {
            if (pRectangleProperty.Image == null)
            {
                return Rectangle.Empty;
            }

            Point origin = pBehaviorService.ControlToAdornerWindow(pRectangleProperty.Control);
            Rectangle offset = this.RectangleProperty.Value;

            // For a control at 50,30 in the adorner window and a value at 10,5 sized 40 by 20, the
            // bounds are at 60,35 and sized 40 by 20.
            return new Rectangle(origin.X + offset.Left, origin.Y + offset.Top, offset.Width, offset.Height);
        }

        #endregion

    }

}
