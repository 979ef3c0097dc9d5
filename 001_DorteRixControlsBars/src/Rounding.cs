/*
 * Holds four corner radii in pixels that show as an expandable property group. Each public setter
 * stores its value and, once AttachParent has linked a SuperPanel, reports the change to that
 * panel under a dotted name such as RoundingCorners.TopLeft. Before that, changes are stored
 * without notice.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;

#region DorteRix.Controls.Bars
namespace DorteRix.Controls.Bars
{
   [Serializable]
   [TypeConverter(typeof(ExpandableObjectConverter))]
   public class Rounding : IChildProperty
   {
      private Int32 pTopLeft;
      private Int32 pTopRight;
      private Int32 pBottomLeft;
      private Int32 pBottomRight;
      /// <summary>
      /// Left out of serialisation, so a deserialised instance notifies no panel until AttachParent
      /// is called again.
      /// </summary>
      [NonSerialized]
      private SuperPanel pPanel;

      [Description("The radius, in pixels, of the top left corner.")]
      public Int32 TopLeft
      {
         get
         {
            return pTopLeft;
         }
         set
         {
            this.pTopLeft = value;
            if (!(this.pPanel == null))
            {
               this.pPanel.OnPropertyChanged("RoundingCorners.TopLeft", value);
            }
         }
      }

      [Description("The radius, in pixels, of the top right corner.")]
      public Int32 TopRight
      {
         get
         {
            return pTopRight;
         }
         set
         {
            this.pTopRight = value;
            if (!(this.pPanel == null))
            {
               this.pPanel.OnPropertyChanged("RoundingCorners.TopRight", value);
            }
         }
      }

      [Description("The radius, in pixels, of the bottom left corner.")]
      public Int32 BottomLeft
      {
         get
         {
            return pBottomLeft;
         }
         set
         {
            this.pBottomLeft = value;
            if (!(this.pPanel == null))
            {
               this.pPanel.OnPropertyChanged("RoundingCorners.BottomLeft", value);
            }
         }
      }

      [Description("The radius, in pixels, of the bottom right corner.")]
      public Int32 BottomRight
      {
         get
         {
            return pBottomRight;
         }
         set
         {
            this.pBottomRight = value;
            if (!(this.pPanel == null))
            {
               this.pPanel.OnPropertyChanged("RoundingCorners.BottomRight", value);
            }
         }
      }

      /// <summary>
      /// Writes the fields directly, so unlike the property setters it sends no change
      /// notification.
      /// </summary>
      internal void SetAll(Int32 nRounding)
      {
         this.pTopLeft = nRounding;
         this.pTopRight = nRounding;
         this.pBottomLeft = nRounding;
         this.pBottomRight = nRounding;
      }

      internal Rounding()
      {
         this.pPanel = null;
         this.pTopLeft = 0;
         this.pTopRight = 0;
         this.pBottomLeft = 0;
         this.pBottomRight = 0;
      }

      /// <summary>
      /// An empty string leaves the collapsed property-grid row with no summary text beside the
      /// expandable group.
      /// </summary>
      public override String ToString()
      {
         return "";
      }

      #region IChildProperty Implementation

      void IChildProperty.AttachParent(Control nPanel)
      {
         // The cast throws InvalidCastException when the control is not a SuperPanel.
         this.pPanel = (SuperPanel)nPanel;
      }

      #endregion
   }
}
#endregion
