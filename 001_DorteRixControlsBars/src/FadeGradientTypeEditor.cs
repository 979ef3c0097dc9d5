using System;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using System.ComponentModel;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// This editor shows a drop-down control for choosing a BackgroundFadeGradient value in the
    /// property grid.
    /// </summary>
    class FadeGradientTypeEditor : UITypeEditor
    {
        #region Editing

        /// <summary>
        /// Default constructor.
        /// </summary>
        public FadeGradientTypeEditor()
        {
        }

        /// <summary>
        /// Gets the EditStyle used by the EditValue method.
        /// </summary>
        /// <param name="context">Context description.</param>
        /// <returns>Enumeration with value WindowsFormsEditorStyle.DropDown.</returns>
        public override System.Drawing.Design.UITypeEditorEditStyle GetEditStyle(System.ComponentModel.ITypeDescriptorContext context)
        {
            // Specify drop down box
            return System.Drawing.Design.UITypeEditorEditStyle.DropDown;
        }
        
        /// <summary>
        /// Edits the specified object's value using the editor style indicated by GetEditStyle.
        /// </summary>
        /// <param name="context">Context description.</param>
        /// <param name="provider">Service provider for the object.</param>
        /// <param name="value">Current value of the object.</param>
        /// <returns>The new value of the object.</returns>
        public override object EditValue(ITypeDescriptorContext context, System.IServiceProvider provider, object value)
        {
            // The provider must supply the editor service, since the result is used without a null
            // check.
            IWindowsFormsEditorService iEdSvc;
            // Get the editor service
            iEdSvc = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));

            // Set default option
            BackgroundFadeGradient currentValue = BackgroundFadeGradient.Normal;

            // Was a value already defined ?
            if (value != null)
            {
                // Capture current setting
                currentValue = (BackgroundFadeGradient)value;
            }

            // Create the fade gradient editor control for this type
            FadeGradientTypeEditorControl fadeGradientTypeControl = new FadeGradientTypeEditorControl(iEdSvc, currentValue); 

            // Show it
            iEdSvc.DropDownControl(fadeGradientTypeControl);

            // Return selection
            return fadeGradientTypeControl.BackgroundFadeGradient;
        }

        #endregion
    }
}
