using System;
using System.ComponentModel;


namespace DorteRix.Common.Licensing
{
    /// <summary>
    /// The licence provided for certain components in the DorteRix set
    /// </summary>
    /// <remarks>
    /// <para>
    /// DorteRixLicense is provided as opposed to using the System.ComponentModel.License
    /// licence because this class provides the following information that is 
    /// based on the contents of a license key:
    /// <list type="">
    /// <item>Trial - whether the licence is in trial mode or release mode</item>
    /// <item>ProductCode - the product code this license is valid for</item>
    /// <item>ReleaseDate - the release date this licence key is valid for</item>
    /// <item>TrailDays - the remaining number of days this licence will be valid</item>
    /// </list> </para>
    /// </remarks>
    internal class DorteRixLicense : License
    {
        private string pKey;
        private bool pTrial;
        private string pProductCode;
        private string pReleaseDate;
        private string pIdentifier;

        public override string LicenseKey
        {
            get 
            {
                return pKey;
            }
        }

        /// <summary>
        /// Is this a trial version?
        /// </summary>
        public bool IsTrial
        {
            get
            {
                return pTrial;
            }
        }
        /// <summary>
        /// The remaining number of days under which this license is issued.
        /// </summary>
        /// <remarks>
        /// This number is calculated from the product code and the release date
        /// stored in the key. A non-trial licence returns 0.
        /// </remarks>
        public int TrailDays
        {
            get
            {
                // Only trial keys have a day count; release keys always report 0.
                if (IsTrial)
                    return LicenseCore.GetTrailDays(this.ProductCode, this.ReleaseDate);
                else
                    return 0;
            }
        }

        
        /// <summary>
        /// The product code read from the license key.
        /// </summary>
        public string ProductCode
        {
            get
            {
                return pProductCode;
            }
        }

        /// <summary>
        /// The release date of the version of software covered by this 
        /// license.
        /// </summary>
        public string ReleaseDate
        {
            get
            {
                return pReleaseDate;
            }
        }
        

        public string Identifier
        {
            get
            {
                return pIdentifier;
            }
        }

        #region Constructors

        /// <summary>
        /// Constructor that creates an DorteRixLicense object from a license key.
        /// </summary>
        /// <param name="nKey">The license key</param>
        public DorteRixLicense(string nKey)
        {
            pKey = nKey;
            // Key layout: the first character 'R' marks a release key and any other character a
            // trial. Characters 1-12 hold the product code, 13-18 the release date and 19-23 the
            // identifier, each trimmed. Keys shorter than 24 characters, empty or null make this
            // constructor throw.
            pTrial = !(nKey[0] == 'R');
            pProductCode = nKey.Substring(1, 12).Trim();
            pReleaseDate = nKey.Substring(13, 6).Trim();
            pIdentifier = nKey.Substring(19, 5).Trim();
        }

        /// <summary>
        /// Creates a non-trial licence with an empty key.
        /// </summary>
        public DorteRixLicense()
        {
            // Identifier is not set here, so it stays null rather than empty.
            pTrial = false;
            pKey = String.Empty;
            pProductCode = String.Empty;
            pReleaseDate = String.Empty;
        }

        #endregion

        #region License Overrides

        /// <summary>
        /// No action
        /// </summary>
        public override void Dispose()
        {
            
        }

        #endregion
    }
}
