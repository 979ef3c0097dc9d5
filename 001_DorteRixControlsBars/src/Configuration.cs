/*
 * Saves and restores a bar's item layout as XML, storing each item's name, index, visibility and
 * type name. SaveConfiguration stamps a ConfigurationInformation with the parent form's assembly
 * version, lets the bar add its own data, and serializes it. LoadConfiguration deserializes with
 * the same extra-type list, lets the bar read its data, and then applies item state. State is
 * applied only when the stored version equals the running assembly's version, so files written by
 * a different build are ignored. Both directions must register the same types with XmlSerializer,
 * or the ArrayList contents will not round-trip.
 */
using System.Collections;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using System;
using System.Xml.Serialization;

namespace DorteRix.Controls.Bars {

	internal class Configuration<TBarItem> where TBarItem : BarItem {
		public static string GetDefaultConfigurationFilename(string parentFormName, string componentName) {
			string filename = parentFormName + "." + componentName + ".xml";
			// For form "MainForm" and component "buttonBar1", this gives the ApplicationData
			// folder followed by \DorteRix\Controls\Bars\MainForm.buttonBar1.xml, with backslash
			// separators hard-coded.
			return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + @"\DorteRix\Controls\Bars\" + filename;
		}
		public static void SaveConfiguration(Form parentForm, string filename, Bar bar, BarItemCollection<TBarItem> barItems) {
			ConfigurationInformation configurationInformation = new ConfigurationInformation();
			configurationInformation.Version = GetParentFormVersion(parentForm);
			configurationInformation.BarItemsResetValue = GetBarItemResetStateList(barItems);
			bar.OnSaveConfiguration(configurationInformation);
			// ArrayList, BarItemResetState and the bar's own types are registered because
			// BarItemsResetValue is an untyped ArrayList whose element types XmlSerializer cannot
			// infer.
			System.Collections.Generic.List<Type> resetTypes = bar.GetResetTypes();
			resetTypes.Add(typeof(ArrayList));
			resetTypes.Add(typeof(BarItemResetState));
			XmlSerializer serializer = new XmlSerializer(typeof(ConfigurationInformation), resetTypes.ToArray());
			string path = System.IO.Path.GetDirectoryName(filename);
			// The folder tree is created on first save, since File.CreateText fails when the
			// directory is missing; an existing file is overwritten.
			if (!Directory.Exists(path)) {
				Directory.CreateDirectory(path);
			}
			StreamWriter writer = File.CreateText(filename);
			try {
				serializer.Serialize(writer, configurationInformation);
			} finally {
				writer.Close();
			}
		}
		public static void LoadConfiguration(Bar bar, Form parentForm, string filename, BarItemCollection<TBarItem> barItems) {
			System.Collections.Generic.List<Type> resetTypes = bar.GetResetTypes();
			resetTypes.Add(typeof(ArrayList));
			resetTypes.Add(typeof(BarItemResetState));
			XmlSerializer serializer = new XmlSerializer(typeof(ConfigurationInformation), resetTypes.ToArray());
			// File.OpenText throws when the file is absent, so callers must check for the file
			// first or catch the exception.
			StreamReader reader = File.OpenText(filename);
			ConfigurationInformation configurationInformation = null;
			try {
				configurationInformation = (ConfigurationInformation)(serializer.Deserialize(reader));
				bar.OnLoadConfiguration(configurationInformation);
			} finally {
				reader.Close();
			}
			// Item state is applied after the reader is closed; if deserialization throws, no item
			// is changed.
			SetItemStateFromConfigurationInformation(parentForm, bar, barItems, configurationInformation);
		}
		private static string GetParentFormVersion(Form parentForm) {
			Assembly assembly = parentForm.GetType().Assembly;
			AssemblyName assemblyName = assembly.GetName();
			return assemblyName.Version.ToString();
		}
		/// <summary>
		/// A linear search by name: with duplicate names the first match wins, and it returns null
		/// when the name is absent.
		/// </summary>
		private static BarItemResetState Find(ArrayList itemsState, string name) {
			foreach (BarItemResetState barItemResetState in itemsState) {
				if (barItemResetState.Name == name) {
					return barItemResetState;
				}
			}
			return null;
		}
		private static ArrayList GetBarItemResetStateList(BarItemCollection<TBarItem> barItems) {
			ArrayList barItemResetStateList = new ArrayList();
			foreach (TBarItem barItem in barItems) {
				// The runtime type's short name is stored so that a missing separator can be
				// recreated on load.
				barItemResetStateList.Add(new BarItemResetState(barItem.Name, barItem.Index, barItem.Visible, barItem.GetType().Name));
			}
			return barItemResetStateList;
		}
		private static void SetItemStateFromConfigurationInformation(Form parentForm, Bar bar, BarItemCollection<TBarItem> barItems, ConfigurationInformation configurationInformation) {
			try {
				string version = GetParentFormVersion(parentForm);
				// When the configuration is null or its version differs, nothing is restored, but
				// the finally block still re-enables layout and lays out the bar.
				if ((configurationInformation != null) && (configurationInformation.Version == version)) {
					// Prevent barItems layout on bar layout
					bar.DisableLayout = true;
					// Restore saved properties
					foreach (BarItemResetState barItemState in configurationInformation.BarItemsResetValue) {
						// Found items take their saved Index and Visible values. A saved name with
						// no matching item is ignored unless its stored type is
						// ButtonBarSeparator.
						BarItem barItem = (BarItem)(barItems.Find(barItemState.Name));
						if (barItem != null) {
							// Update barItem
							barItem.Index = barItemState.Index;
							barItem.Visible = barItemState.Visible;
						} else if (barItemState.TypeName == typeof(ButtonBarSeparator).Name) {
							// Now create the separator item
							ButtonBarSeparator bs = new ButtonBarSeparator();
							((ButtonBar)(object)bar).Items.Add(bs);
							// The separator was just added to a ButtonBar's Items, so this branch
							// throws InvalidCastException for any other kind of bar. Its name,
							// index and visibility come from the file.
							bs.Name = barItemState.Name;
							bs.Index = barItemState.Index;
							bs.Visible = barItemState.Visible;
						}
					}
					// Make sure barItems match the configurationInformation
					ArrayList remove = new ArrayList();
					// Items to remove are collected first and removed after the loop, because
					// removing during enumeration would break it. For example, saved A,B and
					// current A,B,C removes C.
					foreach (TBarItem item in barItems) {
						BarItemResetState barItemResetState = Find(configurationInformation.BarItemsResetValue, item.Name);
						if (barItemResetState == null) {
							remove.Add(item);
						}
					}
					foreach (BarItem item in remove) {
						barItems.Remove((TBarItem)item);
					}
				}
			} finally {
				// Enable barItems layout on bar layout
				bar.DisableLayout = false;
				// Layout bar
				bar.PerformLayout();
			}
		}
	}

}
