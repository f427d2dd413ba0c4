using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.OleDb;
using System.Data.SQLite;
using System.IO;
using System.Reflection;
using ZALDETIA.LocalDataAccess;
using WeltaRia.WebCommon.Encryption;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Opens legacy local databases: .mdb files through OLE DB (Jet) and .db3 files through SQLite,
    /// with the SQLite password read from a local database.
    /// </summary>
    public class SQLToAccessHelper
    {

        public const string SQLITE_DB_NAME_ADDITION = "sqlite";
        public const string CENTERPOINT2_DB_NAME = "centerpoint2";

        #region SqlToAccessConnection

        //Dictionary of all connections by local database Path
        private static Dictionary<string, IDbConnection> m_DicSQLToAccessConnections;

        public static IDbConnection GetSQLToAccessDBConnection(string DatabasePath)
        {
            return SQLToAccessHelper.GetSQLToAccessDBConnection(DatabasePath, string.Empty);
        }

        /// <summary>
        /// Get a SQLToAccess DataBase Connection Object
        /// </summary>
        /// <param name="DatabasePath">The path of the DataBase</param>
        /// <param name="PasswordAccessKey">The Access Key that was in the config io wrote out by testharness/rpparser</param>
        /// <returns></returns>
        public static IDbConnection GetSQLToAccessDBConnection(string DatabasePath, string PasswordAccessKey)
        {
            return SQLToAccessHelper.GetSQLToAccessDBConnection(DatabasePath, string.Empty, string.Empty, PasswordAccessKey);
        }
        /// <summary>
        /// Get a SQLToAccess DataBase Connection Object
        /// </summary>
        /// <param name="sqlToAccessDbRelativePath">The Relative Path of the DataBase</param>
        /// <param name="rootlocalDbPath">The root path of the database</param>
        /// <param name="rootSqlToAccessDbPath">The root path of the database commonly used during testing/development</param>
        /// <param name="sqlToAccessPasswordAccessKey">The Access Key that was in the config io wrote out by testharness/rpparser</param>
        /// <returns></returns>
        public static IDbConnection GetSQLToAccessDBConnection(string sqlToAccessDbRelativePath, string rootlocalDbPath, string rootSqlToAccessDbPath, string sqlToAccessPasswordAccessKey)
        {
            IDbConnection dbConn = null;
            SQLToAccessDatabaseTypes sqlToAccessDatabaseType = SQLToAccessDatabaseTypes.Unknown;

            if (m_DicSQLToAccessConnections == null)
            {
                m_DicSQLToAccessConnections = new Dictionary<string, IDbConnection>();
            }
            

            //Fix up null values
            if (sqlToAccessDbRelativePath == null) sqlToAccessDbRelativePath = string.Empty;
            if (sqlToAccessPasswordAccessKey == null) sqlToAccessPasswordAccessKey = string.Empty;
            // Cache key is the trimmed relative path and trimmed access key joined by "::", so
            // "a.db3" with key "k" becomes "a.db3::k".
            string sKey = sqlToAccessDbRelativePath.Trim() + "::" + sqlToAccessPasswordAccessKey.Trim();
            // if this database connection already exists, return it
            if (m_DicSQLToAccessConnections.ContainsKey(sKey))
            {
                // A cached connection is handed back as is, shared by every caller asking for the
                // same path and key.
                return m_DicSQLToAccessConnections[sKey];
            }

            string currentPath;
            // With no root given, the directory of the application executable is used, which may
            // be an empty string if none is found.
            if (rootlocalDbPath == null || rootlocalDbPath.Length == 0)
            {
                currentPath = GetApplicationPath();
            }
            else
            {
                currentPath = rootlocalDbPath;
            }

            if (string.IsNullOrEmpty(rootSqlToAccessDbPath))
            {
                rootSqlToAccessDbPath = currentPath;
            }

            string sFullSqlToAccessPath;
            // Leading backslashes are stripped because Path.Combine drops the root entirely when
            // the second part is rooted.
            sFullSqlToAccessPath = System.IO.Path.Combine(rootSqlToAccessDbPath, sqlToAccessDbRelativePath.Trim().TrimStart(new char[] { '\\' }));

            if (File.Exists(sFullSqlToAccessPath))
            {
                // The type comes only from the relative path's extension, compared
                // case-sensitively; any other extension leaves Unknown, no case matches and null
                // is returned even though the file exists.
                if (sqlToAccessDbRelativePath.EndsWith(".mdb"))
                {
                    sqlToAccessDatabaseType = SQLToAccessDatabaseTypes.Access;
                }
                else if (sqlToAccessDbRelativePath.EndsWith(".db3"))
                {
                    sqlToAccessDatabaseType = SQLToAccessDatabaseTypes.SqlLite;
                }
                string sDatabaseEncryptionPassword;

                switch (sqlToAccessDatabaseType)
                {
                    // Create the connection using the remote path...
                    case SQLToAccessDatabaseTypes.Access:
                        dbConn = new OleDbConnection($"Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password=DATABASE_PASSWORD_PLACEHOLDER;Data Source={sFullSqlToAccessPath};");
                        break;
                    case SQLToAccessDatabaseTypes.SqlLite:
                        string sLocalDbPath;

                        // centerpoint.sdf is preferred when present; otherwise centerpoint.mdb is
                        // assumed without checking that it exists.
                        if (File.Exists(System.IO.Path.Combine(currentPath, "centerpoint.sdf")))
                        {
                            sLocalDbPath = System.IO.Path.Combine(currentPath, "centerpoint.sdf");
                        }
                        else
                        {
                            sLocalDbPath = System.IO.Path.Combine(currentPath, "centerpoint.mdb");
                        }

                        //Retrive Password via Encrypted Key
                        if (!sqlToAccessDbRelativePath.StartsWith("\\")) sqlToAccessDbRelativePath = "\\" + sqlToAccessDbRelativePath;
                        // The helper stands in the autoloader library: it reads the password from the local database through its connection.
                        DataProviderType localDbType = DBFactory.GetDataProviderType(sLocalDbPath);
                        sDatabaseEncryptionPassword = ZALDETIA.AutoloaderLib.LocalDatabaseHelper.GetSQLToAccessPasswordFromDB((ZALDETIA.AutoloaderLib.DataProviderType)(int)localDbType, DBFactory.GetConnectionString(localDbType, sLocalDbPath, DBFactory.GetPassword(localDbType, sLocalDbPath)), sqlToAccessDbRelativePath, sqlToAccessPasswordAccessKey);
                        dbConn = new SQLiteConnection(ZALDETIA.AutoloaderLib.LocalDatabaseHelper.BuildSQLiteConnectionString(sFullSqlToAccessPath, sDatabaseEncryptionPassword), true);
                        break;
                }

                return dbConn;
            }
            else
            {
                // A missing database file yields null rather than an exception, so callers must
                // check the result.
                return null;
            }
        }

        /// <summary>
        /// Converts the SQLToAccessDatabaseTypes that this form uses to DataProviderType of the LocalDataAccess.DBFactory
        /// </summary>
        /// <param name="type"></param>
        /// <returns></returns>
        public static DataProviderType ConvertToDataProviderType(SQLToAccessDatabaseTypes type)
        {
            // Unknown falls through the switch and is treated as OleDb.
            switch (type)
            {
                case SQLToAccessDatabaseTypes.Access:
                    return DataProviderType.OleDb;
                case SQLToAccessDatabaseTypes.SqlLite:
                    return DataProviderType.SQLite;
            }

            //We should never actually get here.... but just in case
            return DataProviderType.OleDb;
        }

        #endregion

        #region DataAccess methods

        public static DataProviderType GetSqlToAccesDataProviderType(IDbConnection dbConn)
        {
            return DBFactory.GetDataProviderTypeFromConnection(dbConn);
        }
        public static DbCommand GetSqlToAccesDbCommand(string cmdText, IDbConnection conn)
        {
            return DBFactory.GetCommand(cmdText, conn);
        }
        public static DbCommand GetSqlToAccesDbCommand(string cmdText, IDbConnection connection, IDbTransaction transaction)
        {
            return DBFactory.GetCommand(cmdText, connection, transaction);
        }
        public static DbDataAdapter GetSqlToAccesDataAdapter(IDbCommand cmd)
        {
            return DBFactory.GetDataAdapter(cmd);
        }

        public static void AddParameterToCommandWithValue(IDbCommand command, string parameterName, object value)
        {
            DBFactory.AddParameterToCommandWithValue(command, parameterName, value);
        }
        #endregion

        /// <summary>
        /// Updates the local database file name and extension for SqlToAccess relative path if it's missing the extension.
        /// </summary>
        /// <param name="sqlToAccessDbRelativePath">The SQL To Access database relative path.</param>
        /// <param name="sqlToAccessDatabasePath">The SQL To Access database path.</param>
        /// <returns></returns>
        public static string UpdateFileNameAndExtensionForSqlToAccessRelativePath(string sqlToAccessDbRelativePath, string sqlToAccessDatabasePath)
        {
            // Any existing extension is kept untouched, even one other than .mdb or .db3.
            if (Path.HasExtension(sqlToAccessDbRelativePath)) return sqlToAccessDbRelativePath;

            // Probe order matters: "name.db3" wins over "namesqlite.db3", and .mdb is the fallback
            // returned without checking the file.
            if (File.Exists(sqlToAccessDatabasePath + @"\" + sqlToAccessDbRelativePath + "." + "db3")) return sqlToAccessDbRelativePath + "." + "db3";
            if (File.Exists(sqlToAccessDatabasePath + @"\" + sqlToAccessDbRelativePath + SQLToAccessHelper.SQLITE_DB_NAME_ADDITION + "." + "db3")) return sqlToAccessDbRelativePath + SQLToAccessHelper.SQLITE_DB_NAME_ADDITION + "." + "db3";
            return sqlToAccessDbRelativePath + "." + "mdb";
        }

        

        #region Private Utility methods

        /// <summary>
        /// Searches every subfolder of the assembly's folder for ParadigmPlus.exe, then only the
        /// top folder for PKTestHarness.exe; returns the first hit's directory or an empty string.
        /// </summary>
        private static string GetApplicationPath()
        {
            DirectoryInfo pkdir = new FileInfo(Assembly.GetExecutingAssembly().Location).Directory;
            FileInfo[] files = pkdir.GetFiles("ParadigmPlus.exe", SearchOption.AllDirectories);
            string appDir = string.Empty;
            if (files == null || files.Length == 0)
                files = pkdir.GetFiles("PKTestHarness.exe");
            if (files != null && files.Length > 0)
                appDir = files[0].DirectoryName;
            return appDir;
        }

        #endregion
    }
}
