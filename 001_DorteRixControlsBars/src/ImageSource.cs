using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Imaging;
using System.IO;

namespace DorteRix.Controls.Bars
{
  /// <summary>
  /// This type is used to allow both an image from predefined (static and shared) image
  /// sources and image files to be accessed from the same property.
  /// </summary>
  [Serializable]
  [TypeConverter(typeof(ExpandableObjectConverter))]
  public class ImageSource
  {
    #region Field Members

    /// <summary>
    /// Backing store for the File property.
    /// </summary>
    private System.Drawing.Image pFile;

    /// <summary>
    /// Backing store for the Predefined property.
    /// </summary>
    private System.Drawing.Image pPredefined;

    /// <summary>
    /// The SuperPanel to be notified when one or more images are changed.
    /// </summary>
    /// <remarks>This field must NEVER be serialized since it would then be a live
    /// copy and if both objects interact with the serialized copy we could
    /// get a serialization loop (infinite) as a copy of every object is created. VERY BAD.</remarks>
    [NonSerialized]
    private SuperPanel pPanel;
    #endregion Field Members


    #region Constructors
    public ImageSource()
    {
      pFile = null;
      pPredefined = null;
      pPanel = null;
    }
    #endregion Constructors


    #region Getter/Setter Members
    [DefaultValue(null)]
    [Description("The image obtained from a file.")]
    public System.Drawing.Image File
    {
      get
      {
        return pFile;
      }
      set
      {
        // Setting File clears Predefined, and the reverse, so at most one source holds an image.
        // The panel is told which source was set.
        pFile = value;
        pPredefined = null;

        if (pPanel != null)
        {
          pPanel.SetImage(this, true, pFile);
        }
      }
    }

    [Editor(typeof(ImageArrayUITypeEditor), typeof(System.Drawing.Design.UITypeEditor))]
    [Description("A predefined image.")]
    [DefaultValue(null)]
    public System.Drawing.Image Predefined
    {
      get
      {
        return pPredefined;
      }
      set
      {
        pPredefined = value;
        pFile = null;

        if (pPanel != null)
        {
          pPanel.SetImage(this, false, pPredefined);
        }
      }
    }

    #endregion Getter/Setter Members


    #region Public interface

    /// <summary>
    /// Empty text keeps the value cell of the expandable property blank in the property grid.
    /// </summary>
    public override string ToString()
    {
      return "";
    }
    #endregion Public interface


    #region Methods
    /// <summary>
    /// Sets the fields directly, without calling SetImage on the panel as the setters do.
    /// </summary>
    internal void AttachPanel(SuperPanel nPanel, bool nFile, Image nImage)
    {
      pPanel = nPanel;

      if (nFile)
      {
        pFile = nImage;
        pPredefined = null;
      }
      else
      {
        pFile = null;
        pPredefined = nImage;
      }
    }
    #endregion Methods
  }
}
