/*
 * Reflection helpers that read and write properties by name. The setters accept a dotted path and
 * walk the intermediate properties to reach the target object. They convert the value to the
 * property's type through UtilityDataConversion and assign only when it differs from the current
 * value. The design-time variant assigns through the TypeDescriptor property descriptor, the other
 * through PropertyInfo. The getters take a single name, not a path.
 */
using System;
using System.ComponentModel;
using System.Reflection;

namespace DorteRix.Controls.Bars {

	internal class PropertyUtilities {
		public static void SetDesignTimePropertyValue(object component, string name, object newValue) {
			SetPropertyValueHelper(true, component, name, newValue);
		}
		public static void SetPropertyValue(object component, string name, object value) {
			SetPropertyValueHelper(false, component, name, value);
		}
		private static void SetPropertyValueHelper(bool designTime, object component, string name, object newValue) {
			// For "Font.Size", Font is read from the component and Size is then set on that
			// object; any undefined segment throws ApplicationException.
			string[] nameStack = name.Split('.');
			object currentObject = component;
			for (int i = 0; i < nameStack.Length; ++i) {
				string n = nameStack[i];
				PropertyInfo pi = currentObject.GetType().GetProperty(n);
				if (pi == null) {
					throw new System.ApplicationException(string.Format("The property '{0}' is undefined for a '{1}'.", n, currentObject.GetType().Name));
				}
				if (i == nameStack.Length - 1) {
					object existingValue = pi.GetValue(currentObject, null);
					object convertedValue = UtilityDataConversion.ConvertValue(pi.PropertyType, newValue);
					// The assignment happens for null to a value and for a value to a different
					// value, including null, via Equals; null to null is skipped.
					if ((existingValue == null && convertedValue != null) || ((existingValue != null) && (!existingValue.Equals(convertedValue)))) {
						if (designTime) {
							PropertyDescriptor theDescriptor = TypeDescriptor.GetProperties(currentObject).Find(n, false);
							theDescriptor.SetValue(currentObject, convertedValue);
						} else {
							pi.SetValue(currentObject, convertedValue, null);
						}
					}
				} else {
					// If an intermediate property returns null, the next segment's GetType call
					// throws NullReferenceException.
					currentObject = pi.GetValue(currentObject, null);
				}
			}
		}
		public static object GetPropertyValue(object component, string name, object defaultValue) {
			// defaultValue is returned only when the property does not exist; an existing property
			// that holds null yields null.
			PropertyInfo pi = component.GetType().GetProperty(name);
			if (pi != null) {
				return pi.GetValue(component, null);
			}
			return defaultValue;
		}
		public static object GetDefaultValue(object component, string name) {
			object result = null;
			PropertyInfo pi = component.GetType().GetProperty(name);
			if (pi != null) {
				// Inherited attributes count and only the first is used; a missing attribute or
				// missing property throws ApplicationException.
				object[] attribs = pi.GetCustomAttributes(typeof(DefaultValueAttribute), true);
				if (attribs.Length > 0) {
					result = ((DefaultValueAttribute)(attribs[0])).Value;
				} else {
					throw new System.ApplicationException(string.Format("The object of type '{0}' does not have a DefaultValueAttribute on the property '{1}'", component.GetType().Name, name));
				}
			} else {
				throw new System.ApplicationException(string.Format("The object of type '{0}' does not have a property '{1}'", component.GetType().Name, name));
			}
			return result;
		}
	}

}
