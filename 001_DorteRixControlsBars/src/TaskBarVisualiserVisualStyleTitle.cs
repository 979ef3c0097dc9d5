using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// Provides the visualisation of a task bar title using visual styles only.
    /// </summary>
    class TaskBarVisualiserVisualStyleTitle : TaskBarTitleBase, ITaskBarVisualiser
    {
        #region Layout

        /// <summary>
        /// Performs the layout required for the passed in collection of items.
        /// </summary>
        /// <param name="bound">The bounding rectangle where the title can be laid out.</param>
        /// <param name="graphics">The graphics context that could be used to measure the title.</param>
        /// <param name="taskBar">The <see cref="TaskBar"/> that the title will appear on.</param>
        /// <returns>The size of the title bar header.</returns>
        public Size PerformLayout(Rectangle bound, Graphics graphics, TaskBar taskBar)
        {
            // Margin, rounding and button size for the visual-style title; other title visualisers
            // pass different values to the same layout helper.
            int leftTitleGutter = 2;
            int rounding = 3;
            int buttonDimension = 20;

            // Sets this.Bounds and the heading item positions, which the returned height and Draw
            // both read, so this must run before Draw.
            TaskBarLayoutUtilities.LayoutPanelHeadingItems(bound, graphics, taskBar,
                                                           leftTitleGutter, rounding,
                                                           buttonDimension, this);

            // The returned height comes from the layout just done, not from the bound that was
            // passed in.
            return TaskBarLayoutUtilities.CalculateTitleHeight(this);
        }

        #endregion

        #region Drawing

        /// <summary>
        /// Draws the control.
        /// </summary>
        /// <param name="titleForeColor">The foreground color for the title.</param>
        /// <param name="titleBackColor">The background color for the title.</param>
        /// <param name="backColor">The back color for the region the title defines.</param>
        /// <param name="opacity">The opacity of the title.</param>
        /// <param name="bounds">The bounds of the title.</param>
        /// <param name="clipRectangle">The clip rectangle for the title.</param>
        /// <param name="graphics">The graphics used to draw the title.</param>
        /// <param name="commandPanel">The command panel the title is in.</param>
        public void Draw(Color titleForeColor, Color titleBackColor, Color backColor, int opacity, Rectangle bounds, Rectangle clipRectangle, Graphics graphics, TaskBar commandPanel)
        {
            // A new renderer is built on every paint for the explorer bar's normal group head
            // element, so this needs visual styles to be available.
            VisualStyleRenderer visualStyle = new VisualStyleRenderer(VisualStyleElement.ExplorerBar.NormalGroupHead.Normal);
            
            // Paints over this.Bounds from the last layout; the colours, opacity and bounds
            // arguments play no part here.
            visualStyle.DrawBackground(graphics, this.Bounds);
        }

        #endregion
    }
}
