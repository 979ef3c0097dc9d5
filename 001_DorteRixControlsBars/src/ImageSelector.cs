/*
 * A user control that lets the user pick one image from folders of files under the common
 * application data directory. Radio buttons choose a subfolder, and checking one reloads the list
 * view with 32x32 thumbnails of the image files found there, each item carrying the full loaded
 * image. Clicking an item stores that image, exposes it through Image and raises ImageSelected.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.IO;

namespace DorteRix.Controls.Bars
{
	/// <summary>
	/// An image selector that supported a pre-defined set of images 
	/// </summary> 
	internal class ImageSelector : System.Windows.Forms.UserControl
	{
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.RadioButton radioAnimatedGifs;
		private System.Windows.Forms.RadioButton radioIcons;
		private System.Windows.Forms.RadioButton radioClipArt;
		private System.Windows.Forms.ListView listImages;
		private System.ComponentModel.Container components = null;
		private System.Windows.Forms.RadioButton radioBWClipArt;

		private Image					   pImage = null;
		/// <summary>
		/// Backing delegate for ImageSelected; the event's add and remove accessors combine into
		/// it, and listImages_Click invokes it when it is set.
		/// </summary>
		private EventHandler			   OnImageSelected = null;
		private string					   pBaseDirectory;

		#region Events
		public event EventHandler ImageSelected
		{
			add	{ OnImageSelected += value; }
			remove	{ OnImageSelected -= value; }
		}
		#endregion

		#region Properties
		public System.Drawing.Image Image
		{
			get { return pImage; }
		}
		#endregion

		public ImageSelector() : base()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

			try
			{
				// This must be set before the radio button is checked below, because checking it
				// fires radioIcons_CheckedChanged, which builds a path from this field and fills
				// the list.
				pBaseDirectory = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\DorteRix\\Bars\\SuperPanel\\Images";

				radioIcons.Checked = true;
			}
			catch(Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
		}

		/// <summary>
		/// Returns true if the filename has a recognised image extension
		/// </summary>
		private bool IsImageFile(string nFileName)
		{
			// ToUpper makes the test case-insensitive, so "logo.Png" gives ".PNG" and passes,
			// while ".jpeg" matches none of the listed extensions.
			string extension = Path.GetExtension(nFileName).ToUpper();
			return	(extension == ".PNG" || extension == ".GIF" || extension == ".BMP" || extension == ".JPG");
		}

		/// <summary>
		/// Dummy thumbnail callback routine
		/// </summary>
		private bool ThumbnailCallback()
		{
			// GetThumbnailImage requires this delegate; returning false never asks it to abort.
			return false;
		}

		/// <summary>
		/// Fills the listbox with image file items
		/// </summary>
		private void FillList(string nDirectory)
		{
			int				  imageIndex = 0;
			Image			  image;
			// Each fill uses a fresh ImageList of 32x32 images, replacing the list view's previous
			// one.
			ImageList		  imageList = new ImageList();
			imageList.ImageSize = new Size(32,32);
			Image.GetThumbnailImageAbort callback = new Image.GetThumbnailImageAbort(this.ThumbnailCallback);

			listImages.Items.Clear();
			listImages.LargeImageList = imageList;
			listImages.MultiSelect = false;
			listImages.LabelEdit = false;

			// Put all images in the specified Directory in the listbox
			string[] fileNames = Directory.GetFiles(nDirectory);	
			// Directory.GetFiles throws if the folder is absent; the radio button handlers catch
			// that and pass it to ExceptionHandler.
			foreach(string fileName in fileNames)
			{
				if (IsImageFile(fileName))
				{
					try
					{
						image = Image.FromFile(fileName);
						imageList.Images.Add(image.GetThumbnailImage(32, 32, callback, IntPtr.Zero));

						// imageIndex advances only after a thumbnail was added, so it stays the
						// position of this item's thumbnail in imageList even when earlier files
						// failed to load.
						ListViewItem	item = listImages.Items.Add(new ListViewItem(Path.GetFileNameWithoutExtension(fileName), imageIndex++));
						// The full-size image is kept in Tag so a click can return it rather than
						// the thumbnail.
						item.Tag = image;
					}
					catch
					{
						// This should trap all errors associated with trying to add an image which is not an image, etc
					}
				}
			}
		}

		#region Cleanup
		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			try
			{
				if( disposing )
				{
					if(components != null)
					{
						components.Dispose();
					}
				}
				base.Dispose( disposing );
			}
			catch(Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
		}
		#endregion

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.panel1 = new System.Windows.Forms.Panel();
			this.radioAnimatedGifs = new System.Windows.Forms.RadioButton();
			this.radioBWClipArt = new System.Windows.Forms.RadioButton();
			this.radioClipArt = new System.Windows.Forms.RadioButton();
			this.radioIcons = new System.Windows.Forms.RadioButton();
			this.listImages = new System.Windows.Forms.ListView();
			this.panel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// panel1
			// 
			this.panel1.BackColor = System.Drawing.Color.White;
			this.panel1.Controls.Add(this.radioAnimatedGifs);
			this.panel1.Controls.Add(this.radioBWClipArt);
			this.panel1.Controls.Add(this.radioClipArt);
			this.panel1.Controls.Add(this.radioIcons);
			this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
			this.panel1.Location = new System.Drawing.Point(0, 0);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(400, 29);
			this.panel1.TabIndex = 0;
			// 
			// radioAnimatedGifs
			// 
			this.radioAnimatedGifs.Location = new System.Drawing.Point(226, 5);
			this.radioAnimatedGifs.Name = "radioAnimatedGifs";
			this.radioAnimatedGifs.Size = new System.Drawing.Size(104, 24);
			this.radioAnimatedGifs.TabIndex = 0;
			this.radioAnimatedGifs.Text = "Animated GIFs";
			this.radioAnimatedGifs.CheckedChanged += new System.EventHandler(this.radioAnimatedGifs_CheckedChanged);
			// 
			// radioBWClipArt
			// 
			this.radioBWClipArt.Location = new System.Drawing.Point(135, 5);
			this.radioBWClipArt.Name = "radioBWClipArt";
			this.radioBWClipArt.Size = new System.Drawing.Size(100, 24);
			this.radioBWClipArt.TabIndex = 3;
			this.radioBWClipArt.Text = "B&&W clip art";
			this.radioBWClipArt.CheckedChanged += new System.EventHandler(this.radioBWClipArt_CheckedChanged);
			// 
			// radioClipArt
			// 
			this.radioClipArt.Location = new System.Drawing.Point(68, 5);
			this.radioClipArt.Name = "radioClipArt";
			this.radioClipArt.Size = new System.Drawing.Size(64, 24);
			this.radioClipArt.TabIndex = 2;
			this.radioClipArt.Text = "Clip art";
			this.radioClipArt.CheckedChanged += new System.EventHandler(this.radioClipArt_CheckedChanged);
			// 
			// radioIcons
			// 
			this.radioIcons.Location = new System.Drawing.Point(12, 5);
			this.radioIcons.Name = "radioIcons";
			this.radioIcons.Size = new System.Drawing.Size(56, 24);
			this.radioIcons.TabIndex = 1;
			this.radioIcons.Text = "Icons";
			this.radioIcons.CheckedChanged += new System.EventHandler(this.radioIcons_CheckedChanged);
			// 
			// listImages
			// 
			this.listImages.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.listImages.Location = new System.Drawing.Point(7, 33);
			this.listImages.Name = "listImages";
			this.listImages.Size = new System.Drawing.Size(388, 361);
			this.listImages.TabIndex = 1;
			this.listImages.UseCompatibleStateImageBehavior = false;
			this.listImages.Click += new System.EventHandler(this.listImages_Click);
			// 
			// ImageSelector
			// 
			this.BackColor = System.Drawing.Color.White;
			this.Controls.Add(this.listImages);
			this.Controls.Add(this.panel1);
			this.Name = "ImageSelector";
			this.Size = new System.Drawing.Size(400, 400);
			this.panel1.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		#region Event Handlers
		private void listImages_Click(object sender, System.EventArgs e)
		{
			// FillList turns MultiSelect off, so the first selected item is the clicked one.
			pImage = (Image)listImages.SelectedItems[0].Tag;
			if (OnImageSelected != null)
				OnImageSelected(this, new EventArgs());
		}
		private void radioIcons_CheckedChanged(object sender, System.EventArgs e)
		{
			try
			{
				// Checking one radio button unchecks the previous one, raising CheckedChanged on
				// both; this guard makes only the newly checked button reload the list.
				if (radioIcons.Checked)
                    FillList(pBaseDirectory + "\\Icons\\");
			}
			catch(Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
		}

		private void radioClipArt_CheckedChanged(object sender, System.EventArgs e)
		{
			try
			{
				if (radioClipArt.Checked)
                    FillList(pBaseDirectory + "\\ClipArt\\");
			}
			catch(Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
		}

		private void radioBWClipArt_CheckedChanged(object sender, System.EventArgs e)
		{
			try
			{
				if (radioBWClipArt.Checked)
                    FillList(pBaseDirectory + "\\BWClipArt\\");
			}
			catch(Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
		}

		private void radioAnimatedGifs_CheckedChanged(object sender, System.EventArgs e)
		{
			try
			{
				if (radioAnimatedGifs.Checked)
                    FillList(pBaseDirectory + "\\AnimatedGIFs\\");
			}
			catch(Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
		}
		#endregion
	}
}
