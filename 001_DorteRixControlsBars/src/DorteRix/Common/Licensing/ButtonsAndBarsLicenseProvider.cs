using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.IO;


namespace DorteRix.Common.Licensing
{
    /// <summary>
    /// The licence provider of the licensed controls of the bars library.
    /// </summary>
    /// <remarks>
    /// <para>
    /// The key of a licensed type is kept where .NET keeps the keys of licensed components:
    /// </para>
    /// <list type="bullet">
    /// <item>at design time in the file &lt;full type name&gt;.lic beside the assembly of the type
    /// (as with <see cref="LicFileLicenseProvider"/>); an accepted key is saved in the context so
    /// that it is compiled into the application's licences;</item>
    /// <item>at run time in the licences saved with the application, read through
    /// <see cref="LicenseContext.GetSavedLicenseKey"/>.</item>
    /// </list>
    /// <para>
    /// A licence is granted only when <see cref="LicenseCore.CreateLicense"/> accepts the key;
    /// otherwise <see cref="GetLicense"/> returns null and
    /// <see cref="LicenseManager.Validate(Type, object)"/> throws a <see cref="LicenseException"/>.
    /// </para>
    /// </remarks>
    internal class ButtonsAndBarsLicenseProvider : LicenseProvider
    {
        #region Constructors

        /// <summary>
        /// Created by <see cref="LicenseManager"/> through <see cref="LicenseProviderAttribute"/>.
        /// </summary>
        public ButtonsAndBarsLicenseProvider()
        {
        }

        #endregion

        #region LicenseProvider Overrides

        /// <summary>
        /// Gets the licence for a licensed type.
        /// </summary>
        /// <param name="context">The context the licence is asked for in</param>
        /// <param name="type">The licensed type</param>
        /// <param name="instance">The instance being licensed; not used</param>
        /// <param name="allowExceptions">Not used: a refused key always gives null</param>
        /// <returns>A <see cref="DorteRixLicense"/>, or null when no valid key is found</returns>
        public override License GetLicense(LicenseContext context, Type type, object instance, bool allowExceptions)
        {
            if (context == null || type == null)
                return null;

            string key;
            if (context.UsageMode == LicenseUsageMode.Designtime)
                key = ReadLicenseFile(context, type);
            else
                key = context.GetSavedLicenseKey(type, null);

            DorteRixLicense license = LicenseCore.CreateLicense(key, type);
            if (license != null && context.UsageMode == LicenseUsageMode.Designtime)
                context.SetSavedLicenseKey(type, key);

            return license;
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Reads the first line of the licence file of a type.
        /// </summary>
        /// <returns>The key, or null when there is no licence file</returns>
        private static string ReadLicenseFile(LicenseContext context, Type type)
        {
            string modulePath = null;

            // The designer may load a shadow copy of the assembly; its type resolution service
            // knows where the assembly itself is.
            ITypeResolutionService resolver = context.GetService(typeof(ITypeResolutionService)) as ITypeResolutionService;
            if (resolver != null)
                modulePath = resolver.GetPathOfAssembly(type.Assembly.GetName());
            if (String.IsNullOrEmpty(modulePath))
                modulePath = type.Module.FullyQualifiedName;

            string licenseFile = Path.Combine(Path.GetDirectoryName(modulePath), type.FullName + ".lic");
            if (!File.Exists(licenseFile))
                return null;

            using (StreamReader reader = new StreamReader(licenseFile))
            {
                return reader.ReadLine();
            }
        }

        #endregion
    }
}
