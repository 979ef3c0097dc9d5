using System;
using System.Collections;
using System.ComponentModel.Design;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
	/// <summary>
	/// Displays a dialog for managing the contents of a button bar.
	/// </summary>
	internal class ButtonBarConfigurationDialog : System.Windows.Forms.Form
	{
		#region Ctor and Class Variables

		/// <summary>
		/// This marker is always the last entry of the current list. It lets an item be added at
		/// the end by selecting the marker, and the enable rules in UpdateButtonsState count on it
		/// being last.
		/// </summary>
		private const string lastItemText = "--- END ---";
		private ButtonBar pButtonBar = null;

		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Button buttonAdd;
		private System.Windows.Forms.Button buttonRemove;
		private System.Windows.Forms.Button buttonClose;
		private System.Windows.Forms.Button buttonReset;
		private System.Windows.Forms.Button buttonMoveUp;
		private System.Windows.Forms.Button buttonMoveDown;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.ComboBox comboBoxTextOptions;
		private System.Windows.Forms.ComboBox comboBoxIconOptions;
		private System.Windows.Forms.ImageList imageList1;
		private System.Windows.Forms.ListBox listBoxCurrentButtons;
		private System.Windows.Forms.ListBox listBoxAllButtons;

		/// <summary>
		/// Creates a new instance of <see cref="ButtonBarConfigurationDialog"/>.
		/// </summary>
		/// <param name="buttonBar">The button bar to configure.</param>
		public ButtonBarConfigurationDialog(ButtonBar buttonBar)
		{
			// initialise all controls and components (in design window)
			InitializeComponent();
			// The combo initialisers below read pButtonBar, so it must be assigned before they
			// run.
			pButtonBar = buttonBar;

			this.InitialiseAllButtonsListBox(buttonBar);
			this.InitialiseCurrentButtonsListBox(buttonBar);
			this.InitialiseTextOptionsCombo();
			this.InitialiseIconsOptionsCombo();
			this.UpdateButtonsState();
		}
		#endregion

		#region Initialisation

		/// <summary>
		/// Pre-fills the "all buttons" list box.
		/// </summary>
		/// <param name="buttonBar">The bar to configure.</param>
		private void InitialiseAllButtonsListBox(ButtonBar buttonBar)
		{
			// clear the list box
			this.listBoxAllButtons.Items.Clear();

			// add a separator as the first item
			ButtonBarSeparator separator = new ButtonBarSeparator();
			// A separator can be added any number of times, so a single template entry stands for
			// all of them.
			this.listBoxAllButtons.Items.Add(separator);

			// now go through all button bar items and add the buttons
			ButtonBarButton button = null;
			foreach (ButtonBarItem item in buttonBar.Items)
			{
				// don't add the separator, it will already have been added
				button = item as ButtonBarButton;

				// Visible buttons already appear in the current list, so only hidden ones are
				// offered here.
				if (button != null && !button.Visible)
				{
					this.listBoxAllButtons.Items.Add(button);
				}
			}
		}

		/// <summary>
		/// Pre-fills the "current buttons" list box.
		/// </summary>
		/// <param name="buttonBar">The bar to configure.</param>
		private void InitialiseCurrentButtonsListBox(ButtonBar buttonBar)
		{
			// clear the list box
			this.listBoxCurrentButtons.Items.Clear();

			// go through all bar items and add only the visible ones
			foreach (ButtonBarItem item in buttonBar.Items)
			{
				if (item.Visible)
				{
					this.listBoxCurrentButtons.Items.Add(item);
				}
			}

			// add the end of items indicator
			this.listBoxCurrentButtons.Items.Add(ButtonBarConfigurationDialog.lastItemText);
		}

		/// <summary>
		/// Selects the combo box entry that corresponds to the text options of the <see cref="pButtonBar"/>.
		/// </summary>
		private void InitialiseTextOptionsCombo()
		{
			// Combo indices must match the item order set in InitializeComponent: 0 shows text, 1
			// shows selective text, 2 shows none. Any other value maps to 2.
			if (this.pButtonBar.TextOptions == ButtonBarTextOptions.ShowText)
			{
				this.comboBoxTextOptions.SelectedIndex = 0;
			}
			else
			{
				if (this.pButtonBar.TextOptions == ButtonBarTextOptions.ShowSelectiveText)
				{
					this.comboBoxTextOptions.SelectedIndex = 1;
				}
				else
				{
					this.comboBoxTextOptions.SelectedIndex = 2;
				}
			}
		}

		/// <summary>
		/// Selects the combo box entry that corresponds to the icon options of the <see cref="pButtonBar"/>
		/// </summary>
		private void InitialiseIconsOptionsCombo()
		{
			// 0 means small icons and 1 means large icons, matching the combo's item order.
			this.comboBoxIconOptions.SelectedIndex = (this.pButtonBar.SmallImages) ? 0 : 1;
		}
		#endregion

		#region Events

		private void listBoxAllButtons_DrawItem(object sender, System.Windows.Forms.DrawItemEventArgs e)
		{
			object item = this.listBoxAllButtons.Items[e.Index];
			this.DrawItem(e, item);
		}

		private void listBoxCurrentButtons_DrawItem(object sender, System.Windows.Forms.DrawItemEventArgs e)
		{
			object item = this.listBoxCurrentButtons.Items[e.Index];
			this.DrawItem(e, item);
		}

		private void comboBoxTextOptions_SelectionChangeCommitted(object sender, System.EventArgs e)
		{
			try
			{
				ButtonBarTextOptions textOptions;

				if (this.comboBoxTextOptions.SelectedIndex == 0)
				{
					textOptions = ButtonBarTextOptions.ShowText;
				}
				else
				{
					if (this.comboBoxTextOptions.SelectedIndex == 1)
					{
						textOptions = ButtonBarTextOptions.ShowSelectiveText;
					}
					else
					{
						textOptions = ButtonBarTextOptions.ShowNoText;
					}
				}
				// At design time the value is set through PropertyUtilities so the designer
				// records the change; at run time it is assigned directly.
				if (this.pButtonBar.IsDesignMode)
				{
					PropertyUtilities.SetDesignTimePropertyValue(
						this.pButtonBar,
						"TextOptions",
						textOptions);
				}
				else
				{
					this.pButtonBar.TextOptions = textOptions;
				}
			}
			catch (Exception exc)
			{
				ExceptionHandler.Process(exc);
			}
		}

		private void comboBoxIconOptions_SelectionChangeCommitted(object sender, System.EventArgs e)
		{
			try
			{
				bool useSmallImages = false;

				if (this.comboBoxIconOptions.SelectedIndex == 0)
				{
					useSmallImages = true;
				}
				else
				{
					useSmallImages = false;
				}
				if (this.pButtonBar.IsDesignMode)
				{
					PropertyUtilities.SetDesignTimePropertyValue(
						this.pButtonBar,
						"SmallImages",
						useSmallImages);
				}
				else
				{
					this.pButtonBar.SmallImages = useSmallImages;
				}
			}
			catch (Exception exc)
			{
				ExceptionHandler.Process(exc);
			}
		}

		private void listBoxAllButtons_SelectedIndexChanged(object sender, System.EventArgs e)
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

		private void listBoxCurrentButtons_SelectedIndexChanged(object sender, System.EventArgs e)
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

		private void buttonAdd_Click(object sender, System.EventArgs e)
		{
			try
			{
				int selectedIndex;
				ButtonBarItem itemToAdd = GetSelectedItem(this.listBoxAllButtons, out selectedIndex);
				// The new item goes in before the selected entry, so selecting the end marker
				// appends it.
				int insertionIndex = this.listBoxCurrentButtons.SelectedIndex;

				if (insertionIndex < 0)
				{
					// if no selection then add to the front of the list
					insertionIndex = 0;
				}
				// The separator in the available list is a template that always stays at index 0;
				// each Add creates a fresh separator.
				if (itemToAdd is ButtonBarSeparator)
				{
					if (this.pButtonBar.IsDesignMode)
					{
						// create a new separator and set the build status
						try
						{
							// The operation flag stays Adding only while the factory runs, and the
							// finally resets it to Idle even if creation throws.
							this.pButtonBar.CurrentBarItemOperation = Bar.BarItemOperation.Adding;
							itemToAdd = BarItemFactory.CreateButtonBarSeparator(this.pButtonBar);
						}
						finally
						{
							this.pButtonBar.CurrentBarItemOperation = Bar.BarItemOperation.Idle;
						}
					}
					else
					{
						itemToAdd = new ButtonBarSeparator();
						// At design time the factory attaches the separator to the bar; at run
						// time it has to be added to Items here.
						pButtonBar.Items.Add(itemToAdd);
					}
				}
				else if (itemToAdd is ButtonBarButton)
				{
					// a button is moved out of the "at hand" list, unlike the separator
					this.listBoxAllButtons.Items.RemoveAt(selectedIndex);

					// Only buttons leave the available list. They come back when removed, while
					// separators are discarded.
					this.SetVisibility(itemToAdd, true);
				}

				// now add the selected item to the list of current buttons
				this.listBoxCurrentButtons.Items.Insert(insertionIndex, itemToAdd);

				// make sure all indexes are updated
				this.UpdateIndexOfItems(false);

				// Clamped to the last entry; if the available list is now empty this becomes -1
				// and clears the selection.
				SelectItem(selectedIndex, this.listBoxAllButtons);
				SelectItem(itemToAdd, this.listBoxCurrentButtons);
				this.UpdateButtonsState();
			}
			catch (Exception exc)
			{
				ExceptionHandler.Process(exc);
			}

		}

		private void buttonRemove_Click(object sender, System.EventArgs e)
		{
			try
			{
				int selectedIndex;
				ButtonBarItem selectedItem = GetSelectedItem(this.listBoxCurrentButtons, out selectedIndex);
				if (selectedItem != null)
				{
					if (selectedItem is ButtonBarSeparator)
					{
						this.RemoveSeparator(selectedIndex, selectedItem);
					}
					else
					{
						this.RemoveButton(selectedIndex, selectedItem);
					}
				}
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
				int selectedIndex;
				ButtonBarItem selectedItem = GetSelectedItem(this.listBoxCurrentButtons, out selectedIndex);
				this.listBoxCurrentButtons.Items.Remove(selectedItem);
				// The enable rules guarantee selectedIndex is at least 1 here and never the end
				// marker, so selectedIndex - 1 is a valid slot after the removal.
				this.listBoxCurrentButtons.Items.Insert(selectedIndex - 1, selectedItem);
				this.UpdateIndexOfItems(false);
				this.listBoxCurrentButtons.SelectedIndex = selectedIndex - 1;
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
				int selectedIndex;
				ButtonBarItem selectedItem = GetSelectedItem(this.listBoxCurrentButtons, out selectedIndex);
				this.listBoxCurrentButtons.Items.Remove(selectedItem);
				// Move down is enabled only below the last real item, so the item is never
				// reinserted after the end marker.
				this.listBoxCurrentButtons.Items.Insert(selectedIndex + 1, selectedItem);
				this.UpdateIndexOfItems(false);
				this.listBoxCurrentButtons.SelectedIndex = selectedIndex + 1;
			}
			catch (Exception exc)
			{
				ExceptionHandler.Process(exc);
			}
		}

		/// <summary>
		/// Sets the <see cref="ButtonBar"/> back to default.
		/// </summary>
		private void buttonReset_Click(object sender, System.EventArgs e)
		{
			// if we are configuring at run time, persist
			// everything to runtime buttons and refill the dialog box
			if (!this.pButtonBar.IsDesignMode)
			{
				// Reset only acts at run time; at design time the click does nothing.
				this.pButtonBar.ResetButtonBar();

				this.InitialiseAllButtonsListBox(this.pButtonBar);
				this.InitialiseCurrentButtonsListBox(this.pButtonBar);
				this.InitialiseTextOptionsCombo();
				this.InitialiseIconsOptionsCombo();
				this.UpdateButtonsState();
			}
		}

		/// <summary>
		/// Closes the configuration dialog, persisting the order of the items
		/// of the <see cref="pButtonBar"/>.
		/// </summary>
		private void buttonClose_Click(object sender, System.EventArgs e)
		{
			// Both Enter and Escape route here, because this button is the form's AcceptButton and
			// its CancelButton.
			try
			{
				// update indexed of all button bar items
				this.UpdateIndexOfItems(true);
			}
			catch (Exception exc)
			{
				ExceptionHandler.Process(exc);
			}
		}
		#endregion

		#region Common Routines

		/// <summary>
		/// Updates the <see cref="ButtonBarItem.Index"/> property of the <see cref="ButtonBarItem"/>s in the
		/// <see cref="pButtonBar"/> <see cref="System.Windows.Forms.ListBox.ObjectCollection"/>s in order for
		/// the <see cref="pButtonBar"/> to be correctly sorted.
		/// </summary>
		/// <remarks>
		/// This routine works at both design and run time. At design time <see cref="PropertyUtilities.SetDesignTimePropertyValue"/>
		/// must be used.
		/// </remarks>
		/// <param name="persistChange">
		/// If <b>true</b>, a change in the <b>Index</b> should be persisted,
		/// otherwise the it need not be.
		/// </param>
		private void UpdateIndexOfItems(bool persistChange)
		{
			// Indices follow the current list first, then the remaining bar items in their
			// existing order. For bar items A, B, C, D with C and A listed, C gets 0, A gets 1, B
			// gets 2 and D gets 3.
			int index = 0;
			try
			{
				// suspend layout
				this.pButtonBar.SuspendLayout();

				// create clone of all items so we can remove indexed items
				System.Collections.ArrayList clone = new System.Collections.ArrayList(this.pButtonBar.Items);

				// first go through indexed bar items
				ButtonBarItem item = null;
				// The end marker is a string, so it gets no index and does not advance the
				// counter.
				foreach (object obj in listBoxCurrentButtons.Items)
				{
					// first assert the object is a correct bar item (for instance it
					// cannot be the ButtonBarConfigurationDialog.lastItemText)
					item = obj as ButtonBarItem;
					if (item != null)
					{
						// The designer only records index changes on Close; while editing, the
						// indices are set directly so the bar reflects the order straight away.
						if (persistChange && this.pButtonBar.IsDesignMode)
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
						// Whatever is left in the copy afterwards is every bar item not shown in
						// the current list. The copy exists so that removing items leaves the
						// bar's own collection untouched.
						clone.Remove(item);
						index += 1;
					}
				}

				// now update all other items
				foreach (BarItem unindexedItem in clone)
				{
					if (persistChange && this.pButtonBar.IsDesignMode)
					{
						PropertyUtilities.SetDesignTimePropertyValue(
							unindexedItem,
							"Index",
							index);
					}
					else
					{
						unindexedItem.Index = index;
					}
					index += 1;
				}
			}
			finally
			{
				// resume layout
				this.pButtonBar.ResumeLayout(true);
			}
		}

		/// <summary>
		/// Owner draw routine.
		/// </summary>
		private void DrawItem(System.Windows.Forms.DrawItemEventArgs e, object item)
		{
			// text string to draw
			string stringToDraw = "";

			// fill in the background
			e.DrawBackground();

			if (item is ButtonBarSeparator)
			{
				// show that the object is a separator
				stringToDraw = "Separator";
			}
			else if (item is ButtonBarButton)
			{
				ButtonBarButton button = item as ButtonBarButton;

				// read the button's text
				stringToDraw = GetButtonText(button);

				// show the image
				if (button.ItemImage != null)
				{
					// The 24x24 image with a 2-pixel margin fills the 28-pixel item height, and
					// the text is drawn from x offset 28 to its right.
					e.Graphics.DrawImage(
						button.ItemImage,
						new RectangleF(e.Bounds.Left + 2, e.Bounds.Top + 2, 24, 24));
				}
			}
			else
			{
				// Only the end marker reaches this branch.
				stringToDraw = item.ToString();
			}

			// create bounds with respect to the image size drawn
			RectangleF bounds = new RectangleF(
				e.Bounds.Left + 28,
				e.Bounds.Top,
				e.Bounds.Width - 28,
				e.Bounds.Height);

			// create a string format, vertically centred, no wrapping and ellipsis trimming
			StringFormat format = StringFormat.GenericDefault;
			format.Alignment = StringAlignment.Near;
			format.LineAlignment = StringAlignment.Center;
			format.FormatFlags = StringFormatFlags.NoWrap;
			format.Trimming = StringTrimming.EllipsisCharacter;

			// now display text
			e.Graphics.DrawString(
				stringToDraw,
				e.Font,
				new SolidBrush(e.ForeColor),
				bounds,
				format);
		}

		/// <summary>
		/// Gets the text the specified button should be displayed with.
		/// </summary>
		/// <param name="button">The button whose display test is requested.</param>
		/// <remarks>
		/// The passed in text should be non-<see langword="null"/>.
		/// </remarks>
		private static string GetButtonText(ButtonBarButton button)
		{
			string buttonText = "";
			// Falls back from Text to MenuText to Name when the earlier one is empty.
			if (button.Text != "")
			{
				buttonText = button.Text;
			}
			else if (button.MenuText != "")
			{
				buttonText = button.MenuText;
			}
			else
			{
				buttonText = button.Name;
			}
			return buttonText;
		}

		/// <summary>
		/// Updates the state (enabled/disabled) of
		/// the tools buttons in the dialog.
		/// </summary>
		private void UpdateButtonsState()
		{
			object selectedItemInAllButtons = null;
			object selectedItemInCurrentButtons = null;

			if (this.listBoxAllButtons.SelectedIndex >= 0)
			{
				selectedItemInAllButtons = this.listBoxAllButtons.SelectedItem;
			}
			if (this.listBoxCurrentButtons.SelectedIndex >= 0)
			{
				selectedItemInCurrentButtons = this.listBoxCurrentButtons.SelectedItem;
			}

			// set add button state
			this.buttonAdd.Enabled = !(selectedItemInAllButtons == null);

			// set remove button state
			this.buttonRemove.Enabled = (
				selectedItemInCurrentButtons != null
				&& !selectedItemInCurrentButtons.Equals(ButtonBarConfigurationDialog.lastItemText)
				);

			// set up and down state
			this.buttonMoveUp.Enabled =
				this.listBoxCurrentButtons.SelectedIndex > 0
				&& this.listBoxCurrentButtons.SelectedIndex < this.listBoxCurrentButtons.Items.Count - 1;
			// The end marker always sits at Items.Count - 1, so an item can move up only from
			// index 1 up to the last real item, and down only up to the second-to-last real item.
			// With three items plus the marker (Count 4), Move up is enabled at 1 and 2, and Move
			// down at 0 and 1.
			this.buttonMoveDown.Enabled =
				this.listBoxCurrentButtons.SelectedIndex >= 0
				&& this.listBoxCurrentButtons.SelectedIndex < this.listBoxCurrentButtons.Items.Count - 2;
		}

		/// <summary>
		/// Gets the selected <see cref="ButtonBarItem"/> from the specified <paramref name="listBox"/>.
		/// </summary>
		/// <param name="listBox">The <see cref="System.Windows.Forms.ListBox"/> to query.</param>
		/// <param name="index">The <see cref="System.Windows.Forms.ListBox.SelectedIndex"/> of the selected item.</param>
		private static ButtonBarItem GetSelectedItem(System.Windows.Forms.ListBox listBox, out int index)
		{
			ButtonBarItem selectedItem = null;

			// get selected item from list box (if any)
			index = listBox.SelectedIndex;
			// Selecting the end marker yields null while still returning its index.
			if (index >= 0)
			{
				selectedItem = listBox.SelectedItem as ButtonBarItem;
			}

			return selectedItem;
		}

		/// <summary>
		/// Selects the specified <see cref="ButtonBarItem"/> from the given <paramref name="listBox"/>.
		/// </summary>
		/// <param name="item">The <see cref="ButtonBarItem"/> to select.</param>
		/// <param name="listBox">The <see cref="System.Windows.Forms.ListBox"/> containing the item.</param>
		private static void SelectItem(ButtonBarItem item, System.Windows.Forms.ListBox listBox)
		{
			listBox.SelectedIndex = listBox.Items.IndexOf(item);
		}

		/// <summary>
		/// Selects the item at the specified <paramref name="itemIndex"/> in the given <paramref name="listBox"/>.
		/// </summary>
		private static void SelectItem(int itemIndex, System.Windows.Forms.ListBox listBox)
		{
			int indexToUse = itemIndex;

			// A stale index past the end is clamped to the last entry. An empty list gives -1,
			// which clears the selection.
			if (listBox.Items.Count <= indexToUse)
			{
				indexToUse = listBox.Items.Count - 1;
			}
			listBox.SelectedIndex = indexToUse;
		}

		/// <summary>
		/// Remove the selected <see cref="ButtonBarButton"/>, placing in the other <see cref="System.Windows.Forms.ListBox"/>.
		/// </summary>
		private void RemoveButton(int indexInCurrentButtons, ButtonBarItem selectedItem)
		{
			// Hiding the button is what moves it into the available list the next time the dialog
			// opens, because that list holds only invisible buttons.
			this.SetVisibility(selectedItem, false);

			// remove the item to remove from the list box
			this.listBoxCurrentButtons.Items.Remove(selectedItem);

			// Removed buttons are appended at the end of the available list, not restored to their
			// earlier position.
			if (selectedItem is ButtonBarButton)
			{
				// add to the list of unselected item
				this.listBoxAllButtons.Items.Add(selectedItem);
			}
			this.UpdateIndexOfItems(false);

			// re-select
			SelectItem(indexInCurrentButtons, this.listBoxCurrentButtons);
			SelectItem(selectedItem, this.listBoxAllButtons);
			this.UpdateButtonsState();
		}

		private void RemoveSeparator(int indexInCurrentButtons, ButtonBarItem selectedItem)
		{
			if (this.pButtonBar.IsDesignMode)
			{
				// At design time the separator is destroyed through the designer host so it is
				// also removed from the designed component.
				IDesignerHost host = (IDesignerHost)pButtonBar.GetDesignTimeService(typeof(IDesignerHost));
				host.DestroyComponent(selectedItem);
			}
			else
			{
				// A separator is never kept for reuse: it is dropped from both Items and
				// VisibleItems, and it is not returned to the available list.
				this.pButtonBar.Items.Remove(selectedItem);
				this.pButtonBar.VisibleItems.Remove(selectedItem);
			}

			// remove the item to remove from the list box
			this.listBoxCurrentButtons.Items.Remove(selectedItem);
			this.UpdateIndexOfItems(false);

			// re-select, here it isn't a good option to select anything but the first item int the list box
			this.listBoxAllButtons.SelectedIndex = 0;
			// Index 0 of the available list is always the separator template.
			SelectItem(indexInCurrentButtons, this.listBoxCurrentButtons);
			this.UpdateButtonsState();
		}
		/// <summary>
		/// Changes the visibility of the specified <paramref name="item"/> to the specified <paramref name="visibility"/>.
		/// </summary>
		/// <param name="item"></param>
		/// <param name="visibility"></param>
		private void SetVisibility(ButtonBarItem item, bool visibility)
		{
			if (this.pButtonBar.IsDesignMode)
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
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ButtonBarConfigurationDialog));
			this.label1 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.buttonAdd = new System.Windows.Forms.Button();
			this.buttonRemove = new System.Windows.Forms.Button();
			this.buttonClose = new System.Windows.Forms.Button();
			this.buttonReset = new System.Windows.Forms.Button();
			this.buttonMoveUp = new System.Windows.Forms.Button();
			this.buttonMoveDown = new System.Windows.Forms.Button();
			this.label3 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.comboBoxTextOptions = new System.Windows.Forms.ComboBox();
			this.comboBoxIconOptions = new System.Windows.Forms.ComboBox();
			this.imageList1 = new System.Windows.Forms.ImageList(this.components);
			this.listBoxCurrentButtons = new System.Windows.Forms.ListBox();
			this.listBoxAllButtons = new System.Windows.Forms.ListBox();
			this.SuspendLayout();
			// 
			// label1
			// 
			this.label1.AutoSize = true;
			this.label1.Location = new System.Drawing.Point(9, 8);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(109, 13);
			this.label1.TabIndex = 0;
			this.label1.Text = "A&vailable bar buttons:";
			// 
			// label2
			// 
			this.label2.AutoSize = true;
			this.label2.Location = new System.Drawing.Point(297, 8);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(97, 13);
			this.label2.TabIndex = 8;
			this.label2.Text = "Current &bar buttons";
			// 
			// buttonAdd
			// 
			this.buttonAdd.Enabled = false;
			this.buttonAdd.Location = new System.Drawing.Point(208, 98);
			this.buttonAdd.Name = "buttonAdd";
			this.buttonAdd.Size = new System.Drawing.Size(75, 23);
			this.buttonAdd.TabIndex = 6;
			this.buttonAdd.Text = "&Add ->";
			this.buttonAdd.UseVisualStyleBackColor = true;
			this.buttonAdd.Click += new System.EventHandler(this.buttonAdd_Click);
			// 
			// buttonRemove
			// 
			this.buttonRemove.Enabled = false;
			this.buttonRemove.Location = new System.Drawing.Point(208, 130);
			this.buttonRemove.Name = "buttonRemove";
			this.buttonRemove.Size = new System.Drawing.Size(75, 23);
			this.buttonRemove.TabIndex = 7;
			this.buttonRemove.Text = "<- &Remove";
			this.buttonRemove.UseVisualStyleBackColor = true;
			this.buttonRemove.Click += new System.EventHandler(this.buttonRemove_Click);
			// 
			// buttonClose
			// 
			this.buttonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonClose.Location = new System.Drawing.Point(493, 24);
			this.buttonClose.Name = "buttonClose";
			this.buttonClose.Size = new System.Drawing.Size(75, 23);
			this.buttonClose.TabIndex = 10;
			this.buttonClose.Text = "&Close";
			this.buttonClose.UseVisualStyleBackColor = true;
			this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
			// 
			// buttonReset
			// 
			this.buttonReset.Location = new System.Drawing.Point(493, 56);
			this.buttonReset.Name = "buttonReset";
			this.buttonReset.Size = new System.Drawing.Size(75, 23);
			this.buttonReset.TabIndex = 11;
			this.buttonReset.Text = "R&eset";
			this.buttonReset.UseVisualStyleBackColor = true;
			this.buttonReset.Click += new System.EventHandler(this.buttonReset_Click);
			// 
			// buttonMoveUp
			// 
			this.buttonMoveUp.Enabled = false;
			this.buttonMoveUp.Location = new System.Drawing.Point(493, 170);
			this.buttonMoveUp.Name = "buttonMoveUp";
			this.buttonMoveUp.Size = new System.Drawing.Size(75, 23);
			this.buttonMoveUp.TabIndex = 12;
			this.buttonMoveUp.Text = "Move &up";
			this.buttonMoveUp.UseVisualStyleBackColor = true;
			this.buttonMoveUp.Click += new System.EventHandler(this.buttonMoveUp_Click);
			// 
			// buttonMoveDown
			// 
			this.buttonMoveDown.Enabled = false;
			this.buttonMoveDown.Location = new System.Drawing.Point(493, 202);
			this.buttonMoveDown.Name = "buttonMoveDown";
			this.buttonMoveDown.Size = new System.Drawing.Size(75, 23);
			this.buttonMoveDown.TabIndex = 13;
			this.buttonMoveDown.Text = "Move &down";
			this.buttonMoveDown.UseVisualStyleBackColor = true;
			this.buttonMoveDown.Click += new System.EventHandler(this.buttonMoveDown_Click);
			// 
			// label3
			// 
			this.label3.AutoSize = true;
			this.label3.Location = new System.Drawing.Point(9, 240);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(68, 13);
			this.label3.TabIndex = 2;
			this.label3.Text = "Te&xt options:";
			// 
			// label4
			// 
			this.label4.AutoSize = true;
			this.label4.Location = new System.Drawing.Point(9, 268);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(68, 13);
			this.label4.TabIndex = 4;
			this.label4.Text = "Ico&n options:";
			// 
			// comboBoxTextOptions
			// 
			this.comboBoxTextOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxTextOptions.FormattingEnabled = true;
			this.comboBoxTextOptions.Items.AddRange(new object[] {
            "Show text labels",
            "Show selective text labels",
            "No text labels"});
			this.comboBoxTextOptions.Location = new System.Drawing.Point(80, 237);
			this.comboBoxTextOptions.Name = "comboBoxTextOptions";
			this.comboBoxTextOptions.Size = new System.Drawing.Size(152, 21);
			this.comboBoxTextOptions.TabIndex = 3;
			this.comboBoxTextOptions.SelectionChangeCommitted += new System.EventHandler(this.comboBoxTextOptions_SelectionChangeCommitted);
			// 
			// comboBoxIconOptions
			// 
			this.comboBoxIconOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxIconOptions.FormattingEnabled = true;
			this.comboBoxIconOptions.Items.AddRange(new object[] {
            "Small icons",
            "Large icons"});
			this.comboBoxIconOptions.Location = new System.Drawing.Point(80, 264);
			this.comboBoxIconOptions.Name = "comboBoxIconOptions";
			this.comboBoxIconOptions.Size = new System.Drawing.Size(152, 21);
			this.comboBoxIconOptions.TabIndex = 5;
			this.comboBoxIconOptions.SelectionChangeCommitted += new System.EventHandler(this.comboBoxIconOptions_SelectionChangeCommitted);
			// 
			// imageList1
			// 
			this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
			this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
			this.imageList1.Images.SetKeyName(0, "ec0034-48.gif");
			this.imageList1.Images.SetKeyName(1, "ac0037-48.gif");
			this.imageList1.Images.SetKeyName(2, "ac0038-48.gif");
			this.imageList1.Images.SetKeyName(3, "ac0039-48.gif");
			this.imageList1.Images.SetKeyName(4, "ac0040-48.gif");
			this.imageList1.Images.SetKeyName(5, "ac0041-48.gif");
			this.imageList1.Images.SetKeyName(6, "ac0042-48.gif");
			this.imageList1.Images.SetKeyName(7, "ac0043-48.gif");
			this.imageList1.Images.SetKeyName(8, "ac0044-48.gif");
			this.imageList1.Images.SetKeyName(9, "ac0045-48.gif");
			this.imageList1.Images.SetKeyName(10, "ac0046-48.gif");
			this.imageList1.Images.SetKeyName(11, "ac0047-48.gif");
			this.imageList1.Images.SetKeyName(12, "ac0048-48.gif");
			this.imageList1.Images.SetKeyName(13, "ac0049-48.gif");
			this.imageList1.Images.SetKeyName(14, "ac0050-48.gif");
			this.imageList1.Images.SetKeyName(15, "ac0051-48.gif");
			this.imageList1.Images.SetKeyName(16, "ac0052-48.gif");
			this.imageList1.Images.SetKeyName(17, "ac0053-48.gif");
			this.imageList1.Images.SetKeyName(18, "ac0054-48.gif");
			this.imageList1.Images.SetKeyName(19, "ac0055-48.gif");
			this.imageList1.Images.SetKeyName(20, "ac0056-48.gif");
			this.imageList1.Images.SetKeyName(21, "ac0057-48.gif");
			this.imageList1.Images.SetKeyName(22, "ac0058-48.gif");
			this.imageList1.Images.SetKeyName(23, "ac0059-48.gif");
			this.imageList1.Images.SetKeyName(24, "ac0060-48.gif");
			this.imageList1.Images.SetKeyName(25, "ac0061-48.gif");
			this.imageList1.Images.SetKeyName(26, "ac0062-48.gif");
			this.imageList1.Images.SetKeyName(27, "ac0063-48.gif");
			this.imageList1.Images.SetKeyName(28, "co0001-48.gif");
			this.imageList1.Images.SetKeyName(29, "co0003-48.gif");
			this.imageList1.Images.SetKeyName(30, "co0004-48.gif");
			this.imageList1.Images.SetKeyName(31, "co0005-48.gif");
			this.imageList1.Images.SetKeyName(32, "co0006-48.gif");
			this.imageList1.Images.SetKeyName(33, "co0007-48.gif");
			this.imageList1.Images.SetKeyName(34, "co0008-48.gif");
			this.imageList1.Images.SetKeyName(35, "co0009-48.gif");
			this.imageList1.Images.SetKeyName(36, "co0010-48.gif");
			this.imageList1.Images.SetKeyName(37, "co0011-48.gif");
			this.imageList1.Images.SetKeyName(38, "co0012-48.gif");
			this.imageList1.Images.SetKeyName(39, "co0013-48.gif");
			this.imageList1.Images.SetKeyName(40, "co0014-48.gif");
			this.imageList1.Images.SetKeyName(41, "co0016-48.gif");
			this.imageList1.Images.SetKeyName(42, "co0017-48.gif");
			this.imageList1.Images.SetKeyName(43, "co0018-48.gif");
			this.imageList1.Images.SetKeyName(44, "co0019-48.gif");
			this.imageList1.Images.SetKeyName(45, "co0020-48.gif");
			this.imageList1.Images.SetKeyName(46, "co0021-48.gif");
			this.imageList1.Images.SetKeyName(47, "co0022-48.gif");
			this.imageList1.Images.SetKeyName(48, "ec0001-48.gif");
			this.imageList1.Images.SetKeyName(49, "ec0002-48.gif");
			this.imageList1.Images.SetKeyName(50, "ec0003-48.gif");
			this.imageList1.Images.SetKeyName(51, "ec0004-48.gif");
			this.imageList1.Images.SetKeyName(52, "ec0005-48.gif");
			this.imageList1.Images.SetKeyName(53, "ec0006-48.gif");
			this.imageList1.Images.SetKeyName(54, "ec0007-48.gif");
			this.imageList1.Images.SetKeyName(55, "ec0008-48.gif");
			this.imageList1.Images.SetKeyName(56, "ec0009-48.gif");
			this.imageList1.Images.SetKeyName(57, "ec0010-48.gif");
			this.imageList1.Images.SetKeyName(58, "ec0011-48.gif");
			this.imageList1.Images.SetKeyName(59, "ec0012-48.gif");
			this.imageList1.Images.SetKeyName(60, "ec0013-48.gif");
			this.imageList1.Images.SetKeyName(61, "ec0014-48.gif");
			this.imageList1.Images.SetKeyName(62, "ec0015-48.gif");
			this.imageList1.Images.SetKeyName(63, "ec0016-48.gif");
			this.imageList1.Images.SetKeyName(64, "ec0017-48.gif");
			this.imageList1.Images.SetKeyName(65, "ec0018-48.gif");
			this.imageList1.Images.SetKeyName(66, "ec0019-48.gif");
			this.imageList1.Images.SetKeyName(67, "ec0020-48.gif");
			this.imageList1.Images.SetKeyName(68, "ec0021-48.gif");
			this.imageList1.Images.SetKeyName(69, "ec0022-48.gif");
			this.imageList1.Images.SetKeyName(70, "ec0023-48.gif");
			this.imageList1.Images.SetKeyName(71, "ec0024-48.gif");
			this.imageList1.Images.SetKeyName(72, "ec0025-48.gif");
			this.imageList1.Images.SetKeyName(73, "ec0026-48.gif");
			this.imageList1.Images.SetKeyName(74, "ec0027-48.gif");
			this.imageList1.Images.SetKeyName(75, "ec0028-48.gif");
			this.imageList1.Images.SetKeyName(76, "ec0029-48.gif");
			this.imageList1.Images.SetKeyName(77, "ec0030-48.gif");
			this.imageList1.Images.SetKeyName(78, "ec0031-48.gif");
			this.imageList1.Images.SetKeyName(79, "ec0032-48.gif");
			this.imageList1.Images.SetKeyName(80, "ec0033-48.gif");
			// 
			// listBoxCurrentButtons
			// 
			this.listBoxCurrentButtons.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.listBoxCurrentButtons.FormattingEnabled = true;
			this.listBoxCurrentButtons.ItemHeight = 28;
			this.listBoxCurrentButtons.Location = new System.Drawing.Point(297, 26);
			this.listBoxCurrentButtons.Name = "listBoxCurrentButtons";
			this.listBoxCurrentButtons.Size = new System.Drawing.Size(184, 200);
			this.listBoxCurrentButtons.TabIndex = 14;
			this.listBoxCurrentButtons.DrawItem += new System.Windows.Forms.DrawItemEventHandler(this.listBoxCurrentButtons_DrawItem);
			this.listBoxCurrentButtons.SelectedIndexChanged += new System.EventHandler(this.listBoxCurrentButtons_SelectedIndexChanged);
			// 
			// listBoxAllButtons
			// 
			this.listBoxAllButtons.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.listBoxAllButtons.FormattingEnabled = true;
			this.listBoxAllButtons.ItemHeight = 28;
			this.listBoxAllButtons.Location = new System.Drawing.Point(9, 26);
			this.listBoxAllButtons.Name = "listBoxAllButtons";
			this.listBoxAllButtons.Size = new System.Drawing.Size(184, 200);
			this.listBoxAllButtons.TabIndex = 15;
			this.listBoxAllButtons.DrawItem += new System.Windows.Forms.DrawItemEventHandler(this.listBoxAllButtons_DrawItem);
			this.listBoxAllButtons.SelectedIndexChanged += new System.EventHandler(this.listBoxAllButtons_SelectedIndexChanged);
			// 
			// ButtonBarConfigurationDialog
			// 
			this.AcceptButton = this.buttonClose;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.buttonClose;
			this.ClientSize = new System.Drawing.Size(582, 294);
			this.Controls.Add(this.listBoxAllButtons);
			this.Controls.Add(this.listBoxCurrentButtons);
			this.Controls.Add(this.comboBoxIconOptions);
			this.Controls.Add(this.comboBoxTextOptions);
			this.Controls.Add(this.label4);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.buttonMoveDown);
			this.Controls.Add(this.buttonMoveUp);
			this.Controls.Add(this.buttonReset);
			this.Controls.Add(this.buttonClose);
			this.Controls.Add(this.buttonRemove);
			this.Controls.Add(this.buttonAdd);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.label1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.HelpButton = true;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "ButtonBarConfigurationDialog";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Configure bar";
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}
