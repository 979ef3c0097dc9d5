using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Drawing;
using System.Drawing.Design;
using System.Globalization;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Xunit;

namespace DorteRix.Controls.Bars.Tests
{
   /// <summary>
   /// The designer type converters: brush and pen definitions written as constructor calls and
   /// rebuilt from grid values, the item image index and key shown as text, and the predefined
   /// image drop-down.
   /// </summary>
   public class ConverterTests
   {
      #region Helpers

      /// <summary>
      /// A designer context for one property of one instance.
      /// </summary>
      private class Context : ITypeDescriptorContext
      {
         private readonly object pInstance;
         private readonly PropertyDescriptor pProperty;

         public Context(object instance, string propertyName)
         {
            pInstance = instance;
            pProperty = instance == null ? null : TypeDescriptor.GetProperties(instance)[propertyName];
         }

         public IContainer Container { get { return null; } }
         public object Instance { get { return pInstance; } }
         public PropertyDescriptor PropertyDescriptor { get { return pProperty; } }
         public bool OnComponentChanging() { return true; }
         public void OnComponentChanged() { }
         public object GetService(Type serviceType) { return null; }
      }

      /// <summary>
      /// An editor service whose drop-down closes at once, as when the user dismisses it.
      /// </summary>
      private class DismissedDropDown : IServiceProvider, IWindowsFormsEditorService
      {
         public object GetService(Type serviceType) { return serviceType == typeof(IWindowsFormsEditorService) ? this : null; }
         public void CloseDropDown() { }
         public void DropDownControl(Control control) { }
         public DialogResult ShowDialog(Form dialog) { return DialogResult.Cancel; }
      }

      private static object[] Values(BrushDefinition b)
      {
         return new object[] { b.BrushStyle, b.Color, b.ColorOpacity, b.FadeColor, b.FadeColorOpacity, b.FadeDirection,
                               b.HotColor, b.HotColorOpacity, b.HotFadeColor, b.HotFadeColorOpacity };
      }

      #endregion

      #region BrushDefinitionTypeConverter

      [Fact]
      public void BrushDefinitionRoundTripsThroughInstanceDescriptor()
      {
         // Every colour and every opacity differs, so a swapped constructor argument shows.
         BrushDefinition original = new BrushDefinition(BrushStyle.Vista, Color.Red, 11, Color.Blue, 22, FadeDirection.SW,
                                                        Color.Green, 33, Color.Yellow, 44);
         TypeConverter converter = TypeDescriptor.GetConverter(original);

         Assert.True(converter.CanConvertTo(null, typeof(InstanceDescriptor)));
         InstanceDescriptor descriptor = (InstanceDescriptor)converter.ConvertTo(original, typeof(InstanceDescriptor));
         BrushDefinition copy = (BrushDefinition)converter.ConvertFrom(descriptor);

         Assert.NotSame(original, copy);
         Assert.Equal(Values(original), Values(copy));
         // The grid shows the collapsed brush as blank text; a value that is no brush gives null.
         Assert.Equal("", converter.ConvertTo(original, typeof(string)));
         Assert.Null(converter.ConvertTo(null, CultureInfo.InvariantCulture, "text", typeof(InstanceDescriptor)));
      }

      [Fact]
      public void BrushDefinitionCreateInstanceUsesGridValuesOrFallsBackToDefault()
      {
         TypeConverter converter = TypeDescriptor.GetConverter(typeof(BrushDefinition));
         Hashtable values = new Hashtable();
         values["BrushStyle"] = BrushStyle.Edge;
         values["Color"] = Color.Red;
         values["ColorOpacity"] = 11;
         values["FadeColor"] = Color.Blue;
         values["FadeColorOpacity"] = 22;
         values["FadeDirection"] = FadeDirection.W;
         values["HotColor"] = Color.Green;
         values["HotColorOpacity"] = 33;
         values["HotFadeColor"] = Color.Yellow;
         values["HotFadeColorOpacity"] = 44;

         Assert.True(converter.GetCreateInstanceSupported(null));
         BrushDefinition created = (BrushDefinition)converter.CreateInstance(null, values);
         Assert.Equal(new object[] { BrushStyle.Edge, Color.Red, 11, Color.Blue, 22, FadeDirection.W, Color.Green, 33, Color.Yellow, 44 },
                      Values(created));

         // A missing value is reported and a default brush comes back instead.
         values.Remove("HotFadeColorOpacity");
         BrushDefinition fallback = null;
         Assert.Single(ExceptionReports.CloseDuring(() => fallback = (BrushDefinition)converter.CreateInstance(null, values)));
         Assert.Equal(new object[] { BrushStyle.Solid, Color.Empty, 255, Color.Empty, 255, FadeDirection.N, Color.Empty, 255, Color.Empty, 255 },
                      Values(fallback));
      }

      #endregion

      #region PenDefinitionTypeConverter

      [Fact]
      public void PenDefinitionRoundTripsAndIsRebuiltFromGridValues()
      {
         PenDefinition original = new PenDefinition(Color.Red, 77);
         TypeConverter converter = TypeDescriptor.GetConverter(original);

         InstanceDescriptor descriptor = (InstanceDescriptor)converter.ConvertTo(original, typeof(InstanceDescriptor));
         PenDefinition copy = (PenDefinition)converter.ConvertFrom(descriptor);
         Assert.Equal(Color.Red, copy.Color);
         Assert.Equal(77, copy.Opacity);
         Assert.Equal("", converter.ConvertTo(original, typeof(string)));

         // Grid values go through the setters, so the opacity is clipped.
         Hashtable values = new Hashtable();
         values["Color"] = Color.Blue;
         values["Opacity"] = 300;
         PenDefinition created = (PenDefinition)converter.CreateInstance(null, values);
         Assert.Equal(Color.Blue, created.Color);
         Assert.Equal(255, created.Opacity);

         // A value of the wrong type is reported; the pen keeps what was set before it.
         values["Color"] = Color.Green;
         values["Opacity"] = "half";
         PenDefinition partial = null;
         Assert.Single(ExceptionReports.CloseDuring(() => partial = (PenDefinition)converter.CreateInstance(null, values)));
         Assert.Equal(Color.Green, partial.Color);
         Assert.Equal(255, partial.Opacity);
      }

      #endregion

      #region Image index and key converters

      [Fact]
      public void ImageIndexIsShownAsNumberOrNone()
      {
         BarItemImageIndexConverter converter = new BarItemImageIndexConverter();

         Assert.Equal(-1, converter.ConvertFrom("(none)"));
         Assert.Equal(-1, converter.ConvertFrom(""));
         Assert.Equal(3, converter.ConvertFrom("3"));
         Assert.Throws<FormatException>(() => converter.ConvertFrom("three"));

         // Every negative index is "(none)", not only -1.
         Assert.Equal("(none)", converter.ConvertTo(-7, typeof(string)));
         Assert.Equal("3", converter.ConvertTo(3, typeof(string)));
      }

      [Fact]
      public void ImageKeyIsShownAsKeyOrNone()
      {
         BarItemImageKeyConverter converter = new BarItemImageKeyConverter();

         Assert.Equal("", converter.ConvertFrom("(none)"));
         Assert.Equal("", converter.ConvertFrom(null));
         Assert.Equal("open", converter.ConvertFrom("open"));

         Assert.Equal("(none)", converter.ConvertTo("", typeof(string)));
         Assert.Equal("open", converter.ConvertTo("open", typeof(string)));
      }

      /// <summary>
      /// Without a Bar parent there is no image list, so only "no image" is offered. A Parent
      /// that is not typed Bar does not count, even when it has an image list.
      /// </summary>
      [Fact]
      public void ImageChoicesWithoutABarParentOfferOnlyNone()
      {
         BarItemImageIndexConverter indexConverter = new BarItemImageIndexConverter();
         BarItemImageKeyConverter keyConverter = new BarItemImageKeyConverter();

         using (ImageList images = new ImageList())
         using (TreeView tree = new TreeView())
         using (Label label = new Label())
         {
            images.Images.Add("a", new Bitmap(16, 16));
            tree.ImageList = images;
            tree.Controls.Add(label);

            foreach (object item in new object[] { new SideBarItem(), new TaskBarItem(), new ButtonBarButton(), label })
            {
               ArrayList indices = null;
               ArrayList keys = null;
               // No error may be reported on the way, as one would be if the parent were read.
               Assert.Empty(ExceptionReports.CloseDuring(() =>
               {
                  indices = new ArrayList(indexConverter.GetStandardValues(new Context(item, "ImageIndex")));
                  keys = new ArrayList(keyConverter.GetStandardValues(new Context(item, "ImageKey")));
               }));
               Assert.Equal(new object[] { -1 }, indices.ToArray());
               Assert.Equal(new object[] { "" }, keys.ToArray());
            }
         }
      }

      #endregion

      #region Predefined image editor

      /// <summary>
      /// The selector reports its missing image folders here, which does not touch the value.
      /// </summary>
      [Fact]
      public void DismissedImageDropDownKeepsThePredefinedImage()
      {
         ImageSource source = new ImageSource();
         source.Predefined = new Bitmap(1, 1);
         object value = null;

         ExceptionReports.CloseDuring(() =>
         {
            UITypeEditor editor = (UITypeEditor)TypeDescriptor.GetProperties(source)["Predefined"].GetEditor(typeof(UITypeEditor));
            value = editor.EditValue(new Context(source, "Predefined"), new DismissedDropDown(), source.Predefined);
         });

         Assert.Same(source.Predefined, value);
      }

      #endregion
   }
}
