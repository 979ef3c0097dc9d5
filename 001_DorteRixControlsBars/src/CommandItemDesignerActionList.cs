/*
 * Builds the smart-tag panel shown for a command item at design time. Its properties mirror the
 * item's appearance values: they read from the item directly and write by name through the
 * design-time property helper. GetSortedActionItems lists these properties under an Appearance
 * heading, followed by the Save style, Apply style and About commands. Save and apply are passed
 * on to the item's designer, and About opens a dialog built with the item's license.
 */
using System;
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;

namespace DorteRix.Controls.Bars
{
	internal class CommandItemDesignerActionList: DesignerActionList
	{
		private CommandItem pCommandItem;
		/// <summary>
		/// The designer carries out the save style and apply style commands.
		/// </summary>
		private CommandItemDesigner pDesigner;

		// Properties...
		#region Properties...

		public string Text
		{
			get { return pCommandItem.Text; }
			// The value is set by name through the helper rather than assigned directly, so the
			// name string must match the item's property.
			set { PropertyUtilities.SetDesignTimePropertyValue(pCommandItem, "Text", value); }
		}

		public Image Image
		{
			get { return pCommandItem.Image; }
			set { PropertyUtilities.SetDesignTimePropertyValue(pCommandItem, "Image", value); }
		}

		public TextImageRelation TextImageRelation
		{
			get { return pCommandItem.TextImageRelation; }
			set { PropertyUtilities.SetDesignTimePropertyValue(pCommandItem, "TextImageRelation", value); }
		}

		public Color ForeColor
		{
			get { return pCommandItem.ForeColor; }
			set { PropertyUtilities.SetDesignTimePropertyValue(pCommandItem, "ForeColor", value); }
		}

		public Color BackColor
		{
			get { return pCommandItem.BackColor; }
			set { PropertyUtilities.SetDesignTimePropertyValue(pCommandItem, "BackColor", value); }
		}

		#endregion

		// Constructor...
		#region Constructor...

		public CommandItemDesignerActionList(CommandItem commandItem, CommandItemDesigner designer)
			: base(commandItem)
		{
			pCommandItem = commandItem;
			pDesigner = designer;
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
			// A new collection is built on every call, so the Apply style label reflects the style
			// file as it is at the time of that call.
			DesignerActionItemCollection actionItems = new DesignerActionItemCollection();

			// Add a heading for Appearance...
			DesignerActionHeaderItem appearanceHeading = new DesignerActionHeaderItem("Appearance");

			// Create property items...
			DesignerActionPropertyItem forTextProperty = new DesignerActionPropertyItem("Text",
				"Text:", "Appearance");
			DesignerActionPropertyItem forImageProperty = new DesignerActionPropertyItem("Image",
				"Image:", "Appearance");
			DesignerActionPropertyItem forTextImageRelationProperty = new DesignerActionPropertyItem("TextImageRelation",
				"TextImageRelation:", "Appearance");
			DesignerActionPropertyItem forForeColorProperty = new DesignerActionPropertyItem("ForeColor",
				"ForeColor:", "Appearance");
			DesignerActionPropertyItem forBackColorProperty = new DesignerActionPropertyItem("BackColor",
				"BackColor:", "Appearance");

			// The last argument makes each command also appear as a designer verb.
			DesignerActionMethodItem forSaveStyleMethod = new DesignerActionMethodItem(this, "SaveStyle", "Save style", "Appearance", true);
			// The label ends with the name stored in this control type's style file. When there is
			// no file or it cannot be read, nothing follows "Apply style ".
			DesignerActionMethodItem forApplyStyleMethod = new DesignerActionMethodItem(this, "ApplyStyle", "Apply style " + StyleManager.GetStyleProviderName(pCommandItem), "Appearance", true);

			// About has its own category, which keeps it apart from the appearance entries.
			DesignerActionMethodItem forAbout = new DesignerActionMethodItem(this, "About", "About", "About", true);

			// Add all items to the collection...
			actionItems.Add(appearanceHeading);
			// The order of these calls sets the display order and the indexes that
			// CommandButtonDesignerActionList inserts at, so moving an entry changes where those
			// extra entries land.
			actionItems.Add(forTextProperty);
			actionItems.Add(forImageProperty);
			actionItems.Add(forTextImageRelationProperty);
			actionItems.Add(forForeColorProperty);
			actionItems.Add(forBackColorProperty);
			actionItems.Add(forSaveStyleMethod);
			actionItems.Add(forApplyStyleMethod);
			actionItems.Add(forAbout);

			return actionItems;
		}

		#endregion

		#region Methods...

		public void SaveStyle()
		{
			pDesigner.SaveStyle();
		}

		public void ApplyStyle()
		{
			pDesigner.ApplyStyle();
		}

		public void About()
		{
			try
			{
				// Any failure while creating or showing the dialog goes to the exception handler
				// instead of reaching the designer.
				AboutDialog dialog = new AboutDialog(pCommandItem.License);
				dialog.ShowDialog();
			}
			catch (Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
		}
		#endregion
	}
}
