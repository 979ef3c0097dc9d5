/*
 * Design-time drop-down editor that lets an Image property be picked from an ImageSelector
 * control. The selector and the editor service sit in static fields, so every editor instance
 * shares them. EditValue stores the service, opens the drop-down and blocks; the selector's
 * ImageSelected event closes the drop-down and clears the service field, and EditValue reads that
 * cleared field as the sign that an image was chosen.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using System.ComponentModel.Design;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.InteropServices;

#region DorteRix.Controls.Bars
namespace DorteRix.Controls.Bars
{
   internal class ImageArrayUITypeEditor : UITypeEditor
   {
      private static IWindowsFormsEditorService pControlService;
      private static ImageSelector pImageSelector;
      [DllImport("shell32.dll")]
      private static extern IntPtr ExtractIcon(IntPtr hInst, string lpszExeFileName, int nIconIndex);

      /// <summary>
      /// Builds the one selector for all instances and wires its event once; a failure here is
      /// handed to ExceptionHandler.Process instead of escaping the type initialiser.
      /// </summary>
      static ImageArrayUITypeEditor()
      {
         try
         {
            pImageSelector = new ImageSelector();
            pImageSelector.ImageSelected += new EventHandler(ImageSelected);
         }
         catch (Exception ex)
         {
            ExceptionHandler.Process(ex);
         }
      }

      public ImageArrayUITypeEditor()
      {
         // Clears the shared static field, including a service stored through another instance.
         pControlService = null;
      }

      public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
      {
         // Only properties typed exactly as Image get the drop-down; a null context or any other
         // type falls back to the base style.
         if (context != null && context.PropertyDescriptor.PropertyType == typeof(Image))
         {
            return UITypeEditorEditStyle.DropDown;
         }

         return base.GetEditStyle(context);
      }

      public override Object EditValue(ITypeDescriptorContext context, IServiceProvider provider, Object value)
      {
         if (context != null && context.Instance != null && provider != null)
         {
            pControlService = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
            if (pControlService != null)
            {
               // DropDownControl blocks until the drop-down closes, so the image is read after the
               // user picks; a dismissed drop-down keeps the current value.
               pControlService.DropDownControl(pImageSelector);
               // The field is null here only if ImageSelected ran while the drop-down was open.
               if (pControlService == null)
               {
                  value = pImageSelector.Image;
               }
               pControlService = null;
            }
         }

         return value;
      }

      private static void ImageSelected(Object nSender, EventArgs nArgs)
      {
         if (pControlService != null)
         {
            pControlService.CloseDropDown();
            pControlService = null;
         }
      }
   }
}
#endregion
