/*
 * Loads the parts configurator settings and exposes them as mostly read-only properties. The
 * constructor first reads configuration XML, either as plain text from a projects folder or by
 * decrypting files in the operating folder. It resets every field to defaults and walks the XML
 * tree, letting each element attribute set a matching field. It then overwrites the terminal
 * services settings from the application configuration, and last lays a localized configuration
 * file over the result. Because attributes are applied in document order, a later attribute with
 * the same name replaces an earlier one. GetPathToUnbrandedPartsDatabase builds the parts database
 * path from the terminal services settings.
 */
using System;
using System.Linq;
using System.IO;

using System.Xml.Serialization;
using System.Xml;



using ZALDETIA.CommonLibrary.Constants;

using ZALDETIA.CommonLibrary;

namespace ZALDETIA.PartsConfigurator
{
    public class PartsAppConfig
    {
        #region Private Members
        /// <summary>
        /// Set by either the SqlSeverConnectionString or the SqlServerConnectionString attribute.
        /// It stays null when neither is present.
        /// </summary>
        private string m_sConnectionString = null;
        private bool m_AddPriceAsModifier;
        
        //DiscountAdder
        private bool m_RecalculateDiscounts;
        private string m_sDiscountName;

        private bool m_HidePrice;

        private CutLengthPriceDisplayOption m_CutPriceOpt;

        private bool m_UseTokenFiltering;

        /// <summary>
        /// Defaults to the USERPROFILE environment variable. When the attribute is present it gets
        /// the user name appended, and the application configuration can replace it.
        /// </summary>
        private string m_sTerminalServerDatabaseDirectory;
        private bool bUseSharedAppFolderForTerminalServices;
        private SharedDatabasesForTerminalServices m_eSharedDatabasesForTerminalServices;
        /// <summary>
        /// -1 means no minimum version has been supplied; only the application configuration sets
        /// it after parsing.
        /// </summary>
        private int m_iTerminalServicesSharedPKDatabaseMinimumPKVersion;
        private bool m_BucketDiscounting = false;

        private PartConfiguratorBehaviorType m_PartConfiguratorBehaviorType;

        private string m_sStockUnitDXFSharedDirectory;
        private string m_sStockUnitPPXSharedDirectory;

        private bool m_bReturnAllBrandsIfNoneSpecifiedInSecurity;
        private bool m_bRemovePartsBrowser ;

        private bool m_bEnableBrands = false;

        private string m_sParadigmPlusDatabaseConnectionString;
        private string m_sInventoryConnectionString;

        private bool m_bPartsLineAllowInstallableFlag = false;
        /// <summary>
        /// This default name is kept unless the PartsLineInstallableFlagName attribute replaces it;
        /// SetDefaults does not reset it.
        /// </summary>
        private string m_sPartsLineInstallableFlagName = "Installable";

        private bool m_bPartsLineAllowLaborCharge = false;

        private bool m_bShowCustomerPricing = false;
        private string m_sCustomerPricingFieldName = string.Empty;
        private float m_fCustomerPricingMinValue = 0;
        /// <summary>
        /// The default range 0 to 999999 applies until the CustomerPricingMinValue and
        /// CustomerPricingMaxValue attributes override it.
        /// </summary>
        private float m_fCustomerPricingMaxValue = 999999;

        private string m_sInvalidCustomerPriceMessage = string.Empty;
        
        private bool _alwaysUsePartSelector = false;

        private bool _enableFractionalQuantityParts = false;

        #endregion Private Members

        #region Constructor(s)
        /// <summary>
        /// Loads the parts configuration from the configuration folder.
        /// </summary>
        /// <param name="useProjectsFolder"></param>
        /// <param name="partsOperatingPath"></param>
        /// <param name="centerPointAppConfig"></param>
        public PartsAppConfig(bool useProjectsFolder, string partsOperatingPath, ApplicationConfiguration.clsApplicationConfiguration centerPointAppConfig)
        {
            // Load order matters. The XML is parsed first, which resets every field. Terminal
            // services values from the application configuration then override the XML. The
            // localized file is processed last and overrides only the attributes it contains.
            string sConfig;

            DirectoryInfo configDir = new DirectoryInfo(partsOperatingPath);

            if(useProjectsFolder)
            {                
                // The projects-folder mode reads one fixed plain configuration file under the
                // debug projects directory and skips decryption and localization.
                sConfig = System.IO.File.ReadAllText(  GeneralConstants.DEBUGProjectsDirectory + @"Zaldetia\Configurators\Parts\Configurator\Configurator\configurator.config");                
            }
            else
            {
                CommonLibrary.Security.Encryption myEncryptObj = new CommonLibrary.Security.Encryption();

                System.IO.FileInfo[] encFiles = configDir.GetFiles("*.config.enc");
                System.IO.FileInfo[] xmlFiles = configDir.GetFiles("*.config");

                // Encrypted files named like configurator*.config.enc and plain files named like
                // configuratorIP*.config are each put in order by the shared helper;
                // DecryptAndUpdateIP turns both lists into one XML string.
                sConfig = myEncryptObj.DecryptAndUpdateIP(CommonLibrary.Security.Encryption.GetOrderedConfigFiles(encFiles, "configurator", ".config.enc"), CommonLibrary.Security.Encryption.GetOrderedConfigFiles(xmlFiles, "configuratorIP", ".config"));
            }

            Initialize(sConfig);

            // Without an application configuration, the four terminal services values keep
            // whatever the XML or the defaults set.
            if (centerPointAppConfig != null)
            {
                this.SharedDatabasesForTerminalServices = centerPointAppConfig.SharedDatabasesForTerminalServices;
                this.TerminalServicesSharedPKDatabaseMinimumPKVersion = centerPointAppConfig.TerminalServicesSharedPKDatabaseMinimumPKVersion;
                this.TerminalServerDatabaseDirectory = centerPointAppConfig.TerminalServerDatabaseDirectory;
                this.UseSharedAppFolderForTerminalServices = centerPointAppConfig.UseSharedAppFolderForTerminalServices;
            }

            if (!useProjectsFolder)
            {
                LoadLocalizedConfiguration(configDir);
            }
        }


        #endregion Constructor(s)

        #region Initialization
        private void Initialize(string ConfigXML)
        {
            // Defaults are applied before parsing so that any attribute missing from the XML still
            // has a defined value.
            SetDefaults();

            // An empty configuration string leaves only the defaults in place.
            if (ConfigXML.Length > 0)
            {
                XmlDocument doc = new XmlDocument();
                // With no resolver, external DTDs and entities referenced by the configuration XML
                // are not fetched.
                doc.XmlResolver = null;

                doc.LoadXml(ConfigXML);
                ProcessTree(doc.DocumentElement);
            }
        }


        /// <summary>
        /// Resets only these fields. Several others keep their field initializers instead: the
        /// installable flag name, customer pricing settings, labor charge, part filtering, client
        /// selection, master client, part selector and fractional quantity settings.
        /// </summary>
        private void SetDefaults()
        {
            m_sConnectionString = null;
            m_AddPriceAsModifier = false;
            m_RecalculateDiscounts = false;
            m_sDiscountName = null;
            m_HidePrice = false;
            m_CutPriceOpt = CutLengthPriceDisplayOption.Formula;
            m_UseTokenFiltering = false;
            // When USERPROFILE is unset this is null until an attribute or the application
            // configuration supplies a directory.
            m_sTerminalServerDatabaseDirectory = System.Environment.GetEnvironmentVariable("USERPROFILE");
            
            bUseSharedAppFolderForTerminalServices = false;
            m_eSharedDatabasesForTerminalServices = 0;
            m_iTerminalServicesSharedPKDatabaseMinimumPKVersion = -1;
            m_BucketDiscounting = false;

            m_PartConfiguratorBehaviorType =  PartConfiguratorBehaviorType.Parts;

            m_sStockUnitDXFSharedDirectory = "";
            m_sStockUnitPPXSharedDirectory = "";
            // By default all brands are returned when security names none; the XML can turn this
            // off.
            m_bReturnAllBrandsIfNoneSpecifiedInSecurity = true;
            m_bRemovePartsBrowser = false;
            m_bEnableBrands = false;
            m_sParadigmPlusDatabaseConnectionString = "";
            m_sInventoryConnectionString = "";
            
            // This value is never read from the XML, so every instance reports the same non-stock
            // type name.
            NonStockPartType = "NON STOCK";

            this.UseProductGroupDates = false;
            this.HidePriceInPartSelectorGrid = false;
        }

        /// <summary>
        /// Depth-first walk: the node is handled first, then each child in document order.
        /// Attributes from every element at any depth reach ProcessNode.
        /// </summary>
        private void ProcessTree(XmlNode node)
        {
            //process node data
            if (node != null)
            {
                ProcessNode(node);
            }

            //process children
            if (node.HasChildNodes)
            {
                // Recursing into each child before moving to its next sibling keeps attribute
                // processing in document order.
                node = node.FirstChild;
                while (node != null)
                {
                    ProcessTree(node);
                    node = node.NextSibling;
                }
            }

        }

        /// <summary>
        /// Text, comment and other non-element nodes are ignored. Unknown attribute names fall
        /// through the switch without effect.
        /// </summary>
        private void ProcessNode(XmlNode node)
        {
            if (XmlNodeType.Element == node.NodeType)
            {
                foreach (XmlAttribute attrib in node.Attributes)
                {
                    switch (attrib.Name)
                    {
                        // Both spellings of the attribute write the same connection string field.
                        case "SqlSeverConnectionString":
                            m_sConnectionString = attrib.Value;
                            break;
                        case "SqlServerConnectionString":
                            m_sConnectionString = attrib.Value;
                            break;
                        case "AddPriceAsModifier":
                            // bool.Parse throws FormatException on anything other than true or
                            // false, ignoring case and surrounding white space. Such a value stops
                            // loading for every case that uses Parse.
                            m_AddPriceAsModifier = bool.Parse(attrib.Value);
                            break;
                        case "RecalculateDiscounts":
                            m_RecalculateDiscounts = bool.Parse(attrib.Value);
                            break;
                        case "DiscountName":
                            m_sDiscountName = attrib.Value;
                            break;
                        case "BucketDiscounting":
                            m_BucketDiscounting = bool.Parse(attrib.Value);
                            break;
                        case "HidePrice":
                            m_HidePrice = bool.Parse(attrib.Value);
                            break;
                        case "CutLengthPriceDisplay":
                            // Enum.Parse is case-sensitive here and throws on a name that is not a
                            // CutLengthPriceDisplayOption member.
                            m_CutPriceOpt = (CutLengthPriceDisplayOption)Enum.Parse(typeof(CutLengthPriceDisplayOption), attrib.Value);
                            break;
                        case "UseTokenFiltering":
                            m_UseTokenFiltering = bool.Parse(attrib.Value);
                            break;
                        case "TerminalServerDatabaseDirectory":
                            // An empty attribute keeps the previous directory, which is the
                            // USERPROFILE default or an earlier attribute.
                            if (!attrib.Value.Equals(""))
                            {
                                m_sTerminalServerDatabaseDirectory = attrib.Value;
                                string username = System.Environment.GetEnvironmentVariable("USERNAME");
                                if (username != null && username.Length > 0)
                                    m_sTerminalServerDatabaseDirectory = Path.Combine(m_sTerminalServerDatabaseDirectory, username);

                                //removes the last '\' if the value ends with one. A trailing '\' would not allow the executable to run
                                if (m_sTerminalServerDatabaseDirectory.EndsWith("\\"))
                                    m_sTerminalServerDatabaseDirectory = m_sTerminalServerDatabaseDirectory.Substring(0, m_sTerminalServerDatabaseDirectory.LastIndexOf("\\"));
                            }
                            break;
                        case "UseSharedAppFolderForTerminalServices":
                            this.bUseSharedAppFolderForTerminalServices = bool.Parse(attrib.Value);
                            break;
                        case "ConfiguratorType":
                            {
                                // The match trims spaces and ignores case, so " stockunit "
                                // selects StockUnit; any other text selects Parts.
                                if ( attrib.Value.Trim().ToUpper()  == "STOCKUNIT")
                                    m_PartConfiguratorBehaviorType = PartConfiguratorBehaviorType.StockUnit;
                                else
                                    m_PartConfiguratorBehaviorType = PartConfiguratorBehaviorType.Parts;
                                break;
                            }

                        case "StockUnitDXFSharedDirectory":
                            m_sStockUnitDXFSharedDirectory = attrib.Value;
                            break;
                            
                        case "StockUnitPPXSharedDirectory":
                            m_sStockUnitPPXSharedDirectory = attrib.Value;
                            break;

                        case "ReturnAllBrandsIfNoneSpecifiedInSecurity":
                            m_bReturnAllBrandsIfNoneSpecifiedInSecurity = Boolean.Parse(attrib.Value);
                            break;

                        case "RemovePartsBrowser":
                            m_bRemovePartsBrowser = Boolean.Parse(attrib.Value);
                            break;

                        case "EnableBrands":
                            // TryParse never throws: an unparsable value sets the flag to false
                            // rather than keeping the earlier value.
                            bool.TryParse(attrib.Value, out m_bEnableBrands);
                            break;

                        case "ParadigmPlusConnectionString":
                            m_sParadigmPlusDatabaseConnectionString = attrib.Value;
                            break;
                        case "InventoryConnectionString":
                            m_sInventoryConnectionString = attrib.Value;
                            break;

                        case "PartsLineAllowInstallableFlag"  :
                            bool.TryParse(attrib.Value, out m_bPartsLineAllowInstallableFlag);
                            break;
                        case "PartsLineInstallableFlagName":
                            m_sPartsLineInstallableFlagName = attrib.Value;
                            break;
                        
                        case "PartsLineAllowLaborCharge":
                            bool.TryParse(attrib.Value, out m_bPartsLineAllowLaborCharge);
                            break; 
                        
                        case "ShowCustomerPricing":
                            bool.TryParse(attrib.Value, out m_bShowCustomerPricing);
                            break;
                        
                        case "CustomerPricingFieldName":
                            m_sCustomerPricingFieldName = attrib.Value;
                            break;
                        
                        case "CustomerPricingMinValue":
                            // On failure float.TryParse writes 0, so a malformed value replaces
                            // the default bound with 0. For the maximum this gives the range 0 to
                            // 0.
                            float.TryParse(attrib.Value, out m_fCustomerPricingMinValue);
                            break;
                        
                        case "CustomerPricingMaxValue":
                            float.TryParse(attrib.Value, out m_fCustomerPricingMaxValue);
                            break; 

                        case "InvalidCustomerPriceMessage":
                            m_sInvalidCustomerPriceMessage = attrib.Value; 
                            break;
                        
                        case "UsePartFiltering":
                            bool bUsePartFiltering;
                            // An unparsable value turns part filtering off instead of throwing.
                            if (Boolean.TryParse(attrib.Value, out bUsePartFiltering))
                                UsePartFiltering = bUsePartFiltering;
                            else
                                UsePartFiltering = false;
                            break;

                        case "AllowClientSelection":
                            bool bAllowClientSelection;
                            if (Boolean.TryParse(attrib.Value, out bAllowClientSelection))
                                AllowClientSelection = bAllowClientSelection;
                            else
                                AllowClientSelection = false;
                            break;

                        case "MasterClientName":
                            MasterClientName = attrib.Value;
                            break;

                        case "UseProductGroupDates":
                            // From here on bool.Parse is used again, so a malformed value for
                            // these four settings throws while loading.
                            UseProductGroupDates = bool.Parse( attrib.Value );
                            break;
                        case "AlwaysUsePartSelector":
                            AlwaysUsePartSelector = bool.Parse(attrib.Value);
                            break;

                        case "HidePriceInPartSelectorGrid":
                            HidePriceInPartSelectorGrid = bool.Parse(attrib.Value);
                            break;

                        case "EnableFractionalQuantityParts":
                            EnableFractionalQuantityParts = bool.Parse(attrib.Value);
                            break;

                    }
                }
            }
        }

        /// <summary>
        /// Does not call SetDefaults, so only attributes present in the localized file replace
        /// current values. A null document from the helper leaves everything as it was.
        /// </summary>
        public void LoadLocalizedConfiguration(DirectoryInfo configDir)
        {
            XmlDocument doc = ZALDETIA.CommonLibrary.ConfiguratorAndEditor.ConfiguratorUtilities.GetLocalizedConfiguration(configDir);

            if (doc != null)
                ProcessTree(doc.DocumentElement);
        }

        #endregion Initialization

        #region PathToParts
        
        /// <summary>
        /// Example outside a terminal session: version 5 and directory C:\App give
        /// C:\App\PK5\ParadigmPlusParts.mdb. Inside a session, the pk folder sits under
        /// Configurators\PT\PT1 below either the shared base directory or the per-user terminal
        /// server directory.
        /// </summary>
        public string GetPathToUnbrandedPartsDatabase(int PartsPKVersionNumber, string AppPartsConfiguratorDirectory)
        {
            string sPath;
            // The shared folder rules apply only when the setting is on and the process is in a
            // terminal session; otherwise the application directory is used.
            if (this.UseSharedAppFolderForTerminalServices && ZALDETIA.CommonLibrary.TerminalServer.TerminalServer.IsTerminalSession() )
            {
                // SharedDatabasesForTerminalServices is a flag set, so the Parts bit is tested
                // alone. Other shared databases do not affect this path.
                if ((this.SharedDatabasesForTerminalServices & ZALDETIA.CommonLibrary.SharedDatabasesForTerminalServices.Parts) == ZALDETIA.CommonLibrary.SharedDatabasesForTerminalServices.Parts)
                {
                    sPath = ZALDETIA.CommonLibrary.TerminalServer.TerminalServer.GetTrueBaseDirectory() + @"\Configurators\PT\PT1\pk" + PartsPKVersionNumber.ToString() + @"\ParadigmPlusParts.mdb";
                }
                else
                {
                    sPath = this.TerminalServerDatabaseDirectory + @"\Configurators\PT\PT1\pk" + PartsPKVersionNumber.ToString() + @"\ParadigmPlusParts.mdb";
                }
            }
            else
            {
                sPath = AppPartsConfiguratorDirectory + @"\PK" + PartsPKVersionNumber.ToString() + @"\ParadigmPlusParts.mdb";
            }
            return sPath;
        }

        #endregion


        #region PublicProperties
        /// <summary>
        /// The setter is private, so this value changes only while the configuration XML is being
        /// processed.
        /// </summary>
        public bool AlwaysUsePartSelector
        {
            get
            {
                return _alwaysUsePartSelector;
            }
            private set
            {
                _alwaysUsePartSelector = value;
            }
        }
        
        public PartConfiguratorBehaviorType PartConfiguratorBehaviorType
        {
            get
            {
                return m_PartConfiguratorBehaviorType;
            }
        }

        public string StockUnitDXFSharedDirectory
        {
            get
            {
                return m_sStockUnitDXFSharedDirectory;
            }
        }

        public string StockUnitPPXSharedDirectory
        {
            get
            {
                return m_sStockUnitPPXSharedDirectory;
            }
        }

        public bool ReturnAllBrandsIfNoneSpecifiedInSecurity
        {
            get
            {
                return this.m_bReturnAllBrandsIfNoneSpecifiedInSecurity;
            }
        }

        public bool RemovePartsBrowser
        {
            get
            {
                return this.m_bRemovePartsBrowser;
            }
        }

        /// <summary>
        /// Returns the connection string from either attribute spelling, or null when the XML gave
        /// none.
        /// </summary>
        public string SqlSeverConnectionString
        {
            get
            {
                return m_sConnectionString;
            }
        }

        public bool AddPriceAsModifier
        {
            get
            {
                return m_AddPriceAsModifier;
            }
        }

        /// <summary>
        /// DiscountAdder: when true, line item discounts are recalculated
        /// </summary>
        public bool RecalculateDiscounts
        {
            get
            {
                return m_RecalculateDiscounts;
            }
        }

        /// <summary>
        /// DiscountAdder: name of the discount reason for parts
        /// </summary>
        public string DiscountName
        {
            get
            {
                return m_sDiscountName;
            }
        }

        public bool BucketDiscounting
        {
            get
            {
                return m_BucketDiscounting;
            }
        }

        public bool HidePrice
        {
            get
            {
                return m_HidePrice;
            }
        }

        public bool HidePriceInPartSelectorGrid { get; private set; }

        /// <summary>
        /// Formula is used when the XML has no CutLengthPriceDisplay attribute.
        /// </summary>
        public CutLengthPriceDisplayOption CutLengthPriceDisplay
        {
            get
            {
                return m_CutPriceOpt;
            }
        }

        public bool UseTokenFiltering
        {
            get
            {
                return m_UseTokenFiltering;
            }
        }

        /// <summary>
        /// Public setter so the constructor can copy the value from the application configuration;
        /// this replaces any directory built from the XML, user name included.
        /// </summary>
        public string TerminalServerDatabaseDirectory
        {
            get
            {
                return m_sTerminalServerDatabaseDirectory;
            }
            set
            {
                m_sTerminalServerDatabaseDirectory = value;
            }
        }

        public bool UseSharedAppFolderForTerminalServices
        {
            get
            {
                return this.bUseSharedAppFolderForTerminalServices;
            }
            set
            {
                this.bUseSharedAppFolderForTerminalServices = value;
            }
        }

        /// <summary>
        /// Tested bitwise in GetPathToUnbrandedPartsDatabase; the default 0 has no bits set, so the
        /// Parts bit is not set.
        /// </summary>
        public ZALDETIA.CommonLibrary.SharedDatabasesForTerminalServices SharedDatabasesForTerminalServices
        {
            get
            {
                return this.m_eSharedDatabasesForTerminalServices;
            }
            set
            {
                this.m_eSharedDatabasesForTerminalServices = value;
            }
        }

        public int TerminalServicesSharedPKDatabaseMinimumPKVersion
        {
            get
            {
                return this.m_iTerminalServicesSharedPKDatabaseMinimumPKVersion;
            }
            set
            {
                this.m_iTerminalServicesSharedPKDatabaseMinimumPKVersion = value;
            }
        }

        public bool EnableBrands
        {
            get
            {
                return m_bEnableBrands;
            }
        }

        public string ParadigmPlusDatabaseConnectionString
        {
            get
            {
                return m_sParadigmPlusDatabaseConnectionString;
            }
        }

        /// <summary>
        /// Connection string for the Inventory Database
        /// </summary>
        public string InventoryConnectionString
        {
            get
            {
                return m_sInventoryConnectionString;
            }
        }

        public bool PartsLineAllowInstallableFlag
        {
            get
            {
                return m_bPartsLineAllowInstallableFlag;
            }
        }

        public string PartsLineInstallableFlagName
        {
            get
            {
                return m_sPartsLineInstallableFlagName;
            }
        }

        public bool PartsLineAllowLaborCharge
        {
            get
            {
                return m_bPartsLineAllowLaborCharge;
            }
        }
        
        public bool ShowCustomerPricing
        {
            get
            {
                return m_bShowCustomerPricing; 
            }
        }
        
        public string CustomerPricingFieldName
        {
            get
            {
                return m_sCustomerPricingFieldName; 
            }
        }
        
        /// <summary>
        /// A malformed attribute leaves 0, the same as the default minimum.
        /// </summary>
        public float CustomerPricingMinValue
        {
            get
            {
                return m_fCustomerPricingMinValue; 
            }
        }
        
        public float CustomerPricingMaxValue
        {
            get
            {
                return m_fCustomerPricingMaxValue;  
            }
        }

        public string InvalidCustomerPriceMessage
        {
            get
            {
                return m_sInvalidCustomerPriceMessage; 
            }
        }

        public bool UsePartFiltering { get; private set; }

        /// <summary>
        /// The only XML-driven setting with a public setter, so callers can change it after
        /// loading.
        /// </summary>
        public bool AllowClientSelection { get; set; }
        
        /// <summary>
        /// Always NON STOCK, set in SetDefaults; no attribute changes it.
        /// </summary>
        public string NonStockPartType { get; private set; }
        
        /// <summary>
        /// Null unless a MasterClientName attribute is present; SetDefaults does not reset it.
        /// </summary>
        public string MasterClientName { get; private set; }

        public bool UseProductGroupDates
        { 
            get;
            private set; 
        }

        public bool EnableFractionalQuantityParts
        {
            get
            {
                return _enableFractionalQuantityParts;
            }
            private set
            {
                _enableFractionalQuantityParts = value;
            }
        }
        #endregion
    }
}
