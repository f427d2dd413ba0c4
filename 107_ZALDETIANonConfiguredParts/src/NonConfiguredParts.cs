/*
 * Acts as a configurator for catalog parts that need no configuration: callers set properties,
 * call Initialize, then create, edit, copy or refresh line item masters through serialized
 * parameter strings. Initialize reads an encrypted settings file into fields, picks remote or
 * local data access from DataAccessMode and the product knowledge version, and may load reason
 * codes. New and edited lines come from the AddForm dialog or a quick code and are turned into
 * line item masters by Convertor. SyncLineItemMaster then carries quote-side values from the old
 * master onto the new one. Many interface members return fixed values or ignore what they are
 * given.
 */
#region Using

using System;
using System.IO;
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using System.Data;
using System.Reflection;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Security;
using WeltaRia;
using WeltaRia.Log;

using ZALDETIA.NonConfiguredParts.Data;
using ZALDETIA.NonConfiguredParts.UI;

using FENMERO.ParadigmSqlRetry.Policy;
using FENMERO.ParadigmSqlRetry.SqlServer;

#endregion // Using

namespace ZALDETIA.NonConfiguredParts
{
    #region NonConfiguredParts
    public partial class NonConfiguredParts
        : MarshalByRefObject
        , IConfigurator
    {
        #region Constructor

        /// <summary>
        /// Creates the lists that the serialized-property setters and config parsing fill. bRemote
        /// stays false until DataAccessMode is set, so Initialize takes the local path unless the
        /// mode is set first.
        /// </summary>
        public NonConfiguredParts()
        {
            alDiscounts = new clsNamefValueList();
            m_oAvailablePromotions = new PromotionList();
            eLocalDataAccessType = LocalDataAccessTypes.Data;
            alOverRidePricePart = new ArrayList();

            // Terminal Services
            m_sTerminalServerDatabaseDirectory = System.Environment.GetEnvironmentVariable("USERPROFILE");
            // The user profile folder set just above is only the fallback terminal-services
            // directory. A TerminalServerDatabaseDirectory config attribute or a
            // TerminalServerPaths.xml file replaces it during Initialize.
            bUseSharedAppFolderForTerminalServices = false;
        }

        #endregion // Constructor

        #region InitializeLifetimeService

        /// <summary>
        /// Returning null gives this remoted object an infinite lease under .NET remoting, so the
        /// lease never expires and disconnects it while a client in another application domain
        /// still holds a proxy.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            return null;
        }//endof InitializeLifetimeService

        #endregion // InitializeLifetimeService

        #region Properties

        public string ProdNodeImageOverlayRepositorySerialized { protected get; set; }

        public WeltaRia.Log.LogUtility CallerVerboseDebugLog { get; set; }

        public bool AllowPerformanceDataToBeWritten
        {
            get { return m_bAllowPerformanceDataToBeWritten; }
            set { m_bAllowPerformanceDataToBeWritten = value; }
        }

        public bool UseRaptorDBForTestPK { get; set; }


        public string CentralizedProductFilterRules { get; set; }


        public WebConfiguratorContext WebContext { set; get; }

        public ConfigurationSessionPerformanceInfo ConfigurationSessionPerformanceData { get; set; }

        public string PreferenceGroupsConfigurationXML { get; set; }

        /// <summary>
        /// Warranties, brands and the current brand are not kept: reads give null or 0 and writes
        /// are dropped.
        /// </summary>
        public string WarrantiesAvailableSerialized
        {
            get { return null; }
            set { }
        }
        public List<int> BrandsAllowed
        {
            get { return null; }
            set { }
        }
        public int CurrentBrandID
        {
            get { return 0; }
            set { }
        }

        /// <summary>
        /// Hands the brand list back unchanged; the modification flag has no effect here.
        /// </summary>
        public string GetBrandsSerialized(string sBrandListSerialized, bool AllowPKModifications)
        {
            return sBrandListSerialized;
        }

        /// <summary>
        /// Reads the stored LatestVersionNumber, which is 1 until set, without needing Initialize
        /// to have run.
        /// </summary>
        public int GetLatestVersionNumberWithoutInitialize()
        {
            return this.LatestVersionNumber;
        }

        public Guid CurrentVersion
        {
            get { return currentVer; }
            set { currentVer = value; }
        }//endof CurrentVersion-get

        /// <summary>
        /// Builds a freshly constructed EmailMessageGroup on each read and returns its
        /// serialization, so nothing set earlier is carried between reads.
        /// </summary>
        public string EmailMessages
        {
            get { return new ZALDETIA.CommonLibrary.EmailMessageGroup().GetSerialization(); }
        }//endof EmailMessages

        public DateTime LastModified
        {
            set {; }
        }//endof LastModified

        public string PKVersionXML
        {
            set { ; }
        }

        /// <summary>
        /// Both prime container queries return a new empty list whatever the arguments.
        /// </summary>
        public ArrayList GetPrimeContainers(string olomm, int DrawSection)
        { return new ArrayList(); }

        public ArrayList GetPrimeContainersFromUnitConfig(string UnitConfiguration, int DrawSection)
        { return new ArrayList(); }
        /// <summary>
        /// Write-only. The stored value, which starts at 1, seeds every Convertor this class
        /// creates.
        /// </summary>
        public int NextMinorLineNumber
        {
            set { m_iNextMinorLineNumber = value; }
        }//endof NextMinorLineNumber


        public int CompiledPKDLLType { set { ; } }

        /// <summary>
        /// Reports success without changing lom; GetLineItemMaster below does the same.
        /// </summary>
        public bool GenerateBOM(ref string lom)
        {
            return true;
        }

        public bool GetLineItemMaster(ref string lom)
        {
            return true;
        }

        public bool LockMullType { set { ; } }

        public bool DebugMode
        {
            get { return bdebug; }
            set { bdebug = value; }

        }//endof DebugMode

        public bool ShowPKErrorDialog { set { ; } }

        public int FractionTolerance { set { ; } }

        public bool NewEDILineItemMaster(ref string olom, string EdiData, ref string ErrorMessage)
        {
            // not implemented
            return false;
        }
        public string[] GetBomItemNames(ConfiguratorBomItemTypes itemType)
        {
            return null;
        }

        /// <summary>
        /// Reports success without applying the new quantity to lom.
        /// </summary>
        public bool ApplyQuantityChange(ref string lom, float NewQuantity, ref string ErrorMessage)
        {
            return true;
        }

        /// <summary>
        /// PK data transfer is not supported in either direction: both methods return false and
        /// leave their ref arguments as passed.
        /// </summary>
        public bool GetPKData(string lom, ref string Data)
        {
            return false;
        }

        public bool SetPKData(ref string lom, string Data)
        {
            return false;
        }
        /// <summary>
        /// Passed to UpdateLineItem, GetNewLIMFromNCI, the edit and copy conversions, and the
        /// pricing sync in SyncLineItemMaster to decide whether overridden prices survive a
        /// rebuild.
        /// </summary>
        public bool KeepOverRidePricing
        {
            get { return bKeepOverRidePricing; }
            set { bKeepOverRidePricing = value; }
        }

        /// <summary>
        /// Only handed on to Pricing.ConfiguratorSyncPricing during SyncLineItemMaster.
        /// </summary>
        public bool KeepOverriddenCustomerPricing
        {
            get { return m_bKeepOverriddenCustomerPricing; }
            set { m_bKeepOverriddenCustomerPricing = value; }
        }//endof KeepOverriddenCustomerPricing

        /// <summary>
        /// Any write throws; the icon has to come in as base64 text through AppIconImage instead.
        /// </summary>
        public Icon AppIcon
        {
            set
            {
                throw new System.Exception("AppIcon property should no longer be used.  Use AppIconImage instead.  This property is not compatiable with appDomains");
            }//endof set
        }//endof AppIcon
        /// <summary>
        /// Rejects every code.
        /// </summary>
        public bool ValidItemCode(string Code)
        {
            return false;
        }//endof ValidItemCode
        /// <summary>
        /// Decodes a base64 icon and keeps it in iconAppIcon, which every AddForm dialog then
        /// shows. Text that is not valid base64 throws FormatException from
        /// Convert.FromBase64String before the stored icon is replaced.
        /// </summary>
        public string AppIconImage
        {
            set
            {
                MemoryStream ms = new MemoryStream(Convert.FromBase64String(value));
                iconAppIcon = new Icon(ms);
            }//endof set
        }//endof AppIconImage
        public string Token
        { set { ; } }//endof Token

        /// <summary>
        /// PrivatePath
        /// </summary>
        public string PrivatePath
        {
            get { return sprivatepath; }
            // Besides storing the path, each set passes it to PrivateBinPathManager.
            // GetReasonCodes also strips this text from PKPath to find the folder of the local
            // reason-code database.
            set
            {
                sprivatepath = value;
                PrivateBinPathManager.AddPrivateBinPath(sprivatepath);
            }
        }
        /// <summary>
        /// PkVersionNumber
        /// </summary>
        public int PKVersionNumber
        {
            get { return pkversionnum; }
            set { pkversionnum = value; }
        }

        #region BrandConfiguraotrVersions
        /// <summary>
        /// Inserts or replaces the version for a brand. The dictionary is created on first use, so
        /// a repeated brandID keeps only the last version given.
        /// </summary>
        public void AddBrandConfiguraotrVersion(int brandID, Guid version)
        {
            if (m_brandConfiguratorVersions == null)
            {
                m_brandConfiguratorVersions = new Dictionary<int, Guid>();
            }

            if (m_brandConfiguratorVersions.ContainsKey(brandID))
            {
                m_brandConfiguratorVersions[brandID] = version;
            }
            else
            {
                m_brandConfiguratorVersions.Add(brandID, version);
            }
        }
        #endregion // BrandConfiguraotrVersions

        public int ManufacturerMeasurementType { set { ; } }

        public int UserMeasurementType { set { ; } }
        public int CurrentVersionNumber
        {
            get { return versionnum; }
            set { versionnum = value; }
        }//endof CurrentVersionNumber

        public int LatestVersionNumber
        {
            get { return m_iLatestVersionNumber; }
            set { m_iLatestVersionNumber = value; }
        }//endof LatestVersionNumber

        /// <summary>
        /// Brand to PK version map filled by AddBrandPKVersion and created lazily there.
        /// </summary>
        private Dictionary<int, int> m_brandPKversions;

        public string PerformanceInfo
        {
            get
            {
                return null;
            }
        }//endof PerformanceInfo
        public bool ScreensRequired
        { set { ; } }
        /// <summary>
        /// Stored and handed to every data access Initialize call as the effective date.
        /// </summary>
        public DateTime EffectiveDate
        {
            set { dtEffectiveDate = value; }
        }//endof EffectiveDate

        /// <summary>
        /// Copied onto each new line item master in GetNewLIMFromNCI.
        /// </summary>
        public bool IsDealerQuoteLine
        {
            set { m_bIsDealerQuoteLine = value; }
        }//endof IsDealerQuoteLine

        /// <summary>
        /// Stamped on every converted line item and line item master as its configurator.
        /// </summary>
        public Guid ConfiguratorID
        {
            get { return configuratorID; }
            set { configuratorID = value; }
        }//endof ConfiguratorID

        /// <summary>
        /// Reading serializes the current list. Setting always starts a fresh list, so null or
        /// empty text clears all discounts; the list is passed to every Convertor conversion.
        /// </summary>
        public string AvailableDiscounts
        {
            get { return alDiscounts.GetSerialization(); }
            set
            {
                alDiscounts = new clsNamefValueList();
                if (value != null && value.Length > 0)
                    alDiscounts.LoadSerialization(value);
            }
        }//endof AvailableDiscounts

        /// <summary>
        /// Same replace-on-set rule as AvailableDiscounts; the promotions are only stored and
        /// serialized back here.
        /// </summary>
        public string AvailablePromotions
        {
            get { return m_oAvailablePromotions.GetSerialization(); }
            set
            {
                m_oAvailablePromotions = new PromotionList();
                if (value != null && value.Length > 0)
                    m_oAvailablePromotions.LoadSerialization(value);
            }
        }//endof AvailablePromotions

        public bool EnableTranslator { get; set; }

        /// <summary>
        /// Vendor configurator data is accepted and dropped.
        /// </summary>
        public void SetPKVendorConfiguratorData(String vendorBackendName, String ConfiguratorData)
        {
        }

        public string UserXML
        {
            get { return this.sUserXML; }
            set { this.sUserXML = value; }
        }

        /// <summary>
        /// Serialized user. Initialize loads it into oUser when non-empty, and the raw text is also
        /// passed to the data access Initialize.
        /// </summary>
        public string UserObj
        {
            get { return this.sUserObj; }
            set { this.sUserObj = value; }
        }
        #endregion // Properties

        #region Fields

        /// <summary>
        /// Holds the native library names used by the DllImport declarations below.
        /// </summary>
        internal class ExternDll
        {
            public const string User32 = "User32.dll";
            public const string Kernel32 = "Kernel32.dll";
        }

        internal class SafeNativeMethods
        {
            /// <summary>
            /// Returns the native id of the calling thread, which EnumThreadWindows needs; it is
            /// not the managed thread id.
            /// </summary>
            [System.Runtime.InteropServices.DllImport(NonConfiguredParts.ExternDll.Kernel32, ExactSpelling = true, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
            public static extern int GetCurrentThreadId();
        }

        internal class UnsafeNativeMethods
        {
            /// <summary>
            /// Calls the callback once per top-level window owned by the given thread until the
            /// callback returns false.
            /// </summary>
            [System.Runtime.InteropServices.DllImport(NonConfiguredParts.ExternDll.User32, ExactSpelling = true, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
            public static extern bool EnumThreadWindows(int dwThreadId, NativeMethods.EnumThreadWindowsCallback lpfn, System.Runtime.InteropServices.HandleRef lParam);

            [System.Runtime.InteropServices.DllImport(NonConfiguredParts.ExternDll.User32, ExactSpelling = true, CharSet = System.Runtime.InteropServices.CharSet.Auto)]
            public static extern bool IsWindow(System.Runtime.InteropServices.HandleRef hWnd);
        }

        internal class NativeMethods
        {
            /// <summary>
            /// Zero handle passed as lParam, which the callback does not read.
            /// </summary>
            public static System.Runtime.InteropServices.HandleRef NullHandleRef = new System.Runtime.InteropServices.HandleRef(null, System.IntPtr.Zero);
            public delegate bool EnumThreadWindowsCallback(System.IntPtr hWnd, System.IntPtr lParam);
        }

        #region WinFormsHelper class

        /// <summary>
        /// Disposes the WinForms windows still open on the calling thread; reached from Dispose
        /// when DestoryControlsInDispose is set.
        /// </summary>
        internal class WinFormsHelper
        {
            /// <summary>
            /// Must run on the thread that created the forms, since only that thread's windows are
            /// enumerated.
            /// </summary>
            public static void Cleanup()
            {
                try
                {
                    NonConfiguredParts.UnsafeNativeMethods.EnumThreadWindows(NonConfiguredParts.SafeNativeMethods.GetCurrentThreadId(), Callback,
                    NonConfiguredParts.NativeMethods.NullHandleRef);
                }
                // Windows' calls are missing under Mono: there are no native windows of the thread to go through.
                catch (Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException)
                {
                }
            }
            /// <summary>
            /// Control.FromHandle returns null for windows that are not WinForms controls in this
            /// process, and those are left alone. Returning true keeps the enumeration going
            /// through every window of the thread.
            /// </summary>
            private static bool Callback(System.IntPtr hWnd, System.IntPtr lparam)
            {
                var c = System.Windows.Forms.Control.FromHandle(hWnd);
                if (c != null)
                {
                    c.Dispose();
                }
                return true;
            }
        }
        #endregion // WinFormsHelper class

        /// <summary>
        /// Set through DestoryControlsInDispose; when true, Dispose also closes the thread's
        /// WinForms windows.
        /// </summary>
        private bool bDestoryControlsInDispose;
        /// <summary>
        /// Passed to each AddForm; set through the write-only ReadOnly property.
        /// </summary>
        private bool bReadOnly;
        /// <summary>
        /// SQL connection string from the SqlSeverConnectionString config attribute. In remote mode
        /// the PK version number is appended unless DebugMode is on.
        /// </summary>
        private string ConnectionString;
        private string sUserXML;
        private string sUserObj;
        /// <summary>
        /// Built by Initialize from sUserObj. Its Manufacturer flag and security XML steer
        /// reason-code loading and the copy price rules.
        /// </summary>
        private User.clsUser oUser;
        private bool bLeadTimeVisible;
        private Guid currentVer;
        /// <summary>
        /// Item numbers from repeated OverRidePricePart config attributes; parts listed here may
        /// keep an overridden price.
        /// </summary>
        private ArrayList alOverRidePricePart;
        private int versionnum;
        private string operatingPath;
        private Guid configuratorID;
        private int pkversionnum;
        private string sprivatepath;
        private bool bdebug = false;
        /// <summary>
        /// Connection string for reading reason codes over SQL. When empty, remote and manufacturer
        /// sessions get an empty reason-code list.
        /// </summary>
        private string m_sCenterpointConnection = "";
        private bool m_bIsDealerQuoteLine;
        private clsNamefValueList alDiscounts;
        private PromotionList m_oAvailablePromotions;
        private LocalDataAccessTypes eLocalDataAccessType;
        private Icon iconAppIcon;
        private bool bKeepOverRidePricing;
        private bool m_bKeepOverriddenCustomerPricing;
        /// <summary>
        /// From AddPriceAsModifier config; passed to every Convertor conversion.
        /// </summary>
        private bool bAddPriceAsModifier;
        /// <summary>
        /// From RecalculateDiscounts config; used only by the pricing sync.
        /// </summary>
        private bool bRecalculateDiscounts;
        /// <summary>
        /// From AllowOverrideForAllParts config; when true every part is treated as
        /// price-overridable.
        /// </summary>
        private bool bAllowOverrideForAllParts;
        private bool m_bAllowSellThroughItems;
        private bool m_bKeepLineNumbersOnCopy;
        private System.Collections.Generic.Dictionary<int, Guid> m_brandConfiguratorVersions;
        private ConfiguratorDataAccessModes _dataAccessMode;
        private DateTime dtEffectiveDate;
        private bool m_bAllowPerformanceDataToBeWritten;
        /// <summary>
        /// Set through PKPath; used only to find the local reason-code database.
        /// </summary>
        private string spkpath = "";
        private string m_sTerminalServerDatabaseDirectory;
        private bool bUseSharedAppFolderForTerminalServices;
        private ClientInfo oClientInfo;
        private ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration m_oAppConfigCP;
        private string m_sAppConfigCP;
        /// <summary>
        /// Starts at 1 and seeds each Convertor; only the NextMinorLineNumber setter changes it.
        /// </summary>
        private int m_iNextMinorLineNumber = 1;
        private int m_iLatestVersionNumber = 1;
        /// <summary>
        /// Created by Initialize as remote or local data access. Every item, price and lead time
        /// lookup goes through it, so those calls need Initialize to have run first.
        /// </summary>
        private Data.IDataAccess oDA;
        /// <summary>
        /// Set only by the DataAccessMode setter; true selects RemoteDataAccess and the SQL
        /// reason-code path.
        /// </summary>
        private bool bRemote;
        /// <summary>
        /// Filled by Initialize only when ShowReasonCodes is on; otherwise AddForm receives null.
        /// </summary>
        private ReasonCodeList m_oReasonCodeList;
        private bool m_ShowReasonCodes;
        #region NomenclaturePKTest fields

        private ZALDETIA.CommonLibrary.NomenclaturePKTestResultData m_oNomenclaturePKTestData;
        #endregion // NomenclaturePKTest fields
        #endregion // Fields

        #region Business Logic

        #region AssessmentGrids
        /// <summary>
        /// Returns an empty string for every brand set.
        /// </summary>
        public string GetAssessmentGridConfigurationSerialized(int[] brands)
        {
            return String.Empty;
        }

        #endregion // AssessmentGrids

        /// <summary>
        /// Disposes the data access first, then, when asked, closes this thread's WinForms windows.
        /// Before Initialize oDA is null and that step is skipped.
        /// </summary>
        public void Dispose()
        {
            if (oDA != null)
                oDA.Dispose();

            if (bDestoryControlsInDispose)
                this.ThisDocument_Close();
        }//endof Dispose
        public bool DestoryControlsInDispose
        {
            get { return bDestoryControlsInDispose; }
            set { bDestoryControlsInDispose = value; }
        }//endof DestoryControlsInDispose

        public ConfiguratorDataAccessModes DataAccessMode
        {
            get
            {
                return _dataAccessMode;
            }
            // Setting the mode fixes bRemote: Local gives local access, Remote and TestMode both
            // give remote access, and any other value throws NotImplementedException. It has to be
            // set before Initialize, which reads bRemote once.
            set
            {
                _dataAccessMode = value;
                switch (_dataAccessMode)
                {
                    case ConfiguratorDataAccessModes.Local:
                        this.bRemote = false;
                        break;
                    case ConfiguratorDataAccessModes.Remote:
                    case ConfiguratorDataAccessModes.TestMode:
                        this.bRemote = true;
                        break;
                    default:
                        throw new NotImplementedException(String.Format("Unimplemented data access mode {0}.", this.DataAccessMode));
                }
            }
        }//endof DataAccessMode
        public LocalDataAccessTypes LocalDataAccessType
        { get { return eLocalDataAccessType; } set { eLocalDataAccessType = value; } }//endof LocalDataAccessType

        public int ConfiguratorType
        { set { ; } }

        public ConfiguratorTypes? ParentConfiguratorType { get; set; }

        /// <summary>
        /// Always reports Normal, with a null supplement below.
        /// </summary>
        public ConfiguratorReturnCode ReturnCode
        {
            get { return ConfiguratorReturnCode.Normal; }
        }//endof ReturnCode
        public string ReturnCodeSupplement
        {
            get { return null; }
        }//endof ReturnCodeSupplement

        public string TerminalServerDatabaseDirectory
        {
            get { return m_sTerminalServerDatabaseDirectory; }
            set { m_sTerminalServerDatabaseDirectory = value; }
        }//endof TerminalServerDatabaseDirectory

        public bool UseSharedAppFolderForTerminalServices
        {
            get { return bUseSharedAppFolderForTerminalServices; }
            set { bUseSharedAppFolderForTerminalServices = value; }
        }//endof UseSharedAppFolderForTerminalServices

        /// <summary>
        /// Uses the config files found next to this assembly.
        /// </summary>
        public void Initialize(String preferences)
        {
            this.Initialize(preferences, null);
        }
        /// <summary>
        /// Order matters: config is parsed first so connection strings, flags and the terminal
        /// directory exist; TerminalServerPaths.xml may then override the directory; the user is
        /// loaded; data access is built from all of these; reason codes come last because their
        /// path depends on oUser.
        /// </summary>
        public void Initialize(String preferences, String configFileOverridePath)
        {
            var preferencesList = new clsPreferencesList();
            // Preferences are optional; null or empty text gives an empty list that still goes to
            // the data access.
            if (preferences != null && preferences.Length > 0)
                preferencesList.LoadSerialization(preferences);

            this.LoadConfiguration(configFileOverridePath);
            this.FindTerminalServicesDatabaseDirectory();

            this.oUser = new User.clsUser();
            // With no serialized user oUser stays a freshly constructed clsUser, whose
            // Manufacturer flag then decides the reason-code path.
            if (sUserObj != null && sUserObj.Length > 0)
                oUser.LoadSerialization(sUserObj);

            // Remote example: with ConnectionString ending in Db and PKVersionNumber 7, non-debug
            // mode connects with a string ending in Db7, while DebugMode keeps the string as
            // configured.
            if (bRemote)
            {
                oDA = new RemoteDataAccess();
                //if we are testing, we want to access the "test" backend xx_Test
                if (bdebug)
                {
                    oDA.Initialize(this.ConnectionString, preferencesList, sUserObj, dtEffectiveDate);
                }
                else
                {
                    oDA.Initialize(this.ConnectionString + pkversionnum.ToString(), preferencesList, sUserObj, dtEffectiveDate);
                }
            }
            else
            {
                oDA = new Data.LocalDataAccess();
                // The terminal-services layout is used only when the shared-folder flag is set and
                // the process runs in a terminal session; otherwise the database sits beside this
                // assembly.
                if (this.bUseSharedAppFolderForTerminalServices && ZALDETIA.CommonLibrary.TerminalServer.TerminalServer.IsTerminalSession())
                {
                    String sPK = this.m_sTerminalServerDatabaseDirectory + "\\Configurators\\NP\\NP1\\pk" + pkversionnum.ToString() + "\\ParadigmPlusNonConfig.mdb";
                    oDA.Initialize(sPK, preferencesList, sUserObj, dtEffectiveDate);
                }
                else
                {
                    //Get the Directory Path where the assembly is loaded
                    //This will be the Configurator Folder
                    string strPkPath = System.Reflection.Assembly.GetExecutingAssembly().Location;
                    // Keeps the folder holding this assembly.
                    strPkPath = Path.GetDirectoryName(strPkPath);
                    //Create the PK Path
                    string strPKPath1 = strPkPath + "\\" + "PK" + pkversionnum.ToString() + "\\" + "ParadigmPlusNonConfig.mdb";
                    // Example: assembly in C:\App\Cfg and version 7 give C:\App\Cfg\PK7\ followed
                    // by the .mdb file name; the folder is not checked for existence here.
                    oDA.Initialize(strPKPath1, preferencesList, sUserObj, dtEffectiveDate);
                }
            }
            //Set the LeadTime Visibility based on the Config Settings
            oDA.LeadTimeVisible = bLeadTimeVisible;

            // Reason codes are loaded once here and reused by every later AddForm in this session.
            if (m_ShowReasonCodes)
                m_oReasonCodeList = GetReasonCodes();
        }

        /// <summary>
        /// Remote sessions and manufacturer users read the ReasonCodes table over SQL with retry;
        /// everyone else reads a local database file chosen from the terminal-services settings and
        /// PKPath.
        /// </summary>
        private ReasonCodeList GetReasonCodes()
        {
            if (bRemote || this.oUser.Manufacturer)
            {
                SqlServerRetry oSqlRetryPolicy = null;
                // No configured connection means no retry policy and, below, an empty list instead
                // of a query.
                if (this.m_sCenterpointConnection != null && this.m_sCenterpointConnection.Length > 0)
                    oSqlRetryPolicy = new SqlServerRetry(this.m_sCenterpointConnection, null);

                if (oSqlRetryPolicy != null)
                {
                    // The whole read runs inside ExecuteWithRetry, which supplies the connection.
                    // If the policy reruns the delegate, each run builds a fresh list, so rows
                    // from a failed attempt are not kept.
                    return oSqlRetryPolicy.ExecuteWithRetry(conn =>
                    {
                        ReasonCodeList rcl = new ReasonCodeList();
                        var cmd = new System.Data.SqlClient.SqlCommand("SELECT ReasonCodes.* FROM ReasonCodes", conn);
                        cmd.CommandType = CommandType.Text;
                        using (System.Data.SqlClient.SqlDataReader dr = cmd.ExecuteReader())
                        {
                            while (dr.Read())
                            {
                                ReasonCode rc = new ReasonCode();
                                // ID is read unconditionally with int.Parse, so a DBNull ID turns
                                // into empty text and throws. The other columns are copied only
                                // when not DBNull, leaving ReasonCode defaults otherwise.
                                rc.ID = int.Parse(dr["ID"].ToString());
                                if (dr["Code"] != DBNull.Value)
                                    rc.Code = dr["Code"].ToString();
                                if (dr["Description"] != DBNull.Value)
                                    rc.Description = dr["Description"].ToString();
                                if (dr["StartDate"] != DBNull.Value)
                                    rc.StartDate = DateTime.Parse(dr["StartDate"].ToString());
                                if (dr["EndDate"] != DBNull.Value)
                                    rc.EndDate = DateTime.Parse(dr["EndDate"].ToString());
                                if (dr["AllowOnCreditMemo"] != DBNull.Value)
                                    rc.AllowOnCreditMemo = Convert.ToBoolean(dr["AllowOnCreditMemo"].ToString());
                                if (dr["AllowOnReturns"] != DBNull.Value)
                                    rc.AllowOnReturns = Convert.ToBoolean(dr["AllowOnReturns"].ToString());
                                if (dr["AllowOnOrderEntry"] != DBNull.Value)
                                    rc.AllowOnOrderEntry = Convert.ToBoolean(dr["AllowOnOrderEntry"].ToString());
                                if (dr["AllowOnService"] != DBNull.Value)
                                    rc.AllowOnService = Convert.ToBoolean(dr["AllowOnService"].ToString());
                                if (dr["DiscountPct"] != DBNull.Value)
                                    rc.DiscountPct = double.Parse(dr["DiscountPct"].ToString());
                                if (dr["DiscountType"] != DBNull.Value)
                                    rc.DiscountType = dr["DiscountType"].ToString();
                                if (dr["MfgDateRequired"] != DBNull.Value)
                                    rc.MfgDateRequired = Convert.ToBoolean(dr["MfgDateRequired"].ToString());
                                if (dr["ReferenceRequired"] != DBNull.Value)
                                    rc.ReferenceRequired = Convert.ToBoolean(dr["ReferenceRequired"].ToString());
                                if (dr["GLCode"] != DBNull.Value)
                                    rc.GLCode = dr["GLCode"].ToString();
                                // CommentRequired is read as a number: 0 gives false and any other
                                // integer, such as 1 or 2, gives true.
                                if (dr["CommentRequired"] != DBNull.Value)
                                    rc.CommentRequired = Convert.ToBoolean(int.Parse(dr["CommentRequired"].ToString()));
                                rcl.Add(rc);
                            }
                        }
                        return rcl;
                    });
                }
                else
                {
                    return new ReasonCodeList();
                }
            }
            else
            {
                //This will be the Configurator Folder
                string strdbpath = "";
                // Terminal session: the .sdf file in the per-user directory wins, else the .mdb
                // path is used without checking that it exists.
                if (this.bUseSharedAppFolderForTerminalServices && ZALDETIA.CommonLibrary.TerminalServer.TerminalServer.IsTerminalSession())
                {
                    //no communal access database since we're in a terminal services situation, so use the SDF located in the 
                    //terminal services shared database directory
                    if (System.IO.File.Exists(this.m_sTerminalServerDatabaseDirectory + "\\Centerpoint.sdf"))
                    {
                        //first priority is the sql server 2005 CE database
                        strdbpath = this.m_sTerminalServerDatabaseDirectory + "\\Centerpoint.sdf";
                    }
                    else
                    {
                        //otherwise a classic ole db microsoft access database
                        strdbpath = this.m_sTerminalServerDatabaseDirectory + "\\Centerpoint.mdb";
                    }
                }
                else
                {
                    // Prefer the Centerpoint.sdf, fall back to the Centerpoint.mdb
                    string strPath = spkpath.ToLower().Replace(this.sprivatepath.ToLower(), "");
                    // PKPath with PrivatePath removed, both lowercased. For example, PKPath
                    // C:\Quote\Cfg and PrivatePath \cfg give c:\quote, so the .sdf file there is
                    // tried before the .mdb.
                    if (System.IO.File.Exists(strPath + "\\centerpoint.sdf"))
                    {
                        strdbpath = strPath + "\\centerpoint.sdf";
                    }
                    else
                    {
                        strdbpath = strPath + "\\centerpoint.mdb";
                    }
                }
                // Either file type is handed to the static reader, which receives only the path.
                return ZALDETIA.LocalDataAccess.clsDataAccessStatic.GetReasonCodes(strdbpath);
            }

        }


        /// <summary>
        /// Looks for TerminalServerPaths.xml beside this assembly; if there is no such file, the
        /// directory from the constructor or config stays.
        /// </summary>
        private void FindTerminalServicesDatabaseDirectory()
        {
            //This will be the Configurator Folder
            string strConfigurator = System.Reflection.Assembly.GetExecutingAssembly().Location;
            strConfigurator = Path.GetDirectoryName(strConfigurator);
            strConfigurator += "\\" + "TerminalServerPaths.xml";
            if (System.IO.File.Exists(strConfigurator))
            {
                XmlDocument doc = new XmlDocument();
                doc.Load(strConfigurator);
                //now we want to get the Terminal Server Database Path with no host name specified
                foreach (XmlNode child in doc.DocumentElement.ChildNodes)
                {
                    // Child names are matched trimmed and case-insensitively. Only the first
                    // tsdatabasepath element counts, because both the return and the break leave
                    // the loop.
                    if (child.Name.ToLower().Trim() == "tsdatabasepath")
                    {
                        // This replaces any directory from the config file, since it runs after
                        // LoadConfiguration.
                        this.m_sTerminalServerDatabaseDirectory = child.InnerText;

                        //append the user name to the directory when it is available
                        string strUserName = System.Environment.GetEnvironmentVariable("USERNAME");
                        if (strUserName != null && strUserName.Length > 0)
                            this.m_sTerminalServerDatabaseDirectory = System.IO.Path.Combine(this.m_sTerminalServerDatabaseDirectory, strUserName);

                        //check the end of the ending character to see if it is a '\'.
                        //if it is a '\' then chop off the back '\'
                        if (this.m_sTerminalServerDatabaseDirectory.EndsWith("\\"))
                        {
                            // Only the last backslash is cut: D:\TS\ becomes D:\TS.
                            this.m_sTerminalServerDatabaseDirectory = this.m_sTerminalServerDatabaseDirectory.Substring(0, this.m_sTerminalServerDatabaseDirectory.LastIndexOf("\\"));
                            return;
                        }
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// OperatingPath
        /// </summary>
        public string OperatingPath
        {
            get { return operatingPath; }
            set { operatingPath = value; }
        }
        /// <summary>
        /// PkPath
        /// </summary>
        public string PKPath
        {
            get { return spkpath; }
            set { spkpath = value; }
        }

        #region Functions

        /// <summary>
        /// Loading a serialized master is not supported and reports false.
        /// </summary>
        public bool LoadLineItemMaster(string lom)
        {
            return false;
        }

        /// <summary>
        /// Both BOM-for-unit-config overloads throw NotSupportedException.
        /// </summary>
        public bool GenerateBOMForUnitConfig(ref clsLineItemMaster lom)
        {
            throw new System.NotSupportedException();
        }

        public bool GenerateBOMForUnitConfig(ref string olom)
        {
            throw new System.NotSupportedException();
        }

        /// <summary>
        /// Reports Success without changing the serialized parameters.
        /// </summary>
        public TranslatorReturnCodes TranslateLineItemDescription(ref string paramsSerialization)
        {
            return TranslatorReturnCodes.Success;
        }

        /// <summary>
        /// Has to be set before it is read: the getter serializes oClientInfo, which is null until
        /// the setter runs. The object is also passed into every Convertor conversion.
        /// </summary>
        public string ClientInfo
        {
            get { return this.oClientInfo.GetSerialization(); }
            set
            {
                this.oClientInfo = new ClientInfo();
                oClientInfo.LoadSerialization(value);
            }
        }

        /// <summary>
        /// Stored as text only; PrepareAppConfigCP parses it when it is first needed.
        /// </summary>
        public string AppConfig
        {
            set
            {
                m_sAppConfigCP = value;
            }
        }

        public string ApplicationObjectSerialized { protected get; set; }

        public bool SpecialOrderUnit
        {
            get { return false; }
            set { ; }
        }//endof SpecialOrderUnit

        public bool ModifyBom(ref string BomXML, System.Guid LineItemID)
        {
            return false;
        }

        public bool NewLineItemMasterFromXML(ref string sParams)
        {
            return false;
        }

        /// <summary>
        /// Multi-line creation shows the same single-item dialog as NewLineItemMasterSingle and, on
        /// success, also wraps the one master in a LineItemMasterList.
        /// </summary>
        public bool NewLineItemMasterMulti(ref string sParams)
        {
            //deserialize the parameters from the string
            ConfiguratorLineItemMasterParams oParams = new ConfiguratorLineItemMasterParams();
            oParams.LoadSerialization(sParams);
            clsLineItemMaster oLIM = oParams.LineItemMaster;

            // On cancel oLIM is untouched and no list is set, but the parameters are still written
            // back into sParams below, so callers go by the returned flag.
            bool bResult = this.NewLineItemMaster(ref oLIM);
            if (bResult)
            {
                //LineItemMaster List is not used for anything, supposed to be used for building multiple configurators in a 
                //single dialog... but nonconfig doesn't support that anyway.
                LineItemMasterList oLIMList = new LineItemMasterList();
                oLIMList.Add(oLIM);
                oParams.LineItemMasterList = oLIMList;
                oParams.LineItemMaster = oLIM;
            }

            //serialize the parameters for the return
            sParams = oParams.GetSerialization();
            return bResult;
        }

        public bool ReadOnly
        {
            set { bReadOnly = value; }
        }

        /// <summary>
        /// Skips the dialog: the quick code is looked up directly in data access and converted, and
        /// the caller's master supplies only its Number.
        /// </summary>
        public bool NewLineItemMasterFromQuickCode(ref string sParams)
        {
            //deserialize the parameters from the string
            ConfiguratorLineItemMasterParams oParams = new ConfiguratorLineItemMasterParams();
            oParams.LoadSerialization(sParams);
            string quickCode = oParams.QuickCode;
            clsLineItemMaster oLIM = oParams.LineItemMaster;

            NonConfigItem oNCI = this.oDA.GetItem(quickCode);
            // GetNewLIMFromNCI returns true on every path that does not throw, so bResult is true
            // whenever conversion completes.
            bool bResult = this.GetNewLIMFromNCI(ref oLIM, oNCI);

            if (bResult)
            {
                oParams.LineItemMaster = oLIM;
            }
            //serialize the parameters for the return
            sParams = oParams.GetSerialization();
            return bResult;
        }


        /// <summary>
        /// Same flow as NewLineItemMasterMulti without building a LineItemMasterList.
        /// </summary>
        public bool NewLineItemMasterSingle(ref string sParams)
        {
            //deserialize the parameters from the string
            ConfiguratorLineItemMasterParams oParams = new ConfiguratorLineItemMasterParams();
            oParams.LoadSerialization(sParams);
            clsLineItemMaster oLIM = oParams.LineItemMaster;

            bool bResult = this.NewLineItemMaster(ref oLIM);
            if (bResult)
            {
                oParams.LineItemMaster = oLIM;
            }

            //serialize the parameters for the return
            sParams = oParams.GetSerialization();
            return bResult;

        }

        /// <summary>
        /// Shows a modal AddForm with no item set. Only OK converts the chosen item into lom
        /// through GetNewLIMFromNCI; any other close leaves lom untouched and returns false.
        /// </summary>
        private bool NewLineItemMaster(ref clsLineItemMaster lom)
        {
            bool bResult = false;
            NonConfigItem oNCI = new NonConfigItem();
            // The last argument carries the first line's ManufacturerPricingLocked flag in
            // EditLineItemMaster; a new line passes false.
            AddForm oForm = new AddForm(
                this.oDA, this.alOverRidePricePart, oUser, this.bReadOnly, this.bAllowOverrideForAllParts, this.m_ShowReasonCodes, this.m_bAllowSellThroughItems, false
				);
            oForm.ReasonCodes = this.m_oReasonCodeList;

            if (iconAppIcon != null)
                oForm.Icon = iconAppIcon;


            oForm.ShowDialog();

            if (oForm.DialogResult == DialogResult.OK)
            {
                oNCI = oForm.NCItem;
                bResult = this.GetNewLIMFromNCI(ref lom, oNCI);

            }
            return bResult;
        }


        /// <summary>
        /// Rebuilds one line from the current catalog item for its ProductCode, then restores
        /// identity, numbering, quantities and quote-side pricing, tax and markup fields from the
        /// original before writing it back into olim. The return value is always false, so callers
        /// receive the result only through olim.
        /// </summary>
        public bool UpdateLineItem(ref string olim, bool UpdatePrice)
        {
            bool bResult = false;
            int iNumber = 1;
            float iQty = 1;
            float iLineItemQty = 0;
            NonConfigItem oNCI;



            clsLineItem oLineItem = new clsLineItem();
            oLineItem.LoadSerialization(olim);

            //get the prev values to set later
            Guid LIID = oLineItem.LineItemID;
            iNumber = oLineItem.Number;
            iQty = oLineItem.Quantity;
            iLineItemQty = oLineItem.LineItemQuantity;

            //do the new info
            oNCI = new NonConfigItem();
            Convertor oConv = new Convertor(oDA, this.m_iNextMinorLineNumber);
            // The item is looked up fresh by the line's ProductCode, so the rebuilt line follows
            // current catalog data.
            oNCI = oDA.GetItem(oLineItem.ProductCode);
            //clean up the info
            if (!UpdatePrice)
                oNCI.Price = 0;

            // When UpdatePrice is false the item's price is 0 going into this conversion; the
            // original line and the keep-override flag are passed in as well.
            clsLineItem oNewLI = oConv.ConvertNCIToLI(
                oNCI, configuratorID, iNumber, alDiscounts, oLineItem,
                bKeepOverRidePricing, this.bAddPriceAsModifier, this.oClientInfo);

            //make it match the orig
            oNewLI.LineItemID = LIID;
            oNewLI.ConfiguratorID = configuratorID;
            oNewLI.ConfiguratorType = ConfiguratorTypes.NonConfigPart;
            // Number doubles as LineItemOrder; for example, a line numbered 3 also gets order 3.
            oNewLI.Number = iNumber;
            oNewLI.LineItemOrder = iNumber;
            oNewLI.Quantity = iQty;
            oNewLI.LineItemQuantity = iLineItemQty;

            // These are things configurator should no longer be setting
            oNewLI.Room = oLineItem.Room;
            oNewLI.IntegrationData = oLineItem.IntegrationData;
            oNewLI.MarkupPct = oLineItem.MarkupPct;
            oNewLI.MarkupAmt = oLineItem.MarkupAmt;
            

            oNewLI.MarginPreferencesSet = oLineItem.MarginPreferencesSet;

            oNewLI.CustomerPricingOption = oLineItem.CustomerPricingOption;

            oNewLI.TwoStepMarkupAmt = oLineItem.TwoStepMarkupAmt;
            oNewLI.TwoStepMarkupPct = oLineItem.TwoStepMarkupPct;

            oNewLI.FreightPct = oLineItem.FreightPct;
            oNewLI.FreightCharge = oLineItem.FreightCharge;
            oNewLI.FreightTaxable = oLineItem.FreightTaxable;
            oNewLI.LaborBucketPct = oLineItem.LaborBucketPct;
            oNewLI.LaborBucketAmt = oLineItem.LaborBucketAmt;
            oNewLI.LaborTaxable = oLineItem.LaborTaxable;
            oNewLI.Tax1 = oLineItem.Tax1;
            oNewLI.Tax2 = oLineItem.Tax2;
            oNewLI.Tax3 = oLineItem.Tax3;
            oNewLI.Tax4 = oLineItem.Tax4;
            oNewLI.Discountable = oLineItem.Discountable;
            oNewLI.CustomerIsTaxable = oLineItem.CustomerIsTaxable;
            oNewLI.Commissionable = oLineItem.Commissionable;
            oNewLI.PreFinished = oLineItem.PreFinished;

            oNewLI.DealerIsTaxable = oLineItem.DealerIsTaxable;
            oNewLI.DealerTaxableLocked = oLineItem.DealerTaxableLocked;
            // This line carries the old line's customer-taxable lock over to the new line.
            oNewLI.CustomerTaxableLocked = oLineItem.CustomerTaxableLocked;

            oNewLI.ReasonCode = oLineItem.ReasonCode;
            olim = oNewLI.GetSerialization();


            bResult = false;
            return bResult;
        }

        public bool CalculateDPRatings { set { ; } }

        /// <summary>
        /// Rebuilds a master for a quote copy: it reads the item back out of the old master,
        /// re-prices it from the catalog unless the user may override that part's price, converts
        /// with the copy flag, and syncs in copy mode.
        /// </summary>
        public bool UpdateLineItemMasterForCopy(ref string paramsSerialization)
        {
            int iOriginalNumber = 1;

            var oParams = new CallConfiguratorCopyParams();
            oParams.LoadSerialization(paramsSerialization);
            clsLineItemMaster oLIM = oParams.LineItemMaster;

            clsLineItemMaster oNewLIM = null;
            NonConfigItem oNCI;
            Convertor oConv = new Convertor(oDA, this.m_iNextMinorLineNumber);

            //convert the lim to a nci to test for a price override
            oNCI = oConv.ConvertLIMToNCI(oLIM, oDA, this.bAddPriceAsModifier, false);

            // The catalog price is re-read when the user is not a manufacturer and holds neither
            // ModifyInternalHeaderFields nor OverrideNonConfigParts, or when the part is not
            // override-eligible. Otherwise the price read from the old master stands. Example:
            // item number A1 with a trailing space matches A1 in the override list after trimming,
            // so a rights holder keeps the copied price.
            if ((!this.oUser.Manufacturer && !ZALDETIA.User.UserSecurityParser.ValidateSecurity(this.oUser.SecurityXML, "ModifyInternalHeaderFields") && !ZALDETIA.User.UserSecurityParser.ValidateSecurity(this.oUser.SecurityXML, "OverrideNonConfigParts"))
                || (oNCI == null || oNCI.ItemNumber == null || !(this.alOverRidePricePart.Contains(oNCI.ItemNumber.Trim()) | this.bAllowOverrideForAllParts)))
            {
                // An empty or null item number skips the price lookup, so the converted price
                // stands. A null item from the convertor also skips the lookup.
                if (oNCI != null && oNCI.ItemNumber != null && oNCI.ItemNumber.Length > 0)
                {
                    oNCI.Price = oDA.GetItemPrice(oNCI.ItemNumber);
                }
            }

            // The original number and master ID are read here and handed to conversion and sync,
            // so the copy keeps both.
            iOriginalNumber = oLIM.Number;
            Guid gGUID = oLIM.LineItemMasterID;

            // The final true is the copy flag; only this call passes it to ConvertNCIToLIM.
            oNewLIM = oConv.ConvertNCIToLIM(oNCI, this.configuratorID, iOriginalNumber, this.alDiscounts,
                oLIM, this.bKeepOverRidePricing, this.bAddPriceAsModifier, this.oClientInfo, true);


            // if converstion failed don't continue
            if (oNewLIM != null)
            {
                //sync both line items masters so they have the correct info
                this.SyncLineItemMaster(gGUID, oLIM, ref oNewLIM, true);

                //the number locked is left over from the synch from the clone copy...
                //let the convertor control this value because unlocked is for old quotes where the conv. doesn't set it,
                //clear it out for the copy process
                oNewLIM.NumberLocked = false;

                // Only a successful conversion reaches the caller; when ConvertNCIToLIM returns
                // null, paramsSerialization is left exactly as passed in.
                oParams.LineItemMaster = oNewLIM;
                paramsSerialization = oParams.GetSerialization();
            }
            // The result reports whether an old master was present, not whether the conversion
            // succeeded.
            return oLIM != null;
        }//endof UpdateLineItemMasterForCopy


        /// <summary>
        /// Reads an attribute by position, not by name; index 0 is the first attribute in document
        /// order.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
        {
            return node.Attributes.Item(Count).Value;
        }

        public bool NewLineItemMasterFromNameValuePairs(ConfiguratorLineItemMasterFromNameValuesParams oParams)
        {
            return false;
        }

        public bool NewLineItemMasterFromNameValuePairs(ref string param)
        {
            return false;
        }

        /// <summary>
        /// Opens AddForm filled with the item read from the existing master. On OK the edited item
        /// is converted with the old master as reference and synced in non-copy mode, keeping its
        /// ItemID.
        /// </summary>
        public bool EditLineItemMaster(ref string sParams)
        {
            ConfiguratorLineItemMasterParams oParams = new ConfiguratorLineItemMasterParams();
            oParams.LoadSerialization(sParams);

            bool bResult = false;
            clsLineItemMaster oOldLIM = oParams.LineItemMaster;
            int iNumber = 1;
            NonConfigItem oNCI;
            Convertor oConv = new Convertor(oDA, this.m_iNextMinorLineNumber);


            // The item shown in the dialog is rebuilt from the stored master, with the final
            // argument false.
            oNCI = oConv.ConvertLIMToNCI(oOldLIM, oDA, this.bAddPriceAsModifier, false);
            iNumber = oOldLIM.Number;
            System.Guid curLIM = oOldLIM.LineItemMasterID;

            // Indexing LineItems[0] needs the master to have at least one line; that line's
            // ManufacturerPricingLocked flag is handed to the dialog.
            AddForm oForm = new AddForm(
                oDA, alOverRidePricePart, oUser, this.bReadOnly, this.bAllowOverrideForAllParts, this.m_ShowReasonCodes, this.m_bAllowSellThroughItems,
                ((clsLineItem)oOldLIM.LineItems[0]).ManufacturerPricingLocked
				);
            oForm.ReasonCodes = this.m_oReasonCodeList;

            if (iconAppIcon != null)
                oForm.Icon = iconAppIcon;

            oForm.NCItem = oNCI;

            oForm.ShowDialog();

            if (oForm.DialogResult == DialogResult.OK)
            {
                oNCI = oForm.NCItem;

                clsLineItemMaster oNewLIM = oConv.ConvertNCIToLIM(oNCI, this.configuratorID, iNumber, this.alDiscounts,
                    oOldLIM, this.bKeepOverRidePricing, this.bAddPriceAsModifier, this.oClientInfo);


                // if converstion failed don't continue
                if (oNewLIM != null)
                {
                    //sync both line items masters so they have the correct info
                    this.SyncLineItemMaster(curLIM, oOldLIM, ref oNewLIM, false);

                    //return the object
                    oParams.LineItemMaster = oNewLIM;
                    bResult = true;
                }
            }

            // Written back on every path. When the dialog is cancelled or conversion fails, the
            // master inside is the original one.
            sParams = oParams.GetSerialization();
            return bResult;
        }//endof EditLineItemMaster


        /// <summary>
        /// Refreshes a master against current product knowledge without a dialog. ShouldKeepPricing
        /// decides whether existing prices survive; that choice goes inverted to ConvertLIMToNCI
        /// and directly to ConvertNCIToLIM in place of bKeepOverRidePricing.
        /// </summary>
        public bool UpdateProductKnowledge(ref string sUpdatePKParams)
        {
            var oParams = new UpdateProductKnowledgeParams();
            oParams.LoadSerialization(sUpdatePKParams);
            var oLIM = new clsLineItemMaster();
            oLIM.LoadSerialization(oParams.SerializedLineItemMaster);

            int iNumber = 1;
            clsLineItem oLI = null;

            // Only a master with exactly one clsLineItem is tested for kept pricing. With zero or
            // several lines oLI stays null and pricing is not kept.
            if (oLIM != null && oLIM.LineItems.Count == 1 && oLIM.LineItems[0] is clsLineItem)
            {
                oLI = (clsLineItem)oLIM.LineItems[0];
            }
            bool bKeepPricing = this.ShouldKeepPricing(oLI);

            var oConv = new Convertor(this.oDA, this.m_iNextMinorLineNumber);
            var oNCI = oConv.ConvertLIMToNCI(oLIM, this.oDA, this.bAddPriceAsModifier, !bKeepPricing);

            // Number and master ID are taken before conversion; SyncLineItemMaster puts the ID
            // back on the new master.
            iNumber = oLIM.Number;
            Guid curLIM = oLIM.LineItemMasterID;

            clsLineItemMaster oNewLIM = oConv.ConvertNCIToLIM(
                oNCI, this.configuratorID, iNumber, this.alDiscounts, oLIM, bKeepPricing, this.bAddPriceAsModifier,
                this.oClientInfo);

            //sync both line items masters so they have the correct info
            this.SyncLineItemMaster(curLIM, oLIM, ref oNewLIM, false);

            //return the object
            oParams.SerializedLineItemMaster = oNewLIM.GetSerialization();
            sUpdatePKParams = oParams.GetSerialization();

            return oLIM != null;
        }


        /// <summary>
        /// Examples: no line gives false, and a line with no ProductCode is custom and gives true.
        /// With AllowOverrideForAllParts any coded line gives true. Otherwise the code must be in
        /// the override list exactly, with no trimming, and ListPrice must differ from
        /// OriginalDealerPrice: 120 against 100 keeps pricing, while 100 against 100 does not.
        /// </summary>
        private bool ShouldKeepPricing(clsLineItem oLI)
        {
            bool bResult = false;
            if (oLI != null && !String.IsNullOrEmpty(oLI.ProductCode))
            {
                //it is an NP item so we need to test for override pricing to preserve it in the calls to the DataAccessObject
                //alternativly, we could hit the pk database directly to check it as well
                if (this.bAllowOverrideForAllParts)
                    bResult = true;

                else if (alOverRidePricePart.Contains(oLI.ProductCode) && (oLI.ListPrice != oLI.OriginalDealerPrice))
                    bResult = true;

            }
            else if (oLI != null)
            {
                //custom lines are always to be preserved - they don't even exist in the pk!
                bResult = true;
            }
            return bResult;
        }

        public ArrayList GetPrimeContainers(string lom)
        {
            ArrayList alContainers = new ArrayList();
            return alContainers;
        }

        /// <summary>
        /// Looks up the lead time for the item id stored in the master's UnitConfiguration. It
        /// returns a leadtime element with one LI entry for the first line, for example
        /// &lt;leadtime version="1.0"&gt;&lt;LI ID="..." LT="14" PT="0" /&gt;&lt;/leadtime&gt;,
        /// with PT fixed at 0.
        /// </summary>
        public string GetLeadTime(string olom)
        {
            //deserialize the lom
            clsLineItemMaster olim = new clsLineItemMaster();
            olim.LoadSerialization(olom);

            XmlAttribute att;
            System.Xml.XmlNode child;

            //get the lead time
            int n = this.oDA.GetLeadTime(this.GetItemID(olim.UnitConfiguration));

            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            doc.LoadXml("<LeadTime></LeadTime>");
            System.Xml.XmlNode node = doc.DocumentElement;
            //create the leadtime node
            child = doc.CreateNode(XmlNodeType.Element, "leadtime", "");
            att = doc.CreateAttribute("version");
            att.Value = "1.0";
            child.Attributes.Append(att);
            node.AppendChild(child);
            //append the added tag
            node = node.FirstChild;

            child = doc.CreateNode(XmlNodeType.Element, "LI", "");
            att = doc.CreateAttribute("ID");
            // The first line item's ID is used, so the master needs at least one line.
            att.Value = ((clsLineItem)olim.LineItems[0]).LineItemID.ToString();
            child.Attributes.Append(att);
            att = doc.CreateAttribute("LT");
            att.Value = n.ToString();
            child.Attributes.Append(att);
            att = doc.CreateAttribute("PT");
            att.Value = "0";
            child.Attributes.Append(att);
            node.AppendChild(child);

            // node now points at the leadtime element, so the LeadTime root wrapper is not part of
            // the returned text.
            return node.OuterXml;

        }//endof GetLeadTime
        #endregion // Functions

        #region Properties
        public string QuoteSerialized
        {
            get { return null; }
            set { ; }
        }

        /// <summary>
        /// Fixed false; assignments are ignored.
        /// </summary>
        public bool AllowMultiSelect
        {
            get { return false; }
            set { ; }
        }//endof AllowMultiSelect
        public bool AllowChangeBrandOnEdit
        {
            get; set;
        }//endof AllowChangeBrandOnEdit

        public bool UpdateAssessmentBasedOnConfiguration
        {
            get; set;
        }//endof UpdateAssessmentBasedOnConfiguration

        public bool TestMode
        { set { ; } }//endof TestMode

        /// <summary>
        /// Always today's date; assignments are ignored.
        /// </summary>
        public DateTime MarkupDate
        {
            get { return DateTime.Today; }
            set { }
        }//endof MarkupDate

        public ZALDETIA.CommonLibrary.PricingVersions PricingVersion
        {
            set { }
        }//endof PricingVersion

        public double MaximumLineQuantity
        {
            get { return 0; }
            set { ; }
        }//endof MaximumLineQuantity
        #endregion
        #region Functions
        /// <summary>
        /// Returns the first attribute of the root's id child as a Guid. Malformed XML, an absent
        /// attribute or a non-Guid value all fall to Guid.Empty, and so does an absent id element.
        /// </summary>
        private Guid GetItemID(string XMLDoc)
        {
            Guid gGUID = Guid.Empty;

            XmlDocument oDoc = new XmlDocument();
            try
            {
                oDoc.LoadXml(XMLDoc);

                XmlNode oRootNode = oDoc.DocumentElement;
                XmlNode oValueNode = oRootNode.SelectSingleNode("id");

                if (oValueNode != null)
                    gGUID = new Guid(GetAttrValue(oValueNode, 0));
            }
            catch
            {
                gGUID = Guid.Empty;
            }//end of try

            return gGUID;



        }//endof GetItemID

        /// <summary>
        /// Returns null without changing the master.
        /// </summary>
        public List<int> RemoveValueAddBranchList(ref string lineItemMaster)
        {
            return null;
        }




        /// <summary>
        /// Copies quote-side state from oldLM onto the freshly converted newLM. copyLM selects copy
        /// behaviour: the new ItemID is kept and original-ID links are carried over. Without it,
        /// ItemID is carried and the original IDs are left as converted.
        /// </summary>
        private void SyncLineItemMaster(Guid ID, clsLineItemMaster oldLM, ref clsLineItemMaster newLM, bool copyLM)
        {
            // Both modes put the caller-supplied master ID on the new master, so the rebuilt
            // master takes the old one's place.
            newLM.LineItemMasterID = ID;
            newLM.ConfiguratorID = this.configuratorID;
            newLM.ConfiguratorVersion = this.CurrentVersion;
            newLM.isFromQuoteTemplate = oldLM.isFromQuoteTemplate;
            newLM.LineItemMasterHashCode = oldLM.LineItemMasterHashCode;

            if (!copyLM)
            {
                newLM.ItemID = oldLM.ItemID;
                // NOT allowed to take the same Line Item Master ID!!!
                // This is invalid since the LineItemID of a line within the LineItemMasters 's Line Item
                // collection is used to store hash code overrides.
                // If both objects had the same LineItemID for the LineItemMaster, AND
                // had the same LineItemD for the LineItems (always true), then the hash code
                // overrides for the new LineItemMaster will stomp over the hash code overrides
                // for the old LineItemMaster.
            }

            //now do the right thing to the pk if it was changed outside of configurator
            if (this.PKVersionNumber != -1)
                newLM.ProductKnowledgeVer = this.PKVersionNumber;
            else
                newLM.ProductKnowledgeVer = 1;

            // A locked number survives the rebuild: old number 5, locked, stays 5 whatever the
            // convertor gave, while unlocked numbers keep the converted value.
            if (oldLM.NumberLocked)
            {
                newLM.NumberLocked = true;
                newLM.Number = oldLM.Number;
            }

            //locked status is set later
            newLM.Room = oldLM.Room;
            newLM.Quantity = oldLM.Quantity;
            newLM.SpecialUnitDrawing = oldLM.SpecialUnitDrawing;
            newLM.POControlState = oldLM.POControlState;
            newLM.DealerVendor = oldLM.DealerVendor.Clone(); //a non-configurator process is expected to maintain this information

            // Only a copy inherits the original master link; an edit keeps what the convertor
            // produced.
            if (copyLM)
                newLM.OriginalLineItemMasterID = oldLM.OriginalLineItemMasterID;

            newLM.ContractAdjustment = oldLM.ContractAdjustment;
            newLM.SourceLineItemMaster = oldLM.SourceLineItemMaster;

            //Modified for performance enhancement to be in the middle "hammer" the instance into shape
            //this is a critical path method so this was added
            for (int i = 0; i < newLM.LineItems.Count; i++)
            {
                clsLineItem oNewLI = (clsLineItem)newLM.LineItems[i];

                // Lines are matched by position: new line i takes values from old line i, and new
                // lines beyond the old count keep their converted values untouched.
                if (i < oldLM.LineItemCount())
                {
                    clsLineItem oOldLI = (clsLineItem)oldLM.LineItems[i];

                    // Value-add child lines of the old line are appended to the new one before the
                    // other fields are copied.
                    this.CopyValueAddLines(oNewLI, oOldLI);
                    oNewLI.Quantity = oOldLI.Quantity;

                    oNewLI.ManufacturerPricingLocked = oOldLI.ManufacturerPricingLocked;
                    // With manufacturer pricing locked, the old list, dealer and manufacturer
                    // prices come across and the modifier and discount lists are rebuilt from the
                    // old ones, replacing the converted prices.
                    if (oNewLI.ManufacturerPricingLocked)
                    {
                        oNewLI.ListPrice = oOldLI.ListPrice;
                        oNewLI.DealerPrice = oOldLI.DealerPrice;
                        oNewLI.ManufacturerPrice = oOldLI.ManufacturerPrice;
                        oNewLI.PricingModifiers = new clsNameValueVisibleList(oOldLI.PricingModifiers);
                        oNewLI.Discounts = new clsNameValueVisibleList(oOldLI.Discounts);
                    }

                    oNewLI.MarginPreferencesSet = oOldLI.MarginPreferencesSet;

                    oNewLI.Room = oOldLI.Room;
                    oNewLI.IntegrationData = oOldLI.IntegrationData;
                    oNewLI.ProductTypeID = oOldLI.ProductTypeID;
                    // Retention and held-item lists are built anew through their list constructors
                    // from the old line's lists rather than assigned.
                    oNewLI.Retentions = new LineItemRetentionList(oOldLI.Retentions);
                    oNewLI.HeldItems = new LineItemHeldItemList(oOldLI.HeldItems);

                    oNewLI.IndependentCustomerPrice = oOldLI.IndependentCustomerPrice;
                    oNewLI.ShipDate = oOldLI.ShipDate;
                    oNewLI.ChildLineItemVisible = oOldLI.ChildLineItemVisible;
                    oNewLI.CustomLineItemControlVisibility = oOldLI.CustomLineItemControlVisibility;
                    oNewLI.PackageNumber = oOldLI.PackageNumber;
                    oNewLI.PackageName = oOldLI.PackageName;
                    oNewLI.SentToBackendSystem = oOldLI.SentToBackendSystem;

                    oNewLI.MarkupPct = oOldLI.MarkupPct;
                    oNewLI.MarkupAmt = oOldLI.MarkupAmt;
                    oNewLI.CustomerPricingOption = oOldLI.CustomerPricingOption;
                    oNewLI.TwoStepMarkupAmt = oOldLI.TwoStepMarkupAmt;
                    oNewLI.TwoStepMarkupPct = oOldLI.TwoStepMarkupPct;
                    oNewLI.FreightPct = oOldLI.FreightPct;
                    oNewLI.FreightCharge = oOldLI.FreightCharge;
                    oNewLI.FreightTaxable = oOldLI.FreightTaxable;
                    oNewLI.LaborBucketPct = oOldLI.LaborBucketPct;
                    oNewLI.LaborBucketAmt = oOldLI.LaborBucketAmt;
                    oNewLI.LaborTaxable = oOldLI.LaborTaxable;
                    oNewLI.Tax1 = oOldLI.Tax1;
                    oNewLI.Tax2 = oOldLI.Tax2;
                    oNewLI.Tax3 = oOldLI.Tax3;
                    oNewLI.Tax4 = oOldLI.Tax4;
                    oNewLI.Discountable = oOldLI.Discountable;
                    oNewLI.CustomerIsTaxable = oOldLI.CustomerIsTaxable;
                    oNewLI.Commissionable = oOldLI.Commissionable;
                    oNewLI.PreFinished = oOldLI.PreFinished;
                    oNewLI.CustomerTaxableLocked = oOldLI.CustomerTaxableLocked;
                    oNewLI.DealerTaxableLocked = oOldLI.DealerTaxableLocked;
                    oNewLI.DealerIsTaxable = oOldLI.DealerIsTaxable;
                    // Only index 1 of ExtraFields is carried over.
                    oNewLI.ExtraFields[1] = oOldLI.ExtraFields[1];//shipping location

                    //sync the SO properties down
                    oNewLI.SpecialOrderApproval = oOldLI.SpecialOrderApproval;
                    oNewLI.SpecialOrderApprovalDate = oOldLI.SpecialOrderApprovalDate;
                    oNewLI.SpecialOrderCanCopy = oOldLI.SpecialOrderCanCopy;
                    oNewLI.SpecialOrderChangesDocument = oOldLI.SpecialOrderChangesDocument;
                    oNewLI.SpecialOrderChangesInternalNotes = oOldLI.SpecialOrderChangesInternalNotes;
                    oNewLI.SpecialOrderExpireDate = oOldLI.SpecialOrderExpireDate;
                    oNewLI.SpecialOrderIntegrationData = oOldLI.SpecialOrderIntegrationData;
                    oNewLI.SpecialOrderRouting = oOldLI.SpecialOrderRouting;
                    oNewLI.specialOrderStatus = oOldLI.specialOrderStatus; //NB!!!
                    // Drawing choice: an explicitly set old drawing wins; otherwise a
                    // special-order unit takes the new serialized primes; otherwise the converted
                    // drawing stays.
                    if (oOldLI.SpecialUnitDrawingSet)
                    {
                        oNewLI.SpecialUnitDrawing = oOldLI.SpecialUnitDrawing;
                    }
                    else if (oNewLI.SpecialOrderUnit)
                    { // prime may have changed, update drawing
                        oNewLI.SpecialUnitDrawing = oNewLI.SerializedDrawingPrimes;
                    }

                    oNewLI.ReasonCodeDate = oOldLI.ReasonCodeDate;
                    oNewLI.ResponsibilityCode = oOldLI.ResponsibilityCode;
                    oNewLI.RefItemNum = oOldLI.RefItemNum;
                    oNewLI.RefOrderNum = oOldLI.RefOrderNum;
                    oNewLI.RefSequenceNum = oOldLI.RefSequenceNum;
                    oNewLI.RefSpacerNum = oOldLI.RefSpacerNum;
                    oNewLI.Comment = oOldLI.Comment;
                    oNewLI.TaskID = oOldLI.TaskID;
                    oNewLI.SpecialUnitDrawingSet = oOldLI.SpecialUnitDrawingSet;
                    oNewLI.SpecialUnitPricingSet = oOldLI.SpecialUnitPricingSet;
                    oNewLI.SpecialOrderEmailSent = oOldLI.SpecialOrderEmailSent;
                    // After these flags are copied, a special-order unit gets Special put before
                    // its description, so Shelf becomes Special Shelf.
                    oNewLI.SpecialOrderOpened = oOldLI.SpecialOrderOpened;

                    //check for special order flags and add string as neccesary
                    if (oNewLI.SpecialOrderUnit)
                        oNewLI.Description = "Special " + oNewLI.Description;

                    oNewLI.HiddenLine = oOldLI.HiddenLine;

                    // CAREFUL! THIS ONE INVALIDATES HASHCODE OVERRIDES!!!
                    if (copyLM)
                        oNewLI.OriginalLineItemID = oOldLI.OriginalLineItemID;


                    oNewLI.productionStatus = oOldLI.productionStatus;
                    oNewLI.ManufacturingStatus = oOldLI.ManufacturingStatus;

                    // The pricing sync runs after every other field on the pair has been copied,
                    // and receives the keep-override, customer-pricing and recalculate-discount
                    // settings plus copyLM.
                    oNewLI.SourceLineItem = oOldLI.SourceLineItem;

                    //Sync up the new and old prices/discounts/pricing mods
                    Pricing.ConfiguratorSyncPricing(oNewLI, oOldLI, this.bKeepOverRidePricing,
                        this.m_bKeepOverriddenCustomerPricing, this.bRecalculateDiscounts,
                        copyLM, false, false, null);
                }//endif
            }//endfor
        }

        /// <summary>
        /// Adds the old line's ValueAdd children to the new line as the same instances, so both
        /// lines then hold them, and skips other child types. Returns false in every case.
        /// </summary>
        private bool CopyValueAddLines(clsLineItem liNew, clsLineItem liOld)
        {
            bool bResult = false;

            for (int i = 0; i < liOld.LineItems.Count; i++)
            {
                clsLineItem vai = (clsLineItem)liOld.LineItems[i];
                if (vai.ConfiguratorType == ConfiguratorTypes.ValueAdd)
                    liNew.LineItems.Add(vai);

            }
            return bResult;
        }

        /// <summary>
        /// True as soon as any entry has Override set; an empty list gives false.
        /// </summary>
        private bool HaveOverridenPriceMods(ArrayList alMods)
        {
            bool bOverride = false;
            foreach (clsNameValueVisible oNVL in alMods)
            {
                if (oNVL.Override)
                {
                    bOverride = true;
                    break;
                }
            }
            return bOverride;
        }

        /// <summary>
        /// Same test as HaveOverridenPriceMods, applied to discounts.
        /// </summary>
        private bool HaveOverridenDiscounts(ArrayList alList)
        {
            bool bResult = false;
            foreach (clsNameValueVisible oNVL in alList)
            {
                if (oNVL.Override)
                {
                    bResult = true;
                    break;
                }
            }
            return bResult;

        }

        /// <summary>
        /// Sums the Value text of every entry: 5 and 2.5 give 7.5. Text that is not a number throws
        /// FormatException, and parsing uses the current culture.
        /// </summary>
        private double GetDiscountAmount(ArrayList alDiscounts)
        {
            double dResult = 0;
            foreach (clsNameValueVisible oNVL in alDiscounts)
            {
                dResult += Double.Parse(oNVL.Value);
            }
            return dResult;
        }

        /// <summary>
        /// Percentage of listPrice for the first overridden discount only: 15 off a 300 list gives
        /// 5. No override gives 0, and a list price of 0 gives infinity or NaN from double
        /// division.
        /// </summary>
        private double GetOverridenDiscountPct(ArrayList alDiscounts, double listPrice)
        {
            double dResult = 0;
            foreach (var nv in alDiscounts)
            {
                var oNVL = (clsNameValueVisible)nv;
                if (oNVL.Override)
                {
                    dResult = (Double.Parse(oNVL.Value) / listPrice) * 100;
                    break;
                }
            }

            return dResult;

        }

        /// <summary>
        /// Returns the first overridden entry itself, or null when none is overridden.
        /// </summary>
        private clsNameValueVisible GetOverridenDiscount(ArrayList alDiscounts)
        {
            clsNameValueVisible oResult = null;
            foreach (var nv in alDiscounts)
            {
                var oNVL = (clsNameValueVisible)nv;

                if (oNVL.Override)
                {
                    oResult = oNVL;
                    break;
                }
            }
            return oResult;
        }

        /// <summary>
        /// Keeps the new list's order and entries. For each name overridden in the old list, it
        /// copies the old value and original value and marks the entry overridden; the first
        /// matching old entry wins.
        /// </summary>
        private System.Collections.ArrayList SyncOverRideDiscounts(clsLineItem oLI, System.Collections.ArrayList OldList, System.Collections.ArrayList NewList)
        {
            System.Collections.ArrayList oResult = new ArrayList();

            foreach (clsNameValueVisible oNVL in NewList)
            {
                foreach (clsNameValueVisible oOVL in OldList)
                {
                    if (oOVL.Override && oOVL.Name == oNVL.Name)
                    {
                        oNVL.Value = oOVL.Value;
                        oNVL.OriginalValue = oOVL.OriginalValue;
                        oNVL.Override = true;
                        break;
                    }
                }
                oResult.Add(oNVL);

            }
            return oResult;
        }

        /// <summary>
        /// Like SyncOverRideDiscounts, but it also moves oLI.ListPrice by the change: old override
        /// 25 against new 10 adds 15, so a list of 100 becomes 115. ManufacturerPrice follows only
        /// if it equalled the list price before the loop.
        /// </summary>
        private System.Collections.ArrayList SyncOverRidePriceMods(clsLineItem oLI, System.Collections.ArrayList OldList, System.Collections.ArrayList NewList)
        {
            System.Collections.ArrayList oResult = new ArrayList();
            // Taken once before the loop, so several overrides keep ManufacturerPrice moving
            // together with the list price.
            bool IsListEqual = (oLI.ListPrice == oLI.ManufacturerPrice);

            foreach (clsNameValueVisible oNVL in NewList)
            {
                foreach (clsNameValueVisible oOVL in OldList)
                {
                    if (oOVL.Override && oOVL.Name == oNVL.Name)
                    {
                        //compute the difference
                        double dDifferenceAmt = (Double.Parse(oOVL.Value) - Double.Parse(oNVL.Value));
                        //must set the values as well for the sell
                        oNVL.Value = oOVL.Value;
                        oNVL.Override = true;
                        oNVL.OriginalValue = oOVL.OriginalValue;
                        oLI.ListPrice += dDifferenceAmt;
                        if (IsListEqual)
                            oLI.ManufacturerPrice = oLI.ListPrice;
                        break;
                    }

                }
                oResult.Add(oNVL);

            }
            return oResult;
        }


        /// <summary>
        /// Converts the item with no old master, keeping only the incoming Number, then stamps the
        /// configurator ID, version, dealer flag and PK version. Items that cannot have a length
        /// get the app config's default comment as their room. Returns true on every path that does
        /// not throw.
        /// </summary>
        private bool GetNewLIMFromNCI(ref clsLineItemMaster oLIM, NonConfigItem nonConfigItem)
        {
            var oConv = new Convertor(oDA, m_iNextMinorLineNumber);
            oLIM = oConv.ConvertNCIToLIM(
                nonConfigItem, this.configuratorID, oLIM.Number, alDiscounts, null,
                this.bKeepOverRidePricing, this.bAddPriceAsModifier, this.oClientInfo
            );

            oLIM.ConfiguratorID = this.configuratorID;
            oLIM.ConfiguratorVersion = this.CurrentVersion;
            oLIM.IsDealerQuoteLine = this.m_bIsDealerQuoteLine;

            // A PK version of -1 is stored as 1, and any other value, including 0, is copied as
            // is; SyncLineItemMaster applies the same rule.
            if (this.PKVersionNumber != -1)
                oLIM.ProductKnowledgeVer = this.PKVersionNumber;
            else
                oLIM.ProductKnowledgeVer = 1;

            //nonconfig allows lines to be added without any size information if the item doesn't have any size
            if (!nonConfigItem.CanHaveLength)
            {
                // The app config is parsed lazily here, only when such an item is added.
                this.PrepareAppConfigCP();
                oLIM.SetAllRoom(this.m_oAppConfigCP.CommentDefaultValue);
            }

            return true;

        }
        #endregion // Functions
        #region LoadConfiguration
        /// <summary>
        /// Reads every *.config.enc and *.config in the chosen folder, lets Encryption order and
        /// decrypt them into one XML text, and walks all of it.
        /// </summary>
        private void LoadConfiguration(String overrideConfigDirectory)
        {
            var oEncryption = new ZALDETIA.CommonLibrary.Security.Encryption();
            String sBodyXml;
            String sConfiguratorPath = overrideConfigDirectory;
            // A null or empty override means the folder holding this assembly.
            if (string.IsNullOrEmpty(sConfiguratorPath))
            {
                //Get the Directory Path where the assembly is loaded
                //This will be the Configurator Folder
                sConfiguratorPath = Assembly.GetExecutingAssembly().Location;
                sConfiguratorPath = Path.GetDirectoryName(sConfiguratorPath);
            }

            var oDirectoryInfo = new System.IO.DirectoryInfo(sConfiguratorPath);
            var aoEncFiles = oDirectoryInfo.GetFiles("*.config.enc");
            //we want to apply the IP-restricted config only if we failed to locate the full
            //configurator.config.enc file (probably qualifies as a backup system)
            var aoIPConfigFiles = oDirectoryInfo.GetFiles("*.config");

            //Load the Config File
            sBodyXml = oEncryption.DecryptAndUpdateIP(
                    Encryption.GetOrderedConfigFiles(aoEncFiles, "configurator", ".config.enc"),
                    Encryption.GetOrderedConfigFiles(aoIPConfigFiles, "configuratorIP", ".config"));

            var oXmlDocument = new XmlDocument();
            oXmlDocument.LoadXml(sBodyXml);
            //get the root element of the config file
            ProcessTree(oXmlDocument.DocumentElement);
        }//endof LoadConfiguration

        /// <summary>
        /// Depth-first walk that visits each node before its children and then its siblings, so
        /// every element in the file reaches ProcessNode regardless of nesting. A later duplicate
        /// attribute overwrites an earlier one, except OverRidePricePart, which accumulates.
        /// </summary>
        private void ProcessTree(XmlNode node)
        {
            //Process the Node
            if (node != null)
                ProcessNode(node);
            //Check if the node has any child nodes
            if (node.HasChildNodes)
                { //Move to the first Child
                node = node.FirstChild;
                //Continue till there are no more child nodes
                while (node != null)
                {
                    //call the Process Tree Recursively
                    ProcessTree(node);
                    //move to the next sibling
                    node = node.NextSibling;
                }//do not use this.NextSibling, it will look for the next sibling of root again
            }
        }//endof ProcessTree

        /// <summary>
        /// Only element attributes matter; unknown attribute names are ignored.
        /// </summary>
        private void ProcessNode(XmlNode node)
        {
            String sSymbol, sValue;
            if (XmlNodeType.Element == node.NodeType)
            {
                // Element. Check its attributes
                foreach (XmlAttribute att in node.Attributes)
                {
                    sSymbol = att.Name;
                    //Get the AST Symbol
                    switch (sSymbol)
                    {
                        case "ShowReasonCodes":
                            // Boolean.Parse accepts only true or false, in any case and trimmed;
                            // other text throws and the exception leaves Initialize.
                            m_ShowReasonCodes = Boolean.Parse(att.Value);
                            break;
                        case "CenterpointConnectionString":
								sValue = att.Value;
                                this.m_sCenterpointConnection = sValue;
                            break;
                        case "SqlSeverConnectionString":
								sValue = att.Value;
                                this.ConnectionString = sValue;
                            break;
                        case "LeadTimeVisible":
                            bLeadTimeVisible = System.Convert.ToBoolean(att.Value);
                            break;
                        case "OverRidePricePart":
                            // Each occurrence adds one item number, and duplicates are kept.
                            alOverRidePricePart.Add(att.Value);
                            break;
                        case "AddPriceAsModifier":
                            this.bAddPriceAsModifier = Boolean.Parse(att.Value);
                            break;
                        case "RecalculateDiscounts":
                            this.bRecalculateDiscounts = Boolean.Parse(att.Value);
                            break;
                        case "AllowOverrideForAllParts":
                            this.bAllowOverrideForAllParts = Boolean.Parse(att.Value);
                            break;
                        case "AllowSellThroughItems":
                            // TryParse leaves the flag false for text it cannot parse instead of
                            // throwing.
                            Boolean.TryParse(att.Value, out m_bAllowSellThroughItems);
                            break;
                        case "TerminalServerDatabaseDirectory":
                            // An empty value keeps the current directory. Otherwise the same
                            // user-name append and trailing-slash trim as in
                            // FindTerminalServicesDatabaseDirectory apply, though that file, if
                            // present, is read later and wins.
                            if (att.Value.Length > 0)
                            {
                                this.m_sTerminalServerDatabaseDirectory = att.Value;

                                string strUserName = System.Environment.GetEnvironmentVariable("USERNAME");
                                if (strUserName != null && strUserName.Length > 0)
                                    this.m_sTerminalServerDatabaseDirectory = System.IO.Path.Combine(
                                        this.m_sTerminalServerDatabaseDirectory, strUserName);

                                //check the end of the ending character to see if it is a '\'.
                                //if it is a '\' then chop off the back '\'
                                if (this.m_sTerminalServerDatabaseDirectory.EndsWith("\\"))
                                    this.m_sTerminalServerDatabaseDirectory = this.m_sTerminalServerDatabaseDirectory.Substring(0, this.m_sTerminalServerDatabaseDirectory.LastIndexOf("\\"));

                            }
                            break;
                        case "UseSharedAppFolderForTerminalServices":
                            this.bUseSharedAppFolderForTerminalServices = Boolean.Parse(att.Value);
                            break;
                    }
                }//endforeach (XmlAttribute att in node.Attributes)
            }//endif(XmlNodeType.Element == node.NodeType)
        }//endof ProcessNode

        /// <summary>
        /// Builds the application configuration once. AppConfig text set after that first build is
        /// not reloaded, and with no text the object stays as constructed.
        /// </summary>
        private void PrepareAppConfigCP()
        {
            if (this.m_oAppConfigCP == null)
            {
                this.m_oAppConfigCP = new ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration(null, true);
                if (this.m_sAppConfigCP != null)
                {
                    this.m_oAppConfigCP.LoadSerialization(this.m_sAppConfigCP);
                }
            }
        }
        #endregion
        /// <summary>
        /// Global changes are not applied; both overloads return false.
        /// </summary>
        public bool ApplyGlobalChanges(ref string Params)
        {
            return false;
        }

        public bool ApplyGlobalChangesSeries(ref string Params)
        {
            return false;
        }

        /// <summary>
        /// This method is needed to ensure that all controls hosted on this Assembly
        /// are properly disposed.
        /// </summary>
        protected void ThisDocument_Close()
        {
            WinFormsHelper.Cleanup();
        }

        public string GetWindowGroupReportingXML(string oLIMSerialization)
        {
            return String.Empty;
        }

        public QuoteSpecialOrderApprovalChanges ForceQuoteSpecialOrderApproval
        {
            get { return QuoteSpecialOrderApprovalChanges.NoChange; }
            set { }
        }//endof ForceQuoteSpecialOrderApproval

        public String GetBOMXml(String lom)
        {
            return "";
        }

        /// <summary>
        /// Returns -1 and leaves the image and name as passed.
        /// </summary>
        public int CallAddFormForWindowsetID(
            ref Image WindowsetDisplayImage, ref String WindowsetDisplayName)
        { return -1; }

        public bool KeepLineNumbersOnCopy
        {
            set { this.m_bKeepLineNumbersOnCopy = value; }
            get { return this.m_bKeepLineNumbersOnCopy; }
        }//endof KeepLineNumbersOnCopy

        public string UserConfigurationChangesSerialized { get; set; }

        /// <summary>
        /// Always reports imperial inches.
        /// </summary>
        public ManufacturerMeasurementTypes GetBackendMeasurementType()
        {
            return ManufacturerMeasurementTypes.ImperialInches;
        }
        #region NomenclaturePKTest

        public bool RunNomenclaturePKTest { get; set; }

        #region BrandPKVersions
        /// <summary>
        /// Same upsert as AddBrandConfiguraotrVersion, keyed by brand, with an int version.
        /// </summary>
        public void AddBrandPKVersion(int brandID, int version)
        {
            if (m_brandPKversions == null)
            {
                m_brandPKversions = new Dictionary<int, int>();
            }

            if (m_brandPKversions.ContainsKey(brandID))
            {
                m_brandPKversions[brandID] = version;
            }
            else
            {
                m_brandPKversions.Add(brandID, version);
            }
        }
        #endregion // BrandPKVersions

        public ZALDETIA.CommonLibrary.NomenclaturePKTestResultData NomenclaturePKTestData
        {
            get
            {
                if (this.m_oNomenclaturePKTestData != null)
                    return m_oNomenclaturePKTestData;

                return null;
            }
        }

        #endregion // NomenclaturePKTest

        public bool CanAddParts { get; set; }

        public string PKConformanceRulesSerialized
        {
            get { return null; }
            set { }
        }

        public bool SetPreferencesOnDataAccessObject { get; set; }

        public IntPtr ParentWindowHandle
        {
            get;
            set;
        }

        /// <summary>
        /// Quick projects are not supported by either overload; both return false.
        /// </summary>
        public bool NewQuickProject(String multiParamsSerialized)
        {
            return false;
        }

        public bool NewQuickProject(ConfiguratorLineItemMasterParams multiParams)
        {
            return false;
        }
        #endregion // Business Logic
    }//endof NonConfiguredParts
    #endregion // NonConfiguredParts
}//endof namespace
