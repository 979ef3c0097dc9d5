namespace DorteRix.Controls.Bars
{
    using System.Collections;

    //
    // CONFIGURATION INFORMATION CLASS
    //
    public class ConfigurationInformation
    {
        //
        // CLASS MEMBER DECLARATIONS
        //
        #region Class Member Declarations

        // PVersion - String
        // Holds the version of DorteRix that was current when the configuration of the controls
        // was last saved.
        private string pVersion;

        // PBarItemsResetValue - ArrayList
        // Holds the item indecies of <Bar> items that have been reset.
        private ArrayList pBarItemsResetValue;

        /// <summary>
        /// Holds references to the items in configuration info for custom xml.
        /// </summary>
        private ArrayList pItems;
        #endregion

        //
        // CONSTRUCTOR
        //
        #region Constructor
        public ConfigurationInformation()
        {
            // Items is created empty, but the setter can replace it, null included.
            pItems = new ArrayList();
        }
        #endregion
        //
        // PROPERTIES
        //
        #region Version Property
        public string Version
        {
            get
            {
                return pVersion;
            }
            set
            {
                pVersion = value;
            }
        }
        #endregion

        #region BarResetValue Property
        /// <summary>
        /// Left null unless a value is assigned; only Items is created in the constructor.
        /// </summary>
        public ArrayList BarItemsResetValue
        {
            get
            {
                return pBarItemsResetValue;
            }
            set
            {
                pBarItemsResetValue = value;
            }
        }
        #endregion

        public ArrayList Items
        {
            get
            {
                return pItems;
            }
            set
            {
                pItems = value;
            }
        }
    }
}
