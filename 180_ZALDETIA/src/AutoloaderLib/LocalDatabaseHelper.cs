/*
 * Encrypts, decrypts and stores three kinds of database password, each tied to its own key field.
 * A local Centerpoint password and a reporting password are kept as encrypted files. A reporting
 * password is also kept in a SQL Server database through stored procedures, and per-database
 * SQLToAccess passwords are kept in an SQLToAccessDatabaseInfo table. Public methods pick a
 * DBPwdTypes value, and the private Encrypt and Decrypt overloads turn it into a key through
 * GetPasswordEncKey and run Rijndael through Symmetric; the caller then takes the resulting Data's
 * Bytes, Text or Base64 form. Some SQLToAccess methods add an outer layer with a caller-supplied
 * key.
 */
using System;
using WeltaRia.WebCommon.Encryption;
using System.Linq;
using System.IO;
using System.Security.Cryptography;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlServerCe;
using System.Management;
using System.Net.NetworkInformation;
using System.Data.Common;
using System.Windows.Forms;

namespace ZALDETIA.AutoloaderLib
{
    public static class LocalDatabaseHelper
    {
        #region Member Variables
        public const string REPORTING_DATA_FILE = "reporting.dat";        
        
        // key placeholder
        private static byte[] m_btSQLToAccessPwdEncKey = new byte[32];
        // key placeholder
        private static byte[] m_btReportPwdEncKey = new byte[32];
        // key placeholder
        private static byte[] m_btCenterpointPwdEncKey = new byte[32];
        /// <summary>
        /// Shared by every Report*DBPassword call. SetupDA replaces it when a call brings a
        /// different connection string, so the last string used stays cached.
        /// </summary>
        private static CPDataAccess m_oDA = null;
        #endregion

        #region Methods

        #region Public Shared Methods

        #region Centerpoint Local DB Password Helpers

        /// <summary>
        /// Returns null when the file does not exist. Otherwise all bytes of the file are treated
        /// as the ciphertext and decrypted with the Centerpoint key.
        /// </summary>
        public static string GetCenterpointLocalDBPasswordFromFile(string sFile)
        {
            string sReturn = null;

            if (System.IO.File.Exists(sFile)) {
                byte[] btPassword = System.IO.File.ReadAllBytes(sFile);
                sReturn = LocalDatabaseHelper.DecryptToString(btPassword, DBPwdTypes.Centerpoint);                
            }
            return sReturn;
        }

        /// <summary>
        /// BinaryWriter.Write(byte[]) writes the bytes with no length prefix, so the whole file is
        /// the ciphertext that GetCenterpointLocalDBPasswordFromFile reads back. Any existing file
        /// is deleted first and replaced.
        /// </summary>
        public static void SaveCenterpointLocalDBPasswordToFile(string file, string password)
        {
            if (System.IO.File.Exists(file))
            {
                System.IO.File.Delete(file);
            }

            using (BinaryWriter oReportingData = new BinaryWriter(File.Open(file, FileMode.Create)))
            {
                oReportingData.Write(LocalDatabaseHelper.EncryptToByteArray(password, DBPwdTypes.Centerpoint));
                oReportingData.Flush();
                oReportingData.Close();
            }
        }
        #endregion

        #region Report Local DB Password Helpers

        public static string BuildSQLiteConnectionString(string FileName)
        {
            return LocalDatabaseHelper.BuildSQLiteConnectionString(FileName, string.Empty);
        }

        /// <summary>
        /// The password part is added only when Password is neither null nor empty. For file r.db3
        /// the result is "Data Source=r.db3; Version=3;", and with password x it also gains "
        /// Password=x;".
        /// </summary>
        public static string BuildSQLiteConnectionString(string FileName, string Password)
        {
            string sConnectionString = string.Empty;
            sConnectionString += string.Format("Data Source={0}; Version=3;", FileName);

            if (!string.IsNullOrEmpty(Password))
            {
                sConnectionString += string.Format(" Password={0};", Password);
            }

            return sConnectionString;
        }

        /// <summary>
        /// Fetches the stored bytes through the cached CPDataAccess and decrypts them with the
        /// Reports key.
        /// </summary>
        public static string GetReportLocalDBPassword(string ConnectionString)
        {
            SetupDA(ConnectionString);
            return DecryptToString(m_oDA.GetReportLocalDBPassword(), DBPwdTypes.Reports);
        }

        /// <summary>
        /// True when the HasReportLocalDBPassword procedure returns at least one row; the row's
        /// content is never read.
        /// </summary>
        public static bool HasReportLocalDBPassword(string ConnectionString)
        {
            SetupDA(ConnectionString);
            return m_oDA.HasReportLocalDBPassword();
        }

        /// <summary>
        /// Encrypts with the Reports key before the bytes reach the SetReportLocalDBPassword
        /// procedure, so GetReportLocalDBPassword can reverse what is stored.
        /// </summary>
        public static void SaveReportLocalDBPassword(string ConnectionString, string Password)
        {
            SetupDA(ConnectionString);
            m_oDA.SaveReportLocalDBPassword(EncryptToByteArray(Password, DBPwdTypes.Reports));
        }

        /// <summary>
        /// Same whole-file format as the Centerpoint file helpers, but decrypted with the Reports
        /// key; a missing file gives null.
        /// </summary>
        public static string GetReportLocalDBPasswordFromFile(string sFile)
        {
            string sReturn = null;

            if (File.Exists(sFile))
            {
                byte[] btPassword = File.ReadAllBytes(sFile);
                sReturn = LocalDatabaseHelper.DecryptToString(btPassword, DBPwdTypes.Reports);
            }
            return sReturn;
        }

        /// <summary>
        /// Replaces any existing file with the Reports-key ciphertext, written without a length
        /// prefix so GetReportLocalDBPasswordFromFile can take the whole file.
        /// </summary>
        public static void SaveReportLocalDBPasswordToFile(string sFile, string sPassword)
        {
            if (File.Exists(sFile))
            {
                File.Delete(sFile);
            }
            
            using (BinaryWriter oReportingData = new BinaryWriter(File.Open(sFile, FileMode.Create))) {
                oReportingData.Write(LocalDatabaseHelper.EncryptToByteArray(sPassword, DBPwdTypes.Reports));
                oReportingData.Flush();
                oReportingData.Close();
            }
        }

        /// <summary>
        /// True only when the directory exists and contains a file named Reporting.db3. The pattern
        /// has no wildcards, so only that one name matches. A missing directory gives false rather
        /// than an exception.
        /// </summary>
        public static bool ReportingDatabaseIsSQLite(string directory)
        {
            bool bReturn = false;
            DirectoryInfo oDir = new DirectoryInfo(directory);

            if (oDir.Exists)
            {
                FileInfo[] oFiles = oDir.GetFiles("Reporting.db3");
                bReturn = (oFiles != null && oFiles.Length > 0);
            }
            return bReturn;
        }
        #endregion

        #region SQLToAccess Database Password helpers
        /// <summary>
        /// Single-layer decryption with the SQLToAccess key for ciphertext given as bytes; the
        /// string overload below does the same for text.
        /// </summary>
        public static string DecryptSQLToAccessPassword(byte[] Password)
        {
            return LocalDatabaseHelper.DecryptToString(Password, DBPwdTypes.SQLToAccess);
        }

        public static string DecryptSQLToAccessPassword(string Password)
        {
            return LocalDatabaseHelper.DecryptToString(Password, DBPwdTypes.SQLToAccess);
        }

        /// <summary>
        /// With a key, the value is first decrypted with the caller's key, and that text is then
        /// decrypted again with the SQLToAccess key.
        /// </summary>
        public static string DecryptSQLToAccessPassword(string Password, string Key)
        {
            if (string.IsNullOrEmpty(Key))
            {
                return LocalDatabaseHelper.DecryptToString(Password, DBPwdTypes.SQLToAccess);
            }
            else return LocalDatabaseHelper.DecryptToString(LocalDatabaseHelper.DecryptToString(Password, Key), DBPwdTypes.SQLToAccess);
        }

        /// <summary>
        /// Single-layer counterpart of DecryptSQLToAccessPassword(string), using only the
        /// SQLToAccess key.
        /// </summary>
        public static string EncryptSQLToAccessPassword(string Password)
        {
            return LocalDatabaseHelper.EncryptToString(Password, DBPwdTypes.SQLToAccess);
        }

        /// <summary>
        /// With a key, the password is encrypted with the SQLToAccess key first and then with the
        /// caller's key; DecryptSQLToAccessPassword(string, string) peels them off in the opposite
        /// order.
        /// </summary>
        public static string EncryptSQLToAccessPassword(string Password, string Key)
        {
            if (string.IsNullOrEmpty(Key))
            {
                return LocalDatabaseHelper.EncryptToString(Password, DBPwdTypes.SQLToAccess);
            }
            else return LocalDatabaseHelper.EncryptToString(LocalDatabaseHelper.EncryptToString(Password, DBPwdTypes.SQLToAccess), Key);
        }

        /// <summary>
        /// Returns the Base64 property of the encrypted Data, whereas the other encrypt methods
        /// here return Text or Bytes.
        /// </summary>
        public static string EncryptSQLToAccessPasswordBase64(string Password)
        {
            return LocalDatabaseHelper.Encrypt(Password, DBPwdTypes.SQLToAccess).Base64;
        }

        /// <summary>
        /// Decrypts the stored bytes with the SQLToAccess key alone, so it pairs with the
        /// four-argument SaveSQLToAccessPasswordToDB.
        /// </summary>
        public static string GetSQLToAccessPasswordFromDB(DataProviderType type, string Connection, string DBPath)
        {
            byte[] btPassword = pGetSQLToAccessPasswordFromDB(type, Connection, DBPath);
            return LocalDatabaseHelper.DecryptToString(btPassword, DBPwdTypes.SQLToAccess);
        }

        /// <summary>
        /// Two layers: the stored bytes are decrypted with the caller's key, giving the SQLToAccess
        /// ciphertext as text, which is then decrypted with the SQLToAccess key. This reverses the
        /// five-argument save below, so both calls need the same Key.
        /// </summary>
        public static string GetSQLToAccessPasswordFromDB(DataProviderType type, string Connection, string DBPath, string Key)
        {
            byte[] btPassword = pGetSQLToAccessPasswordFromDB(type, Connection, DBPath);
            return LocalDatabaseHelper.DecryptToString(LocalDatabaseHelper.DecryptToString(btPassword, Key), DBPwdTypes.SQLToAccess);
        }

        public static void SaveSQLToAccessPasswordToDB(DataProviderType type, string Connection, string DBPath, string Password)
        {
            pSaveSQLToAccessPasswordToDB(type, Connection, DBPath, EncryptToByteArray(Password, DBPwdTypes.SQLToAccess));
        }

        /// <summary>
        /// Encrypts with the SQLToAccess key to text, then encrypts that text with the caller's key
        /// to bytes, so the caller's key forms the outer layer.
        /// </summary>
        public static void SaveSQLToAccessPasswordToDB(DataProviderType type, string Connection, string DBPath, string Password, string Key)
        {
            pSaveSQLToAccessPasswordToDB(type, Connection, DBPath, EncryptToByteArray(LocalDatabaseHelper.EncryptToString(Password, DBPwdTypes.SQLToAccess), Key));
        }
        #endregion

        #endregion

        #region Pirvate Shared Methods

        /// <summary>
        /// Builds a new CPDataAccess only when none exists or the cached one's connection string
        /// differs; the comparison is ordinal and case-sensitive. CPDataAccess holds only the
        /// string, so replacing it leaves no connection open.
        /// </summary>
        private static void SetupDA(string ConnectionString)
        {
            if (m_oDA == null || !m_oDA.ConnectionString.Equals(ConnectionString))
            {
                m_oDA = new CPDataAccess(ConnectionString);
            }
        }

        /// <summary>
        /// Returns a reversed copy of the key field for the given kind: the first stored byte
        /// becomes the last byte used. The field itself is not changed, so every call returns the
        /// same bytes. Any value outside the three kinds returns null. The explicit
        /// Reverse&lt;byte&gt; selects the LINQ Enumerable version, which yields a new sequence.
        /// </summary>
        private static byte[] GetPasswordEncKey(DBPwdTypes type)
        {
            byte[] btReturn = null;

            switch (type)
            {
                case DBPwdTypes.Reports:
                    btReturn = LocalDatabaseHelper.m_btReportPwdEncKey.Reverse<byte>().ToArray();
                    break;

                case DBPwdTypes.SQLToAccess:
                    btReturn = LocalDatabaseHelper.m_btSQLToAccessPwdEncKey.Reverse<byte>().ToArray();
                    break;
                case DBPwdTypes.Centerpoint:
                    btReturn = LocalDatabaseHelper.m_btCenterpointPwdEncKey.Reverse<byte>().ToArray();
                    break;
            }

            return btReturn;
        }

        /// <summary>
        /// Decrypt and Encrypt come in two families. Overloads taking a string key use that
        /// caller's key, and overloads taking DBPwdTypes use GetPasswordEncKey. Each call creates a
        /// new Symmetric with the Rijndael provider, so no cipher object is shared between calls.
        /// </summary>
        private static Data Decrypt(string value, string key)
        {
            Symmetric sym = new Symmetric(Symmetric.Provider.Rijndael, true);
            return sym.Decrypt(new Data(value), new Data(key));
        }

        private static Data Decrypt(byte[] value, string key)
        {
            Symmetric sym = new Symmetric(Symmetric.Provider.Rijndael, true);
            return sym.Decrypt(new Data(value), new Data(key));
        }

        /// <summary>
        /// Core of the DBPwdTypes decrypt family; the byte and string overloads below wrap their
        /// input in Data and call this one.
        /// </summary>
        private static Data Decrypt(Data value, DBPwdTypes type)
        {
            Symmetric sym = new Symmetric(Symmetric.Provider.Rijndael, true);
            return sym.Decrypt(value, new Data(LocalDatabaseHelper.GetPasswordEncKey(type)));
        }

        private static Data Decrypt(byte[] value, DBPwdTypes type)
        {
            return LocalDatabaseHelper.Decrypt(new Data(value), type);
        }

        private static Data Decrypt(string value, DBPwdTypes type)
        {
            return LocalDatabaseHelper.Decrypt(new Data(value), type);
        }

        /// <summary>
        /// The ToByteArray and ToString wrappers differ only in which view of the resulting Data
        /// they return: Bytes or Text.
        /// </summary>
        private static byte[] DecryptToByteArray(byte[] value, DBPwdTypes type)
        {
            return LocalDatabaseHelper.Decrypt(value, type).Bytes;
        }

        private static byte[] DecryptToByteArray(string value, DBPwdTypes type)
        {
            return LocalDatabaseHelper.Decrypt(value, type).Bytes;
        }

        private static string DecryptToString(byte[] value, DBPwdTypes type)
        {
            return LocalDatabaseHelper.Decrypt(value, type).Text;
        }

        private static string DecryptToString(string value, DBPwdTypes type)
        {
            return LocalDatabaseHelper.Decrypt(value, type).Text;
        }

        private static string DecryptToString(string value, string key)
        {
            return LocalDatabaseHelper.Decrypt(value, key).Text;
        }

        private static string DecryptToString(byte[] value, string key)
        {
            return LocalDatabaseHelper.Decrypt(value, key).Text;
        }

        private static Data Encrypt(string value, string key)
        {
            Symmetric sym = new Symmetric(Symmetric.Provider.Rijndael, true);
            return sym.Encrypt(new Data(value), new Data(key));
        }

        /// <summary>
        /// Core of the DBPwdTypes encrypt family and the mirror of Decrypt(Data, DBPwdTypes). The
        /// same key lookup on both sides lets each kind round-trip.
        /// </summary>
        private static Data Encrypt(Data value, DBPwdTypes type)
        {
            Symmetric sym = new Symmetric(Symmetric.Provider.Rijndael, true);
            return sym.Encrypt(value, new Data(LocalDatabaseHelper.GetPasswordEncKey(type)));
        }

        private static Data Encrypt(byte[] value, DBPwdTypes type)
        {
            return LocalDatabaseHelper.Encrypt(new Data(value), type);
        }

        private static Data Encrypt(string value, DBPwdTypes type)
        {
            return LocalDatabaseHelper.Encrypt(new Data(value), type);
        }

        private static byte[] EncryptToByteArray(byte[] value, DBPwdTypes type)
        {
            return LocalDatabaseHelper.Encrypt(value, type).Bytes;
        }

        private static byte[] EncryptToByteArray(string value, DBPwdTypes type)
        {
            return LocalDatabaseHelper.Encrypt(value, type).Bytes;
        }

        private static byte[] EncryptToByteArray(string value, string key)
        {
            return LocalDatabaseHelper.Encrypt(value, key).Bytes;
        }

        private static string EncryptToString(byte[] value, DBPwdTypes type)
        {
            return LocalDatabaseHelper.Encrypt(value, type).Text;
        }

        private static string EncryptToString(string value, DBPwdTypes type)
        {
            return LocalDatabaseHelper.Encrypt(value, type).Text;
        }

        private static string EncryptToString(string value, string key)
        {
            return LocalDatabaseHelper.Encrypt(value, key).Text;
        }

        private static byte[] pGetSQLToAccessPasswordFromDB(DataProviderType type,string Connection, string DBPath)
        {
            DBPath = DBPath.ToUpper();
            byte[] btPassword = null;

            using (var cn = DBFactory.GetConnection(type,Connection))
            {
                cn.Open();

                string sSQL = "SELECT Password FROM SQLToAccessDatabaseInfo WHERE DatabasePath = @DatabasePath";
                using (var cmd = DBFactory.GetCommand(type, sSQL, cn))
                {
                    cmd.CommandType = CommandType.Text;
                    var oParam = cmd.CreateParameter();
                    oParam.ParameterName = "@DatabasePath";
                    oParam.Value = DBPath;
                    cmd.Parameters.Add(oParam);
                    using (var dr = cmd.ExecuteReader())
                    {
                        if (dr.Read())
                        {
                            btPassword = ((byte[])dr[0]);
                        }
                    }
                }
            }

            return btPassword;
        }

        /// <summary>
        /// Inserts or updates the row for one database path. The select fetches the existing row,
        /// if any, and DataAdapter.Update then sends an update for a filled row or an insert for a
        /// new one. When several rows share the path, only the first is changed.
        /// </summary>
        private static void pSaveSQLToAccessPasswordToDB(DataProviderType type, string Connection, string DBPath, byte[] Password)
        {
            DBPath = DBPath.ToUpper();

            using (var cn = DBFactory.GetConnection(type, Connection))
            {
                cn.Open();

                string sSQL = "SELECT * From SQLToAccessDatabaseInfo WHERE DatabasePath = @DatabasePath";
                using (var cmd = DBFactory.GetCommand(type, sSQL, cn))
                {
                    cmd.CommandType = CommandType.Text;
                    var oParam = cmd.CreateParameter();
                    oParam.ParameterName = "@DatabasePath";
                    oParam.Value = DBPath;
                    cmd.Parameters.Add(oParam);
                    using (var da = DBFactory.GetDataAdapter(type, cmd))
                    {
                        DataSet ds = new DataSet();
                        DataRow dr = null;

                        // The builder must exist before Update so the adapter has generated insert
                        // and update commands; the bracket quotes wrap the names inside those
                        // commands.
                        var cb = DBFactory.GetCommandBuilder(type, da);
                        cb.QuotePrefix = "[";
                        cb.QuoteSuffix = "]";

                        // Add lets Fill create the table and its columns from the select, even
                        // though the DataSet starts empty.
                        da.MissingSchemaAction = MissingSchemaAction.Add;
                        da.Fill(ds);

                        if (ds.Tables != null && ds.Tables.Count > 0)
                        {
                            // The row count is checked twice: once to choose a new or an existing
                            // row, and again after the fields are set, so that only a new row is
                            // added to the table.
                            if (ds.Tables[0].Rows.Count == 0)
                            {
                                dr = ds.Tables[0].NewRow();
                            }
                            else
                            {
                                dr = ds.Tables[0].Rows[0];
                            }

                            dr["Password"] = Password;
                            dr["DatabasePath"] = DBPath;

                            if (ds.Tables[0].Rows.Count == 0)
                            {
                                ds.Tables[0].Rows.Add(dr);
                            }

                            da.Update(ds);
                        }                        
                    }
                }
            }
        }
        #endregion
        #endregion

        #region Enums
        /// <summary>
        /// Chooses which of the three key fields GetPasswordEncKey reverses.
        /// </summary>
        internal enum DBPwdTypes
        {
            Reports,
            SQLToAccess,
            Centerpoint
        }
        #endregion
    }

    #region Helper Classes

    /// <summary>
    /// Thin wrapper over three SQL Server stored procedures for the reporting password. It keeps
    /// only the connection string, and each method opens, uses and disposes its own SqlConnection.
    /// </summary>
    internal class CPDataAccess 
    {
        #region Member Variables
        private string m_sConnectionString = string.Empty;
        public string ConnectionString
        {
            get { return m_sConnectionString; }
        }
        #endregion

        #region Constructors
        public CPDataAccess(string ConnectionString)
        {
            m_sConnectionString = ConnectionString;
        }
        #endregion

        #region Methods

        #region Public Methods
        /// <summary>
        /// Returns column 0 of the first row from GetReportLocalDBPassword, cast to bytes, or null
        /// when the procedure returns no rows.
        /// </summary>
        public byte[] GetReportLocalDBPassword()
        {
            byte[] btPassword = null;

            using (SqlConnection cn = new SqlConnection(m_sConnectionString))
            {
                cn.Open();
                using (SqlCommand cmd = new SqlCommand("GetReportLocalDBPassword", cn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        if (dr.Read())
                        {
                            btPassword = ((byte[])dr[0]);
                        }
                    }
                }
            }

            return btPassword;
        }

        public bool HasReportLocalDBPassword()
        {
            bool bReturn = false;

            using (SqlConnection cn = new SqlConnection(m_sConnectionString))
            {
                cn.Open();
                using (SqlCommand cmd = new SqlCommand("HasReportLocalDBPassword", cn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        if(dr.Read())
                        {
                            bReturn = true;
                        }
                    }
                }
            }
            return bReturn;
        }

        public void SaveReportLocalDBPassword(byte[] password)
        {
            using (SqlConnection cn = new SqlConnection(m_sConnectionString))
            {
                cn.Open();
                using (SqlCommand cmd = new SqlCommand("SetReportLocalDBPassword", cn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@Password", password);
                    cmd.ExecuteNonQuery();
                }                    
            }
        }

        #endregion
        #endregion
    }

    #endregion
}
