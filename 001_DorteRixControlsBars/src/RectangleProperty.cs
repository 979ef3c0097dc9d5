/*
 * Wraps one rectangle property of a control, together with a paired image property and an optional
 * lock flag, all found by name through reflection. Reads and writes go straight to the property.
 * The exception is SetWatermarkBounds, which also passes the new value through the component's
 * property descriptor.
 */
using System.Drawing;
using System.Windows.Forms;
using System.Reflection;
using System.ComponentModel;

namespace DorteRix.Controls.Bars
{
	internal class RectangleProperty
	{
		private Control pControl;
		private PropertyInfo pRectanglePropertyInfo;
		private PropertyInfo pImagePropertyInfo;

		private PropertyInfo pLockImagePropertyInfo;

		private PropertyDescriptor pPropertyDescriptor;

		// Properties...
		#region Properties...

		public Rectangle Value
		{
			get { return (Rectangle)pRectanglePropertyInfo.GetValue(pControl, null); }
			set
			{
				// After the reflection write, the control is refreshed so the new rectangle is
				// repainted at once.
				pRectanglePropertyInfo.SetValue(pControl, value, null);
				pControl.Refresh();
			}
		}

		public bool Locked
		{
			// Returns false when there is no lock property, and setting does nothing in that case.
			get { return ((pLockImagePropertyInfo != null) && ((bool)pLockImagePropertyInfo.GetValue(Control, null))); }
			set { if (pLockImagePropertyInfo != null) pLockImagePropertyInfo.SetValue(Control, value, null); }
		}

		public PropertyDescriptor PropertyDescriptor { get { return pPropertyDescriptor; } }

		public Control Control { get { return pControl; } }

		public Image Image { get { return (Image)pImagePropertyInfo.GetValue(pControl, null); } }

		#endregion

		// Constructor...
		#region Constructor...

		public RectangleProperty(Control control, string imagePropertyName, string rectanglePropertyName, string lockImagePropertyName)
		{
			pControl = control;
			pRectanglePropertyInfo = control.GetType().GetProperty(rectanglePropertyName);
			pImagePropertyInfo = control.GetType().GetProperty(imagePropertyName);

			// An empty name means there is no lock flag. A non-empty name is also searched among
			// non-public instance properties.
			if (lockImagePropertyName != "")
			{
				pLockImagePropertyInfo = control.GetType().GetProperty(lockImagePropertyName,
					BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public);
			}

			pPropertyDescriptor = TypeDescriptor.GetProperties(control).Find(rectanglePropertyName, false);
		}

		#endregion

		// Methods...
		#region Methods...

		public void SetWatermarkBounds(Rectangle originalBounds, Rectangle newBounds)
		{
			// The original bounds are written back directly first, so the descriptor write that
			// follows sees them as the previous value when it applies newBounds. Layout then runs
			// once for the result.
			pRectanglePropertyInfo.SetValue(pControl, originalBounds, null);
			pPropertyDescriptor.SetValue(pControl, newBounds);

			pControl.PerformLayout();
		}

		#endregion
	}
}
