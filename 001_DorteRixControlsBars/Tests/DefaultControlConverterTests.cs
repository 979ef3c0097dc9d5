using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using Xunit;

namespace DorteRix.Controls.Bars.Tests
{
   /// <summary>
   /// The default-control converter works on any control as its instance, so a plain panel
   /// stands in for the licensed one.
   /// </summary>
   public class DefaultControlConverterTests
   {
      private class Context : ITypeDescriptorContext
      {
         private readonly object pInstance;

         public Context(object instance)
         {
            pInstance = instance;
         }

         public IContainer Container { get { return null; } }
         public object Instance { get { return pInstance; } }
         public PropertyDescriptor PropertyDescriptor { get { return null; } }
         public bool OnComponentChanging() { return true; }
         public void OnComponentChanged() { }
         public object GetService(Type serviceType) { return null; }
      }

      [Fact]
      public void DefaultControlIsPickedByNameFromNamedDescendants()
      {
         CollapsingGroupPanelDefaultControlTypeConverter converter = new CollapsingGroupPanelDefaultControlTypeConverter();

         using (Panel host = new Panel())
         {
            // An unnamed panel holding "c" and a first "b", then "a" and a second "b" at the top.
            Panel unnamed = new Panel();
            TextBox c = new TextBox { Name = "c" };
            Label innerB = new Label { Name = "b" };
            unnamed.Controls.Add(c);
            unnamed.Controls.Add(innerB);
            Button a = new Button { Name = "a" };
            Label outerB = new Label { Name = "b" };
            host.Controls.Add(unnamed);
            host.Controls.Add(a);
            host.Controls.Add(outerB);
            Context context = new Context(host);

            // The search goes depth first, so the "b" inside the unnamed panel wins.
            Assert.Same(innerB, converter.ConvertFrom(context, null, "b"));
            Assert.Null(converter.ConvertFrom(context, null, "d"));
            Assert.Null(converter.ConvertFrom(context, null, ""));

            Assert.Equal("a", converter.ConvertTo(context, null, a, typeof(string)));
            Assert.Equal("", converter.ConvertTo(context, null, null, typeof(string)));

            // The choices leave out the unnamed panel but not its children, sorted by name.
            ArrayList choices = new ArrayList(converter.GetStandardValues(context));
            Assert.Equal(new[] { "a", "b", "b", "c" }, Array.ConvertAll(choices.ToArray(), o => ((Control)o).Name));
            Assert.DoesNotContain(unnamed, choices.ToArray());
         }
      }
   }
}
