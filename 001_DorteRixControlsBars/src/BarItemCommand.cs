using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
   /// <summary>
   /// A bar item with a caption, a tip and an image taken from the item itself or from the parent
   /// bar's ImageList. Base of the SideBar and TaskBar items.
   /// </summary>
   public class BarItemCommand : BarItem
   {
      #region Fields

      private string pText = "";
      private Image pImage;
      private int pImageIndex = -1;
      private string pImageKey = "";
      private string pTip = "";
      private Font pFont;

      [NonSerialized()]
      private Image pItemImage;

      #endregion

      #region Properties

      [Category("Appearance")]
      [Description("The text displayed on the item.")]
      [DefaultValue("")]
      [Browsable(true)]
      public string Text
      {
         get { return pText; }
         set
         {
            pText = value;
            RaisePropertyChanged("Text");
         }
      }

      [Category("Appearance")]
      [Description("The image displayed on the item.")]
      [DefaultValue(null)]
      [Browsable(true)]
      public Image Image
      {
         get { return pImage; }
         // Image, ImageIndex and ImageKey are mutually exclusive: a non-empty source clears the
         // other two. Setting null clears nothing.
         set
         {
            pImage = value;
            if (pImage != null)
            {
               pImageIndex = -1;
               pImageKey = "";
            }
            SetItemImage();
            RaisePropertyChanged("Image");
         }
      }

      [Category("Appearance")]
      [Description("The ImageList index of the image displayed on the item.")]
      [TypeConverter(typeof(BarItemImageIndexConverter))]
      [Editor(typeof(BarItemImageIndexEditor), typeof(UITypeEditor))]
      [DefaultValue(-1)]
      [Browsable(true)]
      public int ImageIndex
      {
         get { return pImageIndex; }
         set
         {
            // Assigning -1 leaves Image and ImageKey as they were.
            pImageIndex = value;
            if (pImageIndex != -1)
            {
               pImage = null;
               pImageKey = "";
            }
            SetItemImage();
            RaisePropertyChanged("ImageIndex");
         }
      }

      [Category("Appearance")]
      [Description("The ImageList key of the image displayed on the item.")]
      [TypeConverter(typeof(BarItemImageKeyConverter))]
      [Editor(typeof(BarItemImageIndexEditor), typeof(UITypeEditor))]
      [DefaultValue("")]
      [Browsable(true)]
      public string ImageKey
      {
         get { return pImageKey; }
         set
         {
            // Assigning "" leaves Image and ImageIndex as they were.
            pImageKey = value;
            if (pImageKey != "")
            {
               pImage = null;
               pImageIndex = -1;
            }
            SetItemImage();
            RaisePropertyChanged("ImageKey");
         }
      }

      [Category("Appearance")]
      [Description("The text of the ToolTip displayed when the cursor hovers over the item.")]
      [DefaultValue("")]
      [Browsable(true)]
      public string Tip
      {
         get { return pTip; }
         set
         {
            pTip = value;
            RaisePropertyChanged("Tip");
         }
      }

      [Category("Appearance")]
      [Description("Specifies the font of the text displayed on the item.")]
      [AmbientValue((string)null)]
      [Browsable(true)]
      public Font Font
      {
         // Own font, then the parent's font, then the system default, so the text can always be
         // measured.
         get
         {
            if (pFont == null)
            {
               if (Parent != null)
               {
                  return Parent.Font;
               }
               else
               {
                  return SystemFonts.DefaultFont;
               }
            }
            else
            {
               return pFont;
            }
         }
         set
         {
            pFont = value;
            RaisePropertyChanged("Font");
         }
      }

      /// <summary>
      /// The image drawn for the item, as resolved by the last SetItemImage.
      /// </summary>
      internal Image ItemImage
      {
         get { return pItemImage; }
      }

      #endregion

      #region Methods

      /// <summary>
      /// The image list lookup needs the bar, so the image is resolved again once the bar is known.
      /// </summary>
      internal override void AttachParent(Bar bar)
      {
         base.AttachParent(bar);
         SetItemImage();
      }

      internal virtual void Initialise()
      {
         SetItemImage();
      }

      internal virtual void SetItemImage()
      {
         pItemImage = GetImage();
      }

      private bool ShouldSerializeFont()
      {
         return pFont != null;
      }

      /// <summary>
      /// An explicit Image wins; otherwise the parent's ImageList is looked up by index, then by
      /// key. With no parent or an empty list the result is null.
      /// </summary>
      private Image GetImage()
      {
         Image image = null;
         if (Image != null)
         {
            image = Image;
         }
         else if (Parent != null)
         {
            ImageList imageList = Parent.ImageList;

            if (imageList != null && imageList.Images.Count > 0)
            {
               if (pImageIndex != -1)
               {
                  image = imageList.Images[pImageIndex];
               }
               else if (pImageKey != "")
               {
                  image = imageList.Images[pImageKey];
               }
            }
         }
         // As on the ButtonBarButton, the bitmap is made transparent in place.
         if (image != null && image is Bitmap)
         {
            ((Bitmap)image).MakeTransparent();
         }

         return image;
      }

      #endregion
   }
}
