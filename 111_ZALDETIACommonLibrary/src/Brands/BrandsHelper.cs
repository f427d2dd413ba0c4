/*
 * Loads brand lists from one of two sources: a SQL Server brands database, through a retrying
 * connection wrapper, or a local Access or SQLite PK file. Every path ends in the reader-based
 * GetBrands, which maps BRANDS rows to Brand objects. The folder-based overload picks the highest
 * numbered pk folder, possibly from a shared terminal-services folder, finds the database file
 * inside it and fetches its password before loading. Other helpers build OLE DB and SQLite
 * connection strings, read a brand's highest PK version and build the default brand. They also
 * derive hotfix brands, whose IDs are renumbered past the largest regular BrandID, so the regular
 * list must be loaded first.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Data.SQLite;
using System.Data.SqlClient;
using System.IO;
using ZALDETIA.CommonLibrary.Constants;
using ZALDETIA.CommonLibrary.TerminalServer;
using ZALDETIA.LocalDataAccess;
using WeltaRia.WebCommon;
using FENMERO.ParadigmSqlRetry.SqlServer;
using FENMERO.ParadigmSqlRetry.Policy;

namespace ZALDETIA.CommonLibrary.Brands
{
    public static class BrandsHelper
    {
        /// <summary>
        /// Dispatch only: with remote set, the string is a SQL Server connection string and
        /// dbPassword is ignored; otherwise it is the path of a local database file.
        /// </summary>
        public static BrandList GetBrands(string brandsConnectionString, bool remote, BrandStatus brandStatus, bool topLevelOnly, string dbPassword)
        {
            if (remote)
            {
                return GetBrandsRemote(brandsConnectionString, brandStatus, topLevelOnly);
            }
            return GetBrandsLocal(brandsConnectionString, brandStatus, topLevelOnly, dbPassword);
        }

        /// <summary>
        /// An empty or null connection string gives an empty list instead of an error. The query
        /// runs inside the retry wrapper's delegate, so brands holds whatever the last run of the
        /// delegate assigned.
        /// </summary>
        private static BrandList GetBrandsRemote(string brandsConnectionString, BrandStatus brandStatus, bool topLevelOnly)
        {
            BrandList brands = new BrandList();

            if (string.IsNullOrEmpty(brandsConnectionString))
            {
                // This is a brand-less database
                return brands;
            }

            new SqlServerRetry(brandsConnectionString).ExecuteWithRetry(delegate(SqlConnection conn)
            {
                brands = GetBrands(conn, brandStatus, topLevelOnly);
            });

            return (brands);
        }

        /// <summary>
        /// Returns an empty list when the path is not an existing file. File.Exists also returns
        /// false for a null path.
        /// </summary>
        private static BrandList GetBrandsLocal(string brandsConnectionString, BrandStatus brandStatus, bool topLevelOnly, string dbPassword)
        {
            BrandList brands = new BrandList();

            if (File.Exists(brandsConnectionString))
            {
                FileInfo fileInfo = new FileInfo(brandsConnectionString);
                // The extension is compared in upper case, so "x.db3" and "X.DB3" both open
                // through SQLite; any extension other than MDB or DB3 throws.
                string sExtension = fileInfo.Extension.ToUpper();
                IDbConnection oBrandsConn = null;
                if (sExtension == ".MDB")
                {
                    oBrandsConn = new OleDbConnection(BrandsHelper.GetOledbConnectionFromDatabaseLocation(brandsConnectionString));
                }
                else if (sExtension == ".DB3")
                {
                    // SQLite files are opened with the read-only connection string built below, so
                    // this path only reads brands.
                    oBrandsConn = new SQLiteConnection(GetReadOnlySQLiteConnectionFromDatabaseLocation(brandsConnectionString, dbPassword), true);
                }
                else
                {
                    throw new Exception("Unable to determine local database type for " + brandsConnectionString);
                }

                // The using block disposes the connection whichever branch created it, also when
                // Open or the query throws.
                using (oBrandsConn)
                {
                    oBrandsConn.Open();
                    brands = GetBrands(oBrandsConn, brandStatus, topLevelOnly);
                }
            }

            return (brands);
        }

        /// <summary>
        /// Any failure in the query or in reading a row is passed on to the caller rather than
        /// returning a partial list.
        /// </summary>
        public static BrandList GetBrands(IDbConnection brandsConn, BrandStatus brandStatus, bool topLevelOnly)
        {
            BrandList Brands = new BrandList();

            try
            {
                string strSQL = "SELECT * FROM BRANDS";

                // The filter uses the enum's integer value. A status with value 1 gives "SELECT *
                // FROM BRANDS WHERE BrandStatus = 1 ORDER BY DisplayName"; BrandStatus.Any drops
                // the WHERE clause and returns every status.
                if (brandStatus != BrandStatus.Any)
                {
                    strSQL += " WHERE BrandStatus = " + Convert.ToInt32(brandStatus).ToString();
                }
                strSQL += " ORDER BY DisplayName";

                using (IDbCommand cmdSelect = brandsConn.CreateCommand())
                {
                    cmdSelect.CommandText = strSQL;
                    cmdSelect.CommandType = CommandType.Text;

                    using (IDataReader drBrands = cmdSelect.ExecuteReader())
                    {
                        // Column names are mapped to ordinals once per query, ignoring case, so
                        // optional columns can be probed on each row without the indexer throwing
                        // for columns this database lacks.
                        Dictionary<string, int> fieldNameToFieldIndex = new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase);
                        for (int i = 0; i < drBrands.FieldCount; i++)
                        {
                            fieldNameToFieldIndex[drBrands.GetName(i)] = i;
                        }
                        while (drBrands.Read())
                        {
                            Brand oBrand = new Brand();
                            // These five columns are required; if one is missing the indexer
                            // throws and the whole read stops with that error.
                            oBrand.BrandID = Convert.ToInt32(drBrands["BrandID"]);
                            oBrand.Status = (BrandStatus)Convert.ToInt32(drBrands["BrandStatus"]);
                            oBrand.BackendName = drBrands["BackendName"].ToString();
                            oBrand.DisplayName = drBrands["DisplayName"].ToString();
                            oBrand.DatabaseName = drBrands["DatabaseName"].ToString();

                            // BrandDescription is read through the indexer, so unlike the Try
                            // helpers it still needs the column to exist; only a NULL value is
                            // skipped.
                            if (drBrands["BrandDescription"] != DBNull.Value)
                            {
                                oBrand.Description = drBrands["BrandDescription"].ToString();
                            }
                            // Each optional column is assigned only when it is present and
                            // non-NULL; otherwise the Brand keeps the value it had after
                            // construction.
                            string textValue;
                            if (TryGetString(drBrands, fieldNameToFieldIndex, "ProductTreeImageLocation", out textValue))
                            {
                                oBrand.ProductTreeImageLocation = textValue;
                            }
                            if (TryGetString(drBrands, fieldNameToFieldIndex, "PKVendorBackendName", out textValue))
                            {
                                oBrand.PKVendorBackendName = textValue;
                            }
                            int intValue;
                            if (TryGetInt(drBrands, fieldNameToFieldIndex, "PublishBrandID", out intValue))
                            {
                                oBrand.PublishBrandID = intValue;
                            }
                            bool boolValue;
                            if (TryGetBoolean(drBrands, fieldNameToFieldIndex, "IsTopLevel", out boolValue))
                            {
                                oBrand.IsTopLevel = boolValue;
                            }
                            if (TryGetString(drBrands, fieldNameToFieldIndex, "InfoLinkURL", out textValue))
                            {
                                oBrand.InfoLinkURL = textValue;
                            }
                            if (TryGetString(drBrands, fieldNameToFieldIndex, "InfoLinkIconURL", out textValue))
                            {
                                oBrand.InfoLinkIconURL = textValue;
                            }
                            if (TryGetString(drBrands, fieldNameToFieldIndex, "InfoLinkToolTipMessage", out textValue))
                            {
                                oBrand.InfoLinkToolTipMessage = textValue;
                            }
                            if (TryGetBoolean(drBrands, fieldNameToFieldIndex, "UseRandomBaseAddresses", out boolValue))
                            {
                                oBrand.UseRandomBaseAddresses = boolValue;
                            }
                            if (TryGetInt(drBrands, fieldNameToFieldIndex, "StartingBaseAddress", out intValue))
                            {
                                oBrand.StartingBaseAddress = intValue;
                            }
                            if (TryGetBoolean(drBrands, fieldNameToFieldIndex, "DefinesNomenclature", out boolValue))
                            {
                                oBrand.DefinesNomenclature = boolValue;
                            }
                            // With topLevelOnly false every row is kept; otherwise only rows whose
                            // IsTopLevel ended up true after the optional read above.
                            if (!topLevelOnly || oBrand.IsTopLevel)
                            {
                                Brands.Add(oBrand);
                            }
                        }//end of while looping thru list of brands
                    }
                }
            }

            catch
            {
                throw;
            }
            return (Brands);
        }

        /// <summary>
        /// Pattern shared by the three Try helpers: when the column is absent from the map or NULL
        /// on this row, they return false with a default out value; otherwise they return the
        /// Convert result. Convert can still throw, for example on text such as "abc" read as a
        /// number, and that ends GetBrands with the error.
        /// </summary>
        private static bool TryGetString(IDataReader dataReader, Dictionary<string, int> fieldNameToFieldIndex, string fieldName, out string value)
        {
            int fieldIndex;
            if (fieldNameToFieldIndex.TryGetValue(fieldName, out fieldIndex) &&
                !dataReader.IsDBNull(fieldIndex))
            {
                value = Convert.ToString(dataReader[fieldIndex]);
                return true;
            }
            value = null;
            return false;
        }

        /// <summary>
        /// An absent or NULL column gives 0 and false; a fractional numeric value is rounded by
        /// Convert.ToInt32 rather than rejected.
        /// </summary>
        private static bool TryGetInt(IDataReader dataReader, Dictionary<string, int> fieldNameToFieldIndex, string fieldName, out int value)
        {
            int fieldIndex;
            if (fieldNameToFieldIndex.TryGetValue(fieldName, out fieldIndex) &&
                !dataReader.IsDBNull(fieldIndex))
            {
                value = Convert.ToInt32(dataReader[fieldIndex]);
                return true;
            }
            value = 0;
            return false;
        }

        /// <summary>
        /// An absent or NULL column gives false and false; for a numeric column any non-zero value
        /// reads as true.
        /// </summary>
        private static bool TryGetBoolean(IDataReader dataReader, Dictionary<string, int> fieldNameToFieldIndex, string fieldName, out bool value)
        {
            int fieldIndex;
            if (fieldNameToFieldIndex.TryGetValue(fieldName, out fieldIndex) &&
                !dataReader.IsDBNull(fieldIndex))
            {
                value = Convert.ToBoolean(dataReader[fieldIndex]);
                return true;
            }
            value = false;
            return false;
        }

        /// <summary>
        /// This function gets the brand list from the local machine
        /// </summary>
        /// <param name="clientDatabaseFolder"></param>
        /// <param name="brandStatus"></param>
        /// <param name="topLevelOnly"></param>
        /// <returns></returns>
        public static BrandList GetBrands(string clientDatabaseFolder, BrandStatus brandStatus, bool topLevelOnly, bool useSharedAppFolderForTerminalServices, SharedDatabasesForTerminalServices SharedDBsForTS, int terminalServicesSharedPKDatabaseMinimumPKVersion)
        {
            //First find out what the PK version is currently installed and set the base client path
            string sBaseClientPath = Path.Combine(clientDatabaseFolder, "Configurators\\PP\\PP1\\");
            // Stays empty unless the shared terminal-services folder is searched.
            string sBaseTrueClientPath = "";
            DirectoryInfo diBase = new DirectoryInfo(sBaseClientPath);

            // Each holds the highest numeric suffix found among "pk*" folders. -1 means none was
            // found, which later builds a folder named "pk-1".
            int iPkArbritraryVersion = -1;
            int iSharedPKArbritraryVersion = -1;

            if (diBase.Exists)
            {
                DirectoryInfo[] aoPkDirs = diBase.GetDirectories("pk*");

                int iCurrPk = -1;
                foreach (DirectoryInfo dirPK in aoPkDirs)
                {
                    // Substring(2) drops the "pk" prefix, so "pk12" parses to 12, while a name
                    // such as "pkold" fails to parse and is skipped; the highest parsed value
                    // wins.
                    if (int.TryParse(dirPK.Name.Substring(2), out iCurrPk) && iCurrPk > iPkArbritraryVersion)
                    {
                        iPkArbritraryVersion = iCurrPk;
                    }
                }
            }

            // The shared folder is searched only when the caller allows it, the process runs in a
            // terminal session and the PK flag is set in SharedDBsForTS.
            if (useSharedAppFolderForTerminalServices && TerminalServer.TerminalServer.IsTerminalSession() && SharedDBsForTS.HasFlag(SharedDatabasesForTerminalServices.PK))
            {
                sBaseTrueClientPath = Path.Combine(TerminalServer.TerminalServer.GetTrueBaseDirectory(), "Configurators\\PP\\PP1\\");
                DirectoryInfo diTrueBase = new DirectoryInfo(sBaseTrueClientPath);

                if (diTrueBase.Exists)
                {
                    DirectoryInfo[] aoPkDirs = diTrueBase.GetDirectories("pk*");

                    int iCurrPk = -1;
                    foreach (DirectoryInfo dirPK in aoPkDirs)
                    {
                        if (int.TryParse(dirPK.Name.Substring(2), out iCurrPk) && iCurrPk > iSharedPKArbritraryVersion)
                        {
                            iSharedPKArbritraryVersion = iCurrPk;
                        }
                    }
                }
            }

            string sPPDatabase;
            // Take local pk5 and shared pk7 as an example: a minimum of 6 picks the shared pk7 and
            // a minimum of 8 picks the local pk5. When no shared folder was found, the local
            // folder is used.
            if (iSharedPKArbritraryVersion == -1)
            {
                sPPDatabase = Path.Combine(sBaseClientPath, "pk" + iPkArbritraryVersion.ToString());
            }
            else
            {
                if (iSharedPKArbritraryVersion >= terminalServicesSharedPKDatabaseMinimumPKVersion)
                {
                    sPPDatabase = Path.Combine(sBaseTrueClientPath, "pk" + iSharedPKArbritraryVersion.ToString());
                }
                else
                {
                    sPPDatabase = Path.Combine(sBaseClientPath, "pk" + iPkArbritraryVersion.ToString());
                }
            }
            BrandDatabaseType dbType;
            string sFilePath;
            // Looks for the SQLite file first and then the Access file. If neither exists, dbType
            // is NotFound and sFilePath is null when passed on.
            DeterminePPlusDBFile(sPPDatabase, out dbType, out sFilePath);
            return GetBrands(sFilePath, false, brandStatus, topLevelOnly, DBSecurity.GetLocalDBPassword(dbType, sFilePath));
        }

        /// <summary>
        /// This function gets the brand list from the ppplus database parameter
        /// </summary>
        /// <param name="ppDatabase"></param>
        /// <param name="brandStatus"></param>
        /// <param name="topLevelOnly"></param>
        /// <returns></returns>
        public static BrandList GetBrands(string ppDatabase, BrandStatus brandStatus, bool topLevelOnly, BrandDatabaseType dbType)
        {
            // Same as the folder overload's last step, for a database path and type the caller
            // already knows; the password is looked up for that type and path.
            BrandList brands = BrandsHelper.GetBrands(ppDatabase, false, brandStatus, topLevelOnly, DBSecurity.GetLocalDBPassword(dbType, ppDatabase));
            return (brands);
        }

        public static string GetOledbConnectionFromDatabaseLocation(string sDatabaseLocation)
        {
            // The path is inserted as is into a Jet 4.0 OLE DB string; GetBrandsLocal uses this
            // for .MDB files.
            string sConnection = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password=YOUR_DB_PASSWORD;Data Source=" + sDatabaseLocation + ";";
            return sConnection;
        }

        public static string GetSQLiteConnectionFromDatabaseLocation(string databaseLocation, string password)
        {
            // The password part is added only for a non-empty password. Both forms end with ";" so
            // further keys can be appended, as the read-only builder does.
            if (password != null && password.Length > 0)
            {
                return "Data Source=" + databaseLocation + ";Version=3;New=True;Compress=True;Password=" + password + ";";
            }
            return "Data Source=" + databaseLocation + ";Version=3;New=True;Compress=True;";
        }

        public static string GetReadOnlySQLiteConnectionFromDatabaseLocation(string databaseLocation, string password)
        {
            if (databaseLocation.StartsWith(@"\\"))
            {
                return GetSQLiteConnectionFromDatabaseLocation(databaseLocation, password) + "read only=True;journal mode=Off";
            }
            // If this gets moved to a new platform, it'll likely need changed: https://www.sqlite.org/c3ref/open.html
            string connectionString = string.Format("fulluri=\"{0}?immutable=1\";version=3;new=True", new Uri(databaseLocation));
            // The URI form does not end with ";", so the password brings its own separator.
            if (!string.IsNullOrEmpty(password))
            {
                connectionString += ";password=" + password;
            }
            return connectionString;
        }

        /// <summary>
        /// Opens a connection through the retry wrapper and returns the delegate's result, with no
        /// transaction.
        /// </summary>
        public static int GetBrandPKVersion(int iConfiguratorType, int iPkVersion, int iBrandID, string sCenterpointConnectionString)
        {
            return new SqlServerRetry(sCenterpointConnectionString).ExecuteWithRetry(conn =>
            {
                return GetBrandPKVersion(iConfiguratorType, iPkVersion, iBrandID, conn, null);
            });
        }

        /// <summary>
        /// Uses the caller's open connection, without a transaction.
        /// </summary>
        public static int GetBrandPKVersion(int iConfiguratorType, int iPkVersion, int iBrandID, SqlConnection oCenterpointConn)
        {
            return GetBrandPKVersion(iConfiguratorType, iPkVersion, iBrandID, oCenterpointConn, null);
        }

        public static int GetBrandPKVersion(int iConfiguratorType, int iPkVersion, int iBrandID, SqlConnection oCenterpointConn, SqlTransaction trans)
        {
            //now get the latest PK version of the brand and set its database type to the latest brand pk version!
            string sSql = "SELECT MAX(BrandPKVersion) FROM BrandVersions " +
                          "WHERE ConfiguratorType = " + iConfiguratorType.ToString() + " " +
                          "AND PKVersion = " + iPkVersion.ToString() + " " +
                          "AND BrandID = " + iBrandID.ToString();

            // MAX returns one row even with no matches, with a NULL value. So -1 means no
            // BrandVersions row matched this configurator type, PK version and brand.
            int iPKVersion = -1;

            using (SqlCommand cmdSelect = new SqlCommand(sSql, oCenterpointConn, trans))
            {
                cmdSelect.CommandType = CommandType.Text;
                using (SqlDataReader drVersions = cmdSelect.ExecuteReader())
                {
                    if (drVersions.Read())
                    {
                        if (!drVersions.IsDBNull(0))
                        {
                            iPKVersion = drVersions.GetInt32(0);
                        }
                    }
                }
            }
            return iPKVersion;
        }

        public static Brand GetDefaultBrand(string sDatabaseName)
        {
            // The display name defaults to "Main PK".
            return GetDefaultBrand(sDatabaseName, "Main PK");
        }

        public static Brand GetDefaultBrand(string sDatabaseName, string sDisplayName)
        {
            // The default brand uses BrandID 0, the same ID that GetHotFixBrands treats as the
            // main database.
            Brand oDefaultBrand = new Brand();
            oDefaultBrand.BrandID = 0;
            oDefaultBrand.Status = BrandStatus.Active;
            oDefaultBrand.BackendName = string.Empty;
            oDefaultBrand.Description = "This brand represents the default Window and Door Configurator PK.";
            oDefaultBrand.DisplayName = sDisplayName;
            oDefaultBrand.DatabaseName = sDatabaseName;
            return oDefaultBrand;
        }

        /// <summary>
        /// Determines which type of PK database exists in the given folder
        /// </summary>
        /// <param name="PKFolder"></param>
        /// <returns></returns>
        public static BrandDatabaseType Exists_PPlusDBFile(string PKFolder)
        {
            // Wraps DeterminePPlusDBFile and drops the file path.
            BrandDatabaseType databaseType;
            string filePath;
            DeterminePPlusDBFile(PKFolder, out databaseType, out filePath);
            return databaseType;
        }

        public static void DeterminePPlusDBFile(string PKFolder, out BrandDatabaseType databaseType, out string filePath)
        {
            // The folder is resolved to a full path first, so a relative PKFolder is taken against
            // the current directory and the returned filePath is absolute.
            string fullPath = new DirectoryInfo(PKFolder).FullName;
            
            // The SQLite file is checked first, so a folder holding both files reports SqlLite.
            filePath = Path.Combine(fullPath, GeneralConstants.PK_SQLITE_DATABASE_NAME);
            if (File.Exists(filePath))
            {
                databaseType = BrandDatabaseType.SqlLite;
                return;
            }

            filePath = Path.Combine(fullPath, GeneralConstants.PK_DATABASE_NAME);
            if (File.Exists(filePath))
            {
                databaseType = BrandDatabaseType.Access;
                return;
            }

            // No database
            databaseType = BrandDatabaseType.NotFound;
            // filePath is reset to null, so NotFound never comes with a path.
            filePath = null;
        }

        /// <summary>
        /// Gets the correct name of the path based on the PK Version Input
        /// 
        /// Converts 1 to pk-1, 2 becomes pk-2, and everything between
        /// </summary>
        /// <param name="oBrand"></param>
        /// <returns></returns>
        public static string GetEditorOutputPathDirectory(Brand oBrand)
        {
            // A positive PKVersion is negated, so PKVersion 3 gives "pk-3". A null brand or a
            // PKVersion of 0 or less gives "pk-1".
            return "pk" + (oBrand != null && oBrand.PKVersion > 0 ? ((-oBrand.PKVersion).ToString()) : "-1");
        }

        /// <summary>
        /// Retry-wrapped overload that returns the result of the connection-based overload.
        /// </summary>
        public static BrandList GetHotFixBrands(string ConnectionString, BrandList lBrands)
        {
            return new SqlServerRetry(ConnectionString).ExecuteWithRetry(conn =>
            {
                return GetHotFixBrands(conn, lBrands);
            });
        }

        /// <summary>
        /// A failure, such as a global database without a HotFixDatabases table, gives an empty
        /// list rather than the hotfix rows read so far.
        /// </summary>
        public static BrandList GetHotFixBrands(SqlConnection oCPConn, BrandList lBrands)
        {
            BrandList lHFBrands = new BrandList();
            try
            {
                string sSQL;
                // The rows are ordered by BrandID, which sets the order in which SetHotFixBrandIDs
                // later hands out new IDs.
                sSQL = "SELECT * FROM HotFixDatabases ORDER BY BrandID";

                using (SqlCommand cmdSelect = new SqlCommand(sSQL, oCPConn))
                {
                    cmdSelect.CommandType = CommandType.Text;
                    using (SqlDataReader drHotFixBrands = cmdSelect.ExecuteReader())
                    {
                        while (drHotFixBrands.Read())
                        {
                            Brand oBrand = new Brand();
                            int iBrandID;
                            // A BrandID that does not parse as an integer is treated as 0, the
                            // main database.
                            if (!int.TryParse(drHotFixBrands["BrandID"].ToString(), out iBrandID))
                            {
                                iBrandID = 0;
                            }
                            
                            oBrand.BrandID = iBrandID;
                            oBrand.DatabaseName = drHotFixBrands["DatabaseName"].ToString();
                            oBrand.IsHotFix = true;
                            oBrand.IsHotFixMainDB = oBrand.BrandID.Equals(0);
                            // PKVersion must parse; a non-numeric value throws, and the catch
                            // below turns that into an empty result.
                            oBrand.PKVersion = int.Parse(drHotFixBrands["PKVersion"].ToString());

                            //Get the matching Brand object from lBrands in order to get the brand's properties
                            Brand oMatchingBrand = FindMatchingBrand(oBrand.BrandID, lBrands);
                            //now set all these properties from the matching brand
                            if (oMatchingBrand != null)
                            {
                                // Properties come from the regular brand with the same original
                                // BrandID, before renumbering, and the display name gets a "
                                // Hotfix" suffix.
                                oBrand.BackendName = oMatchingBrand.BackendName;
                                oBrand.DisplayName = oMatchingBrand.DisplayName + " Hotfix";
                                oBrand.ProductTreeImageLocation = oMatchingBrand.ProductTreeImageLocation;
                                oBrand.PKVendorBackendName = oMatchingBrand.PKVendorBackendName;
                                oBrand.InfoLinkURL = oMatchingBrand.InfoLinkURL;
                                oBrand.InfoLinkIconURL = oMatchingBrand.InfoLinkIconURL;
                                oBrand.InfoLinkToolTipMessage = oMatchingBrand.InfoLinkToolTipMessage;
                                oBrand.DefinesNomenclature = oMatchingBrand.DefinesNomenclature;
                                oBrand.IsTopLevel = oMatchingBrand.IsTopLevel;
                                oBrand.PublishBrandID = oMatchingBrand.PublishBrandID;

                                // handle the case where this is the main brand/BrandID = 0
                                if (oBrand.IsHotFixMainDB)
                                {
                                    // These fixed names apply only when lBrands holds a regular
                                    // brand with BrandID 0, because this block needs a match.
                                    oBrand.BackendName = "MainHotFix";
                                    oBrand.DisplayName = "Main PK Hotfix";
                                }
                            }

                            // if we do NOT have the backend name defined, then we should skip this brand
                            if (!string.IsNullOrEmpty(oBrand.BackendName))
                            {
                                lHFBrands.Add(oBrand);
                            }
                        }
                    }
                }
            }
            catch
            {
                // Clearing discards rows read before the failure, so callers get either every
                // qualifying hotfix or none.
                lHFBrands.Clear();
            }

            //now set the correct BrandIDs so we know which database is a hotfix
            SetHotFixBrandIDs(lBrands, lHFBrands);

            // The renumbering above also runs after a failure; the list is then empty and nothing
            // changes.
            return (lHFBrands);
        }

        /// <summary>
        /// Finds the largest BrandID in lBrands, starting from 0 so negative IDs are ignored, and
        /// gives each hotfix the next number in list order. For example, regular IDs 0, 3 and 7
        /// with two hotfixes give 8 and 9. The new IDs are unique only against the lBrands passed
        /// in.
        /// </summary>
        public static void SetHotFixBrandIDs(BrandList lBrands, BrandList lHFBrands)
        {
            int biggestBrandID = 0;
            //first we need to find the highest BrandID
            foreach (Brand brand in lBrands)
            {
                if (brand.BrandID > biggestBrandID)
                {
                    biggestBrandID = brand.BrandID;
                }
            }

            //now we assign a unique BrandID to the HotFix
            foreach (Brand brand in lHFBrands)
            {
                biggestBrandID++;
                brand.SetHotFixBrandID(biggestBrandID);
            }
        }

        /// <summary>
        /// Linear scan that returns the first brand with that ID, or null when none matches or the
        /// list is empty.
        /// </summary>
        private static Brand FindMatchingBrand(int BrandID, BrandList lBrands)
        {
            foreach (Brand brand in lBrands)
            {
                if (brand.BrandID.Equals(BrandID))
                {
                    return brand;
                }
            }
            return null;
        }

        public static string GetSqlConnectionFromParadigmConnection(string ConnectionString, string ReplacementDBName)
        {
            // Passes both arguments straight through to the Brand method.
            return Brand.CreateBrandedParadigmPlusConnectionStringFromParadigmPlusConnectionString(ConnectionString, ReplacementDBName);
        }
    }
}
