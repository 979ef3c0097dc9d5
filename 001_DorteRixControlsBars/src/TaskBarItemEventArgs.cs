/*
 * Carries the TaskBarItem an event concerns. The internal constructor sets the item once, and it
 * is exposed read-only.
 */
using System;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
  public class TaskBarItemEventArgs : EventArgs
  {
    #region Field Members
    private TaskBarItem pItem;
    #endregion Field Members


    #region Getter/Setter Members
    public TaskBarItem Item
    {
      get
      {
        return pItem;
      }
    }
    #endregion Getter/Setter Members


    #region Constructors
    internal TaskBarItemEventArgs(TaskBarItem item)
    {
      pItem = item;
    }
    #endregion Constructors
  }
}
