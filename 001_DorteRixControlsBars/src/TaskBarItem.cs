/*
 * A task entry of a TaskBar whose text colour comes from the bar when unset. Changing its parent
 * keeps the bars' Items collections in step with the Parent property.
 */
namespace DorteRix.Controls.Bars {
  using System.ComponentModel;
  using System.Drawing;
  using System.Xml.Schema;

  [Designer(typeof(BarItemDesigner<TaskBarItem>))]
  public class TaskBarItem: BarItemCommand {
    private Color pForeColor = Color.Empty;

    [Description("The colour of the text for the task.")]
    [AmbientValue(typeof(Color), "Empty")]
    [Category("Appearance")]
    public Color ForeColor {
      get {
        TaskBar taskBar = (TaskBar)Parent;
        if(pForeColor == Color.Empty && taskBar != null) {
          return taskBar.ForeColor;
        }
        else {
          return pForeColor;
        }
      }
      set {
        pForeColor = value;
        RaisePropertyChanged("ForeColor");
      }
    }

    /// <summary>
    /// Only a colour set explicitly is persisted. The inherited Empty is not.
    /// </summary>
    private bool ShouldSerializeForeColor() {
      return pForeColor != Color.Empty;
    }

    [Browsable(false)]
    public override Bar Parent {
      get {
        return base.Parent;
      }
      set {
        if(pPasteParent) {
          pPasteParent = false;
          return;
        }
        // The item is removed from the old bar's Items before the base setter runs and is added to
        // the new bar's Items afterwards. When the paste flag is set, the assignment is skipped
        // instead.
        TaskBar taskBar = (TaskBar)Parent;
        if(taskBar != null) {
          taskBar.Items.Remove(this);
        }
        base.Parent = value;
        taskBar = (TaskBar)Parent;
        if(taskBar != null) {
          taskBar.Items.Add(this);
        }
      }
    }

    public TaskBarItem() {
    }

    public TaskBarItem(string text, Image image) {
      Text = text;
      Image = image;
    }
  }
}
