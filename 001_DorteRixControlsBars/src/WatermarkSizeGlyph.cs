/*
 * A Windows Forms designer glyph that shows eight resize handles around an image rectangle held by
 * a RectangleProperty. Reading Bounds rebuilds the handle rectangles in adorner-window coordinates
 * as a side effect. GetHitTest reads Bounds before testing the handles. It tells the
 * WatermarkSizeBehavior which edge or corner is under the mouse and returns the matching resize
 * cursor. The GlyphVisible object records which glyph owns the current cursor and whether handles
 * are visible. Paint draws the handles only when GlyphVisible is visible and the last hit test
 * found the mouse inside this glyph's Bounds.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Windows.Forms.Design.Behavior;

namespace DorteRix.Controls.Bars
{
    internal class WatermarkSizeGlyph : Glyph
    {
        /// <summary>
        /// Each handle is a 6x6 square centred on its point.
        /// </summary>
        private const int SizeHandleRadius = 3;

        private RectangleProperty pRectangleProperty;
        /// <summary>
        /// Handle rectangles in adorner-window coordinates, rebuilt by GetBounds each time Bounds
        /// is read with the glyph unlocked and no modifier key held.
        /// </summary>
        private Rectangle pTopHeightRect, pBottomHeightRect, pLeftWidthRect, pRightWidthRect;
        private Rectangle pTopLeftRect, pTopRightRect, pBottomLeftRect, pBottomRightRect;
        private BehaviorService pBehaviorService;
        private GlyphVisible pGlyphVisible;
        private WatermarkSizeBehavior pSizeBehavior;
        /// <summary>
        /// True once the last hit test found the point inside Bounds, and it gates Paint.
        /// </summary>
        private bool pDrawGlyph;
        private Adorner pAdorner;

        public RectangleProperty RectangleProperty
        {
            get { return pRectangleProperty; }
        }

        /// <summary>
        /// The size behaviour is passed to the base Glyph as its Behavior and is also kept so that
        /// hit tests can set its SizeMode.
        /// </summary>
        public WatermarkSizeGlyph(RectangleProperty rectangleProperty, WatermarkSizeBehavior sizeBehavior, BehaviorService behaviorService, GlyphVisible glyphVisible, Adorner adorner)
            :
            base(sizeBehavior)
        {
            pRectangleProperty = rectangleProperty;
            pBehaviorService = behaviorService;
            pGlyphVisible = glyphVisible;
            pSizeBehavior = sizeBehavior;
            pAdorner = adorner;
        }

        public override Rectangle Bounds
        {
            get
            {
                // Empty bounds while the property is locked, or while Shift, Ctrl or Alt is held,
                // make the Contains test in GetHitTest fail. That clears pDrawGlyph, so Paint
                // draws no handles.
                if (this.RectangleProperty.Locked || Control.ModifierKeys != Keys.None)
                {
                    return Rectangle.Empty;
                }
                // Besides returning the area, this rebuilds the eight handle rectangles.
                return this.GetBounds();
            }
        }

        #region Public Methods

        public override Cursor GetHitTest(Point p)
        {
            Cursor cursor = null;

            try
            {
                IVisible visibleControl = pRectangleProperty.Control as IVisible;

                // A control that implements IVisible is judged by IsVisible, and any other control
                // by Control.Visible. If neither counts as visible, the result is a null cursor
                // and nothing changes.
                if ((visibleControl == null || visibleControl.IsVisible) &&
                    (visibleControl != null || pRectangleProperty.Control.Visible))
                {
                    // Reading Bounds here also refreshes the handle rectangles tested below. The
                    // adorner is invalidated only when the mouse crosses into or out of the glyph,
                    // so handles appear or vanish without repainting on every move.
                    if (Bounds.Contains(p))
                    {
                        if (!pDrawGlyph)
                        {
                            pAdorner.Invalidate();
                        }
                        pDrawGlyph = true;
                    }
                    else
                    {
                        if (pDrawGlyph)
                        {
                            pAdorner.Invalidate();
                        }
                        pDrawGlyph = false;
                    }
                    // When GlyphVisible is not visible, another glyph's ownership gives null, and
                    // this glyph's ownership gives back its stored cursor. Otherwise handles are
                    // tested with edges before corners, so when the handles of a small image
                    // overlap, the edge handle wins.
                    if (!pGlyphVisible.Visible && pGlyphVisible.CurrentGlyph != this)
                    {
                        cursor = null;
                    }
                    else if (!pGlyphVisible.Visible && pGlyphVisible.CurrentGlyph == this)
                    {
                        cursor = pGlyphVisible.CurrentGlyphCursor;
                    }
                    else if (pTopHeightRect.Contains(p))
                    {
                        // Records this glyph and its cursor so the same cursor can be returned
                        // while GlyphVisible is not visible.
                        pSizeBehavior.SizeMode = SizeMode.Top;
                        pGlyphVisible.CurrentGlyph = this;
                        pGlyphVisible.CurrentGlyphCursor = Cursors.SizeNS;
                        cursor = Cursors.SizeNS;
                    }
                    else if (pBottomHeightRect.Contains(p))
                    {
                        pSizeBehavior.SizeMode = SizeMode.Bottom;
                        pGlyphVisible.CurrentGlyph = this;
                        pGlyphVisible.CurrentGlyphCursor = Cursors.SizeNS;
                        cursor = Cursors.SizeNS;
                    }
                    else if (pLeftWidthRect.Contains(p))
                    {
                        pSizeBehavior.SizeMode = SizeMode.Left;
                        pGlyphVisible.CurrentGlyph = this;
                        pGlyphVisible.CurrentGlyphCursor = Cursors.SizeWE;
                        cursor = Cursors.SizeWE;
                    }
                    else if (pRightWidthRect.Contains(p))
                    {
                        pSizeBehavior.SizeMode = SizeMode.Right;
                        pGlyphVisible.CurrentGlyph = this;
                        pGlyphVisible.CurrentGlyphCursor = Cursors.SizeWE;
                        cursor = Cursors.SizeWE;
                    }
                    else if (pTopLeftRect.Contains(p))
                    {
                        pSizeBehavior.SizeMode = SizeMode.TopLeft;
                        pGlyphVisible.CurrentGlyph = this;
                        pGlyphVisible.CurrentGlyphCursor = Cursors.SizeNWSE;
                        cursor = Cursors.SizeNWSE;
                    }
                    else if (pTopRightRect.Contains(p))
                    {
                        pSizeBehavior.SizeMode = SizeMode.TopRight;
                        pGlyphVisible.CurrentGlyph = this;
                        pGlyphVisible.CurrentGlyphCursor = Cursors.SizeNESW;
                        cursor = Cursors.SizeNESW;
                    }
                    else if (pBottomLeftRect.Contains(p))
                    {
                        pSizeBehavior.SizeMode = SizeMode.BottomLeft;
                        pGlyphVisible.CurrentGlyph = this;
                        pGlyphVisible.CurrentGlyphCursor = Cursors.SizeNESW;
                        cursor = Cursors.SizeNESW;
                    }
                    else if (pBottomRightRect.Contains(p))
                    {
                        pSizeBehavior.SizeMode = SizeMode.BottomRight;
                        pGlyphVisible.CurrentGlyph = this;
                        pGlyphVisible.CurrentGlyphCursor = Cursors.SizeNWSE;
                        cursor = Cursors.SizeNWSE;
                    }
                }
            }
            catch (Exception ex)
            {
                // After an exception is passed to ExceptionHandler, the cursor set so far, often
                // null, is returned.
                ExceptionHandler.Process(ex);
            }
            return cursor;
        }

        public override void Paint(PaintEventArgs pe)
        {
            try
            {
                Rectangle rectangle = pRectangleProperty.Value;
                if (pGlyphVisible.Visible && pDrawGlyph)
                {
                    // Reading Bounds refreshes the handle rectangles before they are drawn, unless
                    // Bounds is empty because of a lock or a modifier key.
                    Rectangle bounds = this.Bounds;
                    // Each handle is filled white and outlined black, and only if
                    // DrawingUtilities.Visible accepts it.
                    if (DrawingUtilities.Visible(pTopHeightRect))
                    {
                        pe.Graphics.FillRectangle(Brushes.White, pTopHeightRect);
                        pe.Graphics.DrawRectangle(Pens.Black, pTopHeightRect);
                    }
                    if (DrawingUtilities.Visible(pBottomHeightRect))
                    {
                        pe.Graphics.FillRectangle(Brushes.White, pBottomHeightRect);
                        pe.Graphics.DrawRectangle(Pens.Black, pBottomHeightRect);
                    }
                    if (DrawingUtilities.Visible(pLeftWidthRect))
                    {
                        pe.Graphics.FillRectangle(Brushes.White, pLeftWidthRect);
                        pe.Graphics.DrawRectangle(Pens.Black, pLeftWidthRect);
                    }
                    if (DrawingUtilities.Visible(pRightWidthRect))
                    {
                        pe.Graphics.FillRectangle(Brushes.White, pRightWidthRect);
                        pe.Graphics.DrawRectangle(Pens.Black, pRightWidthRect);
                    }
                    if (DrawingUtilities.Visible(pTopLeftRect))
                    {
                        pe.Graphics.FillRectangle(Brushes.White, pTopLeftRect);
                        pe.Graphics.DrawRectangle(Pens.Black, pTopLeftRect);
                    }
                    if (DrawingUtilities.Visible(pTopRightRect))
                    {
                        pe.Graphics.FillRectangle(Brushes.White, pTopRightRect);
                        pe.Graphics.DrawRectangle(Pens.Black, pTopRightRect);
                    }
                    if (DrawingUtilities.Visible(pBottomLeftRect))
                    {
                        pe.Graphics.FillRectangle(Brushes.White, pBottomLeftRect);
                        pe.Graphics.DrawRectangle(Pens.Black, pBottomLeftRect);
                    }
                    if (DrawingUtilities.Visible(pBottomRightRect))
                    {
                        pe.Graphics.FillRectangle(Brushes.White, pBottomRightRect);
                        pe.Graphics.DrawRectangle(Pens.Black, pBottomRightRect);
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        #endregion

        #region Private Methods

        private Rectangle GetBounds()
        {
            // With no image the result is empty and the handle rectangles keep their earlier
            // values.
            if (pRectangleProperty.Image == null)
            {
                return Rectangle.Empty;
            }
            // The stored rectangle is relative to the control, so the control's origin in the
            // adorner window is added to it.
            Point pointAdorner = pBehaviorService.ControlToAdornerWindow(pRectangleProperty.Control);
            Rectangle imageBounds = pRectangleProperty.Value;

            Rectangle newrectangle = new Rectangle(pointAdorner.X + imageBounds.Left, pointAdorner.Y + imageBounds.Top, imageBounds.Width, imageBounds.Height);

            // Edge handles sit at edge midpoints. For (100,50,40,20) the top handle is centred at
            // (120,50), giving (117,47,6,6).
            pTopHeightRect = CreateSizeHandleRectangle(newrectangle.Left, newrectangle.Top, newrectangle.Right, newrectangle.Top);
            pBottomHeightRect = CreateSizeHandleRectangle(newrectangle.Left, newrectangle.Bottom, newrectangle.Right, newrectangle.Bottom);
            pLeftWidthRect = CreateSizeHandleRectangle(newrectangle.Left, newrectangle.Top, newrectangle.Left, newrectangle.Bottom);
            pRightWidthRect = CreateSizeHandleRectangle(newrectangle.Right, newrectangle.Top, newrectangle.Right, newrectangle.Bottom);
            pTopLeftRect = CreateSizeHandleRectangle(newrectangle.Left, newrectangle.Top);
            pTopRightRect = CreateSizeHandleRectangle(newrectangle.Right, newrectangle.Top);
            pBottomLeftRect = CreateSizeHandleRectangle(newrectangle.Left, newrectangle.Bottom);
            pBottomRightRect = CreateSizeHandleRectangle(newrectangle.Right, newrectangle.Bottom);

            // Inflate grows every side by 12 and the offset shifts everything up and left by 6.
            // The net growth is 18 px on the left and top and 6 px on the right and bottom, so
            // (100,50,40,20) becomes (82,32,64,44).
            newrectangle.Inflate(12, 12);
            newrectangle.Offset(-6, -6);
            return newrectangle;
        }

        private bool MouseInGlyphBounds(Point point)
        {
            Rectangle rectangle = this.GetBounds();

            Rectangle topHzBounds = new Rectangle(rectangle.Left, rectangle.Top - 5, rectangle.Right, rectangle.Top + 15);
            Rectangle bottomHzBounds = new Rectangle(rectangle.Left, rectangle.Bottom - 15, rectangle.Right, rectangle.Top + 5);
            Rectangle leftVtBounds = new Rectangle(rectangle.Left - 5, rectangle.Top, rectangle.Left + 15, rectangle.Bottom);
            Rectangle rightVdBounds = new Rectangle(rectangle.Right - 15, rectangle.Top, rectangle.Right + 5, rectangle.Bottom);

            return topHzBounds.Contains(point);
        }

        // This creates a rectangle that will be the hit rectangle and the rectangle underneath
        private Rectangle CreateSizeHandleRectangle(int x1, int y1, int x2, int y2)
        {
            // Integer midpoint, so for x1 100 and x2 140 the centre x is 120.
            int x = (x1 + x2) / 2;
            int y = (y1 + y2) / 2;
            return new Rectangle(x - SizeHandleRadius, y - SizeHandleRadius, SizeHandleRadius * 2, SizeHandleRadius * 2);
        }

        // This creates a rectangle that will be the hit rectangle and the rectangle underneath
        private Rectangle CreateSizeHandleRectangle(int x, int y)
        {
            // A corner handle is centred exactly on the given point.
            return new Rectangle(x - SizeHandleRadius, y - SizeHandleRadius, SizeHandleRadius * 2, SizeHandleRadius * 2);
        }

        #endregion
    }
}
