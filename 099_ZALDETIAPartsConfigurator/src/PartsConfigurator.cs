/*
 * Lets a host add, edit and refresh parts line items on a quotation. Initialize loads the
 * settings, picks a local or remote parts data access and filters brands. The UI entry points then
 * show either a parts tree or a part selector dialog, and a Convertor turns the chosen part into a
 * priced line item master. Each entry point takes serialized parameters by ref, deserializes them,
 * runs NewLIM, EditLIM or UpdateLIM, and serializes the result back, while the outcome also lands
 * in ReturnCode and ReturnCodeSupplement. Stock unit entry points reuse the same paths and add
 * hash codes and stock unit price modifiers. Many interface members for other product types are
 * fixed defaults or throw NotSupportedException.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Text;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.PartsConfigurator.Data;
using WeltaRia.DecGraphic.PartsConfigurator;
using WeltaRia.Log;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary.TerminalServer;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary.Constants;
using ZALDETIA.StockUnitDataAccess;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.ApplicationObject;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.CommonLibrary.PerformanceData;

namespace ZALDETIA.PartsConfigurator
{
    /// <summary>
    /// Deriving from MarshalByRefObject lets a host in another application domain call this object
    /// by reference. All session state lives in the fields below and carries over from one call to
    /// the next, so the property setters and Initialize shape every later call.
    /// </summary>
    public class PartsConfigurator : MarshalByRefObject, IConfigurator, IConfiguratorNoDomainExtentions
    {
        /// <summary>
        /// Only Dispose reads this flag. When it is true, Dispose disposes the WinForms controls
        /// found among the calling thread's top-level windows.
        /// </summary>
        private bool m_DestoryControlsInDispose;
        private bool m_ReadOnly;
        /// <summary>
        /// Set once in Initialize, to either the remote or the local parts data access. Every
        /// dialog, Convertor and client lookup afterwards uses this one instance.
        /// </summary>
        private IDataAccess m_oDA;
        /// <summary>
        /// Written only by the DataAccessMode setter. Initialize uses it to choose between remote
        /// and local data access, and in debug mode it also chooses the stock unit source.
        /// </summary>
        private bool m_Remote;
        private Guid m_gCurrentVersion;
        private int m_iVersionNumber;
        private string m_sOperatingPath;
        private Guid m_gConfiguratorID;
        /// <summary>
        /// Passed to every Convertor and used to locate the unbranded parts database for local
        /// access.
        /// </summary>
        private int m_iPKVersionNum;
        /// <summary>
        /// Registered as a private bin path when set. It is also cut out of the PK path to find the
        /// base folder that holds the local stock unit database.
        /// </summary>
        private string m_sPrivatePath;
        private bool m_Debug;
        /// <summary>
        /// Passed to the data access in Initialize. The AvailableDiscounts setter replaces this
        /// with a new list on every assignment.
        /// </summary>
        private DiscountInfoList m_Discounts;
        private PromotionList m_oAvailablePromotions;
        private Icon iconAppIcon;
        private bool m_KeepOverRidePricing;
        private bool m_KeepOverRideCustomerPricing;
        private bool m_bIsDealerQuoteLine;
        private DateTime m_dtEffectiveDate;
        private ClientInfo m_oClientInfo;
        private string m_sUserXML;
        private string m_sUserObj;
        private clsUser m_oUser;
        private LocalDataAccessTypes m_LocalDataAccessType;
        /// <summary>
        /// Outcome of the last NewLIM, EditLIM or UpdateLIM. It is never reset when a call starts,
        /// so a call that throws before setting it leaves the previous value visible through
        /// ReturnCode.
        /// </summary>
        private ConfiguratorReturnCode m_iReturnCode;
        /// <summary>
        /// Extra detail for the return code: a "Part#" quick code for configurable parts, or the
        /// part-not-found message when conversion from a line fails.
        /// </summary>
        private string m_sReturnCodeSupplement;
        private string m_sImagesPath;
        /// <summary>
        /// Built only in LoadConfiguration, so it stays null until Initialize runs, and nearly
        /// every dialog and conversion path reads it.
        /// </summary>
        private PartsAppConfig m_AppConfig;
        private string m_sToken;
        private int m_iCurrentPKBrandID;
        /// <summary>
        /// A null list admits every brand during Initialize, while an empty list admits none. Only
        /// Initialize reads it.
        /// </summary>
        private List<int> m_BrandsAllowed;
        /// <summary>
        /// Parsed lazily from m_sAppConfigCP by PrepareAppConfigCP and cached after the first call.
        /// </summary>
        private clsApplicationConfiguration m_oAppConfigCP;
        private string m_sAppConfigCP;
        /// <summary>
        /// Stays null until InitializeSKUDataAccess finds a usable SQL connection or an installed
        /// local SKU folder. Callers check for null and retry the initialization.
        /// </summary>
        private IStockUnitDataAccess m_oStockUnitDA;
        private bool m_bKeepLineNumbersOnCopy;
        private bool m_bAllowPerformanceDataToBeWritten;
        private bool m_bShowInstallableFlag;
        /// <summary>
        /// Created on the first SetPKVendorConfiguratorData call with case-insensitive keys.
        /// Initialize hands the current reference, or null, to the data access.
        /// </summary>
        private Dictionary<string, ConfiguratorInfoByPKVendor> _pkVendorConfiguratorInfoByBackendName;
        private Dictionary<int, Guid> m_brandConfiguratorVersions;
        private ConfiguratorDataAccessModes _dataAccessMode;
        private Dictionary<int, int> m_brandPKversions;
        private NomenclaturePKTestResultData m_oNomenclaturePKTestData;

        public string GetAssessmentGridConfigurationSerialized(int[] brands)
        {
            return string.Empty;
        }

        /// <summary>
        /// Default of 1 until the host sets LatestVersionNumber.
        /// GetLatestVersionNumberWithoutInitialize returns it unchanged.
        /// </summary>
        private int m_iLatestVersionNumber = 1;
        private string m_sPKPath = "";
        /// <summary>
        /// Seeds each Convertor's minor line number. NewLineItemMasterMulti advances it per part
        /// when unique minor line numbers are configured.
        /// </summary>
        private int m_iNextMinorLineNumber = 1;

        /// <summary>
        /// Discounts and promotions start as empty lists so their serializing getters work before
        /// any setter runs. BrandsAllowed starts as an empty list rather than null, so with brands
        /// enabled and no BrandsAllowed assigned, no brand passes the filter in Initialize.
        /// </summary>
        public PartsConfigurator()
        {

            m_Discounts = new DiscountInfoList();
            m_oAvailablePromotions = new PromotionList();
            m_LocalDataAccessType = LocalDataAccessTypes.None;

            m_BrandsAllowed = new List<int>();
        }


        public void Initialize(string preferences)
        {
            Initialize(preferences, null);
        }


        /// <summary>
        /// The steps must run in this order: the configuration (which needs OperatingPath and
        /// AppConfig), then the images path, user, security flag and brand filter, and finally the
        /// data access. Initialize reads DataAccessMode, BrandsAllowed, CurrentBrandID, ClientInfo,
        /// AvailableDiscounts, Token, the vendor data and the Quote, ApplicationObject and
        /// ProgrammingPoints properties as they stand at this call, so all of them belong before
        /// it.
        /// </summary>
        public void Initialize(string preferences, string configFileOverridePath)
        {
            bool holdUsePrjDir = false;
            LoadConfiguration(holdUsePrjDir, configFileOverridePath);

            if (holdUsePrjDir)
            {
                // Note that this path is just for finding the image files.  The database path
                // doesn't come from AppConfig, but from the Initialize methods of the data access classes.

                m_sImagesPath = GeneralConstants.DEBUGProjectsDirectory + @"Zaldetia\Configurators\Parts\Configurator\Images\";
            }
            else
            {
                // Example: a PKPath of "C:\PK" gives "C:\PK\pk1\Images\". The separator is added
                // here, so PKPath is expected without a trailing one.
                m_sImagesPath = m_sPKPath + @"\pk1\Images\";
            }

            // A user object always exists after Initialize. With an empty UserObj it keeps its
            // defaults, and every later permission check runs against those.
            m_oUser = new clsUser();
            if (m_sUserObj != null && m_sUserObj.Length > 0)
            {
                m_oUser.LoadSerialization(m_sUserObj);
            }

            // Evaluated once here. A user serialization assigned after Initialize does not change
            // whether the installable flag is shown.
            m_bShowInstallableFlag = ZALDETIA.User.UserSecurityParser.ValidateSecurity(m_oUser.SecurityXML, "PartsLineShowInstallableFlag");

            // This list stays empty when brands are disabled. The data access still receives it
            // together with the EnableBrands flag.
            BrandList oBrandFilter = new BrandList();

            // Makes sure the cached application configuration exists before
            // VendorPKUsesVendorClients is read from it in the data access calls below.
            PrepareAppConfigCP();

            if (m_Remote)
            {
                if (m_AppConfig.EnableBrands)
                {
                    // The remote brand lookup needs this connection string. With brands enabled
                    // and no string configured, Initialize throws before any data access is
                    // created, and m_oDA stays unset.
                    if (string.IsNullOrEmpty(m_AppConfig.ParadigmPlusDatabaseConnectionString))
                    {
                        throw new ApplicationException(Strings.PartsConfiguratorInvalidEnableBrandsSetting);
                    }

                    // Now put those brands into a new brand list, filtered by the allowed brands.
                    foreach (Brand oPrimeBrand in BrandsHelper.GetBrands(m_AppConfig.ParadigmPlusDatabaseConnectionString, true, BrandStatus.All, true, null))
                    {
                        // No brands specified, so include everything
                        if (m_BrandsAllowed == null)
                        {
                            oBrandFilter.Add(oPrimeBrand);
                            continue;
                        }

                        // now process only our specified brands
                        if (m_BrandsAllowed.Contains(oPrimeBrand.BrandID))
                        {
                            oBrandFilter.Add(oPrimeBrand);
                        }
                    }
                }

                // The remote data access connects through SqlSeverConnectionString, while the
                // brand list above came from the separate ParadigmPlus connection string.
                m_oDA = new RemoteDataAccess();
                m_oDA.Initialize(m_AppConfig.SqlSeverConnectionString, m_Debug, m_oUser, m_AppConfig,
                    m_sUserXML, m_iCurrentPKBrandID, oBrandFilter, m_AppConfig.EnableBrands, GetCustomAllowedBrand(), m_oClientInfo, m_Discounts,
                    m_sToken, this.m_oAppConfigCP.VendorPKUsesVendorClients, this._pkVendorConfiguratorInfoByBackendName);
            }
            else
            {
                string local;
                if (holdUsePrjDir)
                {
                    local = GeneralConstants.DEBUGProjectsDirectory + @"Zaldetia\Configurators\Parts\Configurator\Database\ParadigmPlusParts.mdb";
                }
                else
                {
                    // The local parts database path comes from the app configuration, chosen by
                    // the PK version number and the PK path.
                    local = m_AppConfig.GetPathToUnbrandedPartsDatabase(m_iPKVersionNum, m_sPKPath);
                }

                if (m_AppConfig.EnableBrands)
                {
                    BrandList oLocalBrandList;
                    if (holdUsePrjDir)
                    {
                        BrandDatabaseType databaseType = BrandsHelper.Exists_PPlusDBFile(GeneralConstants.DEBUGProjectsDirectory + @"ZALDETIA\Configurators\ParadigmPlus\Configurator\Database\");
                        string prjDatabasePath = GeneralConstants.DEBUGProjectsDirectory + @"ZALDETIA\Configurators\ParadigmPlus\Configurator\Database\ParadigmPlus." + (databaseType == BrandDatabaseType.SqlLite ? "db3" : "mdb");

                        oLocalBrandList = BrandsHelper.GetBrands(prjDatabasePath, false, BrandStatus.All, true, DBSecurity.GetLocalDBPassword(databaseType, prjDatabasePath));
                    }
                    else
                    {
                        // If we're using the Terminal Server shared app directory, the databases live in the Terminal Server database directory.
                        string localDatabasePath;
                        if (m_AppConfig.UseSharedAppFolderForTerminalServices && TerminalServer.IsTerminalSession())
                        {
                            localDatabasePath = m_AppConfig.TerminalServerDatabaseDirectory;
                        }
                        else
                        {
                            // Example: "C:\App\Configurators\PT\PT1" becomes "C:\App".
                            // String.Replace is case-sensitive, so a path that differs only in
                            // letter case is used whole.
                            localDatabasePath = m_sPKPath.Replace("\\Configurators\\PT\\PT1", string.Empty);
                        }

                        oLocalBrandList = BrandsHelper.GetBrands(localDatabasePath, BrandStatus.All, true, m_AppConfig.UseSharedAppFolderForTerminalServices, m_AppConfig.SharedDatabasesForTerminalServices, m_AppConfig.TerminalServicesSharedPKDatabaseMinimumPKVersion);
                    }

                    // The same filter rule as in the remote branch: a null BrandsAllowed admits
                    // each local brand, and otherwise only listed brand IDs pass.
                    foreach (Brand oBrand in oLocalBrandList)
                    {
                        if (m_BrandsAllowed == null)
                        {
                            oBrandFilter.Add(oBrand);
                            continue;
                        }

                        if (m_BrandsAllowed.Contains(oBrand.BrandID))
                        {
                            oBrandFilter.Add(oBrand);
                        }
                    }
                }

                // The local and remote data access receive the same arguments, except the first
                // one, which here is the database file path instead of a connection string.
                m_oDA = new ZALDETIA.PartsConfigurator.Data.LocalDataAccess();
                m_oDA.Initialize(local, m_Debug, m_oUser, m_AppConfig, m_sUserXML, m_iCurrentPKBrandID, oBrandFilter, m_AppConfig.EnableBrands, GetCustomAllowedBrand(),
                    m_oClientInfo, m_Discounts, m_sToken, this.m_oAppConfigCP.VendorPKUsesVendorClients, this._pkVendorConfiguratorInfoByBackendName);
            }
        }

        /// <summary>
        /// Asks the programming points which brands are allowed for the part configurator, given the quote and application object.
        /// Returns null when not all of them are available.
        /// </summary>
        /// <returns></returns>
        private List<int> GetCustomAllowedBrand()
        {
            // Called only from Initialize, so Quote, ApplicationObject and ProgrammingPoints must
            // be assigned before Initialize to have any effect. If any of the three is missing at
            // that moment, the data access receives null.
            List<int> allowedBrands = null;

            if (ProgrammingPoints != null && this.Quote != null && this.ApplicationObject != null)
            {
                var parameters = new GetAllowedBrandsForPartConfiguratorParameters(this.ApplicationObject, this.Quote);
                allowedBrands = ProgrammingPoints.GetAllowedBrandsForPartConfigurator(parameters);
            }

            return allowedBrands;
        }

        private void InitializeSKUDataAccess()
        {
            // Cleared first so that every early exit leaves it null. GetConvertor and
            // UpdateStockUnitProductKnowledge call this method again while the field is null, so a
            // failed attempt is retried on each later use.
            m_oStockUnitDA = null;
            // Stock unit lookups need a user and a client. A client ID of Guid.Empty counts as no
            // client.
            if (m_oUser == null || m_oClientInfo == null || m_oClientInfo.ClientID == Guid.Empty)
            {
                return;
            }
            // In debug mode the data access mode decides between the SQL and the local stock unit
            // source; otherwise the user's Manufacturer flag decides. Example: with DebugMode true
            // and local mode, even a manufacturer user gets the local branch.
            if ((m_Debug ? m_Remote : m_oUser.Manufacturer))
            {
                PrepareAppConfigCP();
                string connectionString = m_oAppConfigCP.SQLServerConnectionString;
                // An empty connection string falls through to the final return with no stock unit
                // access, and the local folder is not tried instead.
                if (!string.IsNullOrEmpty(connectionString))
                {
                    var dataAccess = new SKURemoteDataAccessSQL();
                    dataAccess.Initialize(connectionString, m_oClientInfo);
                    m_oStockUnitDA = dataAccess;
                    return;
                }
            }
            else
            {
                string skuPath;

                if (m_Debug)
                {
                    // This is an "appdir" developer version
                    skuPath = GeneralConstants.DEBUGProjectsDirectory + @"ZALDETIA\asikernel\database";
                }
                else if (m_AppConfig.UseSharedAppFolderForTerminalServices && TerminalServer.IsTerminalSession())
                {
                    // Bitwise test of the flags value: the App flag set means the shared
                    // application base directory is used instead of the terminal server database
                    // directory.
                    if ((m_AppConfig.SharedDatabasesForTerminalServices & SharedDatabasesForTerminalServices.App) == SharedDatabasesForTerminalServices.App)
                    {
                        // No app-server specific app folder
                        skuPath = TerminalServer.GetTrueBaseDirectory();
                    }
                    else
                    {
                        // User specific app folder
                        skuPath = m_AppConfig.TerminalServerDatabaseDirectory;
                    }
                }
                else
                {
                    // Example: a PK path of "C:\App\Parts\" with private path "Parts\" gives
                    // "c:\app\". Both strings are lowercased, so the match ignores case but the
                    // result is lowercase. The SKU subfolder is appended directly, so this base
                    // must end with a separator.
                    skuPath = m_sPKPath.ToLower().Replace(m_sPrivatePath.ToLower(), "");
                }
                // There may or may not be a SKU database, so only initialize the stock unit data access when it is installed.
                if (Directory.Exists(skuPath + @"Configurators\SKU\SKU2\pk1\"))
                {
                    // The local stock unit access is only created when the SKU pk1 folder exists;
                    // otherwise the field stays null and stock unit features are skipped.
                    var dataAccess = new SKULocalDataAccess();
                    PrepareAppConfigCP();
                    dataAccess.Initialize(skuPath, m_oClientInfo, m_oAppConfigCP);
                    m_oStockUnitDA = dataAccess;
                }


            }
            return;
        }

        /// <summary>
        /// Does nothing unless DestoryControlsInDispose was set to true.
        /// </summary>
        public void Dispose()
        {
            if (m_DestoryControlsInDispose)
            {
                ThisDocument_Close();
            }
        }

        /// <summary>
        /// A new Convertor is built on every call from the current field values. Changes to the
        /// next minor line number, version, images path or dealer flag between calls therefore show
        /// up in the next conversion. Stock unit access is passed only when not defining a stock
        /// unit and the user holds CanUseStockUnits; otherwise the Convertor gets null.
        /// </summary>
        Convertor GetConvertor(bool DefiningSKU)
        {
            IStockUnitDataAccess skuda = null;
            if (!DefiningSKU && m_oUser != null && m_oUser.ValidateSecurity("CanUseStockUnits"))
            {
                if (m_oStockUnitDA == null)
                {
                    InitializeSKUDataAccess();
                }
                skuda = m_oStockUnitDA;
            }
            // When DefiningSKU is true, the LI's will not have SKU ID, or hash codes.
            return new Convertor(this.m_oDA, this.m_iNextMinorLineNumber, this.m_gConfiguratorID, this.m_gCurrentVersion, this.m_iPKVersionNum, this.m_sImagesPath, this.m_AppConfig, this.m_bIsDealerQuoteLine, skuda, DefiningSKU);
        }

        public string ProdNodeImageOverlayRepositorySerialized { protected get; set; }

        /// <summary>
        /// Returns the stored field as is, 1 until LatestVersionNumber is set. It reads no
        /// configuration or database.
        /// </summary>
        public int GetLatestVersionNumberWithoutInitialize()
        {
            return m_iLatestVersionNumber;
        }

        public string PreferenceGroupsConfigurationXML { get; set; }

        public bool AllowPerformanceDataToBeWritten
        {
            get => m_bAllowPerformanceDataToBeWritten;
            set => m_bAllowPerformanceDataToBeWritten = value;
        }

        public string CentralizedProductFilterRules { get; set; }

        public ConfigurationSessionPerformanceInfo ConfigurationSessionPerformanceData { get; set; }

        public WebConfiguratorContext WebContext { get; set; }

        /// <summary>
        /// Write-only. The value is handed to every Convertor created afterwards.
        /// </summary>
        public bool IsDealerQuoteLine
        {
            set => m_bIsDealerQuoteLine = value;
        }

        /// <summary>
        /// Read by the host after a call to learn whether the line is finished, cancelled, needs
        /// unit configuration editing, or refers to a part that was not found.
        /// </summary>
        public ConfiguratorReturnCode ReturnCode => m_iReturnCode;

        public string ReturnCodeSupplement => m_sReturnCodeSupplement;

        public Guid CurrentVersion
        {
            get => m_gCurrentVersion;
            set => m_gCurrentVersion = value;
        }

        /// <summary>
        /// Always serializes a new, empty message group.
        /// </summary>
        public string EmailMessages => new EmailMessageGroup().GetSerialization();

        /// <summary>
        /// Write-only starting value for minor line numbers. Only the next GetConvertor call picks
        /// it up.
        /// </summary>
        public int NextMinorLineNumber
        {
            set => m_iNextMinorLineNumber = value;
        }

        public bool DebugMode
        {
            get => m_Debug;
            set => m_Debug = value;
        }

        public bool KeepOverRidePricing
        {
            get => m_KeepOverRidePricing;
            set => m_KeepOverRidePricing = value;
        }

        public bool KeepOverriddenCustomerPricing
        {
            get => m_KeepOverRideCustomerPricing;
            set => m_KeepOverRideCustomerPricing = value;
        }

        /// <summary>
        /// Expects a base64 string of icon data. Invalid base64 makes Convert.FromBase64String
        /// throw, and the decoded icon is applied to the parts tree dialogs.
        /// </summary>
        public string AppIconImage
        {
            set
            {
                var ms = new MemoryStream(Convert.FromBase64String(value));
                iconAppIcon = new Icon(ms);
            }
        }

        public string PrivatePath
        {
            get => m_sPrivatePath;
            // Besides storing the path, the setter registers it as a private bin path right away,
            // so it takes effect before Initialize.
            set
            {
                m_sPrivatePath = value;
                PrivateBinPathManager.AddPrivateBinPath(m_sPrivatePath);
            }
        }

        public int PKVersionNumber
        {
            get => m_iPKVersionNum;
            set => m_iPKVersionNum = value;
        }

        public int CurrentVersionNumber
        {
            get => m_iVersionNumber;
            set => m_iVersionNumber = value;
        }

        /// <summary>
        /// Stores the configurator version for the given brand ID.
        /// </summary>
        /// <param name="brandID"></param>
        /// <param name="version"></param>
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

        public int LatestVersionNumber
        {
            get => m_iLatestVersionNumber;
            set => m_iLatestVersionNumber = value;
        }

        public DateTime EffectiveDate
        {
            set => m_dtEffectiveDate = value;
        }

        public Guid ConfiguratorID
        {
            get => m_gConfiguratorID;
            set => m_gConfiguratorID = value;
        }

        /// <summary>
        /// The getter serializes the current list. The setter always starts a new list, so a null
        /// or empty string clears the previous discounts instead of keeping them.
        /// </summary>
        public string AvailableDiscounts
        {
            get => m_Discounts.GetSerialization();
            set
            {
                m_Discounts = new DiscountInfoList();
                if (value != null && value.Length > 0)
                {
                    m_Discounts.LoadSerialization(value);
                }
            }
        }

        /// <summary>
        /// Same rule as AvailableDiscounts: each assignment replaces the list, and a null or empty
        /// value leaves it empty.
        /// </summary>
        public string AvailablePromotions
        {
            get => m_oAvailablePromotions.GetSerialization();
            set
            {
                m_oAvailablePromotions = new PromotionList();
                if (value != null && value.Length > 0)
                {
                    m_oAvailablePromotions.LoadSerialization(value);
                }
            }
        }

        public string UserXML
        {
            get => m_sUserXML;
            set => m_sUserXML = value;
        }

        public string UserObj
        {
            get => m_sUserObj;
            set => m_sUserObj = value;
        }

        public bool DestoryControlsInDispose
        {
            get => m_DestoryControlsInDispose;
            set => m_DestoryControlsInDispose = value;
        }

        /// <summary>
        /// Remote and ExtendedRepository both switch on remote data access, while Local switches it
        /// off. Any other value throws, and because the field is assigned first, the message
        /// already shows the rejected value.
        /// </summary>
        public ConfiguratorDataAccessModes DataAccessMode
        {
            get => _dataAccessMode;
            set
            {
                _dataAccessMode = value;
                switch (_dataAccessMode)
                {
                    case ConfiguratorDataAccessModes.Local:
                        m_Remote = false;
                        break;

                    case ConfiguratorDataAccessModes.Remote:
                    case ConfiguratorDataAccessModes.ExtendedRepository:
                        m_Remote = true;
                        break;

                    default:
                        throw new NotImplementedException(String.Format(Strings.UnimplementedDataAccessMode, DataAccessMode));

                }
            }
        }

        public LocalDataAccessTypes LocalDataAccessType
        {
            get => m_LocalDataAccessType;
            set => m_LocalDataAccessType = value;
        }

        /// <summary>
        /// Example: "C:\Bin\PartsConfigurator.dll" is stored as "C:\Bin\", keeping the trailing
        /// separator. The suffix check ignores case; any other value, including null, is stored
        /// unchanged.
        /// </summary>
        public string OperatingPath
        {
            get => m_sOperatingPath;
            set
            {
                // Strip the assembly file name, if given, so only the directory remains.
                string sFileName = "PartsConfigurator.dll";
                if (value != null && value.EndsWith(sFileName, StringComparison.OrdinalIgnoreCase))
                {
                    m_sOperatingPath = value.Substring(0, value.Length - sFileName.Length);
                }
                else
                {
                    m_sOperatingPath = value;
                }
            }
        }
        public string PKPath
        {
            get => m_sPKPath;
            set => m_sPKPath = value;
        }

        /// <summary>
        /// The getter serializes the client object. The setter replaces it with a new ClientInfo
        /// loaded from the string; that client is passed to the data access, the stock unit access
        /// and the dialogs.
        /// </summary>
        public string ClientInfo
        {
            get => m_oClientInfo.GetSerialization();
            set
            {
                m_oClientInfo = new ClientInfo();
                m_oClientInfo.LoadSerialization(value);
            }
        }

        /// <summary>
        /// Write-only and kept as a string. It is parsed only by the first PrepareAppConfigCP call,
        /// so assigning it after Initialize does not change the cached configuration.
        /// </summary>
        public string AppConfig
        {
            set => m_sAppConfigCP = value;
        }

        public string ApplicationObjectSerialized { protected get; set; }

        public bool ReadOnly
        {
            set => m_ReadOnly = value;
        }

        public string Token
        {
            set => m_sToken = value;
        }

        /// <summary>
        /// Works on QuoteNoDomain, which feeds associated product groups and line conversion. It is
        /// separate from the Quote property that goes to the programming points and dialogs. The
        /// getter returns null until a quote has been loaded.
        /// </summary>
        public string QuoteSerialized
        {
            get
            {
                // No quote, so we can't serialize it back out.
                if (QuoteNoDomain == null)
                {
                    return null;
                }
                return QuoteNoDomain.GetSerialization(false);
            }
            set
            {
                QuoteNoDomain = new clsQuotation();
                QuoteNoDomain.LoadSerialization(value);
            }
        }

        /// <summary>
        /// When null, dialogs get an empty list of associated product groups, and conversions
        /// receive a null quote.
        /// </summary>
        public clsQuotation QuoteNoDomain { get; set; }

        /// <summary>
        /// (Beta) A collection of brand IDs that the shell says are permissible to allow through the part configurator.
        /// </summary>
        public List<int> BrandsAllowed
        {
            get => m_BrandsAllowed;
            set => m_BrandsAllowed = value;
        }

        /// <summary>
        /// (Beta) The brand ID that the shell is using.
        /// </summary>
        public int CurrentBrandID
        {
            get => m_iCurrentPKBrandID;
            set => m_iCurrentPKBrandID = value;
        }

        /// <summary>
        /// Not used for parts.
        /// (Beta)
        /// </summary>
        /// <param name="oLIMSerialization"></param>
        /// <returns></returns>
        public string GetWindowGroupReportingXML(string oLIMSerialization)
        {
            return string.Empty;
        }

        public WeltaRia.Log.LogUtility CallerVerboseDebugLog { get; set; }

        /// <summary>
        /// Always reports NoChange and ignores assignments.
        /// </summary>
        public QuoteSpecialOrderApprovalChanges ForceQuoteSpecialOrderApproval
        {
            get => QuoteSpecialOrderApprovalChanges.NoChange;
            set { }
        }

        public bool EnableTranslator { get; set; }

        public bool UseRaptorDBForTestPK { get; set; }

        public string PKConformanceRulesSerialized
        {
            get => null;
            set { }
        }

        public bool SetPreferencesOnDataAccessObject { get; set; }

        /// <summary>
        /// Ignores a null vendor name or empty data. Keys compare without regard to case, so
        /// "Vendor" and "vendor" collide, and registering a name twice throws. Data added before
        /// Initialize is in the dictionary handed to the data access; if none was added, Initialize
        /// passes null.
        /// </summary>
        public void SetPKVendorConfiguratorData(string vendorBackendName, string ConfiguratorData)
        {
            if (!string.IsNullOrEmpty(ConfiguratorData) && vendorBackendName != null)
            {
                var pkConfiguratorData = new ConfiguratorInfoByPKVendor();
                pkConfiguratorData.LoadSerialization(ConfiguratorData);
                if (_pkVendorConfiguratorInfoByBackendName == null)
                {
                    _pkVendorConfiguratorInfoByBackendName = new Dictionary<string, ConfiguratorInfoByPKVendor>(StringComparer.InvariantCultureIgnoreCase);
                }
                if (_pkVendorConfiguratorInfoByBackendName.ContainsKey(vendorBackendName))
                {
                    throw new ApplicationException(Strings.IdenticalPKVendorBackendName);
                }
                _pkVendorConfiguratorInfoByBackendName.Add(vendorBackendName, pkConfiguratorData);
            }
        }

        public string WarrantiesAvailableSerialized
        {
            get => null;
            set { }
        }

        /// <summary>
        /// Returns the input serialization unchanged, so parts never alters the brand list.
        /// </summary>
        public string GetBrandsSerialized(string sBrandListSerialized, bool AllowPKModifications)
        {
            return sBrandListSerialized;
        }

        /// <summary>
        /// Building lines from name/value pairs is not offered for parts; both overloads report
        /// failure without touching their input.
        /// </summary>
        public bool NewLineItemMasterFromNameValuePairs(ConfiguratorLineItemMasterFromNameValuesParams oParams)
        {
            return false;
        }

        public bool NewLineItemMasterFromNameValuePairs(ref string param)
        {
            return false;
        }


        /// <summary>
        /// These write-only settings have empty setters: the values are accepted and discarded.
        /// </summary>
        public DateTime LastModified
        {
            set { }
        }

        public string PKVersionXML
        {
            set { }
        }

        public int CompiledPKDLLType
        {
            set { }
        }

        public bool AllowMultiSelect
        {
            get => false;
            set { }
        }


        public bool AllowChangeBrandOnEdit { get; set; }

        public bool UpdateAssessmentBasedOnConfiguration { get; set; }


        public bool TestMode
        {
            set { }
        }


        /// <summary>
        /// Always reports today's date and ignores assignments.
        /// </summary>
        public DateTime MarkupDate
        {
            get => DateTime.Today;
            set { }
        }


        public PricingVersions PricingVersion
        {
            set { }
        }


        /// <summary>
        /// Always reports 0 and ignores assignments.
        /// </summary>
        public double MaximumLineQuantity
        {
            get => 0;
            set { }
        }

        #region We don't do any groove container prime stuff

        /// <summary>
        /// Returns a new, empty list on each call.
        /// </summary>
        public ArrayList GetPrimeContainers(string lom)
        {
            return new ArrayList();
        }

        public bool CalculateDPRatings
        {
            set { }
        }

        #endregion

        #region Not used for parts

        /// <summary>
        /// Reports success and leaves the serialization unchanged.
        /// </summary>
        public bool GetLineItemMaster(ref string lom)
        {
            return true;
        }


        public bool LockMullType
        {
            set { }
        }


        public bool ShowPKErrorDialog
        {
            set { }
        }


        public int FractionTolerance
        {
            set { }
        }


        public bool NewEDILineItemMaster(ref string olom, string EdiData, ref string ErrorMessage)
        {
            return false;
        }

        public string[] GetBomItemNames(ConfiguratorBomItemTypes itemType)
        {
            return null;
        }

        /// <summary>
        /// These methods always throw NotSupportedException, so a host must not call them for
        /// parts.
        /// </summary>
        public bool NewLineItemMasterFromStandardSize(int windowsetID, string attributes, ref string lim, ref string widthDisplayName, ref string heightDisplayName, ref string nextWidthDisplayName, ref string nextHeightDisplayName, out string Results)
        {
            throw new NotSupportedException();
        }

        public bool CalculateNumberOfStandardFrameSizeAvailable(int windowsetID, ref int numberOfFrameSizeAvailable)
        {
            throw new NotSupportedException();
        }

        public bool GetWindowsetsForPKTesting(ref string windowsets)
        {
            throw new NotSupportedException();
        }

        public bool GetAttributeListForPKTesting(ref string attributes)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Sets the quantity of the first line item.
        /// </summary>
        /// <param name="lom"></param>
        /// <param name="NewQuantity"></param>
        /// <param name="ErrorMessage"></param>
        /// <returns></returns>
        public bool ApplyQuantityChange(ref string lom, float NewQuantity, ref string ErrorMessage)
        {
            clsLineItemMaster lim = new clsLineItemMaster();
            lim.LoadSerialization(lom);
            if (lim.LineItems[0] != null)
            {
                clsLineItem partLine = (clsLineItem)lim.LineItems[0];
                partLine.Quantity = NewQuantity;
                lim.LineItems[0] = partLine;
                lom = lim.GetSerialization();
            }
            return true;
        }


        public bool GetPKData(string lom, ref string Data)
        {
            return false;
        }


        public bool SetPKData(ref string lom, string Data)
        {
            return false;
        }

        public Icon AppIcon
        {
            // Assigning an Icon always throws. Icons are given as base64 through AppIconImage
            // instead.
            set => throw new Exception(Strings.UseAppIconImage);
        }


        public bool ValidItemCode(string Code)
        {
            return false;
        }


        public string PerformanceInfo => null;


        public bool ScreensRequired
        {
            set { }
        }


        public int ManufacturerMeasurementType
        {
            set { }
        }


        public int UserMeasurementType
        {
            set { }
        }

        #endregion

        /// <summary>
        /// Both overloads always throw.
        /// </summary>
        public bool GenerateBOMForUnitConfig(ref clsLineItemMaster lom)
        {
            throw new NotSupportedException();
        }
        public bool GenerateBOMForUnitConfig(ref string olom)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Reports success without changing the parameters.
        /// </summary>
        public TranslatorReturnCodes TranslateLineItemDescription(ref string paramsSerialization)
        {
            return TranslatorReturnCodes.Success;
        }

        public int ConfiguratorType
        {
            set { }
        }

        public ConfiguratorTypes? ParentConfiguratorType { get; set; }

        #region Interface methods that don't differ from UI interface

        /// <summary>
        /// Doesn't do anything for parts, public because Configurator calls it on the interface.
        /// </summary>
        /// <param name="lom"></param>
        /// <returns></returns>
        public bool GenerateBOM(ref string lom)
        {
            return true;
        }


        public bool SpecialOrderUnit
        {
            get => false;
            set { }
        }


        public bool LoadLineItemMaster(string lom)
        {
            return false;
        }


        public bool ModifyBom(ref string BomXML, Guid LineItemID)
        {
            return false;
        }


        public bool NewLineItemMasterFromXML(ref string sParams)
        {
            return false;
        }

        #endregion

        #region UI relevant interface methods

        /// <summary>
        /// Creates any number of line items from the parts the user selects
        /// </summary>
        /// <param name="sParams">serialization of a ConfiguratorLineItemMasterParams</param>
        /// <returns></returns>
        public bool NewLineItemMasterMulti(ref string sParams)
        {
            ConfiguratorLineItemMasterParams multiParams = new ConfiguratorLineItemMasterParams();
            multiParams.LoadSerialization(sParams);
            clsLineItemMaster oLIM = multiParams.LineItemMaster;

            bool bOK = false;
            bool useSelector = UsePartSelector();
            if (useSelector)
            {
                // Prices are hidden in the dialog when either the configuration or the user
                // permission asks for it. The selector grid has its own pair of settings.
                var form = new PartSelectorUI.MainWindow(m_AppConfig, m_oDA, m_sImagesPath, m_AppConfig.HidePrice || ValidateSecurity("HidePricingInPartsConfigurator"), m_AppConfig.HidePriceInPartSelectorGrid || ValidateSecurity("HidePriceInPartSelectorGrid"));
                form.ShowDialog();
                // The dialog result is nullable; a null result counts as cancelled and leaves bOK
                // false.
                if (form.DialogResult.GetValueOrDefault(false))
                {
                    LineItemMasterList oList = new LineItemMasterList();
                    Int32 iLineNumber = oLIM.Number;
                    PrepareAppConfigCP();

                    foreach (Part oPart in form.GetPartsAdded())
                    {
                        // Each conversion sets m_iReturnCode, so after the loop the return code
                        // reflects the last part converted.
                        clsLineItemMaster oTmp = ConvertPartToNewLine(oPart, false, iLineNumber);

                        // GetConvertor reads the minor line number fresh for each part, so
                        // incrementing after each conversion gives the next part the next minor
                        // number.
                        if (m_oAppConfigCP.UniqueMinorLineNumber)
                        {
                            m_iNextMinorLineNumber++;
                        }

                        iLineNumber = iLineNumber + m_oAppConfigCP.LineNumberSeed;
                        oList.Add(oTmp);
                    }

                    if (oList.Count != 0)
                    {
                        // The last added line becomes the single LineItemMaster, while all lines
                        // go into the list. With no parts added, both stay as they came in.
                        multiParams.LineItemMaster = oList[oList.Count - 1];
                        multiParams.LineItemMasterList = oList;
                        bOK = true;
                    }
                }
            }
            else
            {
                bOK = NewLIM(ref oLIM, null, string.Empty, string.Empty, false);
                // A configurable part makes NewLIM return false with an edit return code, but its
                // line is still handed back so the host can continue with unit configuration
                // editing.
                if (bOK || m_iReturnCode == ConfiguratorReturnCode.EditPackageUnitConfig || m_iReturnCode == ConfiguratorReturnCode.EditStockUnitConfig)
                {
                    var limList = new LineItemMasterList();
                    limList.Add(oLIM);

                    multiParams.LineItemMaster = oLIM;
                    multiParams.LineItemMasterList = limList;
                }
            }

            sParams = multiParams.GetSerialization();
            return bOK;
        }

        /// <summary>
        /// The classic behavior type or part filtering always uses the parts tree. Otherwise the
        /// selector is used when the configuration forces it, or when the user holds
        /// UsePartSelector.
        /// </summary>
        private bool UsePartSelector()
        {
            if (m_AppConfig.PartConfiguratorBehaviorType == PartConfiguratorBehaviorType.Classic || m_AppConfig.UsePartFiltering)
            {
                return false;
            }

            return m_AppConfig.AlwaysUsePartSelector ? true : ValidateSecurity("UsePartSelector");
        }

        /// <summary>
        /// Checks the given security permission of the user.
        /// </summary>
        /// <param name="securityPermission"></param>
        /// <returns></returns>
        protected bool ValidateSecurity(string securityPermission)
        {
            bool returnVal = false;
            if (m_oUser != null)
            {
                returnVal = m_oUser.ValidateSecurity(securityPermission);
            }
            return returnVal;
        }


        /// <summary>
        /// Returning null gives this remoted object an infinite lease, so it is not collected while
        /// the host still holds the proxy.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            return null;
        }


        /// <summary>
        /// Global changes are not applied to parts; both methods report failure.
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
        /// No lead time is calculated for parts.
        /// </summary>
        /// <param name="olom"></param>
        /// <returns></returns>
        public string GetLeadTime(string olom)
        {
            return null;
        }


        public bool UpdateLineItem(ref string SerializedLIM, bool UpdatePrice)
        {
            throw new NotSupportedException();
        }

        #endregion

        #region Shell only lines


        public ArrayList GetPrimeContainers(string olomm, int DrawSection)
        {
            return new ArrayList();
        }

        public ArrayList GetPrimeContainersFromUnitConfig(string UnitConfiguration, int DrawSection)
        {
            return new ArrayList();
        }


        public string GetBOMXml(string lom)
        {
            return "";
        }

        public string UserConfigurationChangesSerialized { get; set; }

        public bool NewQuickProject(string multiParamsSerialized)
        {
            return false;
        }

        public bool NewQuickProject(ConfiguratorLineItemMasterParams multiParams)
        {
            return false;
        }

        #endregion

        #region Used by the UI during Add and Edit line


        /// <summary>
        /// The parameters are serialized back even on cancel; the line item master is then the
        /// unchanged one that came in.
        /// </summary>
        public bool NewLineItemMasterSingle(ref string sParams)
        {
            ConfiguratorLineItemMasterParams singleParams = new ConfiguratorLineItemMasterParams();
            singleParams.LoadSerialization(sParams);
            clsLineItemMaster oLIM = singleParams.LineItemMaster;
            bool bRetVal = NewLIM(ref oLIM, null, string.Empty, string.Empty, false);
            singleParams.LineItemMaster = oLIM;
            sParams = singleParams.GetSerialization();
            return bRetVal;
        }


        public bool NewLineItemMasterFromWindowSetID(ref string sParams)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Opens the parts tree to the tree ID (and optional WSID) given in the quick code.
        /// </summary>
        /// <param name="sParams">A serialized <see cref="ConfiguratorLineItemMasterParams"/></param>
        /// <returns></returns>
        public bool NewLineItemMasterFromQuickCode(ref string sParams)
        {
            ConfiguratorLineItemMasterParams singleParams = new ConfiguratorLineItemMasterParams();
            singleParams.LoadSerialization(sParams);
            string quickCode = singleParams.QuickCode;

            string[] sAllTokens = quickCode.Split("|".ToCharArray());
            bool bHaveTokens = sAllTokens.Length > 0;
            string sTokenFragment = "TREEID";
            string sWSIDFragment = "WSID";

            if (!bHaveTokens || !sAllTokens[0].StartsWith(sTokenFragment))
            {
                throw new NotSupportedException(string.Format(Strings.UnsupportedQuickCodeFormat, quickCode));
            }

            string sWindowTreeID = sAllTokens[0].Substring(sTokenFragment.Length);
            string sWindowWSID = string.Empty;

            if (sAllTokens.Length > 1)
            {
                if (!sAllTokens[1].StartsWith(sWSIDFragment))
                {
                    throw new NotSupportedException(string.Format(Strings.UnsupportedQuickCodeFormat, quickCode));
                }

                sWindowWSID = sAllTokens[1].Substring(sWSIDFragment.Length);
            }

            clsLineItemMaster oLIM = singleParams.LineItemMaster;
            bool bRetVal = NewLIM(ref oLIM, null, sWindowTreeID, sWindowWSID, false);
            singleParams.LineItemMaster = oLIM;
            // Echo the quick code back.
            singleParams.QuickCode = quickCode;
            sParams = singleParams.GetSerialization();
            return bRetVal;
        }


        /// <summary>
        /// Open the parts tree, optionally to a tree ID or a WSID, returning a new LIM if the user selects a part
        /// </summary>
        /// <param name="oLIM"></param>
        /// <param name="StartWithSearch"></param>
        /// <param name="sWindowTreeID"></param>
        /// <param name="sWindowSetID"></param>
        /// <param name="DefiningSKU"></param>
        /// <returns></returns>
        bool NewLIM(ref clsLineItemMaster oLIM, PartSearchResults StartWithSearch, string sWindowTreeID, string sWindowSetID, bool DefiningSKU)
        {
            List<string> allAssociatedProdGroupIds = QuoteNoDomain == null ? new List<string>() : QuoteNoDomain.AssociatedProductGroups;

            // Every argument is read from current state, so Initialize must have run: the data
            // access, app configuration and user come from it.
            ZALDETIA.PartsConfigurator.UI.FormPartsTree view = new ZALDETIA.PartsConfigurator.UI.FormPartsTree(m_oDA, ProgrammingPoints, m_sImagesPath, m_ReadOnly, m_AppConfig, m_oUser,
                m_AppConfig.PartsLineAllowInstallableFlag, m_AppConfig.PartsLineInstallableFlagName, m_AppConfig.PartsLineAllowLaborCharge, m_bShowInstallableFlag, this.ApplicationObject, m_oClientInfo,
                allAssociatedProdGroupIds, Quote);

            view.ParentConfiguratorType = this.ParentConfiguratorType;

            #region price behavior with part filtering

            // With part filtering, prices are masked and custom parts are allowed. Clients can be
            // listed and chosen, with the current client preselected.
            if (m_AppConfig.UsePartFiltering)
            {
                view.MaskPrice = true;
                view.AllowCustomParts = true;
                view.UsePartFiltering = true;
                if (ProgrammingPoints != null && ApplicationObject != null)
                {
                    // Only sales-rep clients are requested. The result is also searched for the
                    // master client below.
                    DataSet cd = ProgrammingPoints.GetAllClients(ApplicationObject, true, ClientFilter.SalesRep, true, null);
                    view.AvailableClients = EnumerateClientData(cd);
                    if (!string.IsNullOrEmpty(m_AppConfig.MasterClientName))
                    {
                        // Single quotes are doubled so the name stays a valid filter literal.
                        // Example: X'Y becomes ClientName = 'X''Y'. A match sets MasterClientID on
                        // the shared data access, and it stays set for later calls.
                        DataRow[] rows = cd.Tables[0].Select("ClientName = '" + m_AppConfig.MasterClientName.Replace("'", "''") + "'");
                        if (rows.Length > 0)
                        {
                            m_oDA.MasterClientID = (Guid)rows[0]["ClientID"];
                        }
                    }
                }

                if (m_oClientInfo != null)
                {
                    view.Client = this.m_oClientInfo;
                    view.ClientID = new Guid?(this.m_oClientInfo.ClientID);
                }
                view.AllowClientSelection = m_AppConfig.AllowClientSelection;
            }
            else
            {
                view.MaskPrice = false;
                view.UsePartFiltering = false;
            }
            #endregion

            if (iconAppIcon != null)
            {
                view.Icon = iconAppIcon;
            }

            // A search takes precedence over a tree position. Without a search, the tree opens to
            // a position only when a tree ID or WSID is given; with both empty it opens at its
            // default.
            if (StartWithSearch != null)
            {
                view.StartWithSearch(StartWithSearch);
            }
            else
            {
                if (sWindowTreeID.Length > 0 || sWindowSetID.Length > 0)
                {
                    view.OpenTreeTo(sWindowTreeID, sWindowSetID);
                }
            }
            view.ShowDialog();

            // Only OK converts the part. Any other close leaves oLIM untouched and records Cancel.
            if (view.DialogResult == DialogResult.OK)
            {
                oLIM = ConvertPartToNewLine(view.SelectedPart, DefiningSKU, oLIM.Number);
            }
            else
            {
                // The window was closed without part selection
                m_iReturnCode = ConfiguratorReturnCode.Cancel;
            }

            // True only for Normal. A configurable part yields false with an edit return code even
            // though oLIM has already been replaced by the new line.
            return m_iReturnCode == ConfiguratorReturnCode.Normal;

        }

        /// <summary>
        /// Translates the Part object into a priced LineItemMaster.
        /// </summary>
        /// <param name="part"></param>
        /// <param name="definingSku"></param>
        /// <param name="lineNumber"></param>
        /// <returns></returns>
        private clsLineItemMaster ConvertPartToNewLine(Part part, bool definingSku, int lineNumber)
        {
            PrepareAppConfigCP();
            clsLineItemMaster oLIM = GetConvertor(definingSku).ConvertPartToLIM(part, lineNumber, null, m_KeepOverRidePricing, false, QuoteNoDomain, ApplicationObject, ProgrammingPoints, true);
            oLIM.SetAllRoom(m_oAppConfigCP.CommentDefaultValue);

            if (part.Configurable)
            {
                // Classic behavior sends configurable parts to stock unit configuration editing;
                // any other behavior sends them to package unit configuration editing.
                if (m_AppConfig.PartConfiguratorBehaviorType == PartConfiguratorBehaviorType.Classic)
                {
                    m_iReturnCode = ConfiguratorReturnCode.EditStockUnitConfig;
                }
                else
                {
                    m_iReturnCode = ConfiguratorReturnCode.EditPackageUnitConfig;
                }
                m_sReturnCodeSupplement = PartNumber2QuickCode(part.PartNumber);
                return oLIM;
            }
            else
            {
                m_iReturnCode = ConfiguratorReturnCode.Normal;
                return oLIM;
            }
        }

        /// <summary>
        /// Maps the rows of the first table of the client data set to pairs of client ID and client name.
        /// </summary>
        /// <param name="dataSet">The client data set.</param>
        private IEnumerable<KeyValuePair<Guid, string>> EnumerateClientData(DataSet dataSet)
        {
            if (dataSet == null || dataSet.Tables.Count == 0 || dataSet.Tables[0].Rows.Count == 0)
            {
                return null;
            }

            return EnumerateClientData(dataSet.Tables[0].Rows);
        }

        /// <summary>
        /// An iterator, so rows are read and ClientID text is parsed into a Guid only when the
        /// dialog enumerates the result. A malformed ID throws at that point rather than here.
        /// </summary>
        private IEnumerable<KeyValuePair<Guid, string>> EnumerateClientData(DataRowCollection dataRows)
        {
            if (dataRows.Count == 0)
            {
                yield break;
            }

            foreach (DataRow row in dataRows)
            {
                yield return new KeyValuePair<Guid, string>(new Guid(row["ClientID"].ToString()),row["ClientName"].ToString());
            }
        }


        /// <summary>
        /// Provides an existing part for editing.  LIM is returned on changes.
        /// </summary>
        /// <param name="sParams">A serialized <see cref="ConfiguratorLineItemMasterParams"/></param>
        /// <returns></returns>
        public bool EditLineItemMaster(ref string sParams)
        {
            ConfiguratorLineItemMasterParams singleParams = new ConfiguratorLineItemMasterParams();
            singleParams.LoadSerialization(sParams);
            clsLineItemMaster oLIM = singleParams.LineItemMaster;
            bool bRetVal = EditLIM(ref oLIM, false, false);

            singleParams.LineItemMaster = oLIM;

            if (bRetVal)
            {
                sParams = singleParams.GetSerialization();
            }
            return bRetVal;
        }


        public string BuildLineItemMastersFromAssessment(string linesToBuild, bool configuratorCalledFromPurchaseView)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Lets the user edit the part of the given LineItemMaster.
        /// </summary>
        /// <param name="LIM"></param>
        /// <param name="LoadFromUnitConfig"></param>
        /// <param name="DefiningSKU">True if we are defining SKUs.</param>
        /// <returns></returns>
        bool EditLIM(ref clsLineItemMaster LIM, bool LoadFromUnitConfig, bool DefiningSKU)
        {
            clsLineItemMaster oLIM = (clsLineItemMaster)LIM;
            Convertor convert = GetConvertor(DefiningSKU);
            Part part;
            if (LoadFromUnitConfig)
            {
                part = convert.ConvertUnitConfigToPart(oLIM);
            }
            else
            {
                part = convert.ConvertLIMToPart(oLIM, ProgrammingPoints, ApplicationObject, this.Quote);
            }

            // A line whose part cannot be found returns false without showing any dialog; the
            // supplement carries the not-found message.
            if (part == null)
            {
                m_iReturnCode = ConfiguratorReturnCode.UnknownPartMismatch;
                m_sReturnCodeSupplement = Strings.SpecifiedPartNotFound;
                return false;
            }

            List<string> allAssociatedProdGroupIds = QuoteNoDomain == null ? new List<string>() : QuoteNoDomain.AssociatedProductGroups;


            #region Open part selector and translate back to LIM, or the parts tree.

            Part outPart = null;
            bool result = false;
            bool useSelector = UsePartSelector();
            if (useSelector)
            {
                // The edit view is given the host's window handle as its owner, and it hides
                // prices under the same rules as the selector used for adding parts.
                PartSelectorUI.EditLine view = new PartSelectorUI.EditLine(m_AppConfig, m_oDA, m_sImagesPath, part, this.ParentWindowHandle, m_AppConfig.HidePrice || ValidateSecurity("HidePricingInPartsConfigurator"));
                result = view.ShowDialog().GetValueOrDefault(false);
                if (result)
                {
                    outPart = view.UpdatedPart;
                }
            }
            else
            {
                ZALDETIA.PartsConfigurator.UI.FormPartsTree view = new ZALDETIA.PartsConfigurator.UI.FormPartsTree(m_oDA, ProgrammingPoints, m_sImagesPath, m_ReadOnly, m_AppConfig, m_oUser,
                    m_AppConfig.PartsLineAllowInstallableFlag, m_AppConfig.PartsLineInstallableFlagName, m_AppConfig.PartsLineAllowLaborCharge, m_bShowInstallableFlag, this.ApplicationObject,
                    m_oClientInfo, allAssociatedProdGroupIds, Quote);

                #region price behavior with part filtering

                if (m_AppConfig.UsePartFiltering)
                {
                    view.MaskPrice = true;
                    view.AllowCustomParts = true;
                    view.UsePartFiltering = true;

                    if (ProgrammingPoints != null && ApplicationObject != null)
                    {
                        DataSet cd = ProgrammingPoints.GetAllClients(ApplicationObject, true, ClientFilter.SalesRep, true, null);
                        view.AvailableClients = EnumerateClientData(cd);
                        if (!string.IsNullOrEmpty(m_AppConfig.MasterClientName))
                        {
                            DataRow[] rows = cd.Tables[0].Select("ClientName = '" + m_AppConfig.MasterClientName.Replace("'", "''") + "'");
                            if (rows.Length > 0)
                            {
                                m_oDA.MasterClientID = (Guid)rows[0]["ClientID"];
                            }
                        }
                    }

                    if (m_oClientInfo != null)
                    {
                        view.Client = this.m_oClientInfo;

                        // When the line already records a selected client, that client is
                        // preselected; otherwise the current client is.
                        if (part.SelectedClientID.HasValue)
                        {
                            view.ClientID = new Guid?(part.SelectedClientID.Value);
                        }
                        else
                        {
                            view.ClientID = new Guid?(this.m_oClientInfo.ClientID);
                        }
                    }
                    // The cost of a custom part stays read-only.
                    if (part.CustomPartCost != null)
                    {
                        view.CostIsReadonly = true;
                    }
                    view.AllowClientSelection = m_AppConfig.AllowClientSelection;
                }
                else
                {
                    view.MaskPrice = false;
                    view.UsePartFiltering = false;
                }
                #endregion

                // The tree opens on the line's current part, and selection is locked so the edit
                // stays on that part.
                view.SelectedPart = part;
                // Lock the part selection to prevent brand changes when editing existing lines.
                view.PartSelectionLocked = true;
                if (iconAppIcon != null)
                {
                    view.Icon = iconAppIcon;
                }

                result = (view.ShowDialog() == DialogResult.OK);
                outPart = view.SelectedPart;
            }
            #endregion

            // Both a confirmed dialog and a part are needed. Anything else records Cancel and
            // leaves LIM untouched.
            if (result && outPart != null)
            {
                // The original line is passed as the base, so the converted line builds on it
                // instead of starting fresh.
                clsLineItemMaster oLIMResult = convert.ConvertPartToLIM(outPart, oLIM.Number, oLIM, m_KeepOverRidePricing, false, QuoteNoDomain, ApplicationObject, ProgrammingPoints, true);

                // Synchronizes the old line into the new one as a non-copy, honoring both price
                // override settings.
                Convertor.SyncLineItemMaster(oLIM, oLIMResult, false, m_oAppConfigCP, m_AppConfig, QuoteNoDomain, m_KeepOverRidePricing, m_KeepOverRideCustomerPricing);

                LIM = oLIMResult;
                m_iReturnCode = ConfiguratorReturnCode.Normal;
            }
            else
            {
                m_iReturnCode = ConfiguratorReturnCode.Cancel;
            }

            return m_iReturnCode == ConfiguratorReturnCode.Normal;
        }

        #endregion



        /// <summary>
        /// Updates a copy of a line item master
        /// </summary>
        /// <param name="paramsSerialization">A CallConfiguratorCopyParams as serialized string.</param>
        /// <returns></returns>
        public bool UpdateLineItemMasterForCopy(ref string paramsSerialization)
        {
            var copyParams = new CallConfiguratorCopyParams();
            copyParams.LoadSerialization(paramsSerialization);
            clsLineItemMaster oLIM = copyParams.LineItemMaster;

            int ichecksum;
            bool bRetVal = UpdateLIM(ref oLIM, true, false, false, out ichecksum);

            copyParams.LineItemMaster = oLIM;

            paramsSerialization = copyParams.GetSerialization();
            return bRetVal;
        }


        /// <summary>
        /// Updates the line item master of the given parameters according to the current PK.
        /// </summary>
        /// <param name="sUpdatePKParams">a reference to a serialized <see cref="UpdateProductKnowledgeParams"/></param>
        /// <returns></returns>
        public bool UpdateProductKnowledge(ref string sUpdatePKParams)
        {
            UpdateProductKnowledgeParams keyParams = new UpdateProductKnowledgeParams();
            keyParams.LoadSerialization(sUpdatePKParams);
            keyParams.SerializedConformanceRuleResults = null;
            string lim = keyParams.SerializedLineItemMaster;
            bool success = UpdateLIM(ref lim, false, false, false);
            keyParams.SerializedLineItemMaster = lim;
            sUpdatePKParams = keyParams.GetSerialization();
            return success;
        }


        public System.Collections.Generic.List<int> RemoveValueAddBranchList(ref string lineItemMaster)
        {
            return null;
        }


        /// <summary>
        /// Updates the provided serialized LineItemMaster's domain specific data according to changes in the underlying PK.
        /// </summary>
        /// <param name="SerializedLIM"></param>
        /// <param name="Copy"></param>
        /// <param name="LoadFromUnitConfig"></param>
        /// <param name="DefiningSKU"></param>
        /// <returns></returns>
        bool UpdateLIM(ref string SerializedLIM, bool Copy, bool LoadFromUnitConfig, bool DefiningSKU)
        {
            clsLineItemMaster line = new clsLineItemMaster();
            line.LoadSerialization(SerializedLIM);

            int ichecksum;
            bool bRetVal = UpdateLIM(ref line, Copy, LoadFromUnitConfig, DefiningSKU, out ichecksum);
            if (bRetVal)
            {
                SerializedLIM = line.GetSerialization();
            }

            return bRetVal;
        }


        /// <summary>
        /// Rebuilds the given lineitemmaster from its part.
        /// </summary>
        /// <param name="line"></param>
        /// <param name="copy"></param>
        /// <param name="loadFromUnitConfig"></param>
        /// <param name="definingSKU">True if we are defining SKUs.</param>
        /// <param name="additionalDatabaseId"></param>
        /// <returns></returns>
        bool UpdateLIM(ref clsLineItemMaster line, bool copy, bool loadFromUnitConfig, bool definingSKU, out int additionalDatabaseId)
        {
            clsLineItemMaster oLIM = (clsLineItemMaster)line;
            Convertor convert = GetConvertor(definingSKU);
            Part part;
            if (loadFromUnitConfig)
            {
                part = convert.ConvertUnitConfigToPart(oLIM);
            }
            else
            {
                part = convert.ConvertLIMToPart(oLIM, ProgrammingPoints, ApplicationObject, this.Quote);
            }

            additionalDatabaseId = 0;
            if (part != null)
            {
                additionalDatabaseId = part.AdditionalDatabaseID;
            }

            if (part == null)
            {
                m_iReturnCode = ConfiguratorReturnCode.UnknownPartMismatch;
                m_sReturnCodeSupplement = Strings.SpecifiedPartNotFound;
                return false;
            }
            // The copy flag reaches both the conversion and the synchronization, and a copy also
            // unlocks the line number below.
            clsLineItemMaster oLIMResult = convert.ConvertPartToLIM(part, oLIM.Number, oLIM, m_KeepOverRidePricing, copy, QuoteNoDomain, ApplicationObject, ProgrammingPoints, true);

            Convertor.SyncLineItemMaster(oLIM, oLIMResult, copy, m_oAppConfigCP, m_AppConfig, QuoteNoDomain, m_KeepOverRidePricing, m_KeepOverRideCustomerPricing);

            if (copy)
            {
                oLIMResult.NumberLocked = false;
            }

            line = oLIMResult;

            m_iReturnCode = ConfiguratorReturnCode.Normal;

            return true;
        }

        /// <summary>
        /// Example: "A100" becomes "Part#A100". A null part number gives just "Part#", since string
        /// concatenation treats null as empty.
        /// </summary>
        string PartNumber2QuickCode(string PNum)
        {
            return "Part#" + PNum;
        }

        #region Very similar or identical to "LoadLineItemMaster"

        /// <summary>
        /// Builds a line item master from a stock unit's line item master.
        /// </summary>
        /// <param name="lom"></param>
        /// <returns></returns>
        public bool NewLineItemMasterFromStockUnit(ref string lom)
        {
            clsLineItemMaster oLIM = new clsLineItemMaster();
            oLIM.LoadSerialization(lom);
            float quantity = oLIM.Quantity;

            int ichecksum;
            bool bRetVal = UpdateLIM(ref oLIM, true, true, false, out ichecksum);

            // Restore the quantity.
            oLIM.Quantity = quantity;
            ((clsLineItem)oLIM.LineItems[0]).Quantity = quantity;

            if (bRetVal)
            {
                lom = oLIM.GetSerialization();
            }
            return bRetVal;
        }


        /// <summary>
        /// Updates a stock unit line item master according to the current PK, returning its hash codes and
        /// the overridden price modifiers.
        /// </summary>
        /// <param name="lom"></param>
        /// <param name="Changes">A series of message combined into a serialized MessageGroup</param>
        /// <param name="IgnoreChangedPKData"></param>
        /// <param name="HashCodes"></param>
        /// <param name="OverridePriceModsPerLine"></param>
        /// <returns></returns>
        public bool UpdateStockUnitProductKnowledge(ref string lom, ref string Changes, bool IgnoreChangedPKData, out string HashCodes, out string[] OverridePriceModsPerLine)
        {
            clsLineItemMaster oLIM = new clsLineItemMaster();
            oLIM.LoadSerialization(lom);
            // Preserve this because the hash code could overwrite it
            int iSKUID = oLIM.ClientSKUID;

            int ichecksum;
            // Success requires both a true return and a Normal return code. UpdateLIM reports its
            // own failure through the return code, and this keeps the two in step.
            bool bRetVal = (UpdateLIM(ref oLIM, false, true, true, out ichecksum) && m_iReturnCode == ConfiguratorReturnCode.Normal);

            // Initialize output parameters
            HashCodes = null;
            OverridePriceModsPerLine = null;

            if (bRetVal)
            {
                // The list holds exactly one hash code, made from the refreshed line's unit
                // configuration hash and check digit.
                StockUnitHashCodeList sCodes = new StockUnitHashCodeList(1);
                StockUnitHashCode sCode = new StockUnitHashCode();
                sCode.HashMethod = StockUnitHashMethods.ProductKnowledge;
                sCode.HashCode = oLIM.UnitConfigurationHashCode;
                sCode.Checksum = oLIM.UnitConfigurationHashCheckDigit;
                sCodes.Add(sCode);
                HashCodes = sCodes.GetSerialization();
                lom = oLIM.GetSerialization();

                // A stock unit ID of 0 or less returns with OverridePriceModsPerLine still null.
                if (iSKUID > 0)
                {
                    if (m_oStockUnitDA == null)
                    {
                        InitializeSKUDataAccess();
                    }
                    // Now update the final price with the stock unit's price modifier actions.
                    clsNameValueVisibleList PriceMods = ((clsLineItem)oLIM.LineItems[0]).PricingModifiers;
                    // If no stock unit access could be set up, the descriptions stay null, and the
                    // pricing modifiers are returned without any stock unit actions applied.
                    StockUnitDescriptionList SKUDescriptions = m_oStockUnitDA == null ? null : m_oStockUnitDA.GetAssociatedLIStockUnitDescriptionsForLIMStockUnit(iSKUID, oLIM.BrandID);
                    if (SKUDescriptions != null && SKUDescriptions.Count > 0)
                    {
                        // The additional database ID from UpdateLIM selects the client whose stock
                        // unit pricing applies.
                        ClientInfo client = m_oDA.GetClient(ichecksum);
                        // Uses the date part of EffectiveDate and the pricing entry with the
                        // latest effective-to. If EffectiveDate was never set, it is
                        // DateTime.MinValue.
                        StockUnitPrice price = m_oStockUnitDA.GetStockUnitPricing(SKUDescriptions[0].SKUID, oLIM.BrandID, client.ClientID, m_dtEffectiveDate.Date).FindMaxEffectiveTo();
                        if (price != null)
                        {
                            price.PriceModActions.ApplyActions(PriceMods);
                        }
                    }
                    OverridePriceModsPerLine = new String[1];
                    OverridePriceModsPerLine[0] = PriceMods.GetSerialization(true);
                    return bRetVal;
                }
            }
            else if (m_iReturnCode == ConfiguratorReturnCode.UnknownPartMismatch && string.IsNullOrEmpty(Changes) && !string.IsNullOrEmpty(m_sReturnCodeSupplement))
            {
                Changes = GenerateErrorXML(m_sReturnCodeSupplement, PKConversionErrorLevels.FatalError, m_sReturnCodeSupplement);
            }
            return bRetVal;
        }


        public bool DoStockUnitReverseLookup(ref string lineItemMasterSerialized, bool generateAllHashCodes, out string hashCodesSerialized)
        {
            throw new NotSupportedException();
        }

        
        /// <summary>
        /// Produces &lt;messages&gt;&lt;message Value="..."
        /// ErrorLevel="n"&gt;text&lt;/message&gt;&lt;/messages&gt;, with the error level written as
        /// its integer value. Flushing and closing the writer before reading the builder ensures
        /// all content has been written.
        /// </summary>
        String GenerateErrorXML(string sValue, PKConversionErrorLevels eLevel, string sMessage)
        {
            StringBuilder sbContent = new StringBuilder();
            XmlWriter sw = XmlWriter.Create(sbContent, XmlSettingHelper.GetSettings());
            sw.WriteStartElement("messages");
            sw.WriteStartElement("message", null);
            sw.WriteAttributeString("Value", sValue);
            sw.WriteAttributeString("ErrorLevel", Convert.ToInt32(eLevel).ToString());
            sw.WriteString(sMessage);
            sw.WriteEndElement();
            sw.WriteEndElement();
            
            sw.Flush();
            sw.Close();
            return sbContent.ToString();
        }


        /// <summary>
        /// Creates a new stock unit line item master
        /// </summary>
        /// <param name="lom"></param>
        /// <param name="HashCodes"></param>
        /// <returns></returns>
        public bool NewStockUnitLineItemMaster(ref string lom, out string HashCodes)
        {
            clsLineItemMaster oLIM = new clsLineItemMaster();
            oLIM.LoadSerialization(lom);
            // Defining a SKU makes the conversion skip stock unit data. A configurable part fails
            // here because its return code is not Normal.
            bool bRetVal = (NewLIM(ref oLIM, null, string.Empty, string.Empty, true) && m_iReturnCode == ConfiguratorReturnCode.Normal);
            HashCodes = null;
            if (bRetVal)
            {
                StockUnitHashCodeList sCodes = new StockUnitHashCodeList(1);
                StockUnitHashCode sCode = new StockUnitHashCode();
                sCode.HashMethod = StockUnitHashMethods.ProductKnowledge;
                sCode.HashCode = oLIM.UnitConfigurationHashCode;
                sCode.Checksum = oLIM.UnitConfigurationHashCheckDigit;
                sCodes.Add(sCode);
                HashCodes = sCodes.GetSerialization();
                lom = oLIM.GetSerialization();
            }
            return bRetVal;
        }


        /// <summary>
        /// Edits a stock unit line item master
        /// </summary>
        /// <param name="lom"></param>
        /// <param name="HashCodes"></param>
        /// <returns></returns>
        public bool EditStockUnitLineItemMaster(ref string lom, out string HashCodes)
        {
            clsLineItemMaster oLIM = new clsLineItemMaster();
            oLIM.LoadSerialization(lom);
            bool bRetVal = (EditLIM(ref oLIM, true, true) && m_iReturnCode == ConfiguratorReturnCode.Normal);
            HashCodes = null;
            if (bRetVal)
            {
                StockUnitHashCodeList sCodes = new StockUnitHashCodeList(1);
                StockUnitHashCode sCode = new StockUnitHashCode();
                sCode.HashMethod = StockUnitHashMethods.ProductKnowledge;
                sCode.HashCode = oLIM.UnitConfigurationHashCode;
                sCode.Checksum = oLIM.UnitConfigurationHashCheckDigit;
                sCodes.Add(sCode);
                HashCodes = sCodes.GetSerialization();
                lom = oLIM.GetSerialization();
            }
            return bRetVal;
        }


        #endregion


        public bool LoadNewLineItemMasterFromUnitConfig(ref string sLIM)
        {
            throw new NotSupportedException();
        }


        /// <summary>
        /// Always returns -1 and leaves both references untouched.
        /// </summary>
        public int CallAddFormForWindowsetID(ref Image WindowsetDisplayImage, ref string WindowsetDisplayName)
        {
            return -1;
        }

        public bool KeepLineNumbersOnCopy
        {
            get => m_bKeepLineNumbersOnCopy;
            set => m_bKeepLineNumbersOnCopy = value;
        }

        public PKTestingReconstructConfigurationOutput ReconstructConfiguration(string inputParamSerialized)
        {
            throw new NotSupportedException();
        }
        
        public bool NewWindowGroupFromWSIDAndLayout(int WSID)
        {
            throw new NotSupportedException();
        }

        #region Misc functions for modifying prices
        /// <summary>
        /// Stops at the first overridden entry; an empty list gives false.
        /// </summary>
        bool HaveOverridenPriceMods(ArrayList alMods)
        {
            bool bRet = false;
            foreach (clsNameValueVisible oNVV in alMods)
            {
                if (oNVV.Override)
                {
                    bRet = true;
                    break;
                }
            }
            return bRet;
        }

        bool HaveOverridenDiscounts(ArrayList alList)
        {
            bool bRet = false;
            foreach (clsNameValueVisible oNVV in alList)
            {
                if (oNVV.Override)
                {
                    bRet = true;
                    break;
                }
            }
            return bRet;
        }

        /// <summary>
        /// Sums every entry's Value, parsed with double.Parse under the current culture. A value
        /// that does not parse throws.
        /// </summary>
        double GetDiscountAmount(ArrayList alDiscounts)
        {
            double dTotal = 0.0;

            foreach (clsNameValueVisible oNVV in alDiscounts)
            {
                dTotal = dTotal + double.Parse(oNVV.Value);
            }
            return dTotal;
        }

        /// <summary>
        /// Uses only the first overridden entry, as a percentage of the list price. Example: value
        /// 25 with list price 200 gives 12.5. With no override it returns 0, and a list price of 0
        /// gives infinity or NaN from the division.
        /// </summary>
        double GetOverridenDiscountPct(ArrayList alDiscounts, double listPrice)
        {
            double dTotal = 0.0;

            foreach (clsNameValueVisible oNVV in alDiscounts)
            {
                if (oNVV.Override)
                {
                    dTotal = double.Parse(oNVV.Value) / listPrice * 100;
                    break;
                }
            }
            return dTotal;
        }

        clsNameValueVisible GetOverridenDiscount(ArrayList alDiscounts)
        {
            clsNameValueVisible oRetVal = null;
            foreach (clsNameValueVisible oNVV in alDiscounts)
            {
                if (oNVV.Override)
                {
                    oRetVal = oNVV;
                    break;
                }
            }
            return oRetVal;
        }

        /// <summary>
        /// For each new entry, copies value, original value and the override flag from an old
        /// overridden entry of the same name. New entries keep their order, and old entries without
        /// a match are dropped.
        /// </summary>
        ArrayList SyncOverRideDiscounts(clsLineItem oLI, ArrayList OldList, ArrayList NewList)
        {
            ArrayList alRetVal = new ArrayList();

            foreach (clsNameValueVisible oNVVNew in NewList)
            {
                foreach (clsNameValueVisible oNVVOld in OldList)
                {
                    if (oNVVOld.Override && (oNVVOld.Name == oNVVNew.Name))
                    {
                        oNVVNew.Value = oNVVOld.Value;
                        oNVVNew.OriginalValue = oNVVOld.OriginalValue;
                        oNVVNew.Override = true;
                        break;
                    }

                }
                alRetVal.Add(oNVVNew);
            }

            return alRetVal;
        }

        /// <summary>
        /// Carries over overridden price modifiers and shifts the list price by the difference.
        /// Example: old override 50, new value 30 and list price 100 gives a list price of 120. If
        /// list and manufacturer price were equal before the loop, the manufacturer price follows
        /// each shift.
        /// </summary>
        ArrayList SyncOverRidePriceMods(clsLineItem oLI, ArrayList OldList, ArrayList NewList)
        {
            ArrayList alRetVal = new ArrayList();

            bool bFreePricingWasTurnedOn = (oLI.ListPrice == oLI.ManufacturerPrice);

            foreach (clsNameValueVisible oNVVNew in NewList)
            {
                foreach (clsNameValueVisible oNVVOld in OldList)
                {
                    if (oNVVOld.Override && (oNVVOld.Name == oNVVNew.Name))
                    {
                        double dDelta = double.Parse(oNVVOld.Value) - double.Parse(oNVVNew.Value);
                        oNVVNew.Value = oNVVOld.Value;
                        oNVVNew.Override = true;
                        oNVVNew.OriginalValue = oNVVOld.OriginalValue;
                        // Modify the list price by the difference in the original value to perserve discounts
                        oLI.ListPrice = oLI.ListPrice + dDelta;
                        if (bFreePricingWasTurnedOn)
                        {
                            // The old list price was ignoring discounts, so preserve this behavior.
                            oLI.ManufacturerPrice = oLI.ListPrice;
                        }
                        break;
                    }
                }
                alRetVal.Add(oNVVNew);
            }

            return alRetVal;
        }

        #endregion

        #region Properties/functions introduced in 8.4.3.0 version

        /// <summary>
        /// Loads the settings from the override directory, or else from the directory of PartsConfigurator.dll.
        /// </summary>
        private void LoadConfiguration(bool useProjectsFolder, string overrideConfigDirectory)
        {
            if (string.IsNullOrEmpty(overrideConfigDirectory))
            {
                overrideConfigDirectory = m_sOperatingPath;
            }
            PrepareAppConfigCP();
            m_AppConfig = new PartsAppConfig(useProjectsFolder, overrideConfigDirectory, m_oAppConfigCP);
        }

        /// <summary>
        /// Builds the configuration only once. Without an AppConfig string, the defaults from the
        /// constructor are used, and later AppConfig assignments are ignored once this has run.
        /// </summary>
        private void PrepareAppConfigCP()
        {
            if (m_oAppConfigCP == null)
            {
                m_oAppConfigCP = new clsApplicationConfiguration(null, true);
                if (m_sAppConfigCP != null)
                {
                    m_oAppConfigCP.LoadSerialization(m_sAppConfigCP);
                }
            }
        }


        /// <summary>
        /// Called from Dispose when DestoryControlsInDispose is set.
        /// </summary>
        protected void ThisDocument_Close()
        {
            // Disposes every control that is still open on this thread, since controls that were never added to
            // a collection are not freed when their form is disposed.
            WinFormsHelper.Cleanup();
            return;
        }

        /// <summary>
        /// Always reports imperial measurement, whatever the configuration.
        /// </summary>
        public ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes GetBackendMeasurementType()
        {
            return ManufacturerMeasurementTypes.Imperial;
        }


        public bool RunNomenclaturePKTest { get; set; }

        /// <summary>
        /// Stores the PK version for the given brand ID.
        /// </summary>
        /// <param name="brandID"></param>
        /// <param name="version"></param>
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

        /// <summary>
        /// Used in conjunction with RunNomenclaturePKTest.
        /// </summary>
        public ZALDETIA.CommonLibrary.NomenclaturePKTestResultData NomenclaturePKTestData
        {
            get
            {
                if (m_oNomenclaturePKTestData != null)
                {
                    return m_oNomenclaturePKTestData; 
                }
                else
                {
                    return null;
                }
            }
        }

        public bool CanAddParts { get; set; }

        public IntPtr ParentWindowHandle { get; set; }

        /// <summary>
        /// Read by the brand lookup in Initialize, the client lists, and every conversion. When it
        /// is null, custom brands and client selection lists are skipped.
        /// </summary>
        public AProgrammingPoints ProgrammingPoints { get; set; }

        public clsApplicationObject ApplicationObject { get; set; }

        /// <summary>
        /// The quote to which this line will be added.
        /// </summary>
        public clsQuotation Quote { get; set; }

        #endregion Properties/functions introduced in 8.4.3.0 version

        /// <summary>
        /// Library name constants used by the DllImport declarations below.
        /// </summary>
        internal class ExternDll
        {
            public const String User32 = "User32.dll";
            public const String Kernel32 = "Kernel32.dll";


            public ExternDll()
            {
            }
        }

        internal class SafeNativeMethods
        {
            /// <summary>
            /// Returns the native ID of the calling thread, which EnumThreadWindows needs.
            /// </summary>
            [DllImport(ExternDll.Kernel32, ExactSpelling = true, CharSet = CharSet.Auto)]
            public static extern int GetCurrentThreadId();


            public SafeNativeMethods()
            {
            }
        }

        internal class UnsafeNativeMethods
        {
            /// <summary>
            /// Calls the callback for each top-level window of the given thread until the callback
            /// returns false.
            /// </summary>
            [DllImport(ExternDll.User32, ExactSpelling = true, CharSet = CharSet.Auto)]
            public static extern bool EnumThreadWindows(int dwThreadId, NativeMethods.EnumThreadWindowsCallback lpfn, HandleRef lParam);

            [DllImport(ExternDll.User32, ExactSpelling = true, CharSet = CharSet.Auto)]
            public static extern bool IsWindow(HandleRef hWnd);


            public UnsafeNativeMethods()
            {
            }
        }

        internal class NativeMethods
        {
            public delegate bool EnumThreadWindowsCallback(IntPtr hWnd, IntPtr lParam);


            public NativeMethods()
            {
            }

            /// <summary>
            /// A zero handle reference, used here as an lParam that carries no data.
            /// </summary>
            public static HandleRef NullHandleRef = new HandleRef(null, IntPtr.Zero);
        }

        internal class WinFormsHelper
        {
            /// <summary>
            /// Enumerates the calling thread's top-level windows, so it only affects windows
            /// created on the thread that runs Dispose.
            /// </summary>
            public static void Cleanup()
            {
                try
                {
                    UnsafeNativeMethods.EnumThreadWindows(SafeNativeMethods.GetCurrentThreadId(), new NativeMethods.EnumThreadWindowsCallback(Callback), NativeMethods.NullHandleRef);
                }
                // Windows' calls are missing under Mono: there are no native windows of the thread to go through.
                catch (Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException)
                {
                }
            }

            /// <summary>
            /// Control.FromHandle returns null for windows not owned by WinForms, and those are
            /// skipped. Returning true keeps the enumeration going to the next window.
            /// </summary>
            private static bool Callback(IntPtr hWnd, IntPtr lparam)
            {
                Control ctl = Control.FromHandle(hWnd);
                if (ctl != null)
                {
                    ctl.Dispose();
                }
                return true;
            }


            public WinFormsHelper()
            {
            }
        }
    }
}
