/*
 * Maps a DataProviderType (Jet through OleDb, SQLite, SQL Server Compact) to concrete ADO.NET
 * objects and to provider-specific SQL literal text, so callers can work through the DbConnection,
 * DbCommand and DbDataAdapter base types. A provider is picked from a file extension or from the
 * runtime type of an existing connection, then passed to the other factory methods. Connections,
 * transactions, commands and adapters handed back in are cast to that same provider's concrete
 * classes, so they must all come from one provider. Connection strings are built from a path and a
 * password, and the SQL CE password is read from a .dat file beside the database. Compaction
 * writes a copy next to the database, deletes the original and moves the copy into its place,
 * while the schema methods open a short-lived connection to list user tables.
 */
using System;
using System.Diagnostics;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.DirectoryServices;

namespace ZALDETIA.AutoloaderLib
{
	public class DBFactory {

		#region Fundamental Connection, Command, Data Adapters

        /// <summary>
        /// Returns an unconfigured connection of the provider's concrete class; an enum value
        /// outside the three cases gives null, so callers must check before use.
        /// </summary>
        public static System.Data.Common.DbConnection GetConnection(DataProviderType providerType)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbConnection();

                case DataProviderType.SQLite:
                    // ParseViaFramework is set here and through the second constructor argument in
                    // the overload below, so every SQLite connection made by this class parses its
                    // connection string the same way.
                    return new System.Data.SQLite.SQLiteConnection { ParseViaFramework = true };

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeConnection();

                default:
                    return null;
            }
        }

        /// <summary>
        /// Same mapping as the parameterless overload, passing the connection string through; it
        /// should come from GetConnectionString for the same provider because each provider expects
        /// its own keywords.
        /// </summary>
        public static System.Data.Common.DbConnection GetConnection(DataProviderType providerType, string conn)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbConnection(conn);

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteConnection(conn, true);

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeConnection(conn);

                default:
                    return null;
            }
        }

        /// <summary>
        /// Reverse of GetConnection: the provider is found from the connection's runtime type. A
        /// null connection throws NullReferenceException, and any other connection class throws
        /// InvalidOperationException.
        /// </summary>
        public static DataProviderType GetDataProviderTypeFromConnection(System.Data.Common.DbConnection Connection)
        {
            DataProviderType providerType;
            if (Connection == null)
            {
                throw new NullReferenceException();
            }
            if (Connection is OleDbConnection)
            {
                providerType = DataProviderType.OleDb;
            }
            else if (Connection is System.Data.SQLite.SQLiteConnection)
            {
                providerType = DataProviderType.SQLite;
            }
            else
            {
                // SQL CE is tested last, so anything that matched neither earlier type is rejected
                // here.
                if (!(Connection is System.Data.SqlServerCe.SqlCeConnection))
                {
                    throw new InvalidOperationException();
                }
                providerType = DataProviderType.SQLCE;
            }
            return providerType;
        }

        /// <summary>
        /// Commands from this overload have no text, connection or transaction; the caller sets
        /// them before executing.
        /// </summary>
        public static System.Data.Common.DbCommand GetCommand(DataProviderType providerType)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbCommand();

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteCommand();

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeCommand();

                default:
                    return null;
            }
        }

        /// <summary>
        /// conn is cast to the provider's concrete connection class, so a connection from another
        /// provider throws InvalidCastException at the cast, while a null conn passes the cast and
        /// leaves the command unbound.
        /// </summary>
        public static System.Data.Common.DbCommand GetCommand(DataProviderType providerType,
            string sSQL, System.Data.IDbConnection conn)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbCommand(sSQL, (OleDbConnection)conn);

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteCommand(sSQL, (System.Data.SQLite.SQLiteConnection)conn);

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeCommand(sSQL, (System.Data.SqlServerCe.SqlCeConnection)conn);

                default:
                    return null;
            }
        }

        /// <summary>
        /// Both conn and trans are cast; for example an SQLiteTransaction passed with providerType
        /// OleDb fails on the OleDbTransaction cast.
        /// </summary>
        public static System.Data.Common.DbCommand GetCommand(DataProviderType providerType,
            string sSQL, System.Data.IDbConnection conn, System.Data.IDbTransaction trans)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbCommand(sSQL, (OleDbConnection)conn, (OleDbTransaction)trans);

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteCommand(sSQL, (System.Data.SQLite.SQLiteConnection)conn,
                        (System.Data.SQLite.SQLiteTransaction)trans);

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeCommand(sSQL, (System.Data.SqlServerCe.SqlCeConnection)conn,
                        (System.Data.SqlServerCe.SqlCeTransaction)trans);

                default:
                    return null;
            }
        }

        /// <summary>
        /// Bare adapter; the caller assigns its select command and any update commands.
        /// </summary>
        public static System.Data.Common.DbDataAdapter GetDataAdapter(DataProviderType providerType)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbDataAdapter();

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteDataAdapter();

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeDataAdapter();

                default:
                    return null;
            }
        }

        /// <summary>
        /// comm becomes the adapter's select command and must be the provider's own command class.
        /// </summary>
        public static System.Data.Common.DbDataAdapter GetDataAdapter(DataProviderType providerType,
            System.Data.IDbCommand comm)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbDataAdapter((OleDbCommand)comm);

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteDataAdapter((System.Data.SQLite.SQLiteCommand)comm);

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeDataAdapter((System.Data.SqlServerCe.SqlCeCommand)comm);

                default:
                    return null;
            }
        }

        /// <summary>
        /// The adapter builds its select command from the SQL text and the connection, with no
        /// transaction attached.
        /// </summary>
        public static System.Data.Common.DbDataAdapter GetDataAdapter(DataProviderType providerType,
            string sSQL, System.Data.IDbConnection conn)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbDataAdapter(sSQL, (OleDbConnection)conn);

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteDataAdapter(sSQL, (System.Data.SQLite.SQLiteConnection)conn);

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeDataAdapter(sSQL, (System.Data.SqlServerCe.SqlCeConnection)conn);

                default:
                    return null;
            }
        }

        /// <summary>
        /// The adapter constructor taking SQL and a connection has no transaction argument, so a
        /// command carrying the transaction is built first and the adapter is created from it.
        /// </summary>
        public static System.Data.Common.DbDataAdapter GetDataAdapter(DataProviderType providerType,
            string sSQL, System.Data.IDbConnection conn, System.Data.IDbTransaction trans)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbDataAdapter(new OleDbCommand(sSQL, (OleDbConnection)conn, (OleDbTransaction)trans));

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteDataAdapter(new System.Data.SQLite.SQLiteCommand(sSQL,
                        (System.Data.SQLite.SQLiteConnection)conn, (System.Data.SQLite.SQLiteTransaction)trans));

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeDataAdapter(new System.Data.SqlServerCe.SqlCeCommand(sSQL,
                        (System.Data.SqlServerCe.SqlCeConnection)conn, (System.Data.SqlServerCe.SqlCeTransaction)trans));

                default:
                    return null;
            }
        }

        /// <summary>
        /// A command builder with no adapter; the caller attaches one before it can generate
        /// commands.
        /// </summary>
        public static System.Data.Common.DbCommandBuilder GetCommandBuilder(DataProviderType providerType)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbCommandBuilder();

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteCommandBuilder();

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeCommandBuilder();

                default:
                    return null;
            }
        }

        /// <summary>
        /// The builder generates insert, update and delete commands from the adapter's select
        /// command, which must be set before those commands are needed.
        /// </summary>
        public static System.Data.Common.DbCommandBuilder GetCommandBuilder(DataProviderType providerType,
            System.Data.IDbDataAdapter adapter)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbCommandBuilder((OleDbDataAdapter)adapter);

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteCommandBuilder((System.Data.SQLite.SQLiteDataAdapter)adapter);

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeCommandBuilder((System.Data.SqlServerCe.SqlCeDataAdapter)adapter);

                default:
                    return null;
            }
        }

		/// <summary>
		/// The extension is lower-cased, so "Data.DB3" gives ".db3" and SQLite. Any other
		/// extension, such as ".accdb" or none at all, falls to SQL CE. Path.GetExtension returns
		/// null for a null fileName, and ToLower then throws.
		/// </summary>
		public static DataProviderType GetDataProviderType(string fileName)
		{
			switch (Path.GetExtension(fileName).ToLower())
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
        /// Same as the overload below without the leading period.
        /// </summary>
        public static string GetDbFileExtension(DataProviderType providerType)
        {
            return GetDbFileExtension(providerType, false);
        }
        /// <summary>
        /// Inverse of GetDataProviderType: SQLite with AddPeriod true gives ".db3". An unknown
        /// provider leaves FileExtension null, and the IsNullOrEmpty test keeps it null instead of
        /// turning it into ".".
        /// </summary>
        public static string GetDbFileExtension(DataProviderType providerType, bool AddPeriod)
        {
            string FileExtension = null;

            switch (providerType)
            {
                case DataProviderType.OleDb:
                    FileExtension = "mdb";
                    break;
                case DataProviderType.SQLite:
                    FileExtension = "db3";
                    break;
                case DataProviderType.SQLCE:
                    FileExtension = "sdf";
                    break;
            }
            if (((!string.IsNullOrEmpty(FileExtension)) & AddPeriod))
                FileExtension = "." + FileExtension;

            return FileExtension;
        }

        /// <summary>
        /// A null or empty dbPassword selects the variant with no password keys; Path and
        /// dbPassword are concatenated as given.
        /// </summary>
        public static string GetConnectionString(DataProviderType providerType, string Path, string dbPassword)
        {
            switch (providerType)
            {

                // Jet 4.0 OLE DB provider; the password travels in the Jet OLEDB:Database Password
                // key.
                case DataProviderType.OleDb:
                    if (dbPassword != null && dbPassword.Length > 0)
                        return "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password=" + dbPassword +
                            ";Data Source=" + Path + ";";
                    else
                        return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Path + ";";

                case DataProviderType.SQLite:
                    // New=True and Compress=True are legacy SQLite keywords kept in both variants,
                    // so the two strings differ only in the Password key. GUIDs are kept as text, as
                    // GetGuidSyntax writes them and the client's data access reads them.
                    if (dbPassword != null && dbPassword.Length > 0)
                        return "Data Source=" + Path + ";Version=3;New=True;Compress=True;Password=" + dbPassword +
                            ";BinaryGUID=False;";
                    else
                        return "Data Source=" + Path + ";Version=3;New=True;Compress=True;BinaryGUID=False;";

                // With a password the database is opened encrypted and in read-write file mode;
                // max database size is given in megabytes.
                case DataProviderType.SQLCE:
                    if (dbPassword != null && dbPassword.Length > 0)
                        return "Data Source=" + Path + ";Encrypt Database=True;Password=" + dbPassword + ";File Mode=read write;Persist Security Info=False;max database size=4091;";
                    else
                        return "Data Source=" + Path + ";Persist Security Info=False;max database size=4091;";
            }
            // Reached only for a provider value outside the three cases.
            return null;
        }

        /// <summary>
        /// Bare parameter; name, type and value are set by the caller.
        /// </summary>
        public static System.Data.Common.DbParameter GetParameter(DataProviderType providerType)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbParameter();

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteParameter();

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeParameter();

                default:
                    return null;
            }
        }

        /// <summary>
        /// Only name and value are given, so the provider infers the parameter type from the value.
        /// </summary>
        public static System.Data.Common.DbParameter GetParameter(DataProviderType providerType,
            string Name, Object Value)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbParameter(Name, Value);

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteParameter(Name, Value);

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeParameter(Name, Value);

                default:
                    return null;
            }
		}

        /// <summary>
        /// The CLR type is translated before the parameter exists, so an unsupported type throws
        /// and no parameter is returned. SQLite uses DbType while the other two use the OleDbType
        /// mapping, and Value is assigned after construction through the initializer.
        /// </summary>
        public static System.Data.IDbDataParameter GetParameter(DataProviderType providerType,
            string Name, System.Type Type, Object Value)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbParameter(Name, TranslateType(Type)) { Value = Value };

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteParameter(Name, TranslateSQLiteType(Type)) { Value = Value };

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeParameter(Name, TranslateType(Type)) { Value = Value };

                default:
                    return null;
            }
        }

        /// <summary>
        /// Matches by exact type equality, so Nullable&lt;int&gt; or a derived type finds no branch
        /// and throws. Example: typeof(byte[]) gives LongVarBinary and typeof(DateTime) gives Date.
        /// </summary>
        static System.Data.OleDb.OleDbType TranslateType(System.Type type)
        {
            System.Data.OleDb.OleDbType dataType = System.Data.OleDb.OleDbType.IUnknown;
            if (type == typeof(string))
                dataType = System.Data.OleDb.OleDbType.VarChar;
            else if (type == typeof(double))
                dataType = System.Data.OleDb.OleDbType.Double;
            else if (type == typeof(Guid))
                dataType = System.Data.OleDb.OleDbType.Guid;
            else if (type == typeof(int))
                dataType = System.Data.OleDb.OleDbType.Integer;
            else if (type == typeof(int))
                dataType = System.Data.OleDb.OleDbType.Integer;
            else if (type == typeof(short))
                dataType = System.Data.OleDb.OleDbType.SmallInt;
            else if (type == typeof(long))
                dataType = System.Data.OleDb.OleDbType.BigInt;
            else if (type == typeof(DateTime))
                dataType = System.Data.OleDb.OleDbType.Date;
            else if (type == typeof(byte[]))
                dataType = System.Data.OleDb.OleDbType.LongVarBinary;
            else if (type == typeof(bool))
                dataType = System.Data.OleDb.OleDbType.Boolean;
            else if (type == typeof(bool))
                dataType = System.Data.OleDb.OleDbType.Boolean;
            else if (type == typeof(byte))
                dataType = System.Data.OleDb.OleDbType.UnsignedTinyInt;
            else if (type == typeof(Decimal))
                dataType = System.Data.OleDb.OleDbType.Decimal;
            else
            {
                // Unsupported types throw a plain Exception naming the type; a null type also
                // reaches here, and type.ToString() then throws NullReferenceException.
                throw (new Exception("ERROR - unhandled type. " + type.ToString()));
            }
            return dataType;
        }
        /// <summary>
        /// Same shape as TranslateType but yielding DbType for SQLite. Guid maps to String, so GUID
        /// parameters are bound as text, in line with BinaryGUID=False in the SQLite connection
        /// string.
        /// </summary>
        static System.Data.DbType TranslateSQLiteType(System.Type type)
        {
            System.Data.DbType dataType = System.Data.DbType.Object;
            if (type == typeof(string))
                dataType = System.Data.DbType.String;
            else if (type == typeof(double))
                dataType = System.Data.DbType.Double;
            else if (type == typeof(Guid))
                dataType = System.Data.DbType.String;
            else if (type == typeof(int))
                dataType = System.Data.DbType.Int32;
            else if (type == typeof(int))
                dataType = System.Data.DbType.Int32;
            else if (type == typeof(short))
                dataType = System.Data.DbType.Int16;
            else if (type == typeof(long))
                dataType = System.Data.DbType.Int64;
            else if (type == typeof(DateTime))
                dataType = System.Data.DbType.Date;
            else if (type == typeof(byte[]))
                dataType = System.Data.DbType.Binary;
            else if (type == typeof(bool))
                dataType = System.Data.DbType.Boolean;
            else if (type == typeof(bool))
                dataType = System.Data.DbType.Boolean;
            else if (type == typeof(byte))
                dataType = System.Data.DbType.Byte;
            else if (type == typeof(Decimal))
                dataType = System.Data.DbType.Decimal;
            else
            {
                throw (new Exception("ERROR - unhandled type. " + type.ToString()));
            }
            return dataType;
        }
        /// <summary>
        /// Turns GUID text into an SQL literal: OleDb uses the {guid {...}} escape and the others
        /// quote it, so "x" becomes "{guid {x}}" or "'x'". The braces are added here, so the input
        /// should carry none; an unknown provider returns an empty string.
        /// </summary>
        public static string FormatGuid(DataProviderType providerType, string Guid)
        {
            string retVal = string.Empty;
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    retVal = "{guid {" + Guid + "}}";
                    break;
                case DataProviderType.SQLite:
                case DataProviderType.SQLCE:
                    retVal = "'" + Guid + "'";
                    break;
            }
            return retVal;
        }

        /// <summary>
        /// Only OleDb yields a parameter, and here the third argument is the OleDb type rather than
        /// a value; every other provider gets null.
        /// </summary>
        public static System.Data.IDbDataParameter GetParameter(DataProviderType providerType, string Name, System.Data.OleDb.OleDbType Value)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbParameter(Name, Value);
                case DataProviderType.SQLCE:
                case DataProviderType.SQLite:
                default:
                    return null;
            }
        }

        /// <summary>
        /// Same as GetCommandBuilder with an adapter, except that an unknown provider is treated as
        /// SQLite and cast to SQLiteDataAdapter instead of returning null.
        /// </summary>
        public static System.Data.Common.DbCommandBuilder BuildCommand(DataProviderType providerType,
            System.Data.IDbDataAdapter DataAdapter)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new OleDbCommandBuilder((System.Data.OleDb.OleDbDataAdapter)DataAdapter);

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeCommandBuilder((System.Data.SqlServerCe.SqlCeDataAdapter)DataAdapter);

                case DataProviderType.SQLite:
                default:
                    return new System.Data.SQLite.SQLiteCommandBuilder((System.Data.SQLite.SQLiteDataAdapter)DataAdapter);
            }
        }

        /// <summary>
        /// OleDb and SQL CE unbox the value directly, so it must already be a boxed Guid. SQLite
        /// and unknown providers parse its text, matching GUIDs stored as text; a DBNull gives an
        /// empty string and a FormatException.
        /// </summary>
        public static Guid GetGUID(DataProviderType providerType, Object GUID)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return (Guid)GUID;

                case DataProviderType.SQLCE:
                    return (Guid)GUID;

                case DataProviderType.SQLite:
                default:
                    return new Guid(GUID.ToString());
            }
        }

        /// <summary>
        /// OleDb and SQL CE unbox, so the value must be exactly a boxed int and a boxed long throws
        /// InvalidCastException. SQLite uses Convert.ToInt32, which accepts a boxed long or numeric
        /// text and throws OverflowException outside the Int32 range.
        /// </summary>
        public static int Getint(DataProviderType providerType, Object num)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return (int)(num);
                case DataProviderType.SQLCE:
                    return (int)(num);
                case DataProviderType.SQLite:
                default:
                    return System.Convert.ToInt32(num);
            }
        }

        /// <summary>
        /// Jet date literals are delimited by #, the others by quotes; the date text itself is used
        /// as given, and an unknown provider returns null.
        /// </summary>
        public static string GetDateSyntax(DataProviderType providerType, string date)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return "#" + date + "#";
                case DataProviderType.SQLCE:
                case DataProviderType.SQLite:
                    return "'" + date + "'";
                default:
                    return null;
            }
        }

        /// <summary>
        /// Jet writes true as -1 while SQL CE, SQLite and any unknown provider write 1; false is 0
        /// everywhere.
        /// </summary>
        public static string GetBoolSyntax(DataProviderType providerType,bool bValue)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    if (bValue)
                        return "-1";
                    else
                        return "0";
                case DataProviderType.SQLCE:
                case DataProviderType.SQLite:
                default:
                    if (bValue)
                        return "1";
                    else
                        return "0";
            }

        }

        /// <summary>
        /// Guid.ToString() yields the hyphenated form without braces, so the only braces are the
        /// ones added for OleDb. Unlike FormatGuid, an unknown provider returns null rather than an
        /// empty string.
        /// </summary>
        public static string GetGuidSyntax(DataProviderType providerType, Guid Guid)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return "{guid {" + Guid.ToString() + "}}";
                case DataProviderType.SQLCE:
                case DataProviderType.SQLite:
                    return "'" + Guid.ToString() + "'";
                default:
                    return null;
            }
        }

        /// <summary>
        /// OleDb always gets the fixed value. SQL CE reads a file named after the database with a
        /// .dat extension, so C:\data\local.sdf reads C:\data\local.dat. SQLite gets the fixed
        /// value only when the path contains a particular name, compared case-insensitively, and
        /// otherwise an empty string, which makes GetConnectionString leave out the Password key.
        /// </summary>
        public static string GetPassword(DataProviderType providerType, string databaseLocation)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return "YOUR_DB_PASSWORD";
                case DataProviderType.SQLCE:
                    // The folder and file name are joined with a backslash, so the lookup assumes
                    // Windows path separators.
                    return LocalDatabaseHelper.GetCenterpointLocalDBPasswordFromFile(System.IO.Path.GetDirectoryName(databaseLocation) +
                        "\\" + System.IO.Path.GetFileNameWithoutExtension(databaseLocation) + ".dat");
                case DataProviderType.SQLite:
                    if (databaseLocation.ToLower().Contains("paradigmpluscatalogconfig"))
                        return "YOUR_DB_PASSWORD";
                    else
                        return string.Empty;
                default:
                    return string.Empty;
            }
        }

        /// <summary>
        /// The returned table lists user tables, but its columns differ by provider because each
        /// path uses its own schema source.
        /// </summary>
        public static System.Data.DataTable GetSchema(DataProviderType providerType, string conn)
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
        /// Keeps the database's current password: both passwords are empty, and the SQL CE path
        /// then looks the password up through GetPassword.
        /// </summary>
        public static void CompactDatabase(DataProviderType providerType, string DatabaseFullPath, out string compactErrorMessage)
        {
            CompactDatabase(providerType, DatabaseFullPath, string.Empty, string.Empty, out compactErrorMessage);
        }

        /// <summary>
        /// Only OleDb and SQL CE are compacted; SQLite and unknown providers do nothing and leave
        /// the message empty. Jet ignores both passwords, and the SQL CE helper takes newPassword
        /// before currentPassword, which this call follows.
        /// </summary>
        public static void CompactDatabase(DataProviderType providerType,
            string DatabaseFullPath, string currentPassword, string newPassword, out string compactErrorMessage)
        {
            compactErrorMessage = string.Empty;
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    CompactJETDatabase(DatabaseFullPath, out compactErrorMessage);
                    break;
                case DataProviderType.SQLCE:
                    CompactSQLCEDatabase(DatabaseFullPath, newPassword, currentPassword, out compactErrorMessage);
                    break;
            }
        }

        /// <summary>
        /// SqlCeEngine.Compact writes a compacted copy, which then replaces the original. A
        /// non-empty newPassword encrypts the copy with it, so the same call changes the password.
        /// Exceptions are not caught here and reach the caller.
        /// </summary>
        static void CompactSQLCEDatabase(string DatabaseFullPath, string newPassword,string currentPassword, out string compactErrorMessage)
        {
            compactErrorMessage = string.Empty;
            string localDBPassword ;
            if (string.IsNullOrEmpty(currentPassword))
                localDBPassword = GetPassword(DataProviderType.SQLCE, DatabaseFullPath);
            else
                localDBPassword = currentPassword;
            System.Data.SqlServerCe.SqlCeEngine engine = new System.Data.SqlServerCe.SqlCeEngine(
                GetConnectionString(DataProviderType.SQLCE, DatabaseFullPath, localDBPassword));

            // The copy has a fixed name in the database's folder, and any leftover file from an
            // earlier run is removed first so the compact writes a fresh file.
            var tempDatabasePath = Path.GetDirectoryName(DatabaseFullPath) + "\\tempdatabase.sdf";
            if (File.Exists(tempDatabasePath))
                File.Delete(tempDatabasePath);
            string conn;
            // An empty newPassword gives the copy the same password as the source.
            if (string.IsNullOrEmpty(newPassword))
                conn = GetConnectionString(DataProviderType.SQLCE, tempDatabasePath, localDBPassword);
            else
                conn = GetConnectionString(DataProviderType.SQLCE, tempDatabasePath, newPassword);
            engine.Compact(conn);
            // The original is deleted only after Compact returns; if the move then fails, the data
            // survives only in the temporary file.
            File.Delete(DatabaseFullPath);
            File.Move(tempDatabasePath, DatabaseFullPath);
            if (string.IsNullOrEmpty(newPassword))
                compactErrorMessage = "Successfully compacted database " + Path.GetFileName(DatabaseFullPath);
            else
                compactErrorMessage = "Successfully updated password on " + Path.GetFileName(DatabaseFullPath);
        }
        /// <summary>
        /// Jet compaction goes through the JRO.JetEngine COM object, bound late by ProgID and
        /// called by reflection. Engine Type=5 selects the Jet 4.x file format for both files. All
        /// failures are caught and reported in the message with stack trace and inner message, so
        /// callers must read the text to tell success from failure.
        /// </summary>
        static void CompactJETDatabase(string DatabaseFullPath, out string compactErrorMessage)
        {
            try
            {
                // GetTypeFromProgID returns null when the ProgID is not registered, and
                // CreateInstance then throws, ending in the catch below.
                Type zipType = Type.GetTypeFromProgID("JRO.JetEngine");

                //create an instance of this control and call its methods
                object zipObj = Activator.CreateInstance(zipType);
                // CompactDatabase takes the source and destination connection strings as two
                // arguments, in that order.
                object[] dbconn = new object[2];
                var currentdb = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password="
                    + "YOUR_DB_PASSWORD" + ";" +
                    "Data Source=" + DatabaseFullPath + ";" +
                    "Jet OLEDB:Engine Type=5;";
                var repaireddb = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password="
                    + "YOUR_DB_PASSWORD" + ";" +
                    "Data Source=" + Path.GetDirectoryName(DatabaseFullPath) + "\\RepairedCenterPoint.mdb" + ";" +
                    "Jet OLEDB:Engine Type=5;";
                dbconn[0] = currentdb;
                dbconn[1] = repaireddb;
                zipType.InvokeMember("CompactDatabase", System.Reflection.BindingFlags.InvokeMethod, null, zipObj, dbconn);
                // The original is replaced only after the compact succeeded, and failures in
                // Delete or Move are caught as well.
                File.Delete(DatabaseFullPath);
                File.Move(Path.GetDirectoryName(DatabaseFullPath) + "\\RepairedCenterPoint.mdb", DatabaseFullPath);
                compactErrorMessage = "Successfully compacted and repaired the CenterPoint database";
            }
            catch (Exception exc)
            {
                compactErrorMessage = "Failed to compact and repair Centerpoint database before update: " + exc.Message +
                    Environment.NewLine + exc.StackTrace + Environment.NewLine +
                    (exc.InnerException != null ? exc.InnerException.Message : string.Empty);
            }
        }

        /// <summary>
        /// The restriction array stands for catalog, schema, table name and table type, so only
        /// "TABLE" rows are returned, without views or system tables.
        /// </summary>
        static System.Data.DataTable GetAccessSchema(string conn)
        {
            OleDbConnection Jetcn = new OleDbConnection(conn);
            Jetcn.Open();
            System.Data.DataTable myTable = Jetcn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, new object[] { null, null, null, "TABLE" });
            Jetcn.Close();
            return myTable;
        }

        /// <summary>
        /// A fresh DataSet is filled from INFORMATION_SCHEMA.TABLES, so Tables[0] is the result of
        /// that single query.
        /// </summary>
        static System.Data.DataTable GetSQLCESchema(string conn)
        {
            System.Data.DataTable myTable;
            DataSet ds = new DataSet();
            System.Data.SqlServerCe.SqlCeConnection SQLCEcn = new System.Data.SqlServerCe.SqlCeConnection(conn);
            SQLCEcn.Open();

            System.Data.SqlServerCe.SqlCeDataAdapter da = new System.Data.SqlServerCe.SqlCeDataAdapter("SELECT * FROM INFORMATION_SCHEMA.TABLES", SQLCEcn);
            da.Fill(ds);
            myTable = ds.Tables[0];
            SQLCEcn.Close();
            return myTable;
        }

        /// <summary>
        /// The same "TABLE" restriction in the fourth position filters the result; the using block
        /// disposes the connection even when GetSchema throws, and the second constructor argument
        /// matches the other SQLite connections.
        /// </summary>
        static System.Data.DataTable GetSQLiteSchema(string conn)
        {
            System.Data.DataTable myTable;
            using (System.Data.SQLite.SQLiteConnection SQLitecn = new System.Data.SQLite.SQLiteConnection(conn, true))
            {
                SQLitecn.Open();
                myTable = SQLitecn.GetSchema("Tables", new string[] { null, null, null, "TABLE" });

                SQLitecn.Close();
            }
            return myTable;
        }

		#endregion Fundamental Connection, Command, Data Adapters
    }
}
