/*
 * Design-time support for a CommandButton: Initialize stores the component as a CommandButton, and
 * ActionLists then pairs it with this designer in a single CommandButtonDesignerActionList.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace DorteRix.Controls.Bars
{
	#region CommandButtonDesigner

	internal class CommandButtonDesigner : CommandItemDesigner
	{
		#region Fields

		/// <summary>
		/// Null if the component given to Initialize is not a CommandButton; ActionLists passes it
		/// on as is.
		/// </summary>
		private CommandButton pCommandButton;

		#endregion

		#region Methods

		public override void Initialize(IComponent component)
		{
			// Let parent method process
			base.Initialize(component);

			// Is this a CommandButton?
			this.pCommandButton = component as CommandButton;
		}

		#endregion

		#region Properties

		public override DesignerActionListCollection ActionLists
		{
			// Builds a new collection on each get; if that throws, the exception goes to
			// ExceptionHandler.Process and null or an empty collection is returned.
			get
			{
				// Create a collection
				DesignerActionListCollection actionLists = null;

				// Attempt
				try
				{
					// Initialise
					actionLists = new DesignerActionListCollection();

					// Add list
					actionLists.Add(new CommandButtonDesignerActionList(this.pCommandButton, this));
				}
				catch (Exception ex)
				{
					// Process the exception
					ExceptionHandler.Process(ex);
				}

				// Return the collection
				return actionLists;
			}
		}

		#endregion
	}

	#endregion
}
