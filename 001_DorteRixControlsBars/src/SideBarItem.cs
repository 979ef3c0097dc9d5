/*
 * Describes one side-bar entry: its button colours, a small image for the footer, and a Control or
 * internal Panel shown when the entry is selected. Button colours left Empty fall back to the
 * parent SideBar's colours and are only serialised when set. Setting Parent moves the item, and
 * its panel, from the old SideBar's Items and Controls to the new one's. The small image is
 * recomputed whenever the image, the small image or the parent changes. Parent is always cast to
 * SideBar, so any other Bar type as parent throws InvalidCastException.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Drawing.Drawing2D;


namespace DorteRix.Controls.Bars
{
	[Designer(typeof(SideBarItemDesigner))]
	public class SideBarItem : BarItemCommand
	{
		private Image pImageSmall = null;
		private Control pControl = null;
		private Panel pInternalPanel = null;
		
		[NonSerialized()]private Image pItemSmallImage;
		private Color pButtonForeColor = Color.Empty;
		private Color pButtonBackColor = Color.Empty;

		#region Properties
		#region Property ButtonForeColor As Color

		[Category("Appearance"), Description("The colour of the text on the button."), AmbientValue(typeof(Color), "Empty")]
		public Color ButtonForeColor
		{
			get
			{
				SideBar sideBar = (SideBar) Parent;
				// Empty means "not set": the parent's colour is returned when there is one.
				// Without a parent, Empty is returned.
				if (pButtonForeColor==Color.Empty && sideBar!=null)
				{
					return sideBar.ButtonForeColor;
				}
				else
				{
					return pButtonForeColor;
				}
			}
			set
			{
				pButtonForeColor = value;
				RaisePropertyChanged("ButtonForeColor");
			}
		}

		/// <summary>
		/// Keeps inherited colours out of the designer code, since only an explicitly set colour is
		/// written.
		/// </summary>
		private bool ShouldSerializeButtonForeColor()
		{
			return pButtonForeColor!=Color.Empty;
		}

		#endregion

		#region Property ButtonBackColor As Color

		[Category("Appearance"), Description("The background colour of the button."), AmbientValue(typeof(Color), "Empty")]
		public Color ButtonBackColor
		{
			get
			{
				SideBar sideBar = (SideBar) Parent;
				if (pButtonBackColor==Color.Empty && sideBar!=null)
				{
					return sideBar.ButtonBackColor;
				}
				else
				{
					return pButtonBackColor;
				}
			}
			set
			{
				pButtonBackColor = value;
				RaisePropertyChanged("ButtonBackColor");
			}
		}

		private bool ShouldSerializeButtonBackColor()
		{
			return pButtonBackColor!=Color.Empty;
		}

		#endregion

		#region Property ImageSmall As Image

		[Category("Appearance"), Description("The small image displayed when the button is on the SideBar footer."), DefaultValue(null)]
		public Image ImageSmall
		{
			get
			{
				return pImageSmall;
			}
			set
			{
				pImageSmall = value;
				SetItemSmallImage();

				RaisePropertyChanged("ImageSmall");
			}
		}

		#endregion

		#region Property Control As Control
		
		[Category("Behavior"), Description("The control displayed when the button is selected."), DefaultValue(null)]
		public Control Control
		{
			get
			{
				return pControl;
			}
			set
			{
				// The check runs only when both a value and a parent exist. Linking the parent or
				// its form would hide them as a side-bar page, so this throws
				// ApplicationException.
				if (value!=null && Parent!=null)
				{
					if (value == Parent)
					{
						throw new ApplicationException("The SideBarItem cannot be linked to its Parent through the Control property.");
					
					}
					else if (value == Parent.FindForm())
					{
						throw new ApplicationException("The SideBarItem cannot be linked to the Form through the Control property.");
						
					}
				}

				pControl = value;
				RaisePropertyChanged("Control");
			}
		}
		#endregion

		#region Property InternalPanel As Panel

		[Browsable(false)]
		public Panel InternalPanel
		{
			get
			{
				return pInternalPanel;
			}
			set
			{
				// The current panel is passed as the one to replace, so it is swapped out of the
				// parent's controls.
				AttachInternalPanel(pInternalPanel, value);
				RaisePropertyChanged("InternalPanel");
			}
		}
		#endregion

		#region Property Parent As Bar

		[Browsable(false)]
		public override Bar Parent
		{
			get
			{
				return base.Parent;
			}
			set
			{
				// While pPasteParent is set, one assignment is ignored and only clears the flag,
				// so the item keeps its parent and lists.
				if (!pPasteParent)
				{
					SideBar sideBarOld = (SideBar) Parent;
					if (sideBarOld!=null)
					{
						// Detaches from the old bar before base.Parent changes, while Parent still
						// refers to the old bar.
						sideBarOld.Items.Remove(this);
						if (InternalPanel!=null)
						{
							sideBarOld.Controls.Remove(InternalPanel);
						}
					}

					base.Parent = value;
					SetItemSmallImage();
					// The same panel is passed as old and new. It is removed and added again on
					// the new parent, once that parent is initialised.
					AttachInternalPanel(InternalPanel, InternalPanel);

					SideBar sideBarNew = (SideBar) Parent;
					if (sideBarNew!=null)
					{
						sideBarNew.Items.Add(this);
					}
					RaisePropertyChanged("Parent");
				}
				else
				{
					pPasteParent = false;
				}
			}
		}

		#endregion

		#region Property ItemSmallImage As Image

		internal Image ItemSmallImage
		{
			get
			{
				// If there is no ImageSmall specified, return the default ItemImage
				if (pItemSmallImage==null)
				{
					return ItemImage;
				}
				else
				{
					return pItemSmallImage;
				}
			}
		}

		#endregion

		#endregion

		#region Constructors

		public SideBarItem()
		{
		}
		
		public SideBarItem(string text, Image image)
		{
			Text = text;
			Image = image;
		}

		public SideBarItem(string name, string text, Image image)
		{
			Name = name;
			Text = text;
			Image = image;
		}

		public SideBarItem(string name, string text, int imageIndex)
		{
			Name = name;
			Text = text;
			ImageIndex = imageIndex;
		}

		#endregion

		#region Function Initialise()

		internal override void Initialise()
		{
			base.Initialise();

			SetItemSmallImage();

			// Pages start hidden until their item is selected.
			if (InternalPanel!=null)
			{
				InternalPanel.Visible = false;
			}

			if (Control!=null)
			{
				Control.Visible = false;
			}
		}


		internal override void ItemDeletedAtDesignTime()
		{
			base.ItemDeletedAtDesignTime ();
		
			// Deleting the item in the designer makes its linked Control visible again, since
			// Initialise had hidden it.
			if (Control!=null)
			{
				Control.Show();
			}
		}
		

		#endregion

		#region Function AttachInternalPanel(Panel, Panel)

		/// <summary>
		/// The panel is stored straight away. The parent's Controls change only when a parent
		/// exists and is initialised; otherwise the later Parent set or Initialise takes care of
		/// it.
		/// </summary>
		private void AttachInternalPanel(Panel originalPanel, Panel newPanel)
		{
			pInternalPanel = newPanel;
			if (Parent!=null)
			{
				if (Parent.Initialised)
				{
					if (originalPanel!=null)
					{
						Parent.Controls.Remove(originalPanel);
					}
					
					if (newPanel!=null)
					{
						Parent.Controls.Add(newPanel);
					}
				}
			}
		}

		#endregion

		#region Function SetItemImage()

		internal override void SetItemImage()
		{
			base.SetItemImage ();

			// Choosing an image from an image list by index or key drops any explicit ImageSmall,
			// so the small list is used instead.
			if (ImageIndex!=-1 || ImageKey!="")
			{
				pImageSmall = null;
			}

			SetItemSmallImage();
		}

		/// <summary>
		/// Order of choice: the explicit ImageSmall first, then the parent's ImageSmallList by
		/// index, then by key. With no parent the cached image is left unchanged. With nothing
		/// found it stays null, and ItemSmallImage falls back to ItemImage.
		/// </summary>
		private void SetItemSmallImage()
		{
			SideBar sideBar = (SideBar) Parent;
			if (sideBar!=null)
			{
				pItemSmallImage = null;

				// If an explicit ImageSmall is specified, just use that
				if (ImageSmall!=null)
				{
					pItemSmallImage = ImageSmall;
				}
				// Otherwise, use the parent image small list
				else if (sideBar.ImageSmallList!=null && sideBar.ImageSmallList.Images.Count>0)
				{
					if (ImageIndex!=-1) pItemSmallImage = sideBar.ImageSmallList.Images[ImageIndex];
					else if (ImageKey!="") pItemSmallImage = sideBar.ImageSmallList.Images[ImageKey];
				}
			}
		}

		#endregion
	}
}
