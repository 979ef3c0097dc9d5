/*
 * Adds ButtonStyle and Animate entries to the base smart-tag panel for a command button. Both
 * properties read the button directly and write through the design-time property helper.
 * GetSortedActionItems inserts the two entries into the list that the base class builds.
 */
using System.ComponentModel.Design;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
	internal class CommandButtonDesignerActionList: CommandItemDesignerActionList
	{
		private CommandButton pCommandButton;

		#region Properties...

		public ButtonStyle ButtonStyle
		{
			get { return pCommandButton.ButtonStyle; }
			// The name string must match the button's property name exactly.
			set { PropertyUtilities.SetDesignTimePropertyValue(pCommandButton, "ButtonStyle", value); }
		}

		public bool Animate
		{
			get { return pCommandButton.Animate; }
			set { PropertyUtilities.SetDesignTimePropertyValue(pCommandButton, "Animate", value); }
		}

		#endregion

		// Constructor...
		#region Constructor...

		public CommandButtonDesignerActionList(CommandButton commandButton, CommandButtonDesigner designer)
			: base(commandButton, designer)
		{
			pCommandButton = commandButton;
		}

		#endregion

		// Overriden - DesignerActionList...
		#region Overriden - DesignerActionList...

		/// <summary>
		/// The methode should clear the Items collection
		/// and build it every time something changed.
		/// </summary>
		public override DesignerActionItemCollection GetSortedActionItems()
		{
			DesignerActionItemCollection actionItems = base.GetSortedActionItems();

			// Create property items...
			DesignerActionPropertyItem forButtonStyleProperty = new DesignerActionPropertyItem("ButtonStyle",
				"ButtonStyle:", "Appearance");
			DesignerActionPropertyItem forAnimateProperty = new DesignerActionPropertyItem("Animate",
				"Animate", "Appearance");

			// Add all items to the collection...
			actionItems.Insert(1, forButtonStyleProperty);
			// Each index takes the earlier insert into account. The base order is header, Text,
			// Image, TextImageRelation, ForeColor, BackColor, Save style, Apply style, About.
			// ButtonStyle goes in at 1, right after the header. Animate then goes in at 7, after
			// BackColor and before Save style.
			actionItems.Insert(7, forAnimateProperty);

			return actionItems;
		}

		#endregion
	}
}
