/*
 * Creates provider-specific ADO.NET objects, chosen by DataProviderType, for three kinds of
 * database file: Jet .mdb files through OLE DB, SQLite .db3 files and SQL Server Compact .sdf
 * files. Callers usually map a file name to a provider, get its password and connection string,
 * then request connections, commands, adapters, builders and parameters as the shared Db* base
 * types so the rest of the code stays provider-neutral. Other helpers build provider-specific SQL
 * literals for dates and GUIDs, convert values read back from the database, list user tables and
 * compact a database file in place. The class keeps no state, and every member is static.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Data.SqlServerCe;
using System.IO;
using System.Data.SQLite;
using System.Data.Common;
using Microsoft.Win32;
using System.Runtime.InteropServices.ComTypes;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// Each factory method switches on the provider. A value outside the three handled cases
    /// returns null unless a method says otherwise, so callers must check the result.
    /// </summary>
    public class DBFactory
    {
        /// <summary>
        /// Returns an unopened connection with no connection string. The caller must set
        /// ConnectionString before calling Open.
        /// </summary>
        public static DbConnection GetConnection(DataProviderType providerType)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbConnection();
                case DataProviderType.SQLite:
                    return new SQLiteConnection();
                case DataProviderType.SQLCE:
                    return new SqlCeConnection();
                default:
                    return null;
            }
        }

        /// <summary>
        /// The string goes to the provider's constructor unchanged. GetConnectionString builds one
        /// in the format each provider expects.
        /// </summary>
        public static DbConnection GetConnection(DataProviderType providerType, string conn)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbConnection(conn);
                case DataProviderType.SQLite:
                    return new SQLiteConnection(conn);
                case DataProviderType.SQLCE:
                    return new SqlCeConnection(conn);
                default:
                    return null;
            }
        }

        /// <summary>
        /// The returned command has no text and no connection, so both must be assigned before it
        /// runs.
        /// </summary>
        public static DbCommand GetCommand(DataProviderType providerType)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbCommand();
                case DataProviderType.SQLite:
                    return new SQLiteCommand();
                case DataProviderType.SQLCE:
                    return new SqlCeCommand();
                default:
                    return null;
            }
        }

        /// <summary>
        /// conn is cast to the concrete connection class of the same provider. Passing a SQLite
        /// connection with DataProviderType.OleDb, for example, throws InvalidCastException, while
        /// a null connection passes through the cast.
        /// </summary>
        public static DbCommand GetCommand(DataProviderType providerType, string sSQL, IDbConnection conn)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbCommand(sSQL, (OleDbConnection)conn);
                case DataProviderType.SQLite:
                    return new SQLiteCommand(sSQL, (SQLiteConnection)conn);
                case DataProviderType.SQLCE:
                    return new SqlCeCommand(sSQL, (SqlCeConnection)conn);
                default:
                    return null;
            }
        }

        /// <summary>
        /// Use this overload when the command must join an open transaction. trans is cast like
        /// conn, so both must come from the same provider as providerType.
        /// </summary>
        public static DbCommand GetCommand(DataProviderType providerType, string sSQL, IDbConnection conn, IDbTransaction trans)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbCommand(sSQL, (OleDbConnection)conn, (OleDbTransaction)trans);
                case DataProviderType.SQLite:
                    return new SQLiteCommand(sSQL, (SQLiteConnection)conn, (SQLiteTransaction)trans);
                case DataProviderType.SQLCE:
                    return new SqlCeCommand(sSQL, (SqlCeConnection)conn, (SqlCeTransaction)trans);
                default:
                    return null;
            }
        }

        /// <summary>
        /// Returns an adapter with no commands; its SelectCommand must be set before Fill.
        /// </summary>
        public static DbDataAdapter GetDataAdapter(DataProviderType providerType)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbDataAdapter();
                case DataProviderType.SQLite:
                    return new SQLiteDataAdapter();
                case DataProviderType.SQLCE:
                    return new SqlCeDataAdapter();
                default:
                    return null;
            }
        }

        /// <summary>
        /// comm becomes the adapter's select command, and its concrete type must match
        /// providerType.
        /// </summary>
        public static DbDataAdapter GetDataAdapter(DataProviderType providerType, IDbCommand comm)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbDataAdapter((OleDbCommand)comm);
                case DataProviderType.SQLite:
                    return new SQLiteDataAdapter((SQLiteCommand)comm);
                case DataProviderType.SQLCE:
                    return new SqlCeDataAdapter((SqlCeCommand)comm);
                default:
                    return null;
            }
        }

        /// <summary>
        /// The adapter builds its own select command from sSQL on conn, with no transaction
        /// attached.
        /// </summary>
        public static DbDataAdapter GetDataAdapter(DataProviderType providerType, string sSQL, IDbConnection conn)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbDataAdapter(sSQL, (OleDbConnection)conn);
                case DataProviderType.SQLite:
                    return new SQLiteDataAdapter(sSQL, (SQLiteConnection)conn);
                case DataProviderType.SQLCE:
                    return new SqlCeDataAdapter(sSQL, (SqlCeConnection)conn);
                default:
                    return null;
            }
        }

        /// <summary>
        /// Like the three-argument overload, but the select command is enlisted in trans.
        /// </summary>
        public static DbDataAdapter GetDataAdapter(DataProviderType providerType, string sSQL, IDbConnection conn, IDbTransaction trans)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    // The adapter constructors take no transaction, so a command carrying the
                    // transaction is built first and handed to the adapter as its select command.
                    // Each case mirrors the four-argument GetCommand.
                    OleDbCommand oleDbCmd = new OleDbCommand(sSQL, (OleDbConnection)conn, (OleDbTransaction)trans);
                    return new OleDbDataAdapter(oleDbCmd);
                case DataProviderType.SQLite:
                    SQLiteCommand sqLiteCmd = new SQLiteCommand(sSQL, (SQLiteConnection)conn, (SQLiteTransaction)trans);
                    return new SQLiteDataAdapter(sqLiteCmd);
                case DataProviderType.SQLCE:
                    SqlCeCommand sqlceCmd = new SqlCeCommand(sSQL, (SqlCeConnection)conn, (SqlCeTransaction)trans);
                    return new SqlCeDataAdapter(sqlceCmd);
                default:
                    return null;
            }
        }

        /// <summary>
        /// Returns a builder with no adapter. It cannot generate insert, update or delete commands
        /// until a DataAdapter is assigned.
        /// </summary>
        public static DbCommandBuilder GetCommandBuilder(DataProviderType providerType)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbCommandBuilder();
                case DataProviderType.SQLite:
                    return new SQLiteCommandBuilder();
                case DataProviderType.SQLCE:
                    return new SqlCeCommandBuilder();
                default:
                    return null;
            }
        }

        /// <summary>
        /// The builder derives insert, update and delete commands for adapter from its select
        /// command. The adapter's concrete type must match providerType.
        /// </summary>
        public static DbCommandBuilder GetCommandBuilder(DataProviderType providerType, IDbDataAdapter adapter)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbCommandBuilder((OleDbDataAdapter)adapter);
                case DataProviderType.SQLite:
                    return new SQLiteCommandBuilder((SQLiteDataAdapter)adapter);
                case DataProviderType.SQLCE:
                    return new SqlCeCommandBuilder((SqlCeDataAdapter)adapter);
                default:
                    return null;
            }

        }

        /// <summary>
        /// Picks the provider from the file extension, ignoring case, so "Data.DB3" gives SQLite.
        /// Any other extension, including none, falls back to SQLCE instead of failing.
        /// </summary>
        public static DataProviderType GetDataProviderType(string fileName)
        {
            string ext = Path.GetExtension(fileName);

            switch (ext.ToLower())
            {
                case ".sdf":
                    return DataProviderType.SQLCE;
                case ".db3":
                    return DataProviderType.SQLite;
                case ".mdb":
                    return DataProviderType.OleDb;
                default:
                    return DataProviderType.SQLCE;
            }
        }

        /// <summary>
        /// Returns the bare extension, for example "sdf" for SQLCE.
        /// </summary>
        public static string GetDbFileExtension(DataProviderType providerType)
        {
            return DBFactory.GetDbFileExtension(providerType, false);
        }

        /// <summary>
        /// For example, (SQLite, true) gives ".db3" and (SQLite, false) gives "db3".
        /// </summary>
        public static string GetDbFileExtension(DataProviderType providerType, bool AddPeriod)
        {
            string ext = null;

            switch (providerType)
            {
                case DataProviderType.OleDb:
                    ext = "mdb";
                    break;
                case DataProviderType.SQLite:
                    ext = "db3";
                    break;
                case DataProviderType.SQLCE:
                    ext = "sdf";
                    break;
            }

            // For an unrecognized provider ext stays null, and null is returned whatever AddPeriod
            // is.
            if (!string.IsNullOrEmpty(ext))
            {
                if (AddPeriod)
                {
                    ext = "." + ext;
                }
            }

            return ext;
        }

        /// <summary>
        /// A null password and an empty password both produce the password-free form. Path and
        /// password are pasted into the string as given. Example: (SQLite, "a.db3", "") returns
        /// "Data Source=a.db3;Version=3;New=True;Compress=True;".
        /// </summary>
        public static string GetConnectionString(DataProviderType providerType, string Path, string dbPassword)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    if(dbPassword != null && dbPassword.Length > 0)
                        return "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password=" + dbPassword + ";Data Source=" + Path + ";";
                    else
                        return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Path + ";";
                case DataProviderType.SQLite:
                    if (dbPassword != null && dbPassword.Length > 0)
                        return "Data Source=" + Path + ";Version=3;New=True;Compress=True;Password=" + dbPassword + ";";
                    else
                        return "Data Source=" + Path + ";Version=3;New=True;Compress=True;";
                case DataProviderType.SQLCE:
                    // With a password, SQL CE is also told to encrypt the database and to open it
                    // in read-write mode.
                    if (dbPassword != null && dbPassword.Length > 0)
                        return "Data Source=" + Path + ";Encrypt Database=True;Password=" + dbPassword + ";File Mode=read write;Persist Security Info=False;max database size=4091;";
                    else
                        return "Data Source=" + Path + ";Persist Security Info=False;max database size=4091;";
                default:
                    return null;
            }
        }

        /// <summary>
        /// Returns an empty parameter. The caller sets its name, type and value.
        /// </summary>
        public static DbParameter GetParameter(DataProviderType providerType)
        {
            switch (providerType)
            {  
                case DataProviderType.OleDb:
                    return new OleDbParameter();
                case DataProviderType.SQLite:
                    return new SQLiteParameter();
                case DataProviderType.SQLCE:
                    return new SqlCeParameter();
                default:
                    return null;
            }
        }

        /// <summary>
        /// The parameter's type is left for the provider to infer from Value.
        /// </summary>
        public static DbParameter GetParameter(DataProviderType providerType, string Name, object Value)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbParameter(Name, Value);
                case DataProviderType.SQLite:
                    return new SQLiteParameter(Name, Value);
                case DataProviderType.SQLCE:
                    return new SqlCeParameter(Name, Value);
                default:
                    return null;
            }
        }

        /// <summary>
        /// Type is a CLR type mapped to the provider's own type enum: OLE DB uses TranslateType and
        /// SQLite uses TranslateSQLiteType. Both throw for CLR types they don't list. Value is then
        /// set through the object initializer.
        /// </summary>
        public static IDbDataParameter GetParameter(DataProviderType providerType, string Name, Type Type, object Value)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbParameter(Name, TranslateType(Type)) { Value = Value };
                case DataProviderType.SQLite:
                    return new SQLiteParameter (Name, TranslateSQLiteType(Type)) { Value = Value };
                case DataProviderType.SQLCE:
                    return new SqlCeParameter(Name, TranslateType(Type)) { Value = Value };
                default:
                    return null;
            }
        }

        #region Translate type
        /// <summary>
        /// Matches by exact Type equality, so a nullable type such as int? is not matched and
        /// reaches the exception, as does float. byte[] maps to LongVarBinary and a single byte to
        /// UnsignedTinyInt.
        /// </summary>
        private static OleDbType TranslateType(Type type)
        {
            OleDbType newType = OleDbType.IUnknown;
            if (type == typeof(string))
            {
                newType = OleDbType.VarChar;
            }
            else if (type == typeof(double))
            {
                newType = OleDbType.Double;
            }
            else if (type == typeof(Guid))
            {
                newType = OleDbType.Guid;
            }
            else if (type == typeof(Int32))
            {
                newType = OleDbType.Integer;
            }
            else if (type == typeof(int))
            {
                newType = OleDbType.Integer;
            }
            else if (type == typeof(Int16))
            {
                newType = OleDbType.SmallInt;
            }
            else if (type == typeof(Int64))
            {
                newType = OleDbType.BigInt;
            }
            else if (type == typeof(DateTime))
            {
                newType = OleDbType.Date;
            }
            else if (type == typeof(System.Byte[]))
            {
                newType = OleDbType.LongVarBinary;
            }
            else if (type == typeof(bool))
            {
                newType = OleDbType.Boolean;
            }
            else if (type == typeof(Boolean))
            {
                newType = OleDbType.Boolean;
            }
            else if (type == typeof(System.Byte))
            {
                newType = OleDbType.UnsignedTinyInt;
            }
            else if (type == typeof(decimal))
            {
                newType = OleDbType.Decimal;
            }
            else
            {
                throw new Exception("ERROR - unhandled type. " + type.ToString());
            }
            return newType;
        }

        /// <summary>
        /// Guid maps to DbType.String, so GUIDs are stored as text in SQLite, and GetGUID reads
        /// them back by parsing. DateTime maps to DbType.Date. An unlisted type throws, as in
        /// TranslateType.
        /// </summary>
        private static DbType TranslateSQLiteType(Type type)
        {
            DbType newType = DbType.Object;
            if (type == typeof(string))
            {
                newType = DbType.String;
            }
            else if (type == typeof(double))
            {
                newType = DbType.Double;
            }
            else if (type == typeof(Guid))
            {
                newType = DbType.String;
            }
            else if (type == typeof(Int32))
            {
                newType = DbType.Int32;
            }
            else if (type == typeof(int))
            {
                newType = DbType.Int32;
            }
            else if (type == typeof(Int16))
            {
                newType = DbType.Int16;
            }
            else if (type == typeof(Int64))
            {
                newType = DbType.Int64;
            }
            else if (type == typeof(DateTime))
            {
                newType = DbType.Date;
            }
            else if (type == typeof(System.Byte[]))
            {
                newType = DbType.Binary;
            }
            else if (type == typeof(bool))
            {
                newType = DbType.Boolean;
            }
            else if (type == typeof(Boolean))
            {
                newType = DbType.Boolean;
            }
            else if (type == typeof(System.Byte))
            {
                newType = DbType.Byte;
            }
            else if (type == typeof(decimal))
            {
                newType = DbType.Decimal;
            }
            else
            {
                throw new Exception("ERROR - unhandled type. " + type.ToString());
            }
            return newType;
        }
        #endregion

        #region FormatGuid
        /// <summary>
        /// Turns GUID text into a literal for embedding in SQL. Example: "abc" becomes "{guid
        /// {abc}}" for OLE DB and "'abc'" for SQLite or SQLCE. An unknown provider returns an empty
        /// string, not null.
        /// </summary>
        public static string FormatGuid(DataProviderType providerType, string Guid)
        {
            string formattedGuid = string.Empty;
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    formattedGuid = "{guid {" + Guid + "}}";
                    break;
                case DataProviderType.SQLite:
                    formattedGuid = "'" + Guid + "'";
                    break;
                case DataProviderType.SQLCE:
                    formattedGuid = "'" + Guid + "'";
                    break;
                default:
                    break;
            }
            return formattedGuid;
        }
        #endregion

        /// <summary>
        /// Only OLE DB yields a parameter; SQLite, SQLCE and any other provider return null. The
        /// OleDbType argument sets the parameter's type, not its value.
        /// </summary>
        public static IDbDataParameter GetParameter(DataProviderType providerType, string Name, System.Data.OleDb.OleDbType Value)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbParameter(Name, Value);
                case DataProviderType.SQLite:
                    return null;
                default:
                    return null;
            }
        }

        /// <summary>
        /// Works like GetCommandBuilder with an adapter, except that any provider other than OLE DB
        /// or SQLCE gets a SQLite builder instead of null. A non-SQLite adapter then fails the
        /// cast.
        /// </summary>
        public static DbCommandBuilder BuildCommand(DataProviderType providerType, IDbDataAdapter DataAdapter)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbCommandBuilder((OleDbDataAdapter)DataAdapter);
                case DataProviderType.SQLCE:
                    return new SqlCeCommandBuilder((SqlCeDataAdapter)DataAdapter);
                default:
                    return new SQLiteCommandBuilder((SQLiteDataAdapter)DataAdapter);
            }
        }

        /// <summary>
        /// OLE DB and SQLCE cast directly, so GUID must already be a boxed Guid or
        /// InvalidCastException is thrown. Other providers parse GUID.ToString(), which fits SQLite
        /// storing GUIDs as text (see TranslateSQLiteType). A null GUID throws on that path.
        /// </summary>
        public static Guid GetGUID(DataProviderType providerType, object GUID)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return (Guid)GUID;
                case DataProviderType.SQLCE:
                    return (Guid)GUID;
                default:
                    return new Guid(GUID.ToString());
            }
        }

        /// <summary>
        /// OLE DB and SQLCE unbox, so num must be exactly a boxed Int32. A boxed long, for example,
        /// throws. Other providers use Convert.ToInt32, which accepts any convertible value, such
        /// as a long within range.
        /// </summary>
        public static int Getint(DataProviderType providerType, object num)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return (int)num;
                case DataProviderType.SQLCE:
                    return (int)num;
                default:
                    return Convert.ToInt32(num);
            }
        }

        /// <summary>
        /// The date text is used as given, so its format must suit the database. For date text d
        /// the result is #d# for OLE DB and 'd' for SQLite and SQLCE.
        /// </summary>
        public static string GetDateSyntax(DataProviderType providerType, string date)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return "#" + date + "#";
                case DataProviderType.SQLite:
                    return "'" + date + "'";
                case DataProviderType.SQLCE:
                    return "'" + date + "'";
                default:
                    return null;
            }
        }

        /// <summary>
        /// Same as FormatGuid but takes a Guid. Guid.ToString() gives the hyphenated form without
        /// braces, which OLE DB then wraps in {guid {...}}. Unlike FormatGuid, an unknown provider
        /// returns null here.
        /// </summary>
        public static string GetGuidSyntax(DataProviderType providerType, Guid Guid)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return "{guid {" + Guid.ToString() + "}}";
                case DataProviderType.SQLite:
                    return "'" + Guid.ToString() + "'";
                case DataProviderType.SQLCE:
                    return "'" + Guid.ToString() + "'";
                default:
                    return null;
            }
        }

        /// <summary>
        /// Returns the database password to put into GetConnectionString. Unknown providers and
        /// most SQLite files get an empty string, which produces the password-free connection
        /// string.
        /// </summary>
        public static string GetPassword(DataProviderType providerType, string databaseLocation)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return "DB_PASSWORD_PLACEHOLDER";
                case DataProviderType.SQLCE:
                    // The password is read from a sidecar file beside the database with the same
                    // base name and a ".dat" extension. For example, folder\x.sdf reads
                    // folder\x.dat.
                    return LocalDatabaseHelper.GetCenterpointLocalDBPasswordFromFile(Path.GetDirectoryName(databaseLocation) + "\\" + Path.GetFileNameWithoutExtension(databaseLocation) + ".dat"); 
                case DataProviderType.SQLite:
                    // The location is lower-cased before the substring test, so the match ignores
                    // case.
                    if (databaseLocation.ToLower().Contains("paradigmpluscatalogconfig"))
                    {
                        return "DB_PASSWORD_PLACEHOLDER";
                    }
                    else
                    {
                        return string.Empty;
                    }
                default:
                    return string.Empty;
            }
        }



        /// <summary>
        /// Returns one row per user table, but the columns differ by provider because each uses its
        /// own schema source.
        /// </summary>
        public static DataTable GetSchema(DataProviderType providerType, string conn)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return GetAccessSchema(conn);
                case DataProviderType.SQLCE:
                    return GetSQLCESchema(conn);
                case DataProviderType.SQLite:
                    return GetSQLiteSchema(conn);
                default:
                    return null;
            }
        }

        /// <summary>
        /// Passing empty passwords means SQLCE reads the password from the sidecar file and keeps
        /// it unchanged.
        /// </summary>
        public static void CompactDatabase(DataProviderType providerType, string DatabaseFullPath, out string compactErrorMessage)
        {
            CompactDatabase(providerType, DatabaseFullPath, string.Empty, string.Empty, out compactErrorMessage);
        }
        
        public static void CompactDatabase(DataProviderType providerType, string DatabaseFullPath, string currentPassword, string newPassword, out string compactErrorMessage)
        {
            // Cleared first so that providers not handled below still set the out parameter.
            compactErrorMessage = string.Empty;

            // SQLite and unknown providers do nothing here, and the message stays empty.
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    CompactJETDatabase(DatabaseFullPath, out compactErrorMessage);
                    break;
                case DataProviderType.SQLCE:
                    // newPassword is passed before currentPassword, matching the order of the
                    // private method's parameters.
                    CompactSQLCEDatabase(DatabaseFullPath, newPassword, currentPassword, out compactErrorMessage);
                    break;
            }
        }

        #region Centerpoint specific path functions

        /// <summary>
        /// Compacts into a temporary file in the same folder, then replaces the original with it.
        /// Passing a new password also changes the password. There is no try/catch, so engine and
        /// file errors reach the caller. compactErrorMessage is set only to a success text.
        /// </summary>
        private static void CompactSQLCEDatabase(string DatabaseFullPath, string newPassword, string currentPassword, out string compactErrorMessage)
        {
            compactErrorMessage = string.Empty;

            string cpPassword = string.Empty;

            // With no current password supplied, it is read from the sidecar .dat file through
            // GetPassword.
            if(string.IsNullOrEmpty(currentPassword))
            {
                cpPassword = GetPassword(DataProviderType.SQLCE, DatabaseFullPath);
            }
            else
            {
                cpPassword = currentPassword;
            }

            string oriconn = GetConnectionString(DataProviderType.SQLCE, DatabaseFullPath, cpPassword);

            SqlCeEngine ceEng = new SqlCeEngine(oriconn);

            string dir = Path.GetDirectoryName(DatabaseFullPath);
            // The temporary copy always has this fixed name in the database's own folder.
            string databaseCompact = dir + "\\tempdatabase.sdf";

            // Removes a copy left over from an earlier run before compacting writes a new one.
            if (File.Exists(databaseCompact))
            {
                File.Delete(databaseCompact);
            }

            string newCompactconn;

            // Keeping cpPassword leaves the password as it was. A new password makes the compacted
            // copy carry it, and that is how a password change is done.
            if (string.IsNullOrEmpty(newPassword))
            {
                newCompactconn = GetConnectionString(DataProviderType.SQLCE, databaseCompact, cpPassword);
            }
            else
            {
                newCompactconn = GetConnectionString(DataProviderType.SQLCE, databaseCompact, newPassword);
            }

            // Compact writes the rebuilt database to the Data Source of newCompactconn. The
            // original is deleted only after this returns, so a failure here leaves the original
            // in place.
            ceEng.Compact(newCompactconn);

            // Delete then Move swaps the compacted copy in under the original path and name.
            File.Delete(DatabaseFullPath);

            File.Move(databaseCompact, DatabaseFullPath);

            // The message reports a password change when one was requested, and otherwise a plain
            // compaction.
            if (string.IsNullOrEmpty(newPassword))
            {
                compactErrorMessage = "Successfully compacted database " + Path.GetFileName(DatabaseFullPath);
            }
            else
            {
                compactErrorMessage = "Successfully updated password on " + Path.GetFileName(DatabaseFullPath);
            }
        }

        /// <summary>
        /// Late-binds the JRO JetEngine COM object by its ProgID and calls CompactDatabase with a
        /// source and a destination connection string, then swaps the repaired copy in. Unlike the
        /// SQLCE path, any exception is caught and reported through compactErrorMessage instead of
        /// being thrown.
        /// </summary>
        private static void CompactJETDatabase(string DatabaseFullPath, out string compactErrorMessage)
        {
            try
            {
                Type tDAO = Type.GetTypeFromProgID("JRO.JetEngine");
                object jroEngine = Activator.CreateInstance(tDAO);
                object[] jroArr = new object[2];

                // Both strings use a fixed password written into the code; the passwords given to
                // CompactDatabase are not used on this path.
                string mainConn = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password=DB_PASSWORD_PLACEHOLDER;Data Source=" + DatabaseFullPath + ";Jet OLEDB:Engine Type=5;";
                string repairConn = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password=DB_PASSWORD_PLACEHOLDER;Data Source=" + Path.GetDirectoryName(DatabaseFullPath) + @"\RepairedCenterPoint.mdb;Jet OLEDB:Engine Type=5;";

                jroArr[0] = mainConn;
                jroArr[1] = repairConn;

                // InvokeMember calls the COM method by name with jroArr as its two arguments,
                // source first and destination second.
                tDAO.InvokeMember("CompactDatabase", System.Reflection.BindingFlags.InvokeMethod, null, jroEngine, jroArr);

                // The original is deleted only after compaction succeeds. The repaired file then
                // takes its path.
                File.Delete(DatabaseFullPath);

                File.Move(Path.GetDirectoryName(DatabaseFullPath) + @"\RepairedCenterPoint.mdb", DatabaseFullPath);

                compactErrorMessage = "Successfully compacted and repaired the CenterPoint database";
            }
            catch(Exception ex)
            {
                // The message carries the exception text, its stack trace and any inner exception
                // message, so callers can tell failure from success by its wording.
                compactErrorMessage = "Failed to compact and repair Centerpoint database before update: " + ex.Message + Environment.NewLine + ex.StackTrace + Environment.NewLine + (ex.InnerException != null ? ex.InnerException.Message : string.Empty);
            }
        }
        #endregion

        #region Access & SQLite & SQLCE Specific
        /// <summary>
        /// The restriction array is catalog, schema, table name and table type. The nulls match
        /// anything, and "TABLE" keeps only rows of type TABLE, which leaves out views and system
        /// tables.
        /// </summary>
        private static DataTable GetAccessSchema(string conn)
        {
            DataTable table;

            OleDbConnection olecmd = new OleDbConnection(conn);
            // The connection is opened only for the schema query and closed before the table is
            // returned.
            olecmd.Open();

            table = olecmd.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, new object[] { null, null, null, "TABLE" });

            olecmd.Close();

            return table;
        }

        private static DataTable GetSQLCESchema(string conn)
        {
            DataTable table;

            // The query result is filled into a DataSet, and its first table is returned.
            DataSet ds = new DataSet();
            SqlCeConnection sqlconn = new SqlCeConnection(conn);
            sqlconn.Open();
            // INFORMATION_SCHEMA.TABLES gives one row per table in the database.
            SqlCeCommand sqlcmd = new SqlCeCommand("SELECT * FROM INFORMATION_SCHEMA.TABLES", sqlconn);
            SqlCeDataAdapter da = new SqlCeDataAdapter(sqlcmd);
            da.Fill(ds);
            table = ds.Tables[0];
            sqlconn.Close();

            return table;
        }

        private static DataTable GetSQLiteSchema(string conn)
        {
            DataTable table;
            SQLiteConnection sqliteconn = new SQLiteConnection(conn);
            sqliteconn.Open();
            // Uses the same restriction pattern as GetAccessSchema, with "TABLE" as the fourth
            // value, to keep only rows of type TABLE.
            table = sqliteconn.GetSchema("Tables", new string[] { null, null, null, "TABLE" });
            sqliteconn.Close();
            return table;
        }
        #endregion
    }

}
