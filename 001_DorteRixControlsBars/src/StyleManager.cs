/*
 * Saves and restores the style properties of a control, using one file per control type under the
 * local application-data folder. The file holds, in order: the name of the control that saved it,
 * one serialized name/value pair per property marked with StylePropertyAttribute, and a closing
 * "end" string. ApplyStyle reads the pairs up to that marker and sets each one through the
 * design-time property helper inside a designer transaction. GetStyleProviderName reads only the
 * leading name, for display.
 */
using System;
using System.IO;
using System.Windows.Forms;
using System.Runtime.Serialization.Formatters.Binary;
using System.Reflection;
using System.Runtime.Serialization;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace DorteRix.Controls.Bars
{
	internal class StyleManager
	{
		/// <summary>
		/// Must be serializable because each style pair is written as one formatter object. The
		/// value it holds must be serializable too.
		/// </summary>
		[Serializable]
		private class PropertyValue
		{
			private string pName;
			private object pValue;

			// Properties...
			#region Properties...

			public string Name
			{
				get { return pName; }
			}

			public object Value
			{
				get { return pValue; }
			}

			#endregion

			// Constructor...
			#region Constructor...

			public PropertyValue(string name, object value)
			{
				pName = name;
				pValue = value;
			}

			#endregion
		}

		/// <summary>
		/// ApplyStyle calls this once its attempt finishes, whether or not a file was found and
		/// whether or not reading failed.
		/// </summary>
		public delegate void StyleAppliedCallback();

		public static string GetStyleProviderName(Control control)
		{
			// Setup state
			string name = "";
			IFormatter formatter = new BinaryFormatter();
			Stream file = null;
			try
			{
				string styleFileName = GetStyleFileName(control);

				if (File.Exists(styleFileName))
				{
					file = new FileStream(styleFileName, FileMode.Open, FileAccess.Read, FileShare.Read);
					// Only the first object is read, which is the name of the control that saved
					// the style. A missing file, a first object that is not a string, or any
					// failure gives an empty string.
					name = formatter.Deserialize(file) as string;
					if (name == null)
						name = "";
				}
			}
			catch (Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
			finally
			{
				// Tidyups
				if (file != null)
					file.Close();
			}
			return name;
		}

		public static void SaveStyle(Control control)
		{
			// Setup state
			IFormatter formatter = new BinaryFormatter();
			Stream file = null;
			try
			{
				string styleFileName = GetStyleFileName(control);
				string styleFileDirectory = Path.GetDirectoryName(styleFileName);

				// The folder is created on the first save.
				if (!Directory.Exists(styleFileDirectory))
					Directory.CreateDirectory(styleFileDirectory);

				// FileMode.Create replaces any earlier style saved for this control type,
				// whichever instance saved it.
				file = new FileStream(styleFileName, FileMode.Create);

				// Serialize the control name
				formatter.Serialize(file, GetControlName(control));

				// Serialize all style properties
				SaveControlStyleProperties(control, formatter, file);

				// Add an "end" string
				formatter.Serialize(file, "end");
			}
			catch (Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
			finally
			{
				// Tidyups
				if (file != null)
					file.Close();
			}
		}

		public static void ApplyStyle(Control control, IDesignerHost designerHost)
		{
			ApplyStyle(control, designerHost, null);
		}

		public static void ApplyStyle(Control control, IDesignerHost designerHost, StyleAppliedCallback styleApplied)
		{
			// Setup state
			IFormatter formatter = new BinaryFormatter();
			Stream file = null;
			DesignerTransaction transaction = null;
			try
			{
				string styleFileName = GetStyleFileName(control);
				if (File.Exists(styleFileName))
				{
					file = new FileStream(styleFileName, FileMode.Open, FileAccess.Read, FileShare.Read);

					// Deserialize the control name
					string name = formatter.Deserialize(file).ToString();

					#region Create design time transaction...

					// A transaction is opened only when the host is not already in one, so an
					// outer transaction takes in these changes. The transaction name quotes the
					// control that saved the style.
					if (!designerHost.InTransaction)
						transaction = designerHost.CreateTransaction("Apply style " + name);

					// Layout is suspended while the properties are written, and ResumeLayout in
					// the finally block performs the layout pass.
					control.SuspendLayout();

					// Deserialize all style properties
					SetControlStyleProperties(control, formatter, file);

					#endregion
				}

			}
			catch (Exception exception)
			{
				ExceptionHandler.Process(exception);
			}
			finally
			{
				// The finally block runs whether or not the file existed and whether or not
				// reading failed. It fires the callback, closes the file, commits any transaction
				// and resumes layout.
				if (styleApplied != null)
					styleApplied();

				// Tidyups
				if (file != null)
					file.Close();

				if (transaction != null)
					transaction.Commit();

				control.ResumeLayout(true);
			}
		}

		// Private methods...
		#region Private methods...

		// STYLE FILE LOCATION...
		private static string GetStyleFileName(Control control)
		{
			// There is one file per control type name, so every instance of a type shares the same
			// saved style. For example, a control of type TaskBar maps to TaskBar.dat in a fixed
			// subfolder.
			return Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\\DorteRix\\" + control.GetType().Name + ".dat";
		}

		private static string GetControlName(Control control)
		{
			// The designer site name is used when the control is sited, and the control's own Name
			// otherwise.
			if (control.Site != null)
				return control.Site.Name;
			return control.Name;
		}

		// SAVING CONTROL STYLE...
		private static void SaveControlStyleProperties(Control control, IFormatter formatter, Stream file)
		{
			string name = "";
			PropertyInfo[] properties = control.GetType().GetProperties();
			foreach (PropertyInfo property in properties)
			{
				name = property.Name;
				// Attributes are searched on inherited members too. Only properties that can be
				// both read and written are saved.
				Attribute[] attributes = (Attribute[])property.GetCustomAttributes(typeof(StylePropertyAttribute), true);
				if ((attributes.Length > 0) && (property.CanRead && property.CanWrite))
				{
					try
					{
						object value = property.GetValue(control, null);
						if (value == null)
						{
							// Null is stored as the text "(null)", which SetControlStyleProperties
							// turns back into null. A value equal to "(null)" is therefore also
							// read back as null.
							value = "(null)";
						}

						// Create a property value object and serialize it
						PropertyValue pv = new PropertyValue(property.Name, value);
						formatter.Serialize(file, pv);
					}
					catch (Exception exception)
					{
						// The failure is wrapped with the property's name. SaveStyle catches it,
						// so saving stops at that property and the pairs written before it stay in
						// the file.
						throw new Exception("Error saving the property " + name, exception);
					}
				}
			}
		}

		// RESTORING CONTROL STYLE...
		private static void SetControlStyleProperties(Control control, IFormatter formatter, Stream file)
		{
			TypeDescriptor.GetProperties(control);
			// The first object after the name is cast to a style pair. Each later read uses "as",
			// so the closing "end" string becomes null and ends the loop.
			PropertyValue pv = (PropertyValue)formatter.Deserialize(file);
			while (pv != null)
			{
				object value = null;
				if (!pv.Value.Equals("(null)"))
				{
					value = pv.Value;
				}
				// Applying the style property, telling the designer to reload the item
				// This will also update the style names.

				PropertyUtilities.SetDesignTimePropertyValue(control, pv.Name, value);

				// Values that implement IChildProperty are attached to this control after they are
				// set.
				IChildProperty childProperty = value as IChildProperty;
				if (childProperty != null)
					childProperty.AttachParent(control);

				// Next style
				pv = formatter.Deserialize(file) as PropertyValue;
			}
		}

		#endregion
	}

}
