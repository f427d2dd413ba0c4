/*
 * Keeps a local quote database and its companion reporting database usable for one user session,
 * then serves conversions, quote flag updates, lock bookkeeping and user sign-in against them. The
 * constructor only builds caches, the SKU access object and configuration settings. Initialize
 * must run before any query: it fixes the data folder, reporting connection string, provider type,
 * main connection string and user-name format that the other methods read. Most database methods
 * open a connection through GetDBConnection and run provider-specific commands built by DBFactory.
 * Initialize, Dispose, AuthenticateUser and the UserID setter serialize on m_oLockObject, and the
 * cache-clearing and Dispose calls fan out to the per-client data access objects in
 * m_oPKVendorClientDAs.
 */
#region Namespace Includes
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.IO;
using System.Data.Common;
using System.Security.Cryptography;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.StockUnitDataAccess;

using ZALDETIA.IDataAccess;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.User;

using ZALDETIA.CommonLibrary.TerminalServer;
using WeltaRia.WebCommon.Encryption;
using LocalDatabaseHelper = ZALDETIA.AutoloaderLib.LocalDatabaseHelper;
#endregion

namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess : IDataAccess.IDataAccess
    {
        #region Member Variables
        private const string cPassword = "YOUR_PASSWORD_HERE";
        private readonly object m_lLoadExLock = new object();
        #region constants

        /// <summary>
        /// Name of a marker file kept in the root directory; while it exists, SetChildQuotesFlag
        /// skips its table-wide update.
        /// </summary>
        private const string m_sCHILD_QUOTES_UPDATED = "ChildQuotesUpdated.dat";
        private const string m_sCenterPoint2AccessKey = "YOUR_ACCESS_KEY_HERE";

        private const string m_sPricing = "Pricing";
        private const string m_sPricingAccessKey = "YOUR_PRICING_ACCESS_KEY_HERE";
        private const string m_sColorCodes = "ColorCodes";
        private const string m_sColorCodesAccessKey = "YOUR_COLOR_CODES_ACCESS_KEY_HERE";
        private const string m_sATTACHMENTS_DIRECTORY_NAME = "Attachments";
        #endregion
        private const int NumberOfExtraFields = 25;
        private readonly object m_lLoadingLinesLocker = new object();
        private readonly object m_lAddCounter = new object();
        /// <summary>
        /// Main connection string, built by Initialize from the provider type, the database path
        /// and the password DBFactory returns for them.
        /// </summary>
        private string SqlConnectionString;
        /// <summary>
        /// Reporting connection string set by SetReportingConnectionString, either a SQLite string
        /// or a Jet OLE DB string; it stays unset when Initialize runs for a PK vendor.
        /// </summary>
        private string ReportConnectionString;
        /// <summary>
        /// Provider of the reporting database; only SetReportingConnectionString changes it, to
        /// SQLite, and otherwise it keeps its initial value.
        /// </summary>
        private ZALDETIA.CommonLibrary.DataProviderType m_eDataProvider = new ZALDETIA.CommonLibrary.DataProviderType();
        /// <summary>
        /// Lower-cased folder of the principal database, the base for the save folder, the SKU data
        /// access and CenterpointDatabasePathHashCodeString.
        /// </summary>
        private string m_sDataBasePath = "";
        /// <summary>
        /// The reporting database file chosen by SetReportingConnectionString, Reporting.db3 or
        /// reporting.mdb in the reporting folder.
        /// </summary>
        private FileInfo m_oReportDatabase;
        /// <summary>
        /// Processing lock IDs; the list object itself is the lock target in the add, remove and
        /// clear methods, and duplicates are allowed.
        /// </summary>
        private List<Guid> m_alProcessingID;
        /// <summary>
        /// Backing field for UserID; the setter writes it under m_oLockObject.
        /// </summary>
        private Guid gUserID;
        private Guid gMachineID;

        private bool m_bLoadingLines;
        private QuoteLineThread m_oQuoteLineThread;
        private CommonLibrary.Quotation.clsQuotation m_oQuote;
        private Exception m_eLoadError;
        private int m_iProcessCount;
        /// <summary>
        /// Serializes Initialize, Dispose, AuthenticateUser, the UserID setter and the database
        /// path getter against each other.
        /// </summary>
        private object m_oLockObject = new object();
        private object m_oCacheLockObject = new object();
        private object m_oMessageLockObject = new object();

        /// <summary>
        /// Save folder for temporary quote data, set by VerifyPaths or OverridePathForLoadTesting;
        /// Initialize leaves it null for a PK vendor.
        /// </summary>
        private string msSavePath;
        DataAccessCache m_oDataAccessCache;

        // Tracks the Centerpoint database type - could be SQLCE or Access. It is initialized in the Initialize method and is never changed.
        private ZALDETIA.CommonLibrary.DataProviderType m_eCenterpointDBType;

        #region Constants

        private const string sBakExt = "-bak";
        private const string sSearchExt = "-s";
        private const string sLines = "Lines";
        private const string sDirectorySufix = "-D";
        private const string sUnitConfigDirectory = "UnitConfigurations";
        private const string sLineItemDrawingDirectory = "LineItemDrawings";
        /// <summary>
        /// Besides naming a folder, AuthenticateUser uses this value as the name of the Projects
        /// column it reads from Users.
        /// </summary>
        private const string PROJECTS_DIRECTORY = "Projects";
        #endregion
        public event OnCheckNetworkIsAvailable IsNetworkAvailable;
        private bool bViewAllQuotesForClient = false;
        /// <summary>
        /// Chooses the encrypted-user-name form of the AuthenticateUser query; Initialize sets it
        /// true for a PK vendor or retail mode, and otherwise from CheckDBForUserNameField.
        /// </summary>
        private bool m_bHaveNewUserNameFormat = false;
        private bool m_bOnlySearchWithinViewableRights;
        private bool m_bApplyViewableRightsToProjectTree;
        private const string FAVORITEDIRECTORY = @"\Favorites\";
        private const string FAVORITEDRAWING = "UnitDrawing-";
        private const string FAVORITECONFIG = "UnitConfig-";

        /// <summary>
        /// Errors collected during output, exposed through OutputErrors and emptied by
        /// ClearOutputErrors.
        /// </summary>
        private OutputErrorList m_aOutputErrorList = new OutputErrorList();
        private ClientTaxCodeLocations m_eTaxCodeLocation;

        /// <summary>
        /// Gets or sets the brand filter that would be applied to unit configurators.
        /// </summary>
        /// <value>
        /// The type of the brand filter.
        /// </value>
        public CommonLibrary.Brands.BrandFilterType BrandFilterType { get; set; }

        private CommonLibrary.GlobalSettings GlobalSettings { get; set; }

        /// <summary>
        /// This is the application configurator object.
        /// </summary>
        private ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration m_oAppConfig;
        /// <summary>
        /// The leading and trailing separators let it be appended to a folder, e.g. "c:\data" gives
        /// "c:\data\Save\".
        /// </summary>
        private const string SAVE_FOLDER = @"\Save\";
        private QuoteCacheOptions m_oCacheOptions;

        #region SKU Caching

        private SKULocalDataAccess m_oSKUDataAccess = null;
        #endregion

        #region PK Vendor Data Management

        /// <summary>
        /// Whether to process data for a PK vendor. Used when creating data access instances for the PK Vendor,
        /// where data paths depend on where the data being used belongs.
        /// </summary>
        public bool VendorMode { get; set; }

        /// <summary>
        /// Contain data accesses to each client when vendor data is managed.
        /// </summary>
        private Dictionary<int, clsDataAccess> m_oPKVendorClientDAs = null;

        #endregion

        #region Deferred Cost Conversion Data Management
        /// <summary>
        /// Deferred Conversion Data List is used to gather all applicable quantity
        /// and to notate the quote as having a deferred line to convert
        /// </summary>
        private DeferredConversionDataList m_lDeferredConversionData = null; 
        #endregion

        #region Client Data Caching for Performance

        /// <summary>
        /// Cache of the filtersets that are applied to each client.
        /// </summary>
        Dictionary<Guid, CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRuleSets> m_dictCachedClientCentralizedProductFilterSets;
        
        /// <summary>
        /// The directory where the database for the user can be found.
        /// </summary>
        private string m_sRootDirectory;

        /// <summary>
        /// Centralized Product Filtering rule sets (which are populated with any centralized rules). This should *only* be used for the user, not clients.
        /// </summary>
        private CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRuleSets m_oUnfilteredCentralizedProductFilterSets;

        /// <summary>
        /// If true, applies company, region, client, branch, and user version filtering rules when retreiving sku lists.
        /// </summary>
        private bool m_bConfigCatalogVersionFilteringRulesEnabled;
        #endregion

        #endregion

        #region Constructors and Initializer

        /// <summary>
        /// Touches no database: it only allocates the caches and the SKU access and stores the
        /// settings Initialize reads later. With a null appConfig, DBFactory.LockTimeout is left as
        /// it was and catalog version filtering stays off.
        /// </summary>
        public clsDataAccess(CommonLibrary.ClientTaxCodeLocations taxCodeLocation, string RootDirectory, CommonLibrary.Brands.BrandFilterType BrandFilterType, ApplicationConfiguration.clsApplicationConfiguration appConfig)
        {
            m_oDataAccessCache = new DataAccessCache();
            m_bLoadingLines = false;
            m_alProcessingID = new List<Guid>();
            m_oCacheOptions = new QuoteCacheOptions();
            m_oSKUDataAccess = new SKULocalDataAccess();
            m_eTaxCodeLocation = taxCodeLocation;
            m_sRootDirectory = RootDirectory;
            this.BrandFilterType = BrandFilterType;

            // Set application configurator
            m_oAppConfig = appConfig;
            if (m_oAppConfig != null)
            {
                // Applied through DBFactory before any connection is opened by this instance.
                DBFactory.LockTimeout = m_oAppConfig.SQLCELockTimeout;
                m_bConfigCatalogVersionFilteringRulesEnabled = m_oAppConfig.EnableCatalogVersionFilteringRules;
            }
        }


        /// <summary>
        /// Sets up the database to work from.
        /// </summary>
        /// <param name="DataBasePath">The path to the principal database.</param>
        public void Initialize(string DataBasePath)
        {
            // Passing false means the reporting connection string and the save folder are both set
            // up.
            Initialize(DataBasePath, false);
        }

        /// <summary>
        /// Sets up the database to work from.
        /// </summary>
        /// <param name="DataBasePath">The path to the principal database (regardless of whether it's an MDB or a SQLCE database)</param>
        /// <param name="ForPKVendor">Indicates whether this database is for a PK vendor. If true, the reporting database and the save path are not set up and the new user name format is assumed.</param>
        private void Initialize(string DataBasePath, bool ForPKVendor)
        {
            // Held for the whole setup so no other locked member sees a half-initialized path or
            // connection string.
            lock (m_oLockObject)
            {
                var dbp = DataBasePath.ToLower();
                // The stored directory is the lower-cased folder of the database. For example,
                // "C:\Data\Centerpoint.sdf" gives "c:\data".
                this.m_sDataBasePath = Path.GetDirectoryName(dbp);
                // A PK vendor instance gets no reporting connection string.
                if (!ForPKVendor)
                {
                    var dbDirectory = m_sDataBasePath;

                    // In a terminal session with shared reporting databases, the reporting
                    // database comes from the true base directory, or from DebugAppPath when that
                    // is set, instead of the data folder.
                    if (m_oAppConfig != null && m_oAppConfig.UseSharedAppFolderForTerminalServices && TerminalServer.IsTerminalSession() &&
                        m_oAppConfig.SharedDatabasesForTerminalServices.HasFlag(SharedDatabasesForTerminalServices.Reporting))
                    {
                        dbDirectory = TerminalServer.GetTrueBaseDirectory();
                        // This checks for the debugging flag.
                        if (!string.IsNullOrEmpty(m_oAppConfig.DebugAppPath))
                            dbDirectory = m_oAppConfig.DebugAppPath;
                    }

                    this.SetReportingConnectionString(dbDirectory);
                }

                // Find out the type of database.
                m_eCenterpointDBType = DBFactory.GetDataProviderType(DataBasePath);

                // Runs before the connection string and the user-name probe, so a missing SQLite
                // file is created first and a missing or read-only file stops setup with an
                // exception.
                this.VerifyDataBase(DataBasePath);

                if (!ForPKVendor)
                {
                    // Only non-vendor instances create the hidden save folder.
                    this.VerifyPaths();
                }

                // Uses the path as given, not the lower-cased copy kept in m_sDataBasePath.
                this.SqlConnectionString = DBFactory.GetConnectionString(m_eCenterpointDBType, DataBasePath, DBFactory.GetPassword(m_eCenterpointDBType, DataBasePath));

                // PK vendor and retail instances assume the encrypted user-name format without
                // probing the Users table.
                if (ForPKVendor || (m_oAppConfig != null && m_oAppConfig.RunInRetailMode))
                    m_bHaveNewUserNameFormat = true;
                else
                    this.m_bHaveNewUserNameFormat = this.CheckDBForUserNameField();

                // Done last, so the SKU access receives the lower-cased data folder and the
                // configuration only after the main database has been verified.
                this.m_oSKUDataAccess.Initialize(this.m_sDataBasePath, this.m_oAppConfig);
            }
        }
        #endregion

        #region Database and Paths Setup, Information and Conversions

        /// <summary>
        /// One-time conversion that copies each user's pricing entries from the name/value
        /// Preferences table into one UserPricingPreferences row per user. It does nothing once
        /// HasConversionRun reports it done, and it records completion only after every user has
        /// been processed.
        /// </summary>
        public void RunUserPricingPreferencesConversion()
        {
            bool bExceptionCaught = false;
            // The out flag from the check is passed unchanged to UpdateConversionStatus at the
            // end.
            if (!this.HasConversionRun(LocalConversion.UserPricingPreferenceConversion, out bExceptionCaught))
            {
                List<Guid> listUserIDs = new List<Guid>();
                // One connection serves the ID query and every per-user delete and insert.
                using (DbConnection oConn = this.GetDBConnection())
                {
                    // All user IDs are gathered and this reader disposed before any per-user
                    // command runs on the same connection.
                    using (DbCommand oCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, "SELECT DISTINCT UserID FROM Preferences", oConn))
                    using (DbDataReader oReader = oCmd.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            listUserIDs.Add((Guid)oReader["UserID"]);
                        }
                    }

                    foreach (Guid clientID in listUserIDs)
                    {
                        // Get setting pricing properties
                        string markupPct = string.Empty;
                        string markupAmount = string.Empty;
                        string cpcMarkupPct = string.Empty;
                        string cpcMarkupAmount = string.Empty;
                        string tax1 = string.Empty;
                        string tax2 = string.Empty;
                        string FreightPct = string.Empty;
                        string FreightAmount = string.Empty;
                        string LaborAmount = string.Empty;
                        string LaborPct = string.Empty;
                        bool LaborTaxable = false;
                        bool FreightTaxable = false;
                        // Defaults for preferences a user lacks: empty strings for amounts and
                        // percents, false for both taxable flags, OneStep for pricing type.
                        MarkupTypes pricingType = MarkupTypes.OneStep;

                        // Reads the thirteen named preferences only; the name 'FrieghtTaxable' is
                        // matched with exactly this spelling here and in the branch below, so both
                        // must change together.
                        string sPrefGetSQL = "SELECT * FROM Preferences WHERE UserID = @UserID AND (Name = 'MarkupPct' OR Name = 'MarkupAmt' OR Name = 'CPCMarkupPct' OR Name = 'CPCMarkupAmt' OR Name = 'Tax1' OR Name = 'Tax2' OR Name = 'FreightPct' OR Name = 'FreightAmt' OR Name = 'LaborAmt' OR Name = 'LaborPct' OR Name = 'LaborTaxable' OR Name = 'FrieghtTaxable' OR Name = 'PricingType')";
                        // Becomes true on the first matching row and decides whether a new row is
                        // inserted.
                        bool bPrefsFound = false;
                        using (DbCommand oSQCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sPrefGetSQL, oConn))
                        {
                            oSQCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@UserID", clientID));
                            using (DbDataReader oReader = oSQCmd.ExecuteReader())
                            {
                                // If a name appears on more than one row, the last row read sets
                                // the value.
                                while (oReader.Read())
                                {
                                    bPrefsFound = true;
                                    if (oReader["Name"].ToString() == "MarkupPct")
                                    {
                                        markupPct = oReader["QuestionAnswerValue"].ToString();
                                    }
                                    else if (oReader["Name"].ToString() == "MarkupAmt")
                                    {
                                        markupAmount = oReader["QuestionAnswerValue"].ToString();
                                    }
                                    else if (oReader["Name"].ToString() == "CPCMarkupPct")
                                    {
                                        cpcMarkupPct = oReader["QuestionAnswerValue"].ToString();
                                    }
                                    else if (oReader["Name"].ToString() == "CPCMarkupAmt")
                                    {
                                        cpcMarkupAmount = oReader["QuestionAnswerValue"].ToString();
                                    }
                                    else if (oReader["Name"].ToString() == "Tax1")
                                    {
                                        tax1 = oReader["QuestionAnswerValue"].ToString();
                                    }
                                    else if (oReader["Name"].ToString() == "Tax2")
                                    {
                                        tax2 = oReader["QuestionAnswerValue"].ToString();
                                    }
                                    else if (oReader["Name"].ToString() == "FreightPct")
                                    {
                                        FreightPct = oReader["QuestionAnswerValue"].ToString();
                                    }
                                    else if (oReader["Name"].ToString() == "FreightAmt")
                                    {
                                        FreightAmount = oReader["QuestionAnswerValue"].ToString();
                                    }
                                    else if (oReader["Name"].ToString() == "LaborAmt")
                                    {
                                        LaborAmount = oReader["QuestionAnswerValue"].ToString();
                                    }
                                    else if (oReader["Name"].ToString() == "LaborPct")
                                    {
                                        LaborPct = oReader["QuestionAnswerValue"].ToString();
                                    }
                                    else if (oReader["Name"].ToString() == "LaborTaxable")
                                    {
                                        // bool.Parse throws FormatException for anything other
                                        // than true or false, which ends the conversion before its
                                        // status is recorded.
                                        LaborTaxable = bool.Parse(oReader["QuestionAnswerValue"].ToString());
                                    }
                                    else if (oReader["Name"].ToString() == "FrieghtTaxable")
                                    {
                                        FreightTaxable = bool.Parse(oReader["QuestionAnswerValue"].ToString());
                                    }
                                    else if (oReader["Name"].ToString() == "PricingType")
                                    {
                                        int iPricingType;
                                        // A non-numeric value keeps OneStep; any integer is cast
                                        // without a range check, so "2" becomes (MarkupTypes)2.
                                        if (int.TryParse(oReader["QuestionAnswerValue"].ToString(), out iPricingType))
                                        {
                                            pricingType = (MarkupTypes)iPricingType;
                                        }
                                    }
                                }

                            }
                        }

                        // The user's existing row is deleted even when no preferences were found,
                        // so such a user ends with no row at all.
                        string sDeletePricingSQL = "DELETE FROM UserPricingPreferences WHERE UserID = @UserID ";
                        using (DbCommand oSQCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sDeletePricingSQL, oConn))
                        {
                            oSQCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@UserID", clientID));
                            oSQCmd.ExecuteNonQuery();
                        }

                        if (bPrefsFound)
                        {
                            // The variable now holds the insert; the markup values are written to
                            // the Margin columns, e.g. MarkupPct to MarginPercent and CPCMarkupAmt
                            // to CPCMarginAmount.
                            sDeletePricingSQL = "INSERT INTO UserPricingPreferences(UserID, MarginAmount, MarginPercent, Tax1, Tax2, FreightPercent, FreightAmount, LaborAmount, LaborPercent, FreightTaxable, LaborTaxable, CPCMarginAmount, CPCMarginPercent, PricingType) VALUES (@UserID, @MarginAmount, @MarginPercent, @Tax1, @Tax2, @FreightPercent, @FreightAmount, @LaborAmount, @LaborPercent, @FreightTaxable, @LaborTaxable, @CPCMarginAmount, @CPCMarginPercent, @PricingType)";
                            using (DbCommand oSQCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sDeletePricingSQL, oConn))
                            {
                                oSQCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@UserID", clientID));
                            oSQCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@MarginAmount", markupAmount));
                            oSQCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@MarginPercent", markupPct));
                            oSQCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@Tax1", tax1));
                            oSQCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@Tax2", tax2));
                            oSQCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@FreightPercent", FreightPct));
                            oSQCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@FreightAmount", FreightAmount));
                            oSQCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@LaborAmount", LaborAmount));
                            oSQCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@LaborPercent", LaborPct));
                            oSQCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@FreightTaxable", FreightTaxable));
                            oSQCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@LaborTaxable", LaborTaxable));
                            oSQCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@CPCMarginAmount", cpcMarkupAmount));
                            oSQCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@CPCMarginPercent", cpcMarkupPct));
                                // The pricing type is stored as its integer value.
                                oSQCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@PricingType", (int)pricingType));

                                oSQCmd.ExecuteNonQuery();
                            }
                        }
                    }


                    // Recorded with value 1 only after the loop completes; an exception in any
                    // step above skips it, so the conversion runs again next time.
                    this.UpdateConversionStatus(LocalConversion.UserPricingPreferenceConversion, 1, oConn, bExceptionCaught);

                    this.CloseDBConnection(oConn);
                }
            }
        }

        /// <summary>
        /// Sets the connection string of the reporting database.
        /// </summary>
        /// <param name="DatabaseDirectory">The directory holding the reporting database.</param>
        private void SetReportingConnectionString(string DatabaseDirectory)
        {
            var dbDirectory = DatabaseDirectory;
            if (LocalDatabaseHelper.ReportingDatabaseIsSQLite(DatabaseDirectory))
            {
                string infoFilePath = Path.Combine(DatabaseDirectory, "reporting.dat");
                string password = string.Empty;
                m_eDataProvider = CommonLibrary.DataProviderType.SQLite;
                // From here on the variable holds the file path, e.g. "c:\data" becomes
                // "c:\data\Reporting.db3".
                dbDirectory += @"\Reporting.db3";
                if (File.Exists(infoFilePath))
                {
                    try
                    {
                        // A CryptographicException from decrypting the file means it is
                        // unreadable, handled below.
                        password = LocalDatabaseHelper.GetReportLocalDBPasswordFromFile(infoFilePath);
                    }
                    catch (CryptographicException)
                    {
                        // Both the info file and the database are removed so the next run cannot
                        // reuse a database whose password is lost.
                        if (File.Exists(infoFilePath))
                            File.Delete(infoFilePath);
                        if (File.Exists(dbDirectory))
                            File.Delete(dbDirectory);
                        throw new FileNotFoundException($"Required file {infoFilePath} is corrupt and was therefore deleted. Exit the application, run Autoloader, and try again.", infoFilePath);
                    }
                }
                else
                {
                    // The report db info file is missing, so the reporting db file is considered corrupt.
                    if (File.Exists(dbDirectory))
                        File.Delete(dbDirectory);
                    throw new FileNotFoundException($"Required file {infoFilePath} is missing. Exit the application, run Autoloader, and try again.", infoFilePath);
                }
                // An empty password is also rejected, but here no file is deleted.
                if (string.IsNullOrEmpty(password))
                {
                    throw new Exception("Couldn't retrieve the reporting password. Exit the application, run Autoloader, and try again.");
                }

                // Only reached with a non-empty password read from the info file.
                ReportConnectionString = LocalDatabaseHelper.BuildSQLiteConnectionString(dbDirectory, password);
            }
            else
            {
                // The Access branch leaves m_eDataProvider untouched, e.g. "c:\data" becomes
                // "c:\data\reporting.mdb".
                dbDirectory += @"\reporting.mdb";
                ReportConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password=YOUR_REPORTING_DB_PASSWORD;Data Source="
                    + dbDirectory + ";";
            }

            // Recorded for either branch without checking that the file exists.
            m_oReportDatabase = new FileInfo(dbDirectory);
        }
        #endregion

        #region Properties
        /// <summary>
        /// The setter takes m_oLockObject; the getter reads the field without it.
        /// </summary>
        public Guid UserID
        {
            get
            {
                return gUserID;
            }
            set
            {
                lock (m_oLockObject)
                {
                    this.gUserID = value;
                }
            }
        }

        #region interface Implementation

        /// <summary>
        /// Gets the type of the data provider, whehter Sql CE or Access.
        /// </summary>
        public ZALDETIA.CommonLibrary.DataProviderType DataProviderType
        {
            get { return this.m_eCenterpointDBType; }
        }

        /// <summary>
        /// Gets the stock unit data access layer.
        /// </summary>
        public ZALDETIA.StockUnitDataAccess.IStockUnitDataAccess StockUnitDataAccess
        {
            get { return this.m_oSKUDataAccess; }
        }


        #endregion

        /// <summary>
        /// Clears this instance's cache, then recursively each PK vendor client's cache when those
        /// exist.
        /// </summary>
        public void ClearCache()
        {
            this.m_oDataAccessCache.Clear();

            if (m_oPKVendorClientDAs != null)
            {
                foreach (var oClientDA in m_oPKVendorClientDAs.Values)
                {
                    oClientDA.ClearCache();
                }
            }
        }

        /// <summary>
        /// Same fan-out as ClearCache, limited to the PK part of each cache.
        /// </summary>
        public void ClearPKCache()
        {
            this.m_oDataAccessCache.ClearPKCache();

            if (m_oPKVendorClientDAs != null)
            {
                foreach (var oClientDA in m_oPKVendorClientDAs.Values)
                {
                    oClientDA.ClearPKCache();
                }
            }
        }

        /// <summary>
        /// Unlike ClearCache and ClearPKCache, this does not reach the PK vendor client data
        /// accesses.
        /// </summary>
        public void ClearConfiguratorsCache()
        {
            this.m_oDataAccessCache.ClearConfiguratorsCache();
        }

        public void ClearUserSecurityCache()
        {
            this.m_oDataAccessCache.ClearUserSecurityCache();
        }
        /// <summary>
        /// The parameter shadows the gUserID field; the ID passed in is the one cleared.
        /// </summary>
        public void ClearUserSecurityCache(Guid gUserID)
        {
            this.m_oDataAccessCache.ClearUserSecurityCache(gUserID);
        }
        public bool HasAccessToAllBrands { get; set; }

        public Guid MachineID
        {
            get
            {
                return gMachineID;
            }
            set
            {
                gMachineID = value;
            }
        }

        /// <summary>
        /// Write-only switch stored for use by the quote queries.
        /// </summary>
        public bool ViewAllQuotesForClient
        {
            set
            {
                bViewAllQuotesForClient = value;
            }
        }

        public bool OnlySearchWithinViewableRights
        {
            set
            {
                m_bOnlySearchWithinViewableRights = value;
            }
        }

        public bool ApplyViewableRightsToProjectTree
        {
            set
            {
                m_bApplyViewableRightsToProjectTree = value;
            }
        }

        public OutputErrorList OutputErrors
        {
            get
            {
                return m_aOutputErrorList;
            }
        }

        public void ClearOutputErrors()
        {
            m_aOutputErrorList.Clear();
        }

        /// <summary>
        /// Always ends in "\centerpoint.mdb" whatever the real provider or file name, e.g.
        /// "c:\data" gives "c:\data\centerpoint.mdb".
        /// </summary>
        public string CenterpointDatabasePathHashCodeString
        {
            get
            {
                lock (m_oLockObject)
                {
                    return m_sDataBasePath + "\\centerpoint.mdb";
                }
            }
        }

        /// <summary>
        /// Disposes the data access. This disposes the sku data access and the data accesses of the PK vendor clients.
        /// </summary>
        /// <remarks>
        /// Use this when shutting down the data access object.
        /// </remarks>
        public void Dispose()
        {
            // Taken so disposal cannot interleave with Initialize or AuthenticateUser on another
            // thread.
            lock (m_oLockObject)
            {
                this.m_oSKUDataAccess.Dispose();

                // Clear client data access objects for PK Vendors
                if (m_oPKVendorClientDAs != null)
                {
                    foreach (var oDA in m_oPKVendorClientDAs.Values)
                    {
                        oDA.Dispose();
                    }
                    // Dropping the dictionary makes later ClearCache and ClearPKCache calls skip
                    // the disposed client objects.
                    m_oPKVendorClientDAs = null;
                }
            }
        }

        /// <summary>
        /// Replaces the save path, e.g. "D:\Load" gives "D:\Load\Save\"; the folder is not created
        /// here.
        /// </summary>
        public void OverridePathForLoadTesting(string NewPath)
        {
            msSavePath = NewPath + SAVE_FOLDER;
        }
        #endregion

        public bool DatabaseExists(string databasePath)
        {
            return File.Exists(databasePath);
        }


        #region Local Data Access Functions

        /// <summary>
        /// Depends on m_sDataBasePath, so it must follow the path assignment in Initialize.
        /// </summary>
        private void VerifyPaths()
        {
            // Create storage area for temp quote data
            msSavePath = m_sDataBasePath + SAVE_FOLDER;

            if (!Directory.Exists(msSavePath))
            {
                Directory.CreateDirectory(msSavePath);
            }

            //Hide the folder
            try
            {
                DirectoryInfo dirInfo = new DirectoryInfo(msSavePath);
                // Assigning Hidden replaces the folder's other attributes rather than adding to
                // them; any failure is ignored, so hiding is only attempted.
                dirInfo.Attributes = FileAttributes.Hidden;
            }
            catch { } //ignore any exceptions.
        }

        private void VerifyDataBase(string sDataBasePath)
        {
            // A missing SQLite file is created from the shipped schema; any other missing file throws
            // FileNotFoundException. A read-only file throws FileLoadException.
            if (!File.Exists(sDataBasePath))
            {
                if (DBFactory.GetDataProviderType(sDataBasePath) != DataProviderType.SQLite)
                    throw new FileNotFoundException("Database " + sDataBasePath + " is missing");
                CreateDataBase(sDataBasePath);
            }

            // Checked after the optional creation, so a newly created SQLite file is tested too.
            if ((File.GetAttributes(sDataBasePath) & FileAttributes.ReadOnly) != 0)
            {
                throw new FileLoadException("Database " + sDataBasePath + " is read only");
            }
        }

        #endregion

        #region Database Methods

        /// <summary>
        /// Removing an ID that is not present does nothing; with duplicates only the first match
        /// goes.
        /// </summary>
        public void RemoveProcessingLockID(Guid lockid)
        {
            lock (m_alProcessingID)
            {
                m_alProcessingID.Remove(lockid);
            }
        }

        /// <summary>
        /// The same ID can be added twice and then needs two removals.
        /// </summary>
        public void AddProcessingLockID(Guid lockid)
        {
            lock (m_alProcessingID)
            {
                m_alProcessingID.Add(lockid);
            }
        }

        /// <summary>
        /// Returns a fresh ID so the caller can later pass it to RemoveProcessingLockID.
        /// </summary>
        public Guid AddProcessingLockID()
        {
            lock (m_alProcessingID)
            {
                Guid g = Guid.NewGuid();
                m_alProcessingID.Add(g);
                return g;
            }
        }

        public void ClearProcessingLockID()
        {
            lock (m_alProcessingID)
            {
                m_alProcessingID.Clear();
            }
        }

        /// <summary>
        /// Clears all the locks on quotes.
        /// </summary>
        public void ClearAllLocks()
        {
            // Unlocks every quote row at once by nulling the locked column; the connection is
            // released by the using block rather than CloseDBConnection.
            using (DbConnection oConn = this.GetDBConnection())
            {

                string sSQL = "update quotes set locked = null";
                using (DbCommand oSQCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sSQL, oConn))
                {
                    oSQCmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Quote installation is being applied, so its time for an update.
        /// </summary>
        public void SetChildQuotesFlag()
        {
            // The marker file makes this run once per root directory; deleting that file makes the
            // next call recompute the flags.
            if (!File.Exists(this.m_sRootDirectory + "\\" + m_sCHILD_QUOTES_UPDATED))
            {
                using (DbConnection oConn = this.GetDBConnection())
                {
                    {
                        // Marks every quote that appears as a parent in QuotesToQuotes.
                        string sSQL = "update quotes set haschildquotes = 1 where exists (select parentquoteid from QuotesToQuotes where quotes.Quoteid = QuotesToQuotes.ParentQuoteID)";
                        using (DbCommand oSQCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sSQL, oConn))
                        {
                            oSQCmd.ExecuteNonQuery();
                        }

                    }

                    {
                        // The complementary update, so after both statements every quote's flag is
                        // 0 or 1.
                        string sSQL = "update quotes set haschildquotes = 0 where NOT exists (select parentquoteid from QuotesToQuotes where quotes.Quoteid = QuotesToQuotes.ParentQuoteID)";
                        using (DbCommand oSQCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sSQL, oConn))
                        {
                            oSQCmd.ExecuteNonQuery();
                        }
                    }
                }

                // Created only after both updates succeed; the returned stream is disposed at once
                // so the file is not held open.
                File.Create(this.m_sRootDirectory + "\\" + m_sCHILD_QUOTES_UPDATED).Dispose();
            }

            return;
        }
        #endregion

        #region User Authentication


        #region Authentication
        /// <summary>
        /// Looks up one Users row and, when the password and (for the encrypted format) the
        /// validation hash check out, copies that row's settings into userobj and returns true. Any
        /// failed check returns false and leaves userobj unchanged.
        /// </summary>
        public bool AuthenticateUser(clsUser userobj)
        {
            lock (m_oLockObject)
            {
                bool retval = false;
                DbDataReader reader;
                string strSQL;
                DbConnection oConn = GetDBConnection();
                // The first encryptor handles the user name and validation hash; the second is
                // passed to CheckPasswordValidity.
                CommonLibrary.Security.Encryption myEncryptor = new CommonLibrary.Security.Encryption();
                CommonLibrary.Security.Encryption localPasswordEncryptor = new CommonLibrary.Security.Encryption();
                strSQL = "Select UserID, SecurityLevel, GroupID, Manufacturer, QuoteHeaderConfig, userlastupdated, Projects, MinMarkupPct, MaxMarkupPct, MinMarkupAmt, MaxMarkupAmt, TwoStepMarkupAmt, TwoStepMarkupPct, Email, MarkupDisplayType, SalesRepID, groupid, WindowStoreDefaultID, BusinessSegmentDefaultID, ClientDefaultID, companyaddress1, companyaddress2, companyaddress3, companycity, companyemail, companyfax, companyname, companyphone, companystate, companyzip, PasswordExpirationDate, FullName, ContactID, Custom6, RemoteSQLServerID, UserContext, CacheDataOptions, IntegrationID, PerformanceProfile";
                // The encrypted format matches on the encrypted user name and fetches the stored
                // password data for checking below; the older format matches name and password
                // directly in the query.
                if (m_bHaveNewUserNameFormat)
                    strSQL += ", UserValidationEnc, userpasswordenc, Salt, HashedPassword" +
                        " FROM Users WHERE usernameenc = @UserNameEnc";
                else strSQL += " FROM Users WHERE username = @UserName" +
                    " and userpassword = @UserPassword";
                // A caller that already knows the UserID narrows the match to it; the GUID is
                // inlined in provider-specific syntax rather than passed as a parameter.
                if (userobj.UserID != Guid.Empty) strSQL += " and UserID = " + CommonLibrary.SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, userobj.UserID);

                DbCommand cmd = DBFactory.GetCommand(this.m_eCenterpointDBType, strSQL, oConn);
                if (m_bHaveNewUserNameFormat)
                {
                    // If encryption yields null, an empty string is bound instead.
                    cmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@UserNameEnc", (object)myEncryptor.Encrypt(userobj.UserName) ?? string.Empty));
                }
                else
                {
                    cmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@UserName", (object)userobj.UserName ?? string.Empty));
                    cmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@UserPassword", (object)userobj.Password ?? string.Empty));
                }
                reader = cmd.ExecuteReader();

                // Only the first matching row is considered.
                if (reader.Read())
                {
                    bool bPasswordIsValid = false;
                    // With no password: the older format accepts the row, which the query only
                    // found if the stored password equals the empty string bound for null; the
                    // encrypted format compares the caller's hashed password with the stored one.
                    if (userobj.Password != null)
                    {
                        bPasswordIsValid = CheckPasswordValidity(localPasswordEncryptor, userobj.Password, reader);
                    }
                    else if(!m_bHaveNewUserNameFormat)
                    {
                        bPasswordIsValid = true;
                    }
                    else
                    {
                        var hp = new Data(userobj.HashedPassword);

                        // Both sides are compared as Base64 text, the stored HashedPassword bytes
                        // encoded with Convert.ToBase64String.
                        bPasswordIsValid = hp.Base64.Equals(Convert.ToBase64String((byte[]) reader["HashedPassword"]));
                    }
                    if (bPasswordIsValid)
                    {
                        // In the encrypted format the row's UserValidationEnc must also equal the
                        // hash of this user name and the row's UserID, which ties the row to the
                        // name.
                        if (!m_bHaveNewUserNameFormat || CheckUserIDValidity(myEncryptor, userobj.UserName, (Guid)reader["UserID"], Convert.ToString(reader["UserValidationEnc"])))
                        {
                            userobj.UserID = (Guid)reader["UserID"];
                            // Ordinal 3 is Manufacturer in the select list (UserID 0,
                            // SecurityLevel 1, GroupID 2, Manufacturer 3), so moving columns in
                            // the query breaks this check.
                            if (reader.IsDBNull(3))
                                userobj.Manufacturer = false;
                            else
                                userobj.Manufacturer = Convert.ToBoolean(reader["Manufacturer"]);

                            if (reader["QuoteHeaderConfig"] != DBNull.Value)
                            {
                                userobj.QuoteHeaderConfigXML = (string)reader["QuoteHeaderConfig"];
                            }

                            if (reader[PROJECTS_DIRECTORY] != DBNull.Value)
                            {
                                userobj.ProjectsXML = (string)reader[PROJECTS_DIRECTORY];
                            }

                            // A null last-update date becomes DateTime.MinValue.
                            if (reader["UserLastUpdated"] == DBNull.Value)
                            {
                                userobj.LastUpdate = DateTime.MinValue;
                            }
                            else
                            {
                                userobj.LastUpdate = (DateTime)reader["UserLastUpdated"];
                            }

                            if (reader["SalesRepID"] != DBNull.Value)
                            {
                                userobj.SalesRepID = (Guid)reader["SalesRepID"];
                            }

                            if (reader["IntegrationID"] != DBNull.Value)
                            {
                                userobj.IntegrationID = (string)reader["IntegrationID"];
                            }

                            if (reader["MinMarkupPct"] != DBNull.Value)
                            {
                                userobj.MinMarkupPct = Convert.ToSingle(reader["MinMarkupPct"]);

                            }
                            if (reader["MaxMarkupPct"] != DBNull.Value)
                            {
                                userobj.MaxMarkupPct = Convert.ToSingle(reader["MaxMarkupPct"]);
                            }
                            if (reader["MinMarkupAmt"] != DBNull.Value)
                            {
                                userobj.MinMarkupAmt = Convert.ToSingle(reader["MinMarkupAmt"]);
                            }
                            if (reader["MaxMarkupAmt"] != DBNull.Value)
                            {
                                userobj.MaxMarkupAmt = Convert.ToSingle(reader["MaxMarkupAmt"]);
                            }
                            if (reader["TwoStepMarkupAmt"] != DBNull.Value)
                            {
                                userobj.TwoStepMarkupAmt = Convert.ToSingle(reader["TwoStepMarkupAmt"]);
                            }
                            if (reader["TwoStepMarkupPct"] != DBNull.Value)
                            {
                                userobj.TwoStepMarkupPct = Convert.ToSingle(reader["TwoStepMarkupPct"]);
                            }
                            if (reader["Email"] != DBNull.Value)
                            {
                                userobj.Email = (string)reader["Email"];
                            }

                            if (reader["MarkupDisplayType"] != DBNull.Value)
                            {
                                // The column must hold an int; it is unboxed and then cast to the
                                // enum.
                                userobj.MarkupDisplayType = (User.MarkupDisplayTypes)(int)reader["MarkupDisplayType"];
                            }

                            if (reader["PerformanceProfile"] != DBNull.Value)
                            {
                                userobj.PerformanceProfile = (string)reader["PerformanceProfile"];
                            }
                            
                            if (reader["RemoteSQLServerID"] != DBNull.Value)
                            {
                                // Unboxed directly, so the column must hold an int.
                                userobj.RemoteSQLServerID = (int)reader["RemoteSQLServerID"];
                            }

                            if (reader["groupid"] != DBNull.Value)
                            {
                                userobj.GroupID = (Guid)reader["groupid"];
                            }
                            if (reader["companyaddress1"] != DBNull.Value)
                            {
                                userobj.CompanyAddress1 = (string)reader["companyaddress1"];
                            }
                            if (reader["companyaddress2"] != DBNull.Value)
                            {
                                userobj.CompanyAddress2 = (string)reader["companyaddress2"];
                            }
                            if (reader["companyaddress3"] != DBNull.Value)
                            {
                                userobj.CompanyAddress3 = (string)reader["companyaddress3"];
                            }
                            if (reader["companycity"] != DBNull.Value)
                            {
                                userobj.CompanyCity = (string)reader["companycity"];
                            }
                            if (reader["companyemail"] != DBNull.Value)
                            {
                                userobj.CompanyEmail = (string)reader["companyemail"];
                            }
                            if (reader["companyfax"] != DBNull.Value)
                            {
                                userobj.CompanyFax = (string)reader["companyfax"];
                            }
                            if (reader["companyname"] != DBNull.Value)
                            {
                                userobj.CompanyName = (string)reader["companyname"];
                            }
                            if (reader["companyphone"] != DBNull.Value)
                            {
                                userobj.CompanyPhone = (string)reader["companyphone"];
                            }
                            if (reader["companystate"] != DBNull.Value)
                            {
                                userobj.CompanyState = (string)reader["companystate"];
                            }
                            if (reader["companyzip"] != DBNull.Value)
                            {
                                userobj.CompanyZip = (string)reader["companyzip"];
                            }
                            // A null expiration becomes DateTime.MaxValue, which compares later
                            // than any real date.
                            if (reader["PasswordExpirationDate"] != DBNull.Value)
                            {
                                userobj.PasswordExpirationDate = (DateTime)reader["PasswordExpirationDate"];
                            }
                            else
                            {
                                userobj.PasswordExpirationDate = DateTime.MaxValue;
                            }
                            if (reader["Custom6"] != DBNull.Value)
                            {
                                userobj.Custom6 = (string)reader["Custom6"];
                            }
                            
                            if (reader["FullName"] != DBNull.Value)
                                userobj.UserFullName = reader["FullName"].ToString();

                            if (reader["ClientDefaultID"] != DBNull.Value)
                            {
                                userobj.ClientDefaultID = (Guid)reader["ClientDefaultID"];
                            }

                            if (reader["WindowStoreDefaultID"] != DBNull.Value)
                            {
                                userobj.WindowStoreDefaultID = Convert.ToInt32(reader["WindowStoreDefaultID"]);
                            }

                            if (reader["BusinessSegmentDefaultID"] != DBNull.Value)
                            {
                                userobj.BusinessSegmentDefaultID = Convert.ToInt32(reader["BusinessSegmentDefaultID"]);
                            }
                            
                            if (reader["UserContext"] != DBNull.Value)
                            {
                                userobj.UserContext = (ZALDETIA.CommonLibrary.UserContexts)Convert.ToInt32(reader["UserContext"]);
                            }
                            
                            if (reader["CacheDataOptions"] != DBNull.Value)
                            {
                                // The stored string is handed to the user's cache options to
                                // parse.
                                userobj.CacheOptions.LoadSerialization(reader["CacheDataOptions"].ToString());
                            }

                            // Reached only when a row was found, the password check passed and,
                            // for the encrypted format, the validation hash matched.
                            retval = true;
                        }
                    }
                }

                // The reader is closed before the connection it runs on.
                reader.Close();

                CloseDBConnection(oConn);
                return retval;
            }
        }

        /// <summary>
        /// Exact string comparison of the freshly computed hash with the stored value.
        /// </summary>
        private bool CheckUserIDValidity(CommonLibrary.Security.Encryption oEncrypt, string sUserName, Guid gUserID, string sUserValidationEnc)
        {
            return string.Equals(GetUserIDValidityHash(oEncrypt, sUserName, gUserID), sUserValidationEnc);
        }

        /// <summary>
        /// The user name and the GUID's default string form are joined before encrypting, e.g.
        /// "admin" plus the UserID text gives "admin" followed by the 36-character GUID.
        /// </summary>
        private string GetUserIDValidityHash(CommonLibrary.Security.Encryption oEncrypt, string sUserName, Guid gUserID)
        {
            return (oEncrypt.Encrypt(sUserName + gUserID.ToString()));
        }
        #endregion

        #endregion
    }
}
