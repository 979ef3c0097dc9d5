using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Xunit;

namespace DorteRix.Controls.Bars.Tests
{
   /// <summary>
   /// The image lists the dialogs load in InitializeComponent: SetKeyName on a shorter list
   /// throws, so each must hold at least as many images as the dialog names.
   /// </summary>
   public class ResourceTests
   {
      [Theory]
      [InlineData(typeof(ButtonBarConfigurationDialog), "imageList1.ImageStream", 81, 48)]
      [InlineData(typeof(ButtonBarStyleGallaryDialog), "imageList.ImageStream", 21, 32)]
      [InlineData(typeof(ButtonBarStyleGallaryDialog), "imageSmallList.ImageStream", 21, 16)]
      public void DialogImageListStreamLoads(Type dialog, string key, int minimumCount, int size)
      {
         using (ImageList imageList = new ImageList())
         {
            imageList.ImageStream = (ImageListStreamer)new ComponentResourceManager(dialog).GetObject(key);

            Assert.True(imageList.Images.Count >= minimumCount);
            Assert.Equal(new Size(size, size), imageList.ImageSize);
         }
      }
   }
}
