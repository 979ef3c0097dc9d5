using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
	/// <summary>
	/// Displays a dialog for ordering the buttons of a side bar and choosing which of them are
	/// shown. Changes apply to the side bar at once; Reset puts back the order and visibility the
	/// side bar recorded when it was initialised. Close (also Enter and Escape) only closes.
	/// </summary>
	internal class SideBarConfigurationDialog : System.Windows.Forms.Form
	{
		#region Ctor and Class Variables

		private SideBar pSideBar = null;
		/// <summary>
		/// True while the list is being filled or rearranged, so the check changes made by the
		/// dialog itself are not taken as user choices.
		/// </summary>
		private bool pUpdatingList = false;

		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.CheckedListBox checkedListBoxItems;
		private System.Windows.Forms.Button buttonMoveUp;
		private System.Windows.Forms.Button buttonMoveDown;
		private System.Windows.Forms.Button buttonReset;
		private System.Windows.Forms.Button buttonClose;

		/// <summary>
		/// Creates a new instance of <see cref="SideBarConfigurationDialog"/>.
		/// </summary>
		/// <param name="sideBar">The side bar to configure.</param>
		public SideBarConfigurationDialog(SideBar sideBar)
		{
			// initialise all controls and components
			InitializeComponent();
			pSideBar = sideBar;

			this.InitialiseItemsListBox();
			this.UpdateButtonsState();
		}
		#endregion

		#region Initialisation

		/// <summary>
		/// Fills the list with every side bar item in index order, checking the visible ones.
		/// </summary>
		private void InitialiseItemsListBox()
		{
			try
			{
				this.pUpdatingList = true;
				this.checkedListBoxItems.Items.Clear();

				// The collection is sorted first, so the list shows the order the side bar uses.
				this.pSideBar.Items.SortOnIndex();
				foreach (SideBarItem item in this.pSideBar.Items)
				{
					this.checkedListBoxItems.Items.Add(new ItemEntry(item), item.Visible);
				}
			}
			finally
			{
				this.pUpdatingList = false;
			}
		}
		#endregion

		#region Events

		private void checkedListBoxItems_ItemCheck(object sender, ItemCheckEventArgs e)
		{
			try
			{
				if (!this.pUpdatingList)
				{
					// ItemCheck is raised before the check changes, so the new value comes from
					// the event arguments.
					ItemEntry entry = (ItemEntry)this.checkedListBoxItems.Items[e.Index];
					this.SetVisibility(entry.Item, e.NewValue == CheckState.Checked);
				}
			}
			catch (Exception exc)
			{
				ExceptionHandler.Process(exc);
			}
		}

		private void checkedListBoxItems_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			try
			{
				this.UpdateButtonsState();
			}
			catch (Exception exc)
			{
				ExceptionHandler.Process(exc);
			}
		}

		private void buttonMoveUp_Click(object sender, System.EventArgs e)
		{
			try
			{
				// The enable rules guarantee the selection is at least 1 here.
				this.MoveSelectedItem(-1);
			}
			catch (Exception exc)
			{
				ExceptionHandler.Process(exc);
			}
		}

		private void buttonMoveDown_Click(object sender, System.EventArgs e)
		{
			try
			{
				// The enable rules guarantee the selection is not the last entry here.
				this.MoveSelectedItem(1);
			}
			catch (Exception exc)
			{
				ExceptionHandler.Process(exc);
			}
		}

		/// <summary>
		/// Puts every item back to the index and visibility stored in the side bar's reset states
		/// and refills the list.
		/// </summary>
		private void buttonReset_Click(object sender, System.EventArgs e)
		{
			try
			{
				this.pSideBar.SuspendLayout();
				try
				{
					// Items that are not in the stored state are left as they are; stored names
					// with no matching item are ignored.
					foreach (BarItemResetState resetState in this.pSideBar.SideBarItemResetStates)
					{
						SideBarItem item = this.pSideBar.Items.Find(resetState.Name);
						if (item != null)
						{
							this.SetIndex(item, resetState.Index);
							this.SetVisibility(item, resetState.Visible);
						}
					}
				}
				finally
				{
					this.pSideBar.ResumeLayout(true);
				}

				this.InitialiseItemsListBox();
				this.UpdateButtonsState();
			}
			catch (Exception exc)
			{
				ExceptionHandler.Process(exc);
			}
		}

		#endregion

		#region Common Routines

		/// <summary>
		/// Moves the selected entry by the given offset, keeping its check, and renumbers the
		/// items.
		/// </summary>
		private void MoveSelectedItem(int offset)
		{
			int selectedIndex = this.checkedListBoxItems.SelectedIndex;
			object entry = this.checkedListBoxItems.Items[selectedIndex];
			bool isChecked = this.checkedListBoxItems.GetItemChecked(selectedIndex);

			try
			{
				this.pUpdatingList = true;
				this.checkedListBoxItems.Items.RemoveAt(selectedIndex);
				this.checkedListBoxItems.Items.Insert(selectedIndex + offset, entry);
				this.checkedListBoxItems.SetItemChecked(selectedIndex + offset, isChecked);
			}
			finally
			{
				this.pUpdatingList = false;
			}

			this.UpdateIndexOfItems();
			this.checkedListBoxItems.SelectedIndex = selectedIndex + offset;
		}

		/// <summary>
		/// Sets the <see cref="BarItem.Index"/> of every side bar item to its position in the
		/// list, so the side bar lays them out in that order.
		/// </summary>
		private void UpdateIndexOfItems()
		{
			try
			{
				this.pSideBar.SuspendLayout();

				int index = 0;
				foreach (ItemEntry entry in this.checkedListBoxItems.Items)
				{
					this.SetIndex(entry.Item, index);
					index += 1;
				}
			}
			finally
			{
				this.pSideBar.ResumeLayout(true);
			}
		}

		/// <summary>
		/// Updates the state (enabled/disabled) of the move buttons.
		/// </summary>
		private void UpdateButtonsState()
		{
			int selectedIndex = this.checkedListBoxItems.SelectedIndex;

			this.buttonMoveUp.Enabled = selectedIndex > 0;
			this.buttonMoveDown.Enabled =
				selectedIndex >= 0
				&& selectedIndex < this.checkedListBoxItems.Items.Count - 1;
		}

		/// <summary>
		/// Sets the index of an item. At design time the change goes through
		/// <see cref="PropertyUtilities.SetDesignTimePropertyValue"/> so the designer records it.
		/// </summary>
		private void SetIndex(SideBarItem item, int index)
		{
			if (this.pSideBar.IsDesignMode)
			{
				PropertyUtilities.SetDesignTimePropertyValue(
					item,
					"Index",
					index);
			}
			else
			{
				item.Index = index;
			}
		}

		/// <summary>
		/// Changes the visibility of the specified <paramref name="item"/> to the specified <paramref name="visibility"/>.
		/// </summary>
		private void SetVisibility(SideBarItem item, bool visibility)
		{
			if (this.pSideBar.IsDesignMode)
			{
				PropertyUtilities.SetDesignTimePropertyValue(
					item,
					"Visible",
					visibility);
			}
			else
			{
				item.Visible = visibility;
			}
		}

		#endregion

		#region ItemEntry

		/// <summary>
		/// List entry for one side bar item; it shows the item's text, or its name when the text
		/// is empty.
		/// </summary>
		private class ItemEntry
		{
			private SideBarItem pItem;

			public ItemEntry(SideBarItem item)
			{
				pItem = item;
			}

			public SideBarItem Item
			{
				get { return pItem; }
			}

			public override string ToString()
			{
				if (pItem.Text != null && pItem.Text != "")
				{
					return pItem.Text;
				}
				return pItem.Name;
			}
		}

		#endregion

		#region Component Designer generated code
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (this.components != null)
				{
					this.components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.label1 = new System.Windows.Forms.Label();
			this.checkedListBoxItems = new System.Windows.Forms.CheckedListBox();
			this.buttonMoveUp = new System.Windows.Forms.Button();
			this.buttonMoveDown = new System.Windows.Forms.Button();
			this.buttonReset = new System.Windows.Forms.Button();
			this.buttonClose = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// label1
			// 
			this.label1.AutoSize = true;
			this.label1.Location = new System.Drawing.Point(9, 8);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(160, 13);
			this.label1.TabIndex = 0;
			this.label1.Text = "&Display buttons in this order:";
			// 
			// checkedListBoxItems
			// 
			this.checkedListBoxItems.CheckOnClick = true;
			this.checkedListBoxItems.FormattingEnabled = true;
			this.checkedListBoxItems.IntegralHeight = false;
			this.checkedListBoxItems.Location = new System.Drawing.Point(9, 26);
			this.checkedListBoxItems.Name = "checkedListBoxItems";
			this.checkedListBoxItems.Size = new System.Drawing.Size(220, 200);
			this.checkedListBoxItems.TabIndex = 1;
			this.checkedListBoxItems.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.checkedListBoxItems_ItemCheck);
			this.checkedListBoxItems.SelectedIndexChanged += new System.EventHandler(this.checkedListBoxItems_SelectedIndexChanged);
			// 
			// buttonMoveUp
			// 
			this.buttonMoveUp.Enabled = false;
			this.buttonMoveUp.Location = new System.Drawing.Point(241, 26);
			this.buttonMoveUp.Name = "buttonMoveUp";
			this.buttonMoveUp.Size = new System.Drawing.Size(75, 23);
			this.buttonMoveUp.TabIndex = 2;
			this.buttonMoveUp.Text = "Move &up";
			this.buttonMoveUp.UseVisualStyleBackColor = true;
			this.buttonMoveUp.Click += new System.EventHandler(this.buttonMoveUp_Click);
			// 
			// buttonMoveDown
			// 
			this.buttonMoveDown.Enabled = false;
			this.buttonMoveDown.Location = new System.Drawing.Point(241, 58);
			this.buttonMoveDown.Name = "buttonMoveDown";
			this.buttonMoveDown.Size = new System.Drawing.Size(75, 23);
			this.buttonMoveDown.TabIndex = 3;
			this.buttonMoveDown.Text = "Move &down";
			this.buttonMoveDown.UseVisualStyleBackColor = true;
			this.buttonMoveDown.Click += new System.EventHandler(this.buttonMoveDown_Click);
			// 
			// buttonReset
			// 
			this.buttonReset.Location = new System.Drawing.Point(241, 98);
			this.buttonReset.Name = "buttonReset";
			this.buttonReset.Size = new System.Drawing.Size(75, 23);
			this.buttonReset.TabIndex = 4;
			this.buttonReset.Text = "R&eset";
			this.buttonReset.UseVisualStyleBackColor = true;
			this.buttonReset.Click += new System.EventHandler(this.buttonReset_Click);
			// 
			// buttonClose
			// 
			this.buttonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonClose.Location = new System.Drawing.Point(241, 203);
			this.buttonClose.Name = "buttonClose";
			this.buttonClose.Size = new System.Drawing.Size(75, 23);
			this.buttonClose.TabIndex = 5;
			this.buttonClose.Text = "&Close";
			this.buttonClose.UseVisualStyleBackColor = true;
			// 
			// SideBarConfigurationDialog
			// 
			this.AcceptButton = this.buttonClose;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.buttonClose;
			this.ClientSize = new System.Drawing.Size(328, 238);
			this.Controls.Add(this.buttonClose);
			this.Controls.Add(this.buttonReset);
			this.Controls.Add(this.buttonMoveDown);
			this.Controls.Add(this.buttonMoveUp);
			this.Controls.Add(this.checkedListBoxItems);
			this.Controls.Add(this.label1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "SideBarConfigurationDialog";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Side Bar Options";
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}
