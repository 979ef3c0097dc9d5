/*
 * Draws a thumbnail for an image index or key property in the designer, using the image list from
 * BarItemImageIndexConverter. An int is used as an index and a string is looked up as a key.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Design;

namespace DorteRix.Controls.Bars
{
	internal class BarItemImageIndexEditor : UITypeEditor
	{
		public override bool GetPaintValueSupported(ITypeDescriptorContext context)
		{
			return true;
		}

		public override void PaintValue(PaintValueEventArgs e)
		{
			ImageList imageList = BarItemImageIndexConverter.GetParentImageList(e.Context);

			if (imageList != null)
			{
				int index = -1;

				if (e.Value is int)
				{
					index = (int) e.Value;
				}
				else if (e.Value is string)
				{
					index = imageList.Images.Keys.IndexOf((string) e.Value);

				}

				// A key that is not found gives -1, and then nothing is drawn.
				if (index >= 0 && index < imageList.Images.Count)
				{
					e.Graphics.DrawImage(imageList.Images[index], e.Bounds);
				}
			}
		}
	}
}
