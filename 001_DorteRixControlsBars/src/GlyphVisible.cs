/*
 * Holds state shared by the glyphs of one adorner: whether glyphs may show cursors, which glyph
 * last claimed the cursor and which cursor it keeps. Setting Visible repaints the adorner.
 */
using System.Windows.Forms;
using System.Windows.Forms.Design.Behavior;
using System.ComponentModel.Design;
using System.Windows.Forms.Design;

namespace DorteRix.Controls.Bars
{
    class GlyphVisible
    {

        #region  Fields 

        object pCurrentGlyph;

        Cursor pCurrentGlyphCursor;

        Adorner pAdorner;

        #endregion

        #region  Constructors 

        public GlyphVisible(Adorner adorner)
        {
            pAdorner = adorner;
        }

        #endregion

        #region  Properties 

        public object CurrentGlyph
        {
            get { return pCurrentGlyph; }
            set { pCurrentGlyph = value; }
        }

        public Cursor CurrentGlyphCursor
        {
            get { return pCurrentGlyphCursor; }
            set { pCurrentGlyphCursor = value; }
        }

        public bool Visible
        {
            get { return pVisible; }
            set
            {
                // The value is stored before Invalidate, so the repaint already sees the new
                // state.
                pVisible = value;
                pAdorner.Invalidate();
            }
        }
        /// <summary>
        /// Starts true, so glyphs show cursors until a caller hides them.
        /// </summary>
        private bool pVisible = true;

        #endregion

    }
}
