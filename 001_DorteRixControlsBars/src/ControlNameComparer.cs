/*
 * Orders controls by Name with culture-sensitive string.Compare, where a null name sorts before
 * any other name.
 */
using System.Collections.Generic;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
    internal class ControlNameComparer : IComparer<Control>
    {
        #region IComparer<Control> Members

        public int Compare(Control control1, Control control2)
        {
            return string.Compare(control1.Name, control2.Name);
        }

        #endregion
    }
}
