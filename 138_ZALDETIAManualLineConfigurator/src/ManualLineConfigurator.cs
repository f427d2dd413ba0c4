/*
 * Supplies manual, hand-entered line items to a host that drives them through the configurator
 * interface. Initialize loads settings from encrypted and localized XML configuration and picks a
 * local database file. The add and edit calls then deserialize a line item master, show one of two
 * modal Windows Forms, flag value-add lines for updating, and serialize the result back. The
 * choice of form and its arguments come from fields filled by the configuration parser and by the
 * property setters. So the host sets properties such as UserObj, PKPath, PrivatePath,
 * QuoteSerialized and AppConfig first, then calls Initialize, and only then asks for lines. Many
 * other members return fixed values or discard what they are given.
 */
using System;
using System.CodeDom;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using System.Runtime.InteropServices;
using System.Security;
using System.Security.Permissions;

using WeltaRia;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.CommonLibrary.TerminalServer;
using ZALDETIA.CommonLibrary.ConfiguratorAndEditor;
using System.Drawing.Design;
using System.Security.Principal;
using Microsoft.Win32;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.User;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ManualLineConfigurator.UI;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.ManualLineConfigurator
{
	 /// <summary>
	 /// Derives from MarshalByRefObject, so a host in another application domain works with this
	 /// object through a proxy rather than a copy; that is why icons arrive as base64 text through
	 /// AppIconImage.
	 /// </summary>
	 public class ManualLineConfigurator: MarshalByRefObject, WeltaRia.IConfigurator
	{
        /// <summary>
        /// Returns an empty string for any brand array, null included.
        /// </summary>
        public string GetAssessmentGridConfigurationSerialized(int[] brands)
        {
            return string.Empty;
        }
    
        public bool UseRaptorDBForTestPK { get; set; }
        public bool RunNomenclaturePKTest { get; set; }
        public WeltaRia.Log.LogUtility CallerVerboseDebugLog { get; set; }
        /// <summary>
        /// Adds the brand's version, or overwrites it when the brand is already present, so the
        /// last call wins: (5, 2) followed by (5, 3) leaves brand 5 mapped to 3.
        /// </summary>
        public void AddBrandPKVersion(int brandID, int version)
        {
            // The dictionary is created on the first call, not in the constructor, so it stays
            // null until a version is added.
            if (this.m_brandPKversions == null)
            {
                this.m_brandPKversions = new Dictionary<int, int>();
            }

            if (this.m_brandPKversions.ContainsKey(brandID))
            {
                this.m_brandPKversions[brandID] = version;
            }
            else
            {
                this.m_brandPKversions.Add(brandID, version);
            }
        }

        /// <summary>
        /// Hands back the stored result as it is, or null when none has been stored.
        /// </summary>
        public ZALDETIA.CommonLibrary.NomenclaturePKTestResultData NomenclaturePKTestData
        {
            get
            {
                if (this.m_oNomenclaturePKTestData != null)
                {
                    return this.m_oNomenclaturePKTestData;
                }
                else
                {
                    return null;
                }
            }
        }

        /// <summary>
        /// Starts at 1, so LatestVersionNumber and GetLatestVersionNumberWithoutInitialize report 1
        /// until a caller assigns another value.
        /// </summary>
        private int m_iLatestVersionNumber = 1;

        /// <summary>
        /// The getter is protected, so only this class and its subclasses can read the value back.
        /// </summary>
        public string ProdNodeImageOverlayRepositorySerialized { protected get; set; }
        public bool CanAddParts { get; set; }

        /// <summary>
        /// Always reads as null; assignments are dropped.
        /// </summary>
        public string PKConformanceRulesSerialized
        {
            get
            {
                return null;
            }
            set
            {
            }
        }

        public bool SetPreferencesOnDataAccessObject { get; set; }
        public IntPtr ParentWindowHandle { get; set; }
 
        public bool DoStockUnitReverseLookup(ref string lineItemMasterSerialized, bool generateAllHashCodes, out string hashCodesSerialized)
        {
            throw new NotImplementedException();
        }

        public WeltaRia.PKTestingReconstructConfigurationOutput ReconstructConfiguration(string inputParamSerialized)
        {
            throw new NotImplementedException();
        }

        public bool NewWindowGroupFromWSIDAndLayout(int WSID)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Quick projects are not built here; both overloads report failure with false for any
        /// input.
        /// </summary>
        public bool NewQuickProject(string multiParamsSerialized)
        {
            return false;
        }

        public bool NewQuickProject(ConfiguratorLineItemMasterParams multiParams)
        {
            return false;
        }

        #region Private Variables
        /// <summary>
        /// Path of the product knowledge.
        /// </summary>
        string spkpath = "";
        /// <summary>
        /// Whether the controls created in this object are destroyed in Dispose.
        /// </summary>
        bool bDestoryControlsInDispose = false;
        /// <summary>
        /// Current version.
        /// </summary>
        private Guid currentVer = Guid.Empty;
        /// <summary>
        /// VersionNumber
        /// </summary>
        private int versionnum = 0;
        /// <summary>
        /// path that we are operating in.
        /// </summary>
        private string operatingPath;
        /// <summary>
        /// Configurator ID.
        /// </summary>
        private Guid configuratorID = Guid.Empty;
        /// <summary>
        /// PK versionnum
        /// </summary>
        private int pkversionnum = 0;
        /// <summary>
        /// sprivatepath
        /// </summary>
        private string sprivatepath;
        /// <summary>
        /// bdebug
        /// </summary>
        private Boolean bdebug = false;
        /// <summary>
        /// iconAppIcon
        /// </summary>
        private System.Drawing.Icon iconAppIcon;
        /// <summary>
        /// bKeepOverRidePricing
        /// </summary>
        private Boolean bKeepOverRidePricing = false;
        /// <summary>
        /// m_bKeepOverriddenCustomerPricing
        /// </summary>
        private Boolean m_bKeepOverriddenCustomerPricing = false;
        /// <summary>
        /// bReadOnly
        /// </summary>
        private Boolean bReadOnly = false;
        /// <summary>
        /// sUserXML
        /// </summary>
        private string sUserXML;
        /// <summary>
        /// sUserObj
        /// </summary>
        private string sUserObj;
        /// <summary>
        /// m_frtol
        /// </summary>
        private MeasurementTypesFractionTolerance m_frtol;
        /// <summary>
        /// eLocalDataAccessType
        /// </summary>
        private LocalDataAccessTypes eLocalDataAccessType = LocalDataAccessTypes.SqlCe;

        /// <summary>
        /// Built by the QuoteSerialized setter and handed to both forms; it stays null until that
        /// setter runs.
        /// </summary>
        private clsQuotation m_oQuote;
        /// <summary>
        /// Kept as received so that the QuoteSerialized getter returns exactly the text that was
        /// set.
        /// </summary>
        private string m_sQuote;
        /// <summary>
        /// Filled from the UsePurchaseQtyForInternalForm attribute; the internal form receives it
        /// only when the configurator type is not ManualLineContractor.
        /// </summary>
        private bool m_UsePurchaseQtyForInternalForm;
        /// <summary>
        /// Filled from PrefixManualLineItems; like the purchase-quantity flag, it is forced to
        /// false for the contractor type before it reaches the internal form.
        /// </summary>
        private bool m_bPrefixManualLineItems;
        private bool m_bUseManualPartNbrAsProductCode;
        private System.DateTime m_dtMarkupDate;
        /// <summary>
        /// This flag and m_bDefaultDiscountPct go only to the standard AddForm.
        /// </summary>
        private bool m_bForceNegativeListWhenAllowed;
        private bool m_bDefaultDiscountPct;
        /// <summary>
        /// Replaced by a new clsUser on every Initialize call; both forms receive it.
        /// </summary>
        private clsUser m_oUser;
        private Dictionary<int, int> m_brandPKversions;
        private ZALDETIA.CommonLibrary.NomenclaturePKTestResultData m_oNomenclaturePKTestData;

        /// <summary>
        /// Assigned through the write-only NextMinorLineNumber property and passed to the internal
        /// form.
        /// </summary>
        private int m_iNextMinorLineNumber = 1;
        /// <summary>
        /// Read and written only through MaximumLineQuantity, starting at 1; the forms take their
        /// limit from m_dMaximumQuantity.
        /// </summary>
        private double m_dQuantityLimit = 1d;
        /// <summary>
        /// Stays -1 until a configuration element carries InternalLineTypeID; the internal form
        /// receives it on add and edit, and the standard form receives it on edit.
        /// </summary>
        private int m_iInternalLineTypeId = -1;
        /// <summary>
        /// Stays -1 until LineTypeDefaultID is configured; the standard AddForm receives it when a
        /// line is added.
        /// </summary>
        private int m_iLineItemDefaultId = -1;
        /// <summary>
        /// Defaults to 99999 unless the MaximumQuantity attribute replaces it; both forms receive
        /// it.
        /// </summary>
        private double m_dMaximumQuantity = 99999d;
        /// <summary>
        /// Default label handed to both forms unless DealerPriceName overrides it.
        /// </summary>
        private string m_sDealerPriceName = "Dealer Price";
        /// <summary>
        /// Empty until Initialize picks a database file; only the standard AddForm receives it.
        /// </summary>
        private string m_sDatabasePath = "";
        private bool m_UseExtraParentLayer = true;
        private bool m_DisplayPartNumber = true;
        /// <summary>
        /// The standard form gets this unit type. The internal form gets
        /// m_sManualLineForContractorUnitType for the contractor type and
        /// m_sManualLineUnitTypeInternal for every other type.
        /// </summary>
        private string m_sManualLineUnitType = "";
        private string m_sManualLineUnitTypeInternal = "";
        private string m_sManualLineForContractorUnitType = "";
        /// <summary>
        /// The constructor seeds two default codes. A ManualLineProductCodes node in the
        /// configuration replaces the whole list rather than adding to it.
        /// </summary>
        private List<UI.ManualLineProductCode> m_oMLProductCodes = new List<UI.ManualLineProductCode>();

        #endregion

        /// <summary>
        /// Sets defaults that LoadConfiguration may later overwrite during Initialize.
        /// </summary>
        public ManualLineConfigurator()
        {
            eLocalDataAccessType = LocalDataAccessTypes.SqlCe;
            // First of three sources for the terminal-server directory. The
            // TerminalServerDatabaseDirectory attribute replaces it, and TerminalServerPaths.xml
            // replaces both, since it is read last. If USERPROFILE is not defined, the value is
            // null.
            m_sTerminalServerDatabaseDirectory = System.Environment.GetEnvironmentVariable("USERPROFILE");
            bUseSharedAppFolderForTerminalServices = false;
            // These two codes survive only when no configuration supplies a ManualLineProductCodes
            // node.
            m_oMLProductCodes.Add(new UI.ManualLineProductCode() { ID = 1, Code = "SPCUSSHEN", Description = "Misc. Custom Upcharges", CustomerImpacted = false });
            m_oMLProductCodes.Add(new UI.ManualLineProductCode() { ID = 2, Code = "SPSCAN", Description = "Cancellation Charge", CustomerImpacted = false });
        }

        public string CentralizedProductFilterRules { get; set; }

        public bool AllowPerformanceDataToBeWritten
        {
            get { return m_bAllowPerformanceDataToBeWritten; }
            set { m_bAllowPerformanceDataToBeWritten = value; }
        }

        public WebConfiguratorContext WebContext { get; set; }

        public ZALDETIA.CommonLibrary.PerformanceData.ConfigurationSessionPerformanceInfo ConfigurationSessionPerformanceData { get; set; }

        public string PreferenceGroupsConfigurationXML { get; set; }

        public string WarrantiesAvailableSerialized
        {
            get
            {
                return null;
            }
            set
            {
            }
        }

        /// <summary>
        /// Returns null rather than an empty list, so callers must test for null before
        /// enumerating.
        /// </summary>
        public List<int> BrandsAllowed
        {
            get
            {
                return null;
            }
            set
            {
            }
        }

        /// <summary>
        /// Always reports brand 0; assigned values are dropped.
        /// </summary>
        public int CurrentBrandID
        {
            get
            {
                return 0;
            }
            set
            {
            }
        }

        /// <summary>
        /// Hands the brand list back unchanged; AllowPKModifications has no effect.
        /// </summary>
        public string GetBrandsSerialized(string sBrandListSerialized, bool AllowPKModifications)
        {
            return sBrandListSerialized;
        }

        /// <summary>
        /// Nothing needs to be initialized first; it simply reads LatestVersionNumber.
        /// </summary>
        public int GetLatestVersionNumberWithoutInitialize()
        {
            return this.LatestVersionNumber;
        }

        public string PKVersionXML
        {
            set
            {
                return;
            }
        }

        /// <summary>
        /// Initializes a lifetime service object to control the lifetime policy for this instance.
        /// </summary>
        /// <returns>An object of type <see cref="System.Runtime.Remoting.Lifetime.ILease"/> used to control 
        /// the lifetime policy for this instance. This is the current lifetime service object for this instance if 
        /// one exists; otherwise, a new lifetime service object initialized to the value of the 
        /// LifetimeServices::LeaseManagerPollTime property.</returns>
        /// <exception cref="System.Security.SecurityException">The immediate caller does not have an Infrastructure Permission. </exception>
        /// <PermissionSet><IPermission class="System.Security.Permission.SecurityPermission, mscorlib, Version=1.0.3300.0, Culture=neutral, PublicKeyToken=b77a5c561934e089" version="1" Flags="Infrastructure"/></PermissionSet>
        [SecurityPermission(SecurityAction.LinkDemand, Flags = SecurityPermissionFlag.Infrastructure)]
        public override object InitializeLifetimeService()
        {
            // A null lease tells .NET remoting that this object never expires, so a proxy held in
            // another application domain stays valid for as long as that domain lives.
            return null;
        }

        public string Token
        {
            set
            {
                return;
            }
        }

        /// <summary>
        /// Write-only; the value is stored for the internal form, which receives it as the next
        /// minor line number.
        /// </summary>
        public int NextMinorLineNumber
        {
            set
            {
                this.m_iNextMinorLineNumber = value;
            }
        }

        public int CompiledPKDLLType
        {
            set
            {
                return;
            }
        }

        bool m_bIsDealerQuoteLine = false;

        /// <summary>
        /// Write-only; both forms receive the flag.
        /// </summary>
        public bool IsDealerQuoteLine
        {
            set
            {
                this.m_bIsDealerQuoteLine = value;
            }
        }       

        /// <summary>
        /// Reports success and leaves lom as it was given.
        /// </summary>
        public  bool GenerateBOM(ref string lom)
        {
            return true;
        }

        /// <summary>
        /// Both forms receive this Guid; it is Guid.Empty until it is set.
        /// </summary>
        public Guid CurrentVersion
        {
            get
            {
                return this.currentVer;
            }
            set
            {
                this.currentVer = value;
            }
        }

        public int CurrentVersionNumber
        {
            get
            {
                return this.versionnum;
            }
            set
            {
                this.versionnum = value;
            }
        }

        public int LatestVersionNumber
        {
            get
            {
                return m_iLatestVersionNumber;
            }
            set
            {
                m_iLatestVersionNumber = value;
            }
        }

        /// <summary>
        /// Each read builds a new empty EmailMessageGroup and returns its serialization, so no
        /// messages build up between reads.
        /// </summary>
        public string EmailMessages
        {
            get
            {
                EmailMessageGroup oMessageGroup = new EmailMessageGroup();
                return oMessageGroup.GetSerialization();
            }

        }

        //Gets or set a flag that tells us whether to destroy the controls created in this object in the Dispose.
        public bool DestoryControlsInDispose
        {
            // Dispose reads this flag to decide whether the thread's Windows Forms controls are
            // destroyed.
            get
            {
                return this.bDestoryControlsInDispose;
            }
            set
            {
                this.bDestoryControlsInDispose = value;
            }
        }

        /// <summary>
        /// Reports success and leaves lom untouched.
        /// </summary>
        public bool GetLineItemMaster(ref string lom)
        {
            return true;
        }

        /// <summary>
        /// Rejects every code, whatever its value.
        /// </summary>
        public bool ValidItemCode(string Code)
        {
            return false;
        }

        public bool LockMullType
        {
            set
            {
                return;
            }
        }

        //Sets/gets the Guid of the configurator
        public Guid ConfiguratorID
        {
            // Both forms receive this ID; it is Guid.Empty until assigned.
            get
            {
                return this.configuratorID;
            }
            set
            {
                this.configuratorID = value;
            }
        }

        //Sets/gets the XML user information to be passed in from Paradigm+ Plus.
        public string UserXML
        {
            get
            {
                return this.sUserXML;
            }
            set
            {
                this.sUserXML = value;
            }
        }

        public bool CalculateDPRatings
        {
            set
            {
                return ;
            }
        }

        //determines whether the configurator should maintain overridden pricing as distributor cost
        public bool KeepOverRidePricing
        {
            get
            {
                return this.bKeepOverRidePricing;
            }
            set
            {
                this.bKeepOverRidePricing = value;
            }
        }

        public bool KeepOverriddenCustomerPricing
        {
            get
            {
                return this.m_bKeepOverriddenCustomerPricing;
            }
            set
            {
                this.m_bKeepOverriddenCustomerPricing = value;
            }
        }

        //Sets/gets the XML user information to be passed in from Paradigm+ Plus.
        public string UserObj
        {
            // Read in two places. Initialize loads m_oUser from it when it is non-empty. The add
            // and edit paths parse it as XML to read /UserInformation/manufacturer, which chooses
            // the form.
            get
            {
                return this.sUserObj;
            }
            set
            {
                this.sUserObj = value;
            }
        }
  
        //Sets the PK version Number
        public int PKVersionNumber
        {
            get
            {
                return this.pkversionnum;
            }
            set
            {
                this.pkversionnum = value;
            }
        }

        /// <summary>
        /// Null until AddBrandConfiguraotrVersion is first called.
        /// </summary>
        Dictionary<int, System.Guid> m_brandConfiguratorVersions = null;

        /// <summary>
        /// Follows the same add-or-overwrite rule as AddBrandPKVersion, but the values are Guids.
        /// </summary>
        public void AddBrandConfiguraotrVersion(int brandID, System.Guid version)
        {
            if (this.m_brandConfiguratorVersions == null)
            {
                this.m_brandConfiguratorVersions = new Dictionary<int, Guid>();
            }

            if (this.m_brandConfiguratorVersions.ContainsKey(brandID))
            {
                this.m_brandConfiguratorVersions[brandID] = version;
            }
            else
            {
                this.m_brandConfiguratorVersions.Add(brandID, version);
            }
        }

        //Sets the icon programamtically.
        //Subscriptions don't have this, but is here for backwards compatibility
        public System.Drawing.Icon AppIcon
        {
            // Every assignment throws, null included, so icons must be sent through AppIconImage.
            set
            {
                // since this configurator can run in another app domain we can no longer serialize icons through app domains.
                // we had to remove this functionality.
                throw new System.Exception("AppIcon property should no longer be used.  Use AppIconImage instead.  This property is not compatiable with appDomains");
            }
        }

        /// <summary>
        /// Decodes base64 text into an icon that both forms use. Text that is not valid base64
        /// makes Convert.FromBase64String throw FormatException, and a null value makes it throw
        /// ArgumentNullException. In both cases the earlier icon is kept.
        /// </summary>
        public string AppIconImage
        {
            set
            {
                MemoryStream sTream = new MemoryStream(Convert.FromBase64String(value));
                this.iconAppIcon = new System.Drawing.Icon(sTream);
            }
        }

        /// <summary>
        /// Gets or sets available discounts.
        /// </summary>
        public string AvailableDiscounts
        {
            get
            {
                return null;
            }

            set
            {
                return;
            }
        }

        /// <summary>
        /// Gets or sets available promotions.
        /// </summary>
        public string AvailablePromotions
        {
            get
            {
                return null;
            }

            set
            {
                return;
            }
        }

        /// <summary>
        /// Ignores both arguments.
        /// </summary>
        public void SetPKVendorConfiguratorData(string vendorBackendName, string ConfiguratorData)
        {
            return;
        }

        /// <summary>
        /// Used only when the shared-folder flag is set and the process runs in a terminal session;
        /// Initialize then looks for the database file in this directory.
        /// </summary>
        private string m_sTerminalServerDatabaseDirectory;

        public string TerminalServerDatabaseDirectory
        {
            get
            {
                return this.m_sTerminalServerDatabaseDirectory;
            }
            set
            { 
                this.m_sTerminalServerDatabaseDirectory = value;
            }
        }

        /// <summary>
        /// False from the constructor; only the UseSharedAppFolderForTerminalServices configuration
        /// attribute or the property setter turns it on.
        /// </summary>
        private bool bUseSharedAppFolderForTerminalServices;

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

        public bool EnableTranslator { get; set; }

        //This method is for initializing the Configurator.
        public void Initialize(string preferences)
        {
            // preferences are serialized preferences.
            this.Initialize(preferences, null);
        }

        /// <summary>
        /// LoadConfiguration must come first, because it fills the shared-folder flag and the
        /// terminal-server directory that the path choice below depends on.
        /// </summary>
        public void Initialize(string preferences, string configFileOverridePath)
        {
            this.LoadConfiguration(configFileOverridePath);
            clsPreferencesList oprefsPost = new clsPreferencesList();
            // The preferences are parsed only when the text is non-empty; null and an empty string
            // both skip LoadSerialization.
            if (preferences != null && preferences.Length > 0)
            {
                oprefsPost.LoadSerialization(preferences);
            }
            
            // Both conditions must hold. Otherwise the database sits next to the product knowledge
            // path, even in a terminal session.
            if (this.bUseSharedAppFolderForTerminalServices && TerminalServer.IsTerminalSession())
            {
                // Prefers the .sdf file. When it is absent, the .mdb path is used without checking
                // that the .mdb file exists.
                if (File.Exists(m_sTerminalServerDatabaseDirectory + "\\Centerpoint.sdf"))
                    m_sDatabasePath = m_sTerminalServerDatabaseDirectory + "\\Centerpoint.sdf";
                else
                    m_sDatabasePath = m_sTerminalServerDatabaseDirectory + "\\Centerpoint.mdb";
            }
            else
            {
                // The private path is removed from the product knowledge path, and both are
                // lower-cased first so the match ignores case. For example, PKPath "C:\App\PK"
                // with PrivatePath "\PK" gives "c:\app", so the database is looked for at
                // "c:\app\centerpoint.sdf". The result stays lower case, which Windows paths
                // accept. Without an .sdf or .mdb it is the SQLite file the program makes (as the application
                // configuration names it).
                string sBasePath = spkpath.ToLower().Replace(sprivatepath.ToLower(), "");
                // The order makes .sdf win when both .sdf and .mdb files are present.
                if (System.IO.File.Exists(sBasePath + "\\centerpoint.sdf"))
                    m_sDatabasePath = sBasePath + "\\centerpoint.sdf";
                else if (System.IO.File.Exists(sBasePath + "\\centerpoint.mdb"))
                    m_sDatabasePath = sBasePath + "\\centerpoint.mdb";
                else
                    m_sDatabasePath = sBasePath + "\\centerpoint.db3";
            }
 
            //Get membership info from user object serialization
            this.m_oUser = new clsUser();
            // When UserObj is null or empty, the new clsUser stays unloaded, and that empty user
            // is what the forms receive.
            if (UserObj != null && UserObj.Length > 0)
            {
                this.m_oUser.LoadSerialization(UserObj);
            }
        }

        public string OperatingPath
        {
            get
            {
                return this.operatingPath;
            }
            set
            {
                this.operatingPath = value;
            }
        }

        /// <summary>
        /// Initialize lower-cases this path and strips PrivatePath out of it to find the database
        /// directory.
        /// </summary>
        public string PKPath
        {
            get
            {
                return this.spkpath;
            }
            set
            {
                this.spkpath = value;
            }
        }
        /// <summary>
        /// Set the PrivatePath property for the .pk
        ///Sets the path of where all paths that the pk can be used from by the configurator
        ///This is used to bind dlls.
        /// </summary>
        public string PrivatePath
        {
            get
            {
                return this.sprivatepath;
            }
            // Each assignment also registers the path with PrivateBinPathManager. Initialize calls
            // ToLower on this value, so it must be set (non-null) before Initialize.
            set
            {
                this.sprivatepath = value;
                PrivateBinPathManager.AddPrivateBinPath(this.sprivatepath);
            }
        }

        /// <summary>
        /// member variable for DataAccessMode
        /// </summary>
        public ConfiguratorDataAccessModes DataAccessMode { get; set; }

        public Boolean DebugMode
        {
            get
            {
                return this.bdebug;
            }
            set
            {
                this.bdebug = value;
            }
        }
        /// <summary>
        /// Represents the measurement type of the manufacturer
        /// </summary>
        public int ManufacturerMeasurementType
        {
            set
            {
                return ;
            }
        }
        /// <summary>
        /// Represents the measurement type of the user.
        /// </summary>
        public int UserMeasurementType
        {
            set
            {
                return;
            }
        }

        public bool ModifyBom(ref string BomXML, Guid LineItemID)
        {
            return false;
        }

        public bool ShowPKErrorDialog
        {
            set
            {
                return;
            }
        }

        /// <summary>
        /// Write-only; both forms receive it on add and edit.
        /// </summary>
        public bool ReadOnly
        {
            set
            {
                this.bReadOnly = value;

            }
        }

        //provides a place for passing application specific information to the configurator
        string m_sAppConfigCP = null;
        /// <summary>
        /// Built lazily by PrepareAppConfigCP from m_sAppConfigCP. Once built it is never rebuilt,
        /// so an AppConfig assigned after the first add or edit has no effect.
        /// </summary>
        clsApplicationConfiguration m_oAppConfigCP = null;

        private bool m_AlwaysUseInternalForm = false;
        private bool m_AllowSpecialOrder = false;
        private bool m_AlwaysSpecialOrder = false;
        private bool m_bListPriceOnInternalForm = false;

        private bool m_bKeepLineNumbersOnCopy = false;

        private bool m_bAllowPerformanceDataToBeWritten = false;

        /// <summary>
        /// Null until the ClientInfo setter runs, so reading ClientInfo requires a prior
        /// assignment; the internal form receives this object.
        /// </summary>
        private ClientInfo m_oClientInfo = null;

        /// <summary>
        /// Each assignment builds a new ClientInfo from the serialized text and replaces the
        /// previous one.
        /// </summary>
        public string ClientInfo
        {
            get
            {
                return m_oClientInfo.GetSerialization();
            }
            set
            {
                //Serialized ClientInfo Object
                m_oClientInfo = new ClientInfo();
                m_oClientInfo.LoadSerialization(value);
            }
        }

        /// <summary>
        /// Write-only raw text; it is parsed only when PrepareAppConfigCP first builds
        /// m_oAppConfigCP.
        /// </summary>
        public string AppConfig
        {
            set
            {
                m_sAppConfigCP = value;
            }
        }

        public string ApplicationObjectSerialized { protected get; set; }

        /// <summary>
        /// Always reports false; assignments are dropped.
        /// </summary>
        public bool SpecialOrderUnit
        {

            get
            {
                return false;
            }
            set
            {
                return;
            }
        }

        /// <summary>
        /// When using an access manager, defines what data access techniqe should be used to connect with the local database
        /// the premium configurators use.
        /// </summary>
        /// <value></value>
        public LocalDataAccessTypes LocalDataAccessType
        {
            get { return this.eLocalDataAccessType; }
            set { this.eLocalDataAccessType = value; }
        }

        // not implemented
        public bool NewEDILineItemMaster(ref string olom, string EdiData, ref string ErrorMessage)
        {
            return false;
        }

        // not implemented
        public string[] GetBomItemNames(ConfiguratorBomItemTypes itemType)
        {
            return null;
        }

        public bool NewLineItemMasterFromStandardSize(int windowsetID, string attributes, ref string lim, ref string widthDisplayName, ref string heightDisplayName, ref string nextWidthDisplayName, ref string nextHeightDisplayName, out string Results)
        {
            throw new NotImplementedException();
        }

        public bool NewLineItemMasterFromNameValuePairs(ConfiguratorLineItemMasterFromNameValuesParams oParams)
        {
            return false;
        }

        public bool NewLineItemMasterFromNameValuePairs(ref string param)
        {
            return false;
        }

        public bool CalculateNumberOfStandardFrameSizeAvailable(int windowsetID, ref int numberOfFrameSizeAvailable)
        {
            throw new NotImplementedException();
        }

        public bool GetWindowsetsForPKTesting(ref string windowsets)
        {
            throw new NotImplementedException();
        }

        public bool GetAttributeListForPKTesting(ref string attributes)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// The integer is cast to the enum without a range check; a number that matches no named
        /// member is kept as that number and handed to the standard AddForm.
        /// </summary>
        public int FractionTolerance
        {
            set
            {
                this.m_frtol = (MeasurementTypesFractionTolerance)value;
            }
        }

        /// <summary>
        /// Allow an unmanaged program to clean up the resources for the object.
        /// </summary>
        public void Dispose()
        {
            // Does nothing unless DestoryControlsInDispose is true. When it is, every Windows
            // Forms control that owns a top-level window on the calling thread is disposed.
            if (this.bDestoryControlsInDispose)
            {
                ThisDocument_Close();
            }
        }

        public bool ScreensRequired
        {
            set
            {
                return;
            }
        }

        public DateTime EffectiveDate
        {
            set
            {
                return;
            }
        }

        public int ConfiguratorType { get; set; }

        public ConfiguratorTypes? ParentConfiguratorType { get; set; }

        /// <summary>
        /// Always Normal, whatever the last add or edit did.
        /// </summary>
        public ConfiguratorReturnCode ReturnCode
        {
            get
            {
                return ConfiguratorReturnCode.Normal;
            }
        }

        public string ReturnCodeSupplement
        {
            get
            {
                return null;
            }
        }

        public bool NewLineItemMasterFromXML(ref string sParams)
        {
            return false;
        }

        /// <summary>
        /// Deserializes the parameters, runs the add dialog, and on OK also wraps the one resulting
        /// line item master in a LineItemMasterList.
        /// </summary>
        public bool NewLineItemMasterMulti(ref string sParams)
        {
            ConfiguratorLineItemMasterParams oParams = new ConfiguratorLineItemMasterParams();
            oParams.LoadSerialization(sParams);
            clsLineItemMaster oLIM = oParams.LineItemMaster;
            bool bReturn = this.NewLineItemMaster(ref oLIM);
            if (bReturn)
            {
                LineItemMasterList oMaster = new LineItemMasterList();
                oMaster.Add(oLIM);
                
                oParams.LineItemMaster = oLIM;
                oParams.LineItemMasterList = oMaster;
            }

            // sParams is rewritten on both outcomes; on cancel the list is not set.
            sParams = oParams.GetSerialization();

            return bReturn;
        }

        public bool NewLineItemMasterFromWindowSetID(ref string sParams)
        {
            throw new NotImplementedException();
        }

        public bool NewLineItemMasterFromQuickCode(ref string sParams)
        {
            return false;
        }

        public bool ApplyQuantityChange(ref string lom, float NewQuantity, ref string ErrorMessage)
        {
            return true;
        }

        /// <summary>
        /// Same flow as NewLineItemMasterMulti, but no list is built.
        /// </summary>
        public bool NewLineItemMasterSingle(ref string sParams)
        {
            ConfiguratorLineItemMasterParams oParams = new ConfiguratorLineItemMasterParams();
            oParams.LoadSerialization(sParams);
            clsLineItemMaster oLIM = oParams.LineItemMaster;
            bool bReturn = this.NewLineItemMaster(ref oLIM);
            if (bReturn)
            {
                oParams.LineItemMaster = oLIM;
            }

            sParams = oParams.GetSerialization();

            return bReturn;
        }

        /// <summary>
        /// Creates a new line item master through the add form
        /// </summary>
        /// <param name="oLom">The line item master to fill</param>
        /// <returns>True if the user accepted the line item master</returns>
        private bool NewLineItemMaster(ref clsLineItemMaster oLom)
        {
            // Picks the internal form when AlwaysUseInternalForm is configured, when the type is
            // ManualLineContractor, or when the user XML marks a manufacturer. Otherwise it uses
            // the standard form. On OK it flags the value-add lines and reports true.
            ConfiguratorTypes currentConfigType = (ConfiguratorTypes)this.ConfiguratorType;

            // check to see if manufacturer or dealer
            // dealers only use a single form, manufacturers use multiple.
            XmlDocument oXmlDoc = new XmlDocument();
            // The user XML is consulted only when neither the configuration nor the configurator
            // type has already chosen the internal form.
            Boolean bUseInternalForm = this.m_AlwaysUseInternalForm || currentConfigType == ConfiguratorTypes.ManualLineContractor;
                

            if( !bUseInternalForm )
            {
                try
                {
                    oXmlDoc.LoadXml( this.UserObj );
                    // For example,
                    // "<UserInformation><manufacturer>true</manufacturer></UserInformation>"
                    // selects the internal form. Null or malformed XML, a missing node, or text
                    // that is not a boolean throws inside the try, and the empty catch leaves the
                    // standard form chosen.
                    bUseInternalForm = Convert.ToBoolean( oXmlDoc.DocumentElement.SelectSingleNode( "/UserInformation/manufacturer" ).InnerText );
                }
                catch {}
            }

            // The application configuration must exist before the programming points are created
            // from it. Later PrepareAppConfigCP calls return at once because the object is already
            // built.
            this.PrepareAppConfigCP();
            // The startup path gets a trailing backslash before being handed over.
            AProgrammingPoints ProgrammingPoints =  ProgrammingPointsHelper.CreateProgrammingPoints( this.m_oAppConfigCP, Application.StartupPath + @"\" );
            
            if( bUseInternalForm )
            {
                this.PrepareAppConfigCP();
                // On the add path the sixth argument is false; EditLineItemMaster passes true
                // there. For the contractor type, prefixing and purchase quantity are forced off,
                // and the contractor unit type is used.
                UI.AddFormInternal oAddForm = new UI.AddFormInternal(ref oLom, this.configuratorID, CurrentVersion, this.ConfiguratorType, this.bReadOnly, false, this.iconAppIcon,
                                    this.m_oQuote,m_iInternalLineTypeId, m_dMaximumQuantity, this.m_sDealerPriceName,
                                    this.m_iNextMinorLineNumber, m_AllowSpecialOrder, m_UseExtraParentLayer, m_DisplayPartNumber,
                                    m_AlwaysSpecialOrder, currentConfigType != ConfiguratorTypes.ManualLineContractor && m_bPrefixManualLineItems,
                                    currentConfigType == ConfiguratorTypes.ManualLineContractor ? this.m_sManualLineForContractorUnitType : this.m_sManualLineUnitTypeInternal,
                                    this.m_bUseManualPartNbrAsProductCode, currentConfigType != ConfiguratorTypes.ManualLineContractor && this.m_UsePurchaseQtyForInternalForm,
                                    this.m_bIsDealerQuoteLine, this.m_bListPriceOnInternalForm, 
                                    this.m_oMLProductCodes, m_oAppConfigCP, m_oClientInfo, ProgrammingPoints, m_oUser);

                // The icon is set only when one was supplied, so otherwise the form keeps its own.
                if (this.iconAppIcon != null)
                    oAddForm.Icon = this.iconAppIcon;

                // ShowDialog blocks until the user closes the form; any result other than OK
                // counts as a cancel.
                if (oAddForm.ShowDialog() == DialogResult.OK)
                {
                    // Only the internal path also calls SetAllRoom with the configured comment
                    // default after the line is accepted.
                    this.SetUpdateLineOnValueAdds(ref oLom);
                    oLom.CallConfiguratorOnQtyChange = false;
                    PrepareAppConfigCP();
                    oLom.SetAllRoom(this.m_oAppConfigCP.CommentDefaultValue);
                    return true;
                }
                else
                {
                    return false;
                }
            }
            else
            {
                PrepareAppConfigCP();
                // The standard form also takes the fraction tolerance, the default line type ID,
                // the database path and the two pricing flags.
                UI.AddForm oAddForm = new UI.AddForm(ref oLom, this.configuratorID, CurrentVersion, this.bReadOnly, false, this.iconAppIcon,
                                                    this.m_oQuote, m_frtol, m_dMaximumQuantity, this.m_sDealerPriceName,
                                                    m_iLineItemDefaultId, this.m_sDatabasePath, m_UseExtraParentLayer, this.m_bForceNegativeListWhenAllowed, 
                                                    this.m_bDefaultDiscountPct, this.m_bIsDealerQuoteLine,
                                                    this.m_oAppConfigCP, this.m_sManualLineUnitType, m_oUser, ProgrammingPoints);

                if (this.iconAppIcon != null)
                    oAddForm.Icon = this.iconAppIcon;

                // On OK the value-add lines are flagged and CallConfiguratorOnQtyChange is
                // cleared, as in the internal path.
                if (oAddForm.ShowDialog() == DialogResult.OK)
                {
                    this.SetUpdateLineOnValueAdds(ref oLom);
                    oLom.CallConfiguratorOnQtyChange = false;
                    return true;
                }
                else
                {
                    return false;
                }
            }
        }

        /// <summary>
        /// Edits a LineItemMaster
        /// </summary>
        /// <param name="sParams">The serialized parameters holding the line item master to edit</param>
        /// <returns>True if the user accepted the changes</returns>
        public bool EditLineItemMaster(ref string sParams)
        {
            // Chooses the form by the same rules as NewLineItemMaster. Unlike the add calls,
            // sParams is rewritten only on OK; a cancel leaves the caller's text as it was.
            ConfiguratorLineItemMasterParams oParams = new ConfiguratorLineItemMasterParams();
            oParams.LoadSerialization(sParams);
            clsLineItemMaster oLom = oParams.LineItemMaster;

            ConfiguratorTypes currentConfigType = (ConfiguratorTypes)this.ConfiguratorType;

            // check to see if manufacturer or dealer
            // dealers only use a single form, manufacturers use multiple.
            XmlDocument oXmlDoc = new XmlDocument();
            Boolean bUseInternalForm = this.m_AlwaysUseInternalForm || currentConfigType == ConfiguratorTypes.ManualLineContractor;
            if (!bUseInternalForm)
            {
                try
                {
                    oXmlDoc.LoadXml(this.UserObj);
                    // Any failure to read the manufacturer flag leaves the standard form chosen,
                    // as on the add path.
                    bUseInternalForm = Convert.ToBoolean(oXmlDoc.DocumentElement.SelectSingleNode("/UserInformation/manufacturer").InnerText);
                }
                catch { }
            }
            this.PrepareAppConfigCP();
            AProgrammingPoints ProgrammingPoints = ProgrammingPointsHelper.CreateProgrammingPoints(this.m_oAppConfigCP, Application.StartupPath + @"\");

            if (bUseInternalForm)
            {
                this.PrepareAppConfigCP();
                // Passes true where the add path passes false; the other arguments follow the add
                // path.
                UI.AddFormInternal oAddForm = new UI.AddFormInternal(ref oLom, this.configuratorID, CurrentVersion, this.ConfiguratorType, this.bReadOnly, true, this.iconAppIcon,
                                    this.m_oQuote, m_iInternalLineTypeId, m_dMaximumQuantity, this.m_sDealerPriceName,
                                    this.m_iNextMinorLineNumber, m_AllowSpecialOrder, m_UseExtraParentLayer,
                                    m_DisplayPartNumber, m_AlwaysSpecialOrder, currentConfigType != ConfiguratorTypes.ManualLineContractor && m_bPrefixManualLineItems,
                                    currentConfigType == ConfiguratorTypes.ManualLineContractor ? this.m_sManualLineForContractorUnitType : this.m_sManualLineUnitTypeInternal,
                                    this.m_bUseManualPartNbrAsProductCode, currentConfigType != ConfiguratorTypes.ManualLineContractor && this.m_UsePurchaseQtyForInternalForm,
                                    this.m_bIsDealerQuoteLine, this.m_bListPriceOnInternalForm,
                                    this.m_oMLProductCodes, m_oAppConfigCP, m_oClientInfo, ProgrammingPoints, m_oUser);

                if (this.iconAppIcon != null)
                    oAddForm.Icon = this.iconAppIcon;

                if (oAddForm.ShowDialog() == DialogResult.OK)
                {
                    this.SetUpdateLineOnValueAdds(ref oLom);
                    // The edited master is put back into the parameter object before it is
                    // serialized, so the caller gets the changes only on this branch.
                    oParams.LineItemMaster = oLom;
                    sParams = oParams.GetSerialization();
                    return true;
                }
                else
                {
                    return false;
                }
            }
            else
            {
                PrepareAppConfigCP();
                UI.AddForm oAddForm = new UI.AddForm(ref oLom, this.configuratorID, CurrentVersion, this.bReadOnly, true, this.iconAppIcon,
                                                    this.m_oQuote, m_frtol, m_dMaximumQuantity, this.m_sDealerPriceName,
                                                    m_iInternalLineTypeId, this.m_sDatabasePath, m_UseExtraParentLayer, this.m_bForceNegativeListWhenAllowed, 
                                                    this.m_bDefaultDiscountPct, this.m_bIsDealerQuoteLine, this.m_oAppConfigCP, this.m_sManualLineUnitType, m_oUser, ProgrammingPoints);

                if (this.iconAppIcon != null)
                    oAddForm.Icon = this.iconAppIcon;

                if (oAddForm.ShowDialog() == DialogResult.OK)
                {
                    // Same write-back as the internal branch: value adds are flagged, then the
                    // parameters are serialized.
                    this.SetUpdateLineOnValueAdds(ref oLom);
                    oParams.LineItemMaster = oLom; 
                    sParams = oParams.GetSerialization();
                    return true;
                }
                else
                {
                    return false;
                }
            }
        }

        public string BuildLineItemMastersFromAssessment(string linesToBuild, bool configuratorCalledFromPurchaseView)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// The text is parsed and then dropped; nothing is kept, and true is returned once parsing
        /// returns.
        /// </summary>
        public bool LoadLineItemMaster(string lom)
        {
             clsLineItemMaster olom = new clsLineItemMaster();
            olom.LoadSerialization(lom);

            return true;
        }
	    
	    /// <summary>
	    /// Every value add line (ValueAdd, another configurator's line) is flagged, so the configurator call has
	    /// its own configurator update it against its parent. Lines of other types, the manual line itself among them,
	    /// are not flagged, but their children are searched. Children under a value add are never visited.
	    /// </summary>
	    private void SetUpdateLineOnValueAdds(ref clsLineItemMaster oLIM) 
	    {
            //foreach line item is a value add
            foreach (clsLineItem oLI in oLIM.LineItems)
            {
                if (oLI.ConfiguratorType == ConfiguratorTypes.ValueAdd)
                {
                    oLI.UpdateLine = true;
                }
                else
                {
                    // Recursion goes as deep as the lines are nested; each non-value-add line is
                    // searched in turn.
                    this.SetUpdateLineOnValueAdds(oLI);
                }
            }
        }
	
	    /// <summary>
	    /// LineItems is cast to List&lt;clsLineItem&gt;; a collection of any other type would make
	    /// the cast throw InvalidCastException.
	    /// </summary>
	    private void SetUpdateLineOnValueAdds(clsLineItem oLI) 
	    {
            //foreach line item is a value add
            foreach (clsLineItem oValueAdd in (List<clsLineItem>)oLI.LineItems)
            {
                if (oValueAdd.ConfiguratorType == ConfiguratorTypes.ValueAdd)
                {
                    oValueAdd.UpdateLine = true;
                }
                else
                {
                    this.SetUpdateLineOnValueAdds(oValueAdd);
                }
            }
            return;
        }

        public DateTime LastModified
        {
            set
            {
                return;
            }
        }

        public string PerformanceInfo
        {
            get
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// Returns an empty list, not null, for any input.
        /// </summary>
        public ArrayList GetPrimeContainers(string lom)
        {
            ArrayList oReturn = new ArrayList();
            return oReturn;
        }

        /// <summary>
        /// Drops any conformance rule results, flags value-add lines in the serialized master, and
        /// writes both back into the parameters. It reports true whenever deserialization succeeds.
        /// </summary>
        public bool UpdateProductKnowledge(ref string sUpdatePKParams)
        {
            UpdateProductKnowledgeParams oParams = new UpdateProductKnowledgeParams();
            oParams.LoadSerialization(sUpdatePKParams);

            // Cleared before reserializing, so the caller never gets rule results back from this
            // configurator.
            oParams.SerializedConformanceRuleResults = null;

            clsLineItemMaster oLom = new clsLineItemMaster();
            oLom.LoadSerialization(oParams.SerializedLineItemMaster);
            this.SetUpdateLineOnValueAdds(ref oLom);
            oParams.SerializedLineItemMaster = oLom.GetSerialization();

            sUpdatePKParams = oParams.GetSerialization();

            return true;
        }

        /// <summary>
        /// Always false; assignments are dropped.
        /// </summary>
        public bool AllowMultiSelect
        {
            get
            {
                return false;
            }
            set
            {
                return;
            }
        }

        public bool AllowChangeBrandOnEdit { get; set; }

        public bool UpdateAssessmentBasedOnConfiguration { get; set; }

        public bool TestMode
        {
            set
            {
                return;
            }
        }

        public System.DateTime MarkupDate
        {
            get
            {
                return m_dtMarkupDate;
            }
            set
            {
                m_dtMarkupDate = value;
            }
        }

        public PricingVersions PricingVersion
        {
            set
            {
                return;
            }
        }

        /// <summary>
        /// Pass in an olm get back the lead time.
        /// </summary>
        public string GetLeadTime(string olom)
        {
            // create olm - we have it serialized
            clsLineItemMaster oLIM = new clsLineItemMaster();
            // Builds <LeadTime><leadtime version="1.0"><LI .../></leadtime></LeadTime>, but
            // returns only the InnerXml of the leadtime element, so the caller gets just the LI
            // element string, such as <LI ID="..." LT="10" PT="4" />.
            oLIM.LoadSerialization(olom);
            XmlDocument oDoc = new XmlDocument();
            oDoc.LoadXml("<LeadTime></LeadTime>");
            XmlAttribute oxatt;
            XmlNode oLT;

            XmlNode oNode = oDoc.DocumentElement;

            // create the parent node: <leadtime>
            oLT = oDoc.CreateNode(XmlNodeType.Element, "leadtime", "");
            oxatt = oDoc.CreateAttribute("version");
            oxatt.Value = "1.0";
            oLT.Attributes.Append(oxatt);

            oNode.AppendChild(oLT);

            // Moves to the new leadtime element so that LI is appended under it and its InnerXml
            // is returned.
            oNode = oNode.FirstChild;

            // create the node: <LI> holds LT and PT for the first line item
            oLT = oDoc.CreateNode(XmlNodeType.Element, "LI", "");
            oxatt = oDoc.CreateAttribute("ID");
            // Only the first line item is read, so the master must hold at least one. LT takes
            // LeadTime and PT takes PurchasingLeadTime, each written with ToString.
            oxatt.Value = ((clsLineItem)oLIM.LineItems[0]).LineItemID.ToString();
            oLT.Attributes.Append(oxatt);

            oxatt = oDoc.CreateAttribute("LT");
            oxatt.Value = ((clsLineItem)oLIM.LineItems[0]).LeadTime.ToString();
            oLT.Attributes.Append(oxatt);

            oxatt = oDoc.CreateAttribute("PT");
            oxatt.Value = ((clsLineItem)oLIM.LineItems[0]).PurchasingLeadTime.ToString();
            oLT.Attributes.Append(oxatt);

            oNode.AppendChild(oLT);

            return oNode.InnerXml;

        }

        /// <summary>
        /// Like the one-argument overload, it returns an empty list for any input.
        /// </summary>
        public ArrayList GetPrimeContainers(string olomm, int DrawSection)
        {
            ArrayList oReturn = new ArrayList();

            return oReturn;
        }

        public ArrayList GetPrimeContainersFromUnitConfig(string UnitConfiguration, int DrawSection)
        {
            ArrayList oReturn = new ArrayList();

            return oReturn;
        }

        /// <summary>
        /// Flags value-add lines for the copy. It then rewrites each child of LineItemBOMs in the
        /// unit configuration so that its first attribute holds the matching line item's ID, taken
        /// by position.
        /// </summary>
        public bool UpdateLineItemMasterForCopy(ref string paramsSerialization)
        {
            CallConfiguratorCopyParams oParams = new CallConfiguratorCopyParams();
            oParams.LoadSerialization(paramsSerialization);

            clsLineItemMaster oLom = oParams.LineItemMaster;
            this.SetUpdateLineOnValueAdds(ref oLom);
            

            if (oLom.UnitConfiguration != null && oLom.UnitConfiguration.Length > 0)
            {
                XmlDocument oXmlDoc = new XmlDocument();
                // Keeps the unit configuration's whitespace so the reserialized XML differs only
                // in the rewritten IDs.
                oXmlDoc.PreserveWhitespace = true;
                oXmlDoc.LoadXml(oLom.UnitConfiguration);

                XmlNode oXmlNodeStart = oXmlDoc.DocumentElement;

                if (oXmlNodeStart != null)
                {
                    XmlNode oxnLineItemBOMs = oXmlNodeStart.SelectSingleNode("LineItemBOMs");

                    if (oxnLineItemBOMs != null)
                    {
                        int iCounter = 0;
                        foreach (XmlNode oxnLineItem in oxnLineItemBOMs.ChildNodes)
                        {
                            //also update the line item ids, they need to match between the normal line items and the ones in the unit config
                            if (oLom.LineItemCount() > iCounter)
                            {
                                clsLineItem oLI = (clsLineItem)oLom.LineItems[iCounter];
                                // The first attribute is assumed to be the ID; the attribute name
                                // is not checked.
                                oxnLineItem.Attributes[0].Value = oLI.LineItemID.ToString();
                            }
                            iCounter++;
                        }
                    }
                }

                // Cleared only when a unit configuration was present; a master without one keeps
                // its NumberLocked value.
                oLom.NumberLocked = false;
                oLom.UnitConfiguration = oXmlDoc.OuterXml;
            }

            oParams.LineItemMaster = oLom;
            paramsSerialization = oParams.GetSerialization();

            // Always reports true once the parameters have been deserialized and rewritten.
            return true;
        }

        /// <summary>
        /// NotImplemented
        /// </summary>
        /// <param name="Params"></param>
        /// <returns></returns>
        public bool ApplyGlobalChanges(ref string Params)
        {
            return false;
        }

        public bool ApplyGlobalChangesSeries(ref string Params)
        {
            return false;
        }

        /// <summary>
        /// Not Implemented
        /// </summary>
        /// <param name="lom"></param>
        /// <param name="Data"></param>
        /// <returns></returns>
        public bool GetPKData(string lom, ref string Data)
        {
            return false;
        }

        public bool SetPKData(ref string lom, string Data)
        {
            return false;
        }

        public bool GenerateBOMForUnitConfig(ref clsLineItemMaster lom)
        {
            throw new NotSupportedException();
        }

        public bool GenerateBOMForUnitConfig(ref string olom)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Not implemented.
        /// </summary>
        /// <param name="paramsSerialization"></param>
        /// <returns></returns>
        public TranslatorReturnCodes TranslateLineItemDescription(ref string paramsSerialization)
        {
            // Reports Success and leaves the parameters untouched.
            return TranslatorReturnCodes.Success;
        }

        public bool UpdateLineItem(ref string olim, bool UpdatePrice)
        {
            throw new NotSupportedException();
        }

        private string GetAttrValue(XmlNode node, int Count)
        {
            return node.Attributes.Item(Count).Value;
        }

        //Sets the quote object for use in the dealer price property drawing tabs.
        //Quote is serialized.
        public string QuoteSerialized
        {
            // Each assignment parses the text into a new clsQuotation, which the forms receive on
            // the next add or edit.
            get
            {
                return this.m_sQuote;
            }
            set
            {
                this.m_sQuote = value;
                this.m_oQuote = new clsQuotation();
                m_oQuote.LoadSerialization(this.m_sQuote);
            }
        }

        //We can specify a maximum quantity limit that we want.
        public double MaximumLineQuantity
        {
            get
            {
                return this.m_dQuantityLimit;
            }
            set
            {
                this.m_dQuantityLimit = value;
            }
        }

        #region Stub Fluff Stuff

        public string GetWindowGroupReportingXML(string oLIMSerialization)
        {
            return string.Empty;
        }

        /// <summary>
        /// Returns null rather than an empty list.
        /// </summary>
        public List<int> RemoveValueAddBranchList(ref string lineItemMaster)
        {
            return null;
        }

        public ZALDETIA.CommonLibrary.QuoteSpecialOrderApprovalChanges ForceQuoteSpecialOrderApproval
        {
            // Always NoChange; assignments are dropped.
            get { return ZALDETIA.CommonLibrary.QuoteSpecialOrderApprovalChanges.NoChange; }
            set { return; }
        }
    
        #endregion

        #region SDLC Stuff Not Implemented


        /// <summary>
        /// NotImplemented
        /// </summary>
        /// <param name="lom"></param>
        /// <returns></returns>
        public string GetBOMXml(string lom)
        {
            // Returns an empty string for any input.
            string strBOM = "";
            return strBOM;
        }

        public bool NewLineItemMasterFromStockUnit(ref string lom)
        {
            throw new NotImplementedException();
        }

        public bool UpdateStockUnitProductKnowledge(ref string lom, ref string Changes, bool IgnoreChangedPKData, out string HashCodes, out string[] OverridePriceModsPerLine)
        {
            throw new NotImplementedException();
        }

        public bool NewStockUnitLineItemMaster(ref string lom, out string HashCodes)
        {
            throw new NotImplementedException();
        }

        public bool EditStockUnitLineItemMaster(ref string lom, out string HashCodes)
        {
            throw new NotImplementedException();
        }

        public bool LoadNewLineItemMasterFromUnitConfig(ref string sLIM)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Returns -1 and leaves both ref arguments unchanged.
        /// </summary>
        public int CallAddFormForWindowsetID(ref System.Drawing.Image WindowsetDisplayImage, ref string WindowsetDisplayName)
        {
            return -1;
        }
        #endregion

        public bool KeepLineNumbersOnCopy { get { return m_bKeepLineNumbersOnCopy; } set { m_bKeepLineNumbersOnCopy = value; } }

        public string UserConfigurationChangesSerialized { get; set; }

        /// <summary>
        /// Loads the encrypted configuration files and the localized configuration.
        /// </summary>
        /// <param name="overrideConfigDirectory">Directory to read the configuration from; the assembly directory when empty.</param>
        private void LoadConfiguration(string overrideConfigDirectory)
        {
            // Reads every *.config.enc file in the directory, in the order GetOrderedConfigFiles
            // gives them, and decrypts them into one XML text. It applies that text, then any
            // localized configuration, then TerminalServerPaths.xml, so each later source
            // overrides the earlier ones.
            string sConfigXml;
            DirectoryInfo oConfigDir = null;
            Encryption oEncryption = new Encryption();
            string sConfigDirectory = overrideConfigDirectory;
            if (string.IsNullOrEmpty(sConfigDirectory))
            {
                // With no override, the files are read from the folder that holds this assembly.
                sConfigDirectory = typeof(ManualLineConfigurator).Assembly.Location;
                sConfigDirectory = Path.GetDirectoryName(sConfigDirectory);
            }

            oConfigDir = new DirectoryInfo(sConfigDirectory);
            FileInfo[] oConfigFiles = oConfigDir.GetFiles("*.config.enc");
            // A failure to decrypt or to parse the result propagates out of Initialize, so no
            // database path is chosen.
            sConfigXml = oEncryption.DecryptAndUpdateIP(Encryption.GetOrderedConfigFiles(oConfigFiles, "configurator", ".config.enc"), new List<FileInfo>());

            XmlDocument oXmlDoc = new XmlDocument();
            oXmlDoc.LoadXml(sConfigXml);
            this.ProcessTree(oXmlDoc.DocumentElement);

            if (oConfigDir != null)
            {
                oXmlDoc = ConfiguratorUtilities.GetLocalizedConfiguration(oConfigDir);
                if (oXmlDoc != null)
                {
                    // Applied after the main configuration, so any attribute it repeats replaces
                    // the earlier value.
                    this.ProcessTree(oXmlDoc.DocumentElement);
                }
            }

            // Runs last, so a tsdatabasepath entry overrides the TerminalServerDatabaseDirectory
            // attribute.
            this.FindTerminalServicesDatabaseDirectory();
        }

        /// <summary>
        /// Applies the node's own attributes, then looks only at its direct children. Children
        /// named "config" are walked recursively, and a ManualLineProductCodes child replaces the
        /// product code list. Other children are skipped. Attributes met later in document order
        /// override earlier ones, so for &lt;root MaximumQuantity="10"&gt;&lt;config
        /// MaximumQuantity="20"/&gt;&lt;/root&gt; the limit ends at 20.
        /// </summary>
        private void ProcessTree(XmlNode node)
        {
            if (node != null)
            {
                this.ProcessNode(node);
            }

            if (node.HasChildNodes)
            {
                // The loop reuses the parameter as its cursor; the recursive calls get their own
                // copy, so sibling order is kept.
                for (node = node.FirstChild; node != null; node = node.NextSibling)
                {
                    if (node.Name == "config")
                    {
                        this.ProcessTree(node);
                    }
                    else if (node.Name == "ManualLineProductCodes")
                    {
                        // A second ManualLineProductCodes node would replace the first, so only
                        // the last one counts.
                        this.m_oMLProductCodes = this.LoadProductCodes(node);
                    }
                }
            }
        }

        /// <summary>
        /// Turns each ProductCode child into one code. Child elements it does not know are ignored,
        /// and missing ones leave the property at its default. For example,
        /// &lt;ProductCode&gt;&lt;ID&gt;3&lt;/ID&gt;&lt;Code&gt;X&lt;/Code&gt;&lt;/ProductCode&gt;
        /// gives ID 3 and Code "X", with Description and CustomerImpacted left at their defaults.
        /// </summary>
        private List<UI.ManualLineProductCode> LoadProductCodes(XmlNode node)
        {
            List<UI.ManualLineProductCode> oCodes = new List<UI.ManualLineProductCode>();
            foreach (XmlNode oCodeNode in node.SelectNodes("ProductCode"))
            {
                UI.ManualLineProductCode oCode = new UI.ManualLineProductCode();
                foreach (XmlNode oValueNode in oCodeNode.ChildNodes)
                {
                    switch (oValueNode.Name)
                    {
                        case "ID":
                            // Text that is not an integer makes Convert.ToInt32 throw
                            // FormatException, which stops LoadConfiguration and Initialize.
                            oCode.ID = Convert.ToInt32(oValueNode.InnerText);
                            break;
                        case "Code":
                            oCode.Code = oValueNode.InnerText;
                            break;
                        case "Description":
                            oCode.Description = oValueNode.InnerText;
                            break;
                        case "CustomerImpacted":
                            // Convert.ToBoolean accepts only "True" or "False", in any case and
                            // with surrounding spaces allowed.
                            oCode.CustomerImpacted = Convert.ToBoolean(oValueNode.InnerText);
                            break;
                    }
                }
                oCodes.Add(oCode);
            }
            return oCodes;
        }

        /// <summary>
        /// Reads only element nodes and matches attribute names exactly, case included; unknown
        /// attributes are ignored. A value that does not parse throws, which stops the rest of the
        /// configuration from loading.
        /// </summary>
        private void ProcessNode(XmlNode node)
        {
            IFormatProvider oFormat = CultureInfo.InvariantCulture;
            if (XmlNodeType.Element == node.NodeType)
            {
                foreach (XmlNode oAttr in node.Attributes)
                {
                    switch (oAttr.Name)
                    {
                        case "InternalLineTypeID":
                            // int.Parse here uses the current culture, while MaximumQuantity below
                            // is parsed with the invariant culture.
                            this.m_iInternalLineTypeId = int.Parse(oAttr.Value.ToString());
                            break;
                        case "DealerPriceName":
                            this.m_sDealerPriceName = oAttr.Value.ToString();
                            break;
                        case "MaximumQuantity":
                            // With the invariant culture, "1.5" means one and a half whatever the
                            // machine's locale; a value such as "1,5" throws FormatException.
                            this.m_dMaximumQuantity = double.Parse(oAttr.Value.ToString(), oFormat);
                            break;
                        case "LineTypeDefaultID":
                            this.m_iLineItemDefaultId = int.Parse(oAttr.Value.ToString());
                            break;
                        case "AllowSpecialOrder":
                            // bool.Parse takes "true" or "false" in any case; "1" or "yes" throws
                            // FormatException.
                            this.m_AllowSpecialOrder = bool.Parse(oAttr.Value.ToString());
                            break;
                        case "AlwaysUseInternalForm":
                            this.m_AlwaysUseInternalForm = bool.Parse(oAttr.Value.ToString());
                            break;
                        case "UseExtraParentLayer":
                            this.m_UseExtraParentLayer = bool.Parse(oAttr.Value.ToString());
                            break;
                        case "DisplayPartNumber":
                            this.m_DisplayPartNumber = bool.Parse(oAttr.Value.ToString());
                            break;
                        case "AlwaysSpecialOrder":
                            this.m_AlwaysSpecialOrder = bool.Parse(oAttr.Value.ToString());
                            break;
                        case "TerminalServerDatabaseDirectory":
                            // An empty value leaves the earlier directory unchanged.
                            if (oAttr.Value.Length > 0)
                            {
                                this.m_sTerminalServerDatabaseDirectory = oAttr.Value;
                                string sUserName = Environment.GetEnvironmentVariable("USERNAME");
                                if (sUserName != null && sUserName.Length > 0)
                                {
                                    this.m_sTerminalServerDatabaseDirectory = Path.Combine(this.m_sTerminalServerDatabaseDirectory, sUserName);
                                }
                                if (this.m_sTerminalServerDatabaseDirectory.EndsWith("\\"))
                                {
                                    // Removes only the last backslash, so the file names that
                                    // Initialize appends with a leading backslash do not end up
                                    // with two separators.
                                    this.m_sTerminalServerDatabaseDirectory = this.m_sTerminalServerDatabaseDirectory.Substring(0, this.m_sTerminalServerDatabaseDirectory.LastIndexOf("\\"));
                                }
                            }
                            break;
                        case "UseSharedAppFolderForTerminalServices":
                            this.bUseSharedAppFolderForTerminalServices = bool.Parse(oAttr.Value);
                            break;
                        case "UsePurchaseQtyForInternalForm":
                            this.m_UsePurchaseQtyForInternalForm = bool.Parse(oAttr.Value);
                            break;
                        case "PrefixManualLineItems":
                            this.m_bPrefixManualLineItems = bool.Parse(oAttr.Value);
                            break;
                        case "ManualLineUnitType":
                            this.m_sManualLineUnitType = oAttr.Value;
                            break;
                        case "UseManualPartNbrAsProductCode":
                            this.m_bUseManualPartNbrAsProductCode = bool.Parse(oAttr.Value);
                            break;
                        case "ManualLineUnitTypeInternal":
                            this.m_sManualLineUnitTypeInternal = oAttr.Value;
                            break;
                        case "ForceNegativeListWhenAllowed":
                            this.m_bForceNegativeListWhenAllowed = bool.Parse(oAttr.Value);
                            break;
                        case "DefaultDiscountPct":
                            this.m_bDefaultDiscountPct = bool.Parse(oAttr.Value);
                            break;
                        case "ListPriceOnInternalForm":
                            this.m_bListPriceOnInternalForm = bool.Parse(oAttr.Value);
                            break;
                        case "ManualLineForContractorUnitType":
                            this.m_sManualLineForContractorUnitType = oAttr.Value;
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Reads TerminalServerPaths.xml from the assembly folder even when an override
        /// configuration directory was given. The first child named tsdatabasepath, in any case and
        /// ignoring surrounding spaces, sets the directory with the same user-name and
        /// trailing-backslash rules as the configuration attribute.
        /// </summary>
        private void FindTerminalServicesDatabaseDirectory()
        {
            string sPathsFile = typeof(ManualLineConfigurator).Assembly.Location;
            sPathsFile = Path.GetDirectoryName(sPathsFile);
            sPathsFile += "\\TerminalServerPaths.xml";

            // When the file is absent, the directory from the configuration or the constructor
            // stays in place.
            if (File.Exists(sPathsFile))
            {
                XmlDocument oXmlDoc = new XmlDocument();
                oXmlDoc.Load(sPathsFile);
                foreach (XmlNode oNode in oXmlDoc.DocumentElement.ChildNodes)
                {
                    if (oNode.Name.ToLower().Trim() == "tsdatabasepath")
                    {
                        this.m_sTerminalServerDatabaseDirectory = oNode.InnerText;
                        string sUserName = Environment.GetEnvironmentVariable("USERNAME");
                        if (sUserName != null && sUserName.Length > 0)
                        {
                            this.m_sTerminalServerDatabaseDirectory = Path.Combine(this.m_sTerminalServerDatabaseDirectory, sUserName);
                        }
                        if (this.m_sTerminalServerDatabaseDirectory.EndsWith("\\"))
                        {
                            this.m_sTerminalServerDatabaseDirectory = this.m_sTerminalServerDatabaseDirectory.Substring(0, this.m_sTerminalServerDatabaseDirectory.LastIndexOf("\\"));
                        }
                        // Later tsdatabasepath entries are ignored.
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Builds the application configuration once. When AppConfig was never set, an unloaded
        /// instance is used, and the forms and CommentDefaultValue read from that.
        /// </summary>
        private void PrepareAppConfigCP()
        {
            if (this.m_oAppConfigCP == null)
            {
                this.m_oAppConfigCP = new clsApplicationConfiguration(null, true);
                if (this.m_sAppConfigCP != null)
                {
                    this.m_oAppConfigCP.LoadSerialization(this.m_sAppConfigCP);
                }
            }
        }

        /// <summary>
        /// Disposes the calling thread's Windows Forms controls, so it only reaches forms created
        /// on the thread that calls Dispose.
        /// </summary>
        protected void ThisDocument_Close()
        {
            WinFormsHelper.Cleanup();
        }

        /// <summary>
        /// Always reports Imperial.
        /// </summary>
        public ManufacturerMeasurementTypes GetBackendMeasurementType()
        {
            return ManufacturerMeasurementTypes.Imperial;
        }

        #region Internal Definitions ##
        internal class ExternDll
        {
            public const string User32 = "User32.dll";
            public const string Kernel32 = "Kernel32.dll";
        }

        /// <summary>
        /// These methods are safe to use.  That means they use a demand-linked assertion: 
        /// This demand filters down the call stack to the point that the Unmanaged Code permission is asserted.
        /// </summary>
        [System.Security.SuppressUnmanagedCodeSecurity]
        internal class SafeNativeMethods
        {
            /// <summary>
            /// The thread ID it returns is the form EnumThreadWindows expects, which is why the
            /// kernel call is used instead of a managed thread ID.
            /// </summary>
            [DllImport(ExternDll.Kernel32, CharSet = CharSet.Auto, ExactSpelling = true)]
            public static extern int GetCurrentThreadId();
        }

        /// <summary>
        /// These methods are unsafe to use can elevate permissions.
        /// </summary>
        [System.Security.SuppressUnmanagedCodeSecurity]
        internal class UnsafeNativeMethods
        {
            /// <summary>
            /// Calls the callback for each top-level window of the given thread and stops early
            /// only when the callback returns false.
            /// </summary>
            [DllImport(ExternDll.User32, CharSet = CharSet.Auto, ExactSpelling = true)]
            public static extern bool EnumThreadWindows(int dwThreadId, NativeMethods.EnumThreadWindowsCallback lpfn, HandleRef lParam);

            [DllImport(ExternDll.User32, CharSet = CharSet.Auto, ExactSpelling = true)]
            public static extern bool IsWindow(HandleRef hWnd);
        }

        internal class NativeMethods
        {
            /// <summary>
            /// Passed as the callback's lParam, which the callback never reads.
            /// </summary>
            public static HandleRef NullHandleRef = new HandleRef(null, IntPtr.Zero);

            public delegate bool EnumThreadWindowsCallback(IntPtr hWnd, IntPtr lParam);
        }

        // Helper class for Windows Forms
        internal class WinFormsHelper
        {
            /// <summary>
            /// Runs synchronously, so the inline delegate needs to live only for the length of the
            /// call.
            /// </summary>
            public static void Cleanup()
            {
                try
                {
                    UnsafeNativeMethods.EnumThreadWindows(SafeNativeMethods.GetCurrentThreadId(), new NativeMethods.EnumThreadWindowsCallback(Callback), NativeMethods.NullHandleRef);
                }
                // Windows' calls are missing under Mono: there are no native windows of the thread to go through.
                catch (System.Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException)
                {
                }
            }

            /// <summary>
            /// Control.FromHandle gives null for windows not created by Windows Forms, so those are
            /// skipped; returning true keeps the enumeration going over every window of the thread.
            /// </summary>
            private static bool Callback(IntPtr hWnd, IntPtr lparam)
            {
                Control control = Control.FromHandle(hWnd);

                if (control != null)
                {
                    control.Dispose();
                }

                return true;
            }
        }

        #endregion

    }
}
