using System;
using System.Globalization;


namespace DorteRix.Common.Licensing
{
    /// <summary>
    /// The checks shared by the licence provider and <see cref="DorteRixLicense"/>.
    /// </summary>
    /// <remarks>
    /// A key is accepted only when it has the layout <see cref="DorteRixLicense"/> reads, names
    /// the product code and release date of the licensed type and, for a trial key, still has
    /// trial days left.
    /// </remarks>
    internal static class LicenseCore
    {
        #region Constants

        /// <summary>
        /// Number of characters <see cref="DorteRixLicense"/> reads from a key.
        /// </summary>
        public const int KeyLength = 24;

        /// <summary>
        /// Length of a trial in days, counted from the release date of the product.
        /// </summary>
        public const int TrialPeriod = 30;

        /// <summary>
        /// Format of the release date in a key and in <see cref="ProductInformationAttribute"/>.
        /// </summary>
        private const string ReleaseDateFormat = "yyMMdd";

        #endregion

        #region Methods

        /// <summary>
        /// The remaining number of trial days for a product release.
        /// </summary>
        /// <param name="productCode">The product code the trial is for</param>
        /// <param name="releaseDate">The release date (yyMMdd) the trial period starts on</param>
        /// <returns>
        /// The days left of <see cref="TrialPeriod"/> counted from the release date; 0 once the
        /// period is over, or when the product code is empty or the date cannot be read. A date
        /// after today still gives no more than <see cref="TrialPeriod"/>.
        /// </returns>
        public static int GetTrailDays(string productCode, string releaseDate)
        {
            DateTime released;

            if (String.IsNullOrEmpty(productCode))
                return 0;
            if (!DateTime.TryParseExact(releaseDate, ReleaseDateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, out released))
                return 0;

            int days = TrialPeriod - (DateTime.Today - released.Date).Days;
            return Math.Max(0, Math.Min(TrialPeriod, days));
        }

        /// <summary>
        /// Creates the licence a key grants for a licensed type.
        /// </summary>
        /// <param name="key">The licence key; may be null</param>
        /// <param name="type">The licensed type, carrying a <see cref="ProductInformationAttribute"/></param>
        /// <returns>The licence, or null when the key does not grant one for the type</returns>
        public static DorteRixLicense CreateLicense(string key, Type type)
        {
            if (key == null || key.Length < KeyLength || type == null)
                return null;

            ProductInformationAttribute productInformation =
                Attribute.GetCustomAttribute(type, typeof(ProductInformationAttribute), false) as ProductInformationAttribute;
            if (productInformation == null)
                return null;

            DorteRixLicense license = new DorteRixLicense(key);
            if (license.ProductCode != productInformation.ProductCode || license.ReleaseDate != productInformation.ReleaseDate)
                return null;
            // A trial key is honoured only while its trial days last.
            if (license.IsTrial && license.TrailDays <= 0)
                return null;

            return license;
        }

        #endregion
    }
}
