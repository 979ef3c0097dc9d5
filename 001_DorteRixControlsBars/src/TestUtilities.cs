/*
 * Helpers for tests that drive real forms: pixel-by-pixel bitmap and ARGB colour comparison,
 * bitmap filling, waiting while the message loop keeps running, showing a form on top, and reading
 * or writing fields by reflection.
 */
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using System.Reflection;

namespace DorteRix.Controls.Bars
{
	internal class TestUtilities
	{
		public static bool AreEqual(Bitmap bitmap1, Bitmap bitmap2)
		{
			if (bitmap1.Width != bitmap2.Width)
			{
				return false;
			}

			if (bitmap1.Height != bitmap2.Height)
			{
				return false;
			}


			for (int y = 0; y < bitmap1.Height; y++)
			{
				for (int x = 0; x < bitmap1.Width; x++)
				{
					if (bitmap1.GetPixel(x, y) != bitmap2.GetPixel(x, y))
					{
						return false;
					}
				}
			}


			return true;
		}

		/// <summary>
		/// Compares only the ARGB channels; Color's == operator also looks at the colour's name.
		/// </summary>
		public static bool AreEqual(Color color1, Color color2)
		{
			return color1.A == color2.A && color1.R == color2.R && color1.G == color2.G && color1.B == color2.B;
		}


		public static void InitialiseBitmap(Bitmap bitmap, Color color)
		{
			for (int y = 0; y < bitmap.Height; y++)
			{
				for (int x = 0; x < bitmap.Width; x++)
				{
					bitmap.SetPixel(x, y, color);
				}
			}

			bitmap.SetPixel(0, 0, Color.FromArgb(1, 2, 3));
		}

		public static void Wait(int seconds)
		{
			// Sleeps in 100 ms slices, ten per second, and pumps messages after each so forms keep
			// painting and handling input.
			for (int loop = 0; loop < 10 * seconds ; loop++)
			{
               System.Threading.Thread.Sleep(100);
				Application.DoEvents();
               
			}

		}

		public static void ShowForm(Form form)
		{
			form.TopMost = true;
			form.Show();
			form.Activate();
		}

		public static void SetField(object instance, string fieldName, object value)
		{

			// Looks on the runtime type, public or not. An unknown name makes GetField return
			// null, and SetValue then throws NullReferenceException.
			FieldInfo field = instance.GetType().GetField(fieldName, BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static | BindingFlags.NonPublic);
			field.SetValue(instance, value);
		}

		public static object GetField(object instance, string fieldName)
		{
			FieldInfo field = instance.GetType().GetField(fieldName, BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static | BindingFlags.NonPublic|BindingFlags.FlattenHierarchy);

			return field.GetValue(instance);
		}


	}
}
