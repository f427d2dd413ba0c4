/*
 * Creates ADO.NET objects for three local database providers chosen by a DataProviderType value:
 * OleDb for Access .mdb files, SQLite for .db3 files and SQL Server Compact for .sdf files. It can
 * also map a live connection or command back to that value. A caller usually finds the provider
 * from a file name or a directory probe, gets the password and connection string, then asks for a
 * connection, command, adapter, parameters or command builder of the same provider. The casts
 * inside the factory methods require every object passed in to come from that same provider. The
 * class also formats provider-specific literals, compacts Access and Compact databases, and reads
 * table, column and index schemas. Its only shared mutable state is the lock timeout, which goes
 * into every SQL Server Compact connection string it builds.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Data.OleDb;
using System.Data.SqlClient;
using System.IO;
using System.Reflection;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon.Encryption;
using System.Linq;

namespace ZALDETIA.LocalDataAccess
{
    static class DBFactory
    {
        /// <summary>
        /// Backing field for LockTimeout, where zero means "not set". The getter then reports 5000
        /// instead of zero.
        /// </summary>
        static int m_iLockTimeout = 0;
        /// <summary>
        /// Milliseconds written into the SQL Server Compact "default lock timeout" setting by
        /// GetConnectionString. Setting it back to 0 restores the 5000 default, and any other
        /// value, including a negative one, passes through unchanged. Changing it only affects
        /// connection strings built afterwards.
        /// </summary>
        public static int LockTimeout
        {
            get
            {
                if (m_iLockTimeout == 0)
                    return 5000;
                return m_iLockTimeout;
            }
            set
            {
                m_iLockTimeout = value;
            }
        }
        #region "CONNECTION"
        /// <summary>
        /// Returns an unopened connection with no connection string, so the caller must set
        /// ConnectionString before Open. Any provider value other than the three handled ones
        /// yields null. The SQLite connection is created with ParseViaFramework enabled, the same
        /// flag the string overload passes as its second constructor argument.
        /// </summary>
        public static DbConnection GetConnection(DataProviderType providerType)
        {
            #region ACCESS
            if (providerType == DataProviderType.OleDb)
            {
                return new OleDbConnection();
            }
            #endregion
            #region SQLite
            if (providerType == DataProviderType.SQLite)
            {
                return new System.Data.SQLite.SQLiteConnection() { ParseViaFramework = true };
            }
            #endregion
            #region SQLCE
            if (providerType == DataProviderType.SQLCE)
            {
                return new System.Data.SqlServerCe.SqlCeConnection();
            }
            #endregion
            return null;
        }

        /// <summary>
        /// Maps a live connection to its provider by testing its concrete type. A null argument
        /// throws NullReferenceException rather than ArgumentNullException, and any other
        /// connection class, such as a SqlConnection, throws InvalidOperationException. An argument
        /// typed as DbConnection binds to this overload instead of the IDbConnection one.
        /// </summary>
        public static CommonLibrary.DataProviderType GetDataProviderTypeFromConnection(System.Data.Common.DbConnection Connection)
        {
            if (Connection == null)
                throw new NullReferenceException();
            if (Connection is System.Data.OleDb.OleDbConnection)
            {
                return CommonLibrary.DataProviderType.OleDb;
            }
            else if (Connection is System.Data.SQLite.SQLiteConnection)
            {
                return CommonLibrary.DataProviderType.SQLite;
            }
            else if (Connection is System.Data.SqlServerCe.SqlCeConnection)
            {
                return CommonLibrary.DataProviderType.SQLCE;
            }
            throw new InvalidOperationException();
        }
        /// <summary>
        /// Same mapping for an IDbConnection. The GetCommand overloads that take only text and a
        /// connection reach it to choose the provider, so their null and unknown-type behaviour
        /// comes from here.
        /// </summary>
        public static CommonLibrary.DataProviderType GetDataProviderTypeFromConnection(System.Data.IDbConnection connection)
        {
            if (connection == null)
                throw new NullReferenceException();
            if (connection is System.Data.OleDb.OleDbConnection)
            {
                return CommonLibrary.DataProviderType.OleDb;
            }
            else if (connection is System.Data.SQLite.SQLiteConnection)
            {
                return CommonLibrary.DataProviderType.SQLite;
            }
            else if (connection is System.Data.SqlServerCe.SqlCeConnection)
            {
                return CommonLibrary.DataProviderType.SQLCE;
            }
            throw new InvalidOperationException();
        }
        /// <summary>
        /// Maps a command object to its provider with the same rules as the connection mapping:
        /// null gives NullReferenceException and an unknown command class gives
        /// InvalidOperationException. GetDataAdapter(IDbCommand) relies on it.
        /// </summary>
        public static DataProviderType GetDataProviderTypeFromCommand(IDbCommand cmd)
        {
            if (cmd == null)
                throw new NullReferenceException();

            if (cmd is System.Data.OleDb.OleDbCommand)
            {
                return CommonLibrary.DataProviderType.OleDb;
            }
            else if (cmd is System.Data.SQLite.SQLiteCommand)
            {
                return CommonLibrary.DataProviderType.SQLite;
            }
            else if (cmd is System.Data.SqlServerCe.SqlCeCommand)
            {
                return CommonLibrary.DataProviderType.SQLCE;
            }
            throw new InvalidOperationException();
        }
        /// <summary>
        /// Probes one directory for databaseName with each known extension in a fixed order: .sdf
        /// first, then .db3, then .mdb. The first file that exists wins. For example, if both
        /// Local.db3 and Local.mdb exist, the result is SQLite with databasePath ending in
        /// Local.db3. If none exists, the method still returns OleDb but leaves databasePath null,
        /// so callers must test the path rather than the returned type.
        /// </summary>
        public static DataProviderType GetDataProviderTypeFromDirectory(string directoryToSearch, string databaseName, out string databasePath)
        {
            DataProviderType providerType = DataProviderType.OleDb;
            databasePath = null;
            // DirectoryInfo.FullName turns a relative directoryToSearch into an absolute path
            // against the current directory. This makes the returned databasePath absolute as
            // well.
            string directoryPath = new DirectoryInfo(directoryToSearch).FullName;
            if (File.Exists(Path.Combine(directoryPath, databaseName + "." + GetDbFileExtension(DataProviderType.SQLCE))))
            {
                databasePath = Path.Combine(directoryPath, databaseName + "." + GetDbFileExtension(DataProviderType.SQLCE));
                providerType = DataProviderType.SQLCE;
            }
            else if (File.Exists(Path.Combine(directoryPath, databaseName + "." + GetDbFileExtension(DataProviderType.SQLite))))
            {
                databasePath = Path.Combine(directoryPath, databaseName + "." + GetDbFileExtension(DataProviderType.SQLite));
                providerType = DataProviderType.SQLite;
            }
            else if (File.Exists(Path.Combine(directoryPath, databaseName + "." + GetDbFileExtension(DataProviderType.OleDb))))
            {
                databasePath = Path.Combine(directoryPath, databaseName + "." + GetDbFileExtension(DataProviderType.OleDb));
                providerType = DataProviderType.OleDb;
            }
            return providerType;
        }

        /// <summary>
        /// Returns the password to put into GetConnectionString for a given database. OleDb always
        /// uses one fixed literal. SQLite returns null, which makes GetConnectionString leave out
        /// the Password key. Any provider value not listed throws NotImplementedException.
        /// </summary>
        public static string GetPassword(DataProviderType providerType, string dbLocation)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return "<access-db-password>";
                case DataProviderType.SQLCE:
                    // Reads the password from a .dat file beside the database with the same base
                    // name. For example, C:\data\Local.sdf leads to C:\data\Local.dat. If that
                    // file is missing, the result is null and the connection string is built
                    // without a password.
                    return GetCenterpointLocalDBPasswordFromFile(Path.GetDirectoryName(dbLocation) + "\\" + Path.GetFileNameWithoutExtension(dbLocation) + ".dat");
                case DataProviderType.SQLite:
                    return null;
                default:
                    throw new NotImplementedException();
            }
        }

        /// <summary>
        /// Creates an unopened connection already bound to the given connection string, or null for
        /// an unhandled provider. For SQLite the second constructor argument, true, turns on
        /// ParseViaFramework, matching the parameterless overload.
        /// </summary>
        public static DbConnection GetConnection(DataProviderType providerType, string conn)
        {
            #region ACCESS
            if (providerType == DataProviderType.OleDb)
            {
                return new OleDbConnection(conn);
            }
            #endregion
            #region SQLite
            if (providerType == DataProviderType.SQLite)
            {
                return new System.Data.SQLite.SQLiteConnection(conn, true);

            }
            #endregion
            #region SQLCE
            if (providerType == DataProviderType.SQLCE)
            {
                return new System.Data.SqlServerCe.SqlCeConnection(conn);
            }
            #endregion
            return null;
        }
        #endregion
        #region "COMMAND"

        /// <summary>
        /// Returns an empty command with no text, connection or transaction. Unhandled provider
        /// values give null.
        /// </summary>
        public static DbCommand GetCommand(DataProviderType providerType)
        {
            #region ACCESS
            if (providerType == DataProviderType.OleDb)
            {
                return new OleDbCommand();
            }
            #endregion
            #region SQLite
            if (providerType == DataProviderType.SQLite)
            {
                return new System.Data.SQLite.SQLiteCommand();
            }
            #endregion
            #region SQLCE
            if (providerType == DataProviderType.SQLCE)
            {
                return new System.Data.SqlServerCe.SqlCeCommand();
            }
            #endregion
            return null;
        }
        /// <summary>
        /// Detects the provider from the connection's concrete type and then delegates. A null
        /// connection therefore throws NullReferenceException before any command is built.
        /// </summary>
        public static DbCommand GetCommand(string cmdText, System.Data.IDbConnection conn)
        {
            return GetCommand(DBFactory.GetDataProviderTypeFromConnection(conn), cmdText, conn);
        }

        /// <summary>
        /// Casts the connection to the provider's concrete class. A connection from another
        /// provider throws InvalidCastException, while a null connection passes the cast and yields
        /// a command with no connection. Unhandled provider values return null.
        /// </summary>
        public static DbCommand GetCommand(DataProviderType providerType, string sSQL, System.Data.IDbConnection conn)
        {
            #region ACCESS
            if (providerType == DataProviderType.OleDb)
            {
                return new OleDbCommand(sSQL, (OleDbConnection)conn);
            }
            #endregion
            #region SQLite
            if (providerType == DataProviderType.SQLite)
            {
                return new System.Data.SQLite.SQLiteCommand(sSQL, (System.Data.SQLite.SQLiteConnection)conn);
            }
            #endregion
            #region SQLCE
            if (providerType == DataProviderType.SQLCE)
            {
                return new System.Data.SqlServerCe.SqlCeCommand(sSQL, (System.Data.SqlServerCe.SqlCeConnection)conn);
            }
            #endregion
            return null;
        }

        /// <summary>
        /// Transaction-aware version of the text-and-connection overload. It infers the provider
        /// from the connection in the same way.
        /// </summary>
        public static DbCommand GetCommand(string cmdText, System.Data.IDbConnection connection, System.Data.IDbTransaction transaction)
        {
            return GetCommand(DBFactory.GetDataProviderTypeFromConnection(connection), cmdText, connection, transaction);
        }

        /// <summary>
        /// Casts both the connection and the transaction to the provider's concrete classes. A null
        /// transaction passes the cast, which gives a command that is not enlisted in any
        /// transaction. Mixing objects from different providers throws InvalidCastException.
        /// </summary>
        public static DbCommand GetCommand(DataProviderType providerType, string sSQL, System.Data.IDbConnection conn, System.Data.IDbTransaction trans)
        {
            #region ACCESS
            if (providerType == DataProviderType.OleDb)
            {
                return new OleDbCommand(sSQL, (OleDbConnection)conn, (OleDbTransaction)trans);
            }
            #endregion
            #region SQLite
            if (providerType == DataProviderType.SQLite)
            {
                return new System.Data.SQLite.SQLiteCommand(sSQL, (System.Data.SQLite.SQLiteConnection)conn, (System.Data.SQLite.SQLiteTransaction)trans);
            }
            #endregion
            #region SQLCE
            if (providerType == DataProviderType.SQLCE)
            {
                return new System.Data.SqlServerCe.SqlCeCommand(sSQL, (System.Data.SqlServerCe.SqlCeConnection)conn, (System.Data.SqlServerCe.SqlCeTransaction)trans);
            }
            #endregion
            return null;
        }
        #endregion
        #region "DataAdapter"
        /// <summary>
        /// Returns an adapter with no select command, or null for an unhandled provider value.
        /// </summary>
        public static DbDataAdapter GetDataAdapter(DataProviderType providerType)
        {
            #region ACCESS
            if (providerType == DataProviderType.OleDb)
            {
                return new OleDbDataAdapter();
            }
            #endregion
            #region SQLite
            if (providerType == DataProviderType.SQLite)
            {
                return new System.Data.SQLite.SQLiteDataAdapter();
            }
            #endregion
            #region SQLCE
            if (providerType == DataProviderType.SQLCE)
            {
                return new System.Data.SqlServerCe.SqlCeDataAdapter();
            }
            #endregion
            return null;
        }
        /// <summary>
        /// Chooses the provider from the command's concrete type, so a null or foreign command
        /// throws as GetDataProviderTypeFromCommand does.
        /// </summary>
        public static DbDataAdapter GetDataAdapter(IDbCommand cmd)
        {
            return GetDataAdapter(DBFactory.GetDataProviderTypeFromCommand(cmd), cmd);
        }
        /// <summary>
        /// Builds an adapter whose SelectCommand is the given command, after casting it to the
        /// provider's command class. This adapter can then be passed to BuildCommand to generate
        /// the update commands.
        /// </summary>
        public static DbDataAdapter GetDataAdapter(DataProviderType providerType, IDbCommand comm)
        {
            #region ACCESS
            if (providerType == DataProviderType.OleDb)
            {
                return new OleDbDataAdapter((OleDbCommand)comm);
            }
            #endregion
            #region SQLite
            if (providerType == DataProviderType.SQLite)
            {
                return new System.Data.SQLite.SQLiteDataAdapter((System.Data.SQLite.SQLiteCommand)comm);
            }
            #endregion
            #region SQLCE
            if (providerType == DataProviderType.SQLCE)
            {
                return new System.Data.SqlServerCe.SqlCeDataAdapter((System.Data.SqlServerCe.SqlCeCommand)comm);
            }
            #endregion
            return null;
        }
        #endregion
        /// <summary>
        /// Maps a file name to a provider by its extension, compared in lower case so "Data.DB3"
        /// gives SQLite. Any other extension, or no extension at all, falls through to SQLCE. For
        /// example, "Data.txt" returns SQLCE.
        /// </summary>
        public static DataProviderType GetDataProviderType(string fileName)
        {
            #region .mdb,.sdf,db3 SUPPORT
            string fileExt = System.IO.Path.GetExtension(fileName).ToLower();
            switch (fileExt)
            {
                case ".sdf":
                    return DataProviderType.SQLCE;
                case ".db3":
                    return DataProviderType.SQLite;
                case ".mdb":
                    return DataProviderType.OleDb;
            }
            #endregion        
            return DataProviderType.SQLCE;
        }
        #region GetDbFileExtension
        /// <summary>
        /// Returns the extention for a specified provider
        /// </summary>
        /// <param name="providerType">ADO.NET Provider Type</param>
        /// <returns></returns>
        public static string GetDbFileExtension(DataProviderType providerType)
        {
            // Returns the extension without the leading dot, so callers such as
            // GetDataProviderTypeFromDirectory add "." themselves. For the three handled providers
            // it is the inverse of GetDataProviderType; any other value gives null.
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return "mdb";
                case DataProviderType.SQLite:
                    return "db3";
                case DataProviderType.SQLCE:
                    return "sdf";
            }
            return null;
        }
        #endregion GetDbFileExtension
        #region GetConnectionString
        /// <summary>
        /// Builds a provider-specific connection string. A password is included only when it is
        /// non-null and non-empty, so both null and "" produce the unprotected form. Path and
        /// password are concatenated as given.
        /// </summary>
        public static string GetConnectionString(DataProviderType providerType, string Path, string dbPassword)
        {
            #region ACCESS
            if (providerType == DataProviderType.OleDb)
            {
                if ((dbPassword != null) && (dbPassword.Length > 0))
                    return "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password=" + dbPassword + ";Data Source=" + Path + ";";
                else
                    return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Path + ";";
            }
            #endregion
            #region SQLite
            else if (providerType == DataProviderType.SQLite)
            {
                // Both SQLite forms request format version 3, New=True, Compress=True and a
                // 4096-byte page size; they differ only in the Password key.
                if ((dbPassword != null) && (dbPassword.Length > 0))
                    return "Data Source=" + Path + ";Version=3;New=True;Compress=True;Password=" + dbPassword + ";Page Size=4096;";
                else
                    return "Data Source=" + Path + ";Version=3;New=True;Compress=True;Page Size=4096;";

            }
            #endregion
            #region SQLCE
            else if (providerType == DataProviderType.SQLCE)
            {
                // Example: an .sdf path, an empty password and the default timeout give "Data
                // Source=<path>;Persist Security Info=False;max database size=4091;default lock
                // timeout=5000;". With a password, the string also turns on database encryption
                // and read-write file mode.
                if ((dbPassword != null) && (dbPassword.Length > 0))
                    return "Data Source=" + Path + ";Encrypt Database=True;Password=" + dbPassword + ";File Mode=read write;Persist Security Info=False;max database size=4091;default lock timeout=" + LockTimeout.ToString() + ";";
                else
                    return "Data Source=" + Path + ";Persist Security Info=False;max database size=4091;default lock timeout=" + LockTimeout.ToString() + ";";
            }
            #endregion
            // Reached only for provider values outside the three handled ones.
            return null;
        }
        #endregion GetConnectionString
        #region GetDateSyntax
        /// <summary>
        /// Returns the Syntax for date constants for a specified database provider
        /// </summary>
        /// <param name="providerType">ADO.NET Provider Type</param>
        /// <param name="date">Date as string</param>
        /// <returns></returns>
        public static string GetDateSyntax(DataProviderType providerType, string date)
        {
            // Wraps an already formatted date string in literal delimiters. Access SQL uses #...#,
            // while SQLite and Compact use single quotes. The date text is not reformatted or
            // escaped, so the caller must supply a format the target engine parses. Unhandled
            // providers give null.
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return "#" + date + "#";
                case DataProviderType.SQLite:
                case DataProviderType.SQLCE:
                    return "'" + date + "'";
            }
            return null;
        }
        #endregion GetDateSyntax
        #region GetGuidSyntax
        /// <summary>
        /// Returns the Syntax for Guid constants for a specified database provider
        /// </summary>
        /// <param name="providerType">ADO.NET Provider Type</param>
        /// <param name="Guid">Guid</param>
        /// <returns></returns>
        public static string GetGuidSyntax(DataProviderType providerType, Guid Guid)
        {
            // Guid.ToString() gives the 36-character hyphenated form without braces. OleDb wraps
            // it in the {guid {...}} escape, and the other two providers quote it as a string
            // literal. For SQLite this matches how AddParameterGuid stores GUIDs as text.
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return "{guid {" + Guid.ToString() + "}}";
                case DataProviderType.SQLite:
                case DataProviderType.SQLCE:
                    return "'" + Guid.ToString() + "'";
            }
            return null;
        }
        #endregion GetGuidSyntax
        #region "Parameters"
        /// <summary>
        /// Returns an empty parameter of the provider's class, or null for an unhandled provider
        /// value.
        /// </summary>
        public static DbParameter GetParameter(DataProviderType providerType)
        {
            #region ACCESS
            if (providerType == DataProviderType.OleDb)
            {
                return new OleDbParameter();
            }
            #endregion
            #region SQLite
            if (providerType == DataProviderType.SQLite)
            {
                return new System.Data.SQLite.SQLiteParameter();
            }
            #endregion
            #region SQLCE
            if (providerType == DataProviderType.SQLCE)
            {
                return new System.Data.SqlServerCe.SqlCeParameter();
            }
            #endregion
            return null;
        }

        /// <summary>
        /// Same as the parameterless factory but with a name set. SQLite takes the name through its
        /// constructor, while the other two set ParameterName in an initializer.
        /// </summary>
        public static DbParameter GetParameter(DataProviderType providerType, string parameterName)
        {
            #region ACCESS
            if (providerType == DataProviderType.OleDb)
            {
                return new OleDbParameter() { ParameterName = parameterName };
            }
            #endregion
            #region SQLite
            if (providerType == DataProviderType.SQLite)
            {
                return new System.Data.SQLite.SQLiteParameter(parameterName);
            }
            #endregion
            #region SQLCE
            if (providerType == DataProviderType.SQLCE)
            {
                return new System.Data.SqlServerCe.SqlCeParameter() { ParameterName = parameterName };
            }
            #endregion
            return null;
        }
        /// <summary>
        /// Works with any provider because it asks the command to create its own parameter.
        /// SourceColumn lets a data adapter copy the named DataRow column into this parameter
        /// during Update. A null command throws ArgumentException naming "command".
        /// </summary>
        public static void AddParameterToCommandWithSourceColumn(IDbCommand command, string parameterName, string sourceColumn)
        {
            if (null == command)
            {
                throw new System.ArgumentException("Database command cannot be null", "command");
            }

            IDbDataParameter param = command.CreateParameter();

            param.ParameterName = parameterName;
            param.SourceColumn = sourceColumn;
            command.Parameters.Add(param);
        }

        /// <summary>
        /// Provider-specific counterpart of AddParameterToCommandWithSourceColumn. It returns the
        /// parameter instead of adding it to a command, or null for an unhandled provider.
        /// </summary>
        public static DbParameter GetParameterWithSourceColumn(DataProviderType providerType, string parameterName, string sourceColumn)
        {
            #region ACCESS
            if (providerType == DataProviderType.OleDb)
            {
                return new OleDbParameter() { ParameterName = parameterName, SourceColumn = sourceColumn };
            }
            #endregion
            #region SQLite
            if (providerType == DataProviderType.SQLite)
            {
                return new System.Data.SQLite.SQLiteParameter(parameterName) { SourceColumn = sourceColumn };
            }
            #endregion
            #region SQLCE
            if (providerType == DataProviderType.SQLCE)
            {
                return new System.Data.SqlServerCe.SqlCeParameter() { ParameterName = parameterName, SourceColumn = sourceColumn };
            }
            #endregion
            return null;
        }

        /// <summary>
        /// Creates a typed parameter from a CLR type. The OleDb and SQLCE branches use the
        /// OleDbType mapping from TranslateType, and SQLite uses the DbType mapping from
        /// TranslateSQLiteType. Both translators throw for types they do not list, so for example a
        /// float or a nullable int fails here before any parameter exists.
        /// </summary>
        public static DbParameter GetParameter(DataProviderType providerType, string Name, Type Type, object Value)
        {
            #region ACCESS
            if (providerType == DataProviderType.OleDb)
            {
                return new OleDbParameter(Name, TranslateType(Type)) { Value = Value };
            }
            #endregion
            #region SQLite
            if (providerType == DataProviderType.SQLite)
            {
                return new System.Data.SQLite.SQLiteParameter(Name, TranslateSQLiteType(Type)) { Value = Value };
            }
            #endregion
            #region SQLCE
            if (providerType == DataProviderType.SQLCE)
            {
                return new System.Data.SqlServerCe.SqlCeParameter(Name, (object)TranslateType(Type)) { Value = Value };
            }
            #endregion
            return null;
        }

        /// <summary>
        /// Provider-neutral way to add a named value. The provider infers the parameter type from
        /// the value's runtime type. A null command throws ArgumentException naming "command".
        /// </summary>
        public static void AddParameterToCommandWithValue(IDbCommand command, string parameterName, object value)
        {
            if (null == command)
            {
                throw new System.ArgumentException("Database command cannot be null", "command");
            }

            IDbDataParameter param = command.CreateParameter();

            param.ParameterName = parameterName;
            param.Value = value;
            command.Parameters.Add(param);
        }

        /// <summary>
        /// Maps a CLR type to an OleDbType through a chain of exact type comparisons. The initial
        /// IUnknown is always either replaced or abandoned by the final throw. Derived types and
        /// nullable wrappers do not match, and any unlisted type throws a plain Exception whose
        /// message names the type.
        /// </summary>
        private static OleDbType TranslateType(Type type)
        {
            OleDbType rType = OleDbType.IUnknown;
            if (type == typeof(String))
                rType = OleDbType.VarChar;
            else if (type == typeof(double))
                rType = OleDbType.Double;
            else if (type == typeof(Guid))
                rType = OleDbType.Guid;
            else if (type == typeof(int))
                rType = OleDbType.Integer;
            else if (type == typeof(Int32))
                rType = OleDbType.Integer;
            else if (type == typeof(Int16))
                rType = OleDbType.SmallInt;
            else if (type == typeof(Int64))
                rType = OleDbType.BigInt;
            else if (type == typeof(DateTime))
                rType = OleDbType.Date;
            else if (type == typeof(byte[]))
                rType = OleDbType.LongVarBinary;
            else if (type == typeof(Boolean))
                rType = OleDbType.Boolean;
            else if (type == typeof(bool))
                rType = OleDbType.Boolean;
            else if (type == typeof(byte))
                rType = OleDbType.Boolean;
            else if (type == typeof(decimal))
                rType = OleDbType.Decimal;
            else
                throw new Exception("ERROR - unhandled type. " + type.ToString());
            return rType;
        }
        /// <summary>
        /// DbType counterpart of TranslateType, used for SQLite parameters. Byte arrays map to
        /// DbType.Object, and DateTime maps to DbType.Date. Unlisted types throw a plain Exception
        /// in the same way.
        /// </summary>
        private static System.Data.DbType TranslateSQLiteType(Type type)
        {
            System.Data.DbType rType = System.Data.DbType.Object;
            if (type == typeof(String)) rType = System.Data.DbType.String;
            else if (type == typeof(double)) rType = System.Data.DbType.Double;
            else if (type == typeof(Guid)) rType = System.Data.DbType.Guid;
            else if (type == typeof(int)) rType = System.Data.DbType.Int32;
            else if (type == typeof(Int32)) rType = System.Data.DbType.Int32;
            else if (type == typeof(Int16)) rType = System.Data.DbType.Int16;
            else if (type == typeof(Int64)) rType = System.Data.DbType.Int64;
            else if (type == typeof(DateTime)) rType = System.Data.DbType.Date;
            else if (type == typeof(byte[])) rType = System.Data.DbType.Object;
            else if (type == typeof(Boolean)) rType = System.Data.DbType.Boolean;
            else if (type == typeof(bool)) rType = System.Data.DbType.Boolean;
            else if (type == typeof(byte)) rType = System.Data.DbType.Boolean;
            else if (type == typeof(decimal)) rType = System.Data.DbType.Decimal;
            else
                throw new Exception("ERROR - unhandled type. " + type.ToString());
            return rType;
        }

        /// <summary>
        /// SqlDbType-typed parameters exist only for SQL Server Compact. Passing any other provider
        /// throws instead of returning null.
        /// </summary>
        public static DbParameter GetParameter(DataProviderType providerType, string Name, System.Data.SqlDbType type)
        {
            #region SQLCE
            if (providerType == DataProviderType.SQLCE)
            {
                return new System.Data.SqlServerCe.SqlCeParameter(Name, type);
            }
            #endregion
            throw new Exception("this function should only be called for SQLCE databases");
        }
        /// <summary>
        /// Unnamed form of the SqlDbType overload, with the same restriction to SQLCE.
        /// </summary>
        public static DbParameter GetParameter(DataProviderType providerType, System.Data.SqlDbType type)
        {
            #region SQLCE
            if (providerType == DataProviderType.SQLCE)
            {
                return new System.Data.SqlServerCe.SqlCeParameter() { SqlDbType = type };
            }
            #endregion
            throw new Exception("this function should only be called for SQLCE databases");
        }
        /// <summary>
        /// Each provider class infers the parameter type from the runtime type of Value. Unhandled
        /// provider values return null.
        /// </summary>
        public static DbParameter GetParameter(DataProviderType providerType, string Name, object Value)
        {
            #region ACCESS
            if (providerType == DataProviderType.OleDb)
            {
                return new OleDbParameter(Name, Value);
            }
            #endregion
            #region SQLite
            if (providerType == DataProviderType.SQLite)
            {
                return new System.Data.SQLite.SQLiteParameter(Name, Value);
            }
            #endregion
            #region SQLCE
            if (providerType == DataProviderType.SQLCE)
            {
                return new System.Data.SqlServerCe.SqlCeParameter(Name, Value);
            }
            #endregion
            return null;

        }

        #endregion
        /// <summary>
        /// Wraps the adapter in a command builder, which derives insert, update and delete commands
        /// from the adapter's select command. Any provider other than OleDb and SQLCE takes the
        /// SQLite branch. An adapter of a different class than the provider expects throws
        /// InvalidCastException at the cast.
        /// </summary>
        public static DbCommandBuilder BuildCommand(DataProviderType providerType, IDbDataAdapter DataAdapter)
        {
            #region ACCESS
            if (providerType == DataProviderType.OleDb)
            {
                return new OleDbCommandBuilder((OleDbDataAdapter)DataAdapter);
            }
            #endregion
            #region SQLCE
            if (providerType == DataProviderType.SQLCE)
            {
                return new System.Data.SqlServerCe.SqlCeCommandBuilder((System.Data.SqlServerCe.SqlCeDataAdapter)DataAdapter);
            }
            #endregion
            #region SQLite
            return new System.Data.SQLite.SQLiteCommandBuilder((System.Data.SQLite.SQLiteDataAdapter)DataAdapter);
            #endregion
        }
        /// <summary>
        /// Same selection and casts as the IDbDataAdapter overload, for callers holding a
        /// DbDataAdapter.
        /// </summary>
        public static DbCommandBuilder BuildCommand(DataProviderType providerType, DbDataAdapter DataAdapter)
        {
            #region ACCESS
            if (providerType == DataProviderType.OleDb)
            {
                return new OleDbCommandBuilder((OleDbDataAdapter)DataAdapter);
            }
            #endregion
            #region SQLCE
            if (providerType == DataProviderType.SQLCE)
            {
                return new System.Data.SqlServerCe.SqlCeCommandBuilder((System.Data.SqlServerCe.SqlCeDataAdapter)DataAdapter);
            }
            #endregion
            #region SQLite
            return new System.Data.SQLite.SQLiteCommandBuilder((System.Data.SQLite.SQLiteDataAdapter)DataAdapter);
            #endregion
        }
        /// <summary>
        /// Converts a value read from a GUID column. For OleDb and SQLCE the column yields a boxed
        /// Guid, which is unboxed directly. For SQLite, or when no provider is given, the value is
        /// parsed from its string form, matching the text stored by AddParameterGuid. A null value
        /// or DBNull.Value throws in both paths.
        /// </summary>
        public static Guid GetGUID(DataProviderType? providerType, object GUID)
        {
            if (providerType != null && (providerType == DataProviderType.OleDb || providerType == DataProviderType.SQLCE))
                return (Guid)GUID;
            return new Guid(GUID.ToString());
        }
        /// <summary>
        /// OleDb and SQLCE return a boxed int that can be unboxed directly. Other providers may
        /// hand back another numeric type, such as Int64 for SQLite integers. Convert.ToInt32
        /// converts it and throws OverflowException outside the Int32 range.
        /// </summary>
        public static int Getint(DataProviderType providerType, object num)
        {
            if (providerType == DataProviderType.OleDb || providerType == DataProviderType.SQLCE)
                return (int)num;
            return Convert.ToInt32(num);
        }
        /// <summary>
        /// Adds an explicitly typed Int32 parameter through the command's own CreateParameter, so
        /// it works for any provider.
        /// </summary>
        public static void AddParameterInt32(IDbCommand cmd, string name, Int32 value)
        {
            IDbDataParameter param = cmd.CreateParameter();
            param.ParameterName = name;
            param.DbType = DbType.Int32;
            param.Value = value;
            cmd.Parameters.Add(param);
        }
        /// <summary>
        /// A null value is sent as DBNull.Value, because ADO.NET treats a parameter whose Value is
        /// null as having no value supplied, whereas DBNull sends an SQL NULL.
        /// </summary>
        public static void AddParameterNullableInt32(IDbCommand cmd, string name, Int32? value)
        {
            IDbDataParameter param = cmd.CreateParameter();
            param.ParameterName = name;
            param.DbType = DbType.Int32;
            if (value == null)
            {
                param.Value = DBNull.Value;
            }
            else
            {
                param.Value = value.Value;
            }
            cmd.Parameters.Add(param);
        }
        /// <summary>
        /// Types the parameter as DbType.Date. How much of the time part each provider keeps is
        /// decided by that provider.
        /// </summary>
        public static void AddParameterDate(IDbCommand cmd, string name, DateTime value)
        {
            IDbDataParameter param = cmd.CreateParameter();
            param.ParameterName = name;
            param.DbType = System.Data.DbType.Date;
            param.Value = value;
            cmd.Parameters.Add(param);
        }
        /// <summary>
        /// Adds an ANSI string parameter with a declared size. A null value always becomes
        /// DBNull.Value. An empty string becomes DBNull.Value only when emptyMeansNull is true;
        /// otherwise "" is stored as an empty string.
        /// </summary>
        public static void AddParameterAnsiString(IDbCommand cmd, string name, string value, int size, bool emptyMeansNull)
        {
            IDbDataParameter param = cmd.CreateParameter();
            param.ParameterName = name;
            param.DbType = System.Data.DbType.AnsiString;
            param.Size = size; // the size here is NOT the number of elements in the array. It is the number of 8-bit chars in the UTF-8 encoding
            // therefore, if the size is 2, then the string has capacity for 2 chars in ANSI, but only 1 in sqlite, where te unicode normally uses 2 bytes per char.

            if (emptyMeansNull && value == String.Empty)
            {
                value = null;
            }
            param.Value = (object)value ?? DBNull.Value;
            cmd.Parameters.Add(param);
        }
        /// <summary>
        /// Same null and empty handling as AddParameterAnsiString, but typed as DbType.String for
        /// Unicode text.
        /// </summary>
        public static void AddParameterUnicodeString(IDbCommand cmd, string name, string value, int size, bool emptyMeansNull)
        {
            IDbDataParameter param = cmd.CreateParameter();
            param.ParameterName = name;
            param.DbType = System.Data.DbType.String;
            param.Size = size;

            if (emptyMeansNull && value == String.Empty)
            {
                value = null;
            }
            param.Value = (object)value ?? DBNull.Value;
            cmd.Parameters.Add(param);
        }
        /// <summary>
        /// Adds a GUID parameter. For SQLite it is stored as text: a StringFixedLength parameter of
        /// size 38 holding Guid.ToString(), which is 36 characters. GetGUID parses it back from
        /// that text. Other providers, or a null providerType, get a native Guid parameter.
        /// </summary>
        public static void AddParameterGuid(IDbCommand cmd, string name, Guid value, DataProviderType? providerType)
        {
            IDbDataParameter param = cmd.CreateParameter();
            param.ParameterName = name;
            if (providerType != null && providerType.Value == DataProviderType.SQLite)
            {
                param.DbType = System.Data.DbType.StringFixedLength;
                param.Size = 38;
                param.Value = value.ToString();
            }
            else
            {
                param.DbType = System.Data.DbType.Guid;
                param.Value = value;
            }
            cmd.Parameters.Add(param);
            

        }

        /// <summary>
        /// Compacts with both passwords empty. For SQL Server Compact, that means the current
        /// password is read from the .dat file and the password is left as it is.
        /// </summary>
        public static void CompactDatabase(DataProviderType providerType, string DatabaseFullPath, out string compactErrorMessage)
        {
            CompactDatabase(providerType, DatabaseFullPath, string.Empty, string.Empty, out compactErrorMessage);
        }

        /// <summary>
        /// Dispatches on provider. SQLite has no case, so it returns with an empty message and the
        /// file untouched. The current and new passwords are passed in the reversed order that
        /// CompactSQLCEDatabase declares, so each one lands in the matching parameter.
        /// </summary>
        public static void CompactDatabase(DataProviderType providerType, string DatabaseFullPath, string currentPassword, string newPassword, out string compactErrorMessage)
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
        /// An empty currentPassword falls back to the password stored in the .dat file. Nothing
        /// here catches exceptions, so a wrong password or a locked file propagates to the caller,
        /// unlike the Access path. On success, compactErrorMessage holds a success text rather than
        /// an error.
        /// </summary>
        private static void CompactSQLCEDatabase(string DatabaseFullPath, string newPassword, string currentPassword, out string compactErrorMessage)
        {
            compactErrorMessage = string.Empty;
            System.Data.SqlServerCe.SqlCeEngine en;
            string currentCEPassword;
            if (string.IsNullOrEmpty(currentPassword))
                currentCEPassword = DBFactory.GetPassword(DataProviderType.SQLCE, DatabaseFullPath);
            else
                currentCEPassword = currentPassword;
            // The connection string is built with GetConnectionString, so a non-empty current
            // password also adds the encryption settings needed to open an encrypted file.
            en = new System.Data.SqlServerCe.SqlCeEngine(GetConnectionString(DataProviderType.SQLCE, DatabaseFullPath, currentCEPassword));
            if (string.IsNullOrEmpty(newPassword))
            {
                // Compact(null) rebuilds the database in place and keeps its existing settings.
                en.Compact(null);
                compactErrorMessage = "Successfully compacted and repaired the CenterPoint database";
            }
            else
            {
                // The destination string has an empty Data Source, so the database is again
                // compacted in place, but now re-keyed with the new password.
                en.Compact("Data Source=;Password=" + newPassword + ";");
                compactErrorMessage = "Successfully compacted/repaired/updated password on the CenterPoint database";
            }
        }

        /// <summary>
        /// Compacts an Access file with the Jet engine through late-bound COM. It writes a
        /// compacted copy beside the original, deletes the original, then renames the copy into its
        /// place. Every exception is caught and turned into the returned message, so the caller has
        /// to read compactErrorMessage to learn whether it failed.
        /// </summary>
        private static void CompactJETDatabase(string DatabaseFullPath, out string compactErrorMessage)
        {
            try
            {
                // GetTypeFromProgID returns null when the COM class is not registered.
                // CreateInstance then throws, and the catch block below reports it.
                Type type = Type.GetTypeFromProgID("JRO.JetEngine");
                object jetEngineInstance = Activator.CreateInstance(type);

                Object[] attributes = new object[2];
                // Source and destination both use the same fixed password and Engine Type=5, so
                // the compacted copy keeps the original's format and password.
                string srcConnection = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password=<access-db-password>;"
                    + "Data Source=" + DatabaseFullPath + ";"
                    + "Jet OLEDB:Engine Type=5;";
                string dstConnection = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password=<access-db-password>;"
                    + "Data Source=" + Path.GetDirectoryName(DatabaseFullPath) + "\\RepairedCenterPoint.mdb;"
                    + "Jet OLEDB:Engine Type=5;";
                attributes[0] = srcConnection;
                attributes[1] = dstConnection;

                // Invokes the COM object's CompactDatabase method by name, with the source and
                // destination connection strings as its two arguments.
                type.InvokeMember("CompactDatabase", BindingFlags.InvokeMethod, null, jetEngineInstance,
                    attributes);

                // The original must be deleted first, because File.Move throws when the
                // destination file already exists.
                File.Delete(DatabaseFullPath);
                File.Move(Path.GetDirectoryName(DatabaseFullPath) + "\\RepairedCenterPoint.mdb", DatabaseFullPath);
                compactErrorMessage = "Successfully compacted and repaired the CenterPoint database";
            }
            catch (Exception ex)
            {
                // Puts the message, the stack trace and any inner exception message into the out
                // parameter. Nothing is rethrown.
                compactErrorMessage = "Failed to compact and repair Centerpoint database before update: "
                    + ex.Message + Environment.NewLine + ex.StackTrace + Environment.NewLine
                    + (ex.InnerException != null ? ex.InnerException.Message : string.Empty);
            }
        }
        /// <summary>
        /// Lists the user tables of a database, opening and closing a connection on each call. The
        /// column layout of the returned table differs by provider, because each provider uses its
        /// own schema source. Unhandled providers give null.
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
            }
            return null;
        }
        /// <summary>
        /// Returns column metadata for one table, using the schema-table layout of each provider's
        /// data reader. Unhandled providers give null.
        /// </summary>
        public static DataTable GetSchemaForTable(DataProviderType providerType, string conn, string tableName)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return GetAccessTableSchema(conn, tableName);
                case DataProviderType.SQLCE:
                    return GetSQLCETableSchema(conn, tableName);
                case DataProviderType.SQLite:
                    return GetSQLiteTableSchema(conn, tableName);
            }
            return null;
        }
        /// <summary>
        /// TableDirect lets the command text be just the table name. KeyInfo adds key and
        /// base-column details to the schema table. The returned DataTable stays usable after the
        /// reader and connection are disposed.
        /// </summary>
        private static DataTable GetAccessTableSchema(string conn, string tableName)
        {
            using (OleDbConnection dbconn = new OleDbConnection(conn))
            {
                dbconn.Open();
                using (OleDbCommand comm = new OleDbCommand(tableName, dbconn))
                {
                    comm.CommandType = CommandType.TableDirect;
                    using (OleDbDataReader reader = comm.ExecuteReader(CommandBehavior.KeyInfo))
                    {
                        return reader.GetSchemaTable();
                    }
                }
            }
        }

        /// <summary>
        /// Same TableDirect and KeyInfo approach as the Access version, using the SQL Server
        /// Compact classes.
        /// </summary>
        private static DataTable GetSQLCETableSchema(string conn, string tableName)
        {
            using (System.Data.SqlServerCe.SqlCeConnection dbconn = new System.Data.SqlServerCe.SqlCeConnection(conn))
            {
                dbconn.Open();
                using (System.Data.SqlServerCe.SqlCeCommand comm = new System.Data.SqlServerCe.SqlCeCommand(tableName, dbconn))
                {
                    comm.CommandType = CommandType.TableDirect;
                    using (System.Data.SqlServerCe.SqlCeDataReader reader = comm.ExecuteReader(CommandBehavior.KeyInfo))
                    {
                        return reader.GetSchemaTable();
                    }
                }
            }
        }
        /// <summary>
        /// The table name passed to the constructor is replaced by a SELECT ... WHERE 1=0 query,
        /// which returns no rows but full column metadata. Embedded double quotes are doubled, so
        /// a"b becomes "a""b". A null name becomes an empty quoted identifier.
        /// </summary>
        private static DataTable GetSQLiteTableSchema(string conn, string tableName)
        {
            using (System.Data.SQLite.SQLiteConnection dbconn = new System.Data.SQLite.SQLiteConnection(conn, true))
            {
                dbconn.Open();
                using (System.Data.SQLite.SQLiteCommand comm = new System.Data.SQLite.SQLiteCommand(tableName, dbconn))
                {
                    comm.CommandText = "select * from \"" + (tableName ?? string.Empty).Replace("\"", "\"\"") + "\" where 1=0";
                    using (System.Data.SQLite.SQLiteDataReader reader = comm.ExecuteReader(CommandBehavior.KeyInfo))
                    {
                        return reader.GetSchemaTable();
                    }
                }
            }
        }
        /// <summary>
        /// The four restriction slots are catalog, schema, table name and table type. Only the type
        /// is set, to "TABLE", so every user table is returned and views and system tables are left
        /// out.
        /// </summary>
        private static DataTable GetAccessSchema(string conn)
        {
            using (OleDbConnection dbconn = new OleDbConnection(conn))
            {
                dbconn.Open();
                return dbconn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, new Object[] { null, null, null, "TABLE" });
            }
        }

        /// <summary>
        /// Reads every row of INFORMATION_SCHEMA.TABLES without a filter. The result is the first
        /// table the adapter fills.
        /// </summary>
        private static DataTable GetSQLCESchema(string conn)
        {
            using (System.Data.SqlServerCe.SqlCeConnection dbconn = new System.Data.SqlServerCe.SqlCeConnection(conn))
            {
                dbconn.Open();
                using (System.Data.SqlServerCe.SqlCeCommand cmd = new System.Data.SqlServerCe.SqlCeCommand("SELECT * FROM INFORMATION_SCHEMA.TABLES", dbconn))
                {
                    using (System.Data.SqlServerCe.SqlCeDataAdapter da = new System.Data.SqlServerCe.SqlCeDataAdapter(cmd))
                    {
                        DataSet pSchema = new DataSet();
                        da.Fill(pSchema);
                        return pSchema.Tables[0];
                    }
                }
            }
        }
        /// <summary>
        /// Uses the same four-slot restriction as the Access version: catalog, schema, name and
        /// "TABLE" type.
        /// </summary>
        private static DataTable GetSQLiteSchema(string conn)
        {
            using (System.Data.SQLite.SQLiteConnection dbconn = new System.Data.SQLite.SQLiteConnection(conn, true))
            {
                dbconn.Open();
                return dbconn.GetSchema("Tables", new string[] { null, null, null, "TABLE" });
            }
        }
        /// <summary>
        /// Returns one table describing indexes for tableName, opening and closing a connection per
        /// call. The restriction slot for the table name differs by provider: the fifth for OleDb
        /// and the third for SQLite. SQL Server Compact instead filters INFORMATION_SCHEMA.INDEXES
        /// through a parameter. Column layouts differ per provider, and unhandled providers return
        /// null.
        /// </summary>
        public static DataTable GetIndexesForTable(DataProviderType providerType, string conn, string tableName)
        {
            DataTable schemaTable;
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    using (OleDbConnection oleconn = new OleDbConnection(conn))
                    {
                        oleconn.Open();
                        schemaTable = oleconn.GetOleDbSchemaTable(OleDbSchemaGuid.Indexes, new Object[] { null, null, null, null, tableName });
                    }
                    break;
                case DataProviderType.SQLCE:
                    using (System.Data.SqlServerCe.SqlCeConnection dbconn = new System.Data.SqlServerCe.SqlCeConnection(conn))
                    {
                        dbconn.Open();
                        using (System.Data.SqlServerCe.SqlCeCommand cmd = new System.Data.SqlServerCe.SqlCeCommand("SELECT * FROM INFORMATION_SCHEMA.INDEXES WHERE TABLE_NAME = @TableName", dbconn))
                        {
                            cmd.Parameters.AddWithValue("@TableName", tableName);
                            using (System.Data.SqlServerCe.SqlCeDataAdapter da = new System.Data.SqlServerCe.SqlCeDataAdapter(cmd))
                            {
                                DataSet pSchema = new DataSet();
                                da.Fill(pSchema);
                                schemaTable = pSchema.Tables[0];
                            }
                        }
                    }
                    break;
                case DataProviderType.SQLite:
                    using (System.Data.SQLite.SQLiteConnection cnn = new System.Data.SQLite.SQLiteConnection(conn, true))
                    {
                        cnn.Open();
                        schemaTable = cnn.GetSchema("Indexes", new String[] { null, null, tableName });
                    }
                    break;
                default:
                    return null;
            }
            return schemaTable;
        }

        /// <summary>
        /// Reads the whole .dat file, decrypts it, and reads the plaintext as code page 1252 text.
        /// If the file is missing, the result is null, and GetConnectionString then builds an
        /// unprotected connection string.
        /// </summary>
        private static string GetCenterpointLocalDBPasswordFromFile(string sFile)
        {
            string sCPLocalDBPassword = null;
            if (File.Exists(sFile))
            {
                Data encryptedPassword = Decrypt(File.ReadAllBytes(sFile), GetPasswordEncKey());
                sCPLocalDBPassword = encryptedPassword.GetText(Data.CODE_PAGE_1252);
            }
            return sCPLocalDBPassword;
        }

        /// <summary>
        /// Wraps the ciphertext and key in Data objects and decrypts them with the library's
        /// Symmetric class configured for Rijndael.
        /// </summary>
        private static Data Decrypt(byte[] value, byte[] key)
        {
            return
                new WeltaRia.WebCommon.Encryption.Symmetric(WeltaRia.WebCommon.Encryption.Symmetric.Provider.Rijndael, true).Decrypt
                (
                    new Data(value),
                    new Data(key)
                );
        }

        /// <summary>
        /// Returns a 32-byte array that Decrypt uses as the key. Enumerable.Reverse yields the
        /// buffer in reverse order, and ToArray materializes it into a new array.
        /// </summary>
        private static byte[] GetPasswordEncKey()
        {
            byte[] buffer = new byte[32];

            return Enumerable.Reverse(buffer).ToArray();
        }
    }
}
