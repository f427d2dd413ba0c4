/*
 * Creates and maps ADO.NET objects for three local database engines: Jet through OleDb, SQLite,
 * and SQL Server Compact. The engine is chosen by a DataProviderType value, or found from an
 * existing connection, command, file extension or directory contents. Callers usually pick a
 * provider and build a connection string with GetConnectionString. They then get connections,
 * commands, adapters, parameters and command builders from switch-based factories, most of which
 * return null for an unknown provider. The AddParameter helpers go through
 * IDbCommand.CreateParameter instead, so they work with any of the three. The SQL CE password is
 * kept encrypted in a .dat file beside the database; it is written when a new password is set and
 * read back by GetPassword and the compact routines.
 */
using System;
using System.IO;
using System.Linq;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.LocalDataAccess
{
    /// <summary>
    /// Holds no instance state; the only mutable state is the lock timeout below, which is shared
    /// by every caller in the process and read each time a SQL CE connection string is built.
    /// </summary>
    internal static class DBFactory
    {
        /// <summary>
        /// Zero means "never set", which is how the getter tells when to fall back to its default.
        /// </summary>
        private static int m_iLockTimeout = 0;
        public static int LockTimeout
        {
            get
            {
                // A zero backing value yields 5000, so setting LockTimeout to 0 restores the
                // default rather than storing a zero timeout. Any other value, negatives included,
                // is returned as stored.
                if (m_iLockTimeout == 0)
                {
                    // return a default
                    return 5000;
                }
                else
                {
                    return m_iLockTimeout;
                }
            }

            set
            {
                m_iLockTimeout = value;
            }
        }

        #region GetConnection Overloads
        /// <summary>
        /// The SQLite connection is created with ParseViaFramework on, the same choice the string
        /// overload makes through its second constructor argument, so both overloads parse
        /// connection strings the same way.
        /// </summary>
        public static System.Data.Common.DbConnection GetConnection(DataProviderType providerType)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new System.Data.OleDb.OleDbConnection();

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteConnection { ParseViaFramework = true };
                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeConnection();
                default:
                    return null;
            }

        }

        /// <summary>
        /// Maps a live connection back to its provider by its concrete class. A null connection
        /// raises NullReferenceException, and a connection of any other class raises
        /// InvalidOperationException, so callers never get a default provider from here.
        /// </summary>
        public static DataProviderType GetDataProviderTypeFromConnection(System.Data.Common.DbConnection Connection)
        {
            DataProviderType retValue;
            if (Connection == null)
            {
                throw new NullReferenceException();
            }

            if (Connection is System.Data.OleDb.OleDbConnection)
            {
                retValue = DataProviderType.OleDb;
            }
            else if (Connection is System.Data.SQLite.SQLiteConnection)
            {
                retValue = DataProviderType.SQLite;

            }
            else if (Connection is System.Data.SqlServerCe.SqlCeConnection)
            {
                retValue = DataProviderType.SQLCE;
            }
            else
            {
                throw new InvalidOperationException();
            }

            return retValue;
        }

        /// <summary>
        /// Same mapping as the DbConnection overload, for callers that only hold the interface; the
        /// GetCommand overloads without an explicit provider use this one.
        /// </summary>
        public static DataProviderType GetDataProviderTypeFromConnection(System.Data.IDbConnection connection)
        {
            DataProviderType retValue;
            if (connection == null)
            {
                throw new NullReferenceException();
            }
            else if (connection is System.Data.OleDb.OleDbConnection)
            {
                retValue = DataProviderType.OleDb;
            }
            else if (connection is System.Data.SQLite.SQLiteConnection)
            {
                retValue = DataProviderType.SQLite;

            }
            else if (connection is System.Data.SqlServerCe.SqlCeConnection)
            {
                retValue = DataProviderType.SQLCE;
            }
            else
            {
                throw new InvalidOperationException();
            }

            return retValue;
        }

        /// <summary>
        /// Finds the provider from the command's concrete class so GetDataAdapter(IDbCommand) can
        /// build a matching adapter; null or unknown commands throw as the connection overloads do.
        /// </summary>
        public static DataProviderType GetDataProviderTypeFromCommand(System.Data.IDbCommand cmd)
        {
            DataProviderType retValue;
            if (cmd == null)
            {
                throw new NullReferenceException();
            }
            else if (cmd is System.Data.OleDb.OleDbCommand)
            {
                retValue = DataProviderType.OleDb;
            }
            else if (cmd is System.Data.SQLite.SQLiteCommand)
            {
                retValue = DataProviderType.SQLite;

            }
            else if (cmd is System.Data.SqlServerCe.SqlCeCommand)
            {
                retValue = DataProviderType.SQLCE;
            }
            else
            {
                throw new InvalidOperationException();
            }

            return retValue;
        }

        /// <summary>
        /// Probes the folder for databaseName with each provider's extension, in the order SQL CE,
        /// SQLite, then Jet, and the first file found wins. For example, with both local.sdf and
        /// local.db3 present, SQLCE and the .sdf path are returned.
        /// </summary>
        public static DataProviderType GetDataProviderTypeFromDirectory(string directoryToSearch, string databaseName, out string databasePath)
        {
            DataProviderType retValue = DataProviderType.OleDb;
            // When none of the three files exists, databasePath stays null and the initial OleDb
            // value is returned, so callers must check the path, not the provider, to know whether
            // a file was found.
            databasePath = null;

            // DirectoryInfo.FullName turns a relative directory into an absolute one, so the
            // returned path is absolute even when the argument was not.
            DirectoryInfo dir = new DirectoryInfo(directoryToSearch);
            string searchPath = dir.FullName;
            // GetDbFileExtension returns the extension without a dot, so the dot is added here.
            if (System.IO.File.Exists(Path.Combine(searchPath, databaseName + '.' + GetDbFileExtension(DataProviderType.SQLCE))))
            {
                databasePath = Path.Combine(searchPath, databaseName + '.' + GetDbFileExtension(DataProviderType.SQLCE));
                retValue = DataProviderType.SQLCE;
            }
            else if (System.IO.File.Exists(Path.Combine(searchPath, databaseName + '.' + GetDbFileExtension(DataProviderType.SQLite))))
            {
                databasePath = Path.Combine(searchPath, databaseName + '.' + GetDbFileExtension(DataProviderType.SQLite));
                retValue = DataProviderType.SQLite;
            }
            else if (System.IO.File.Exists(Path.Combine(searchPath, databaseName + '.' + GetDbFileExtension(DataProviderType.OleDb))))
            {
                databasePath = Path.Combine(searchPath, databaseName + '.' + GetDbFileExtension(DataProviderType.OleDb));
                retValue = DataProviderType.OleDb;
            }

            return retValue;
        }

        /// <summary>
        /// Unlike the other switches, an unknown provider throws NotImplementedException here
        /// instead of returning null.
        /// </summary>
        public static string GetPassword(DataProviderType providerType, string dbLocation)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    // Jet uses one fixed literal, the same one CompactJETDatabase puts into both
                    // of its connection strings, so the two must change together.
                    return "JET_DB_PASSWORD_PLACEHOLDER";

                case DataProviderType.SQLite:
                    // SQLite databases have no password here, so GetConnectionString builds the
                    // string without a Password part.
                    return null;

                // The .dat path is the database's folder plus its file name with the extension
                // swapped. For example, data\local.sdf gives data\local.dat, the same path the
                // password setter writes. A missing file gives null, which produces an unencrypted
                // SQL CE connection string.
                case DataProviderType.SQLCE:
                    // Read the local database password from a file.  Because of the way SQLCE encrypts the password
                    // we can't get it back without doing some strange checks...so we write it out to a dat file
                    return GetCenterpointLocalDBPasswordFromFile(Path.GetDirectoryName(dbLocation) + @"\" + Path.GetFileNameWithoutExtension(dbLocation) + ".dat");

                default:
                    throw new NotImplementedException();
            }
        }

        #endregion

        #region GetConnection Overloads
        /// <summary>
        /// Same choice of class as the parameterless overload, but opened on the given connection
        /// string. The SQLite constructor's true argument keeps parsing consistent with
        /// ParseViaFramework above.
        /// </summary>
        public static System.Data.Common.DbConnection GetConnection(DataProviderType providerType, string conn)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new System.Data.OleDb.OleDbConnection(conn);

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteConnection(conn, true);

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeConnection(conn);

                default:
                    return null;
            }
        }
        #endregion

        #region GetCommand Overloads
        public static System.Data.Common.DbCommand GetCommand(DataProviderType providerType)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new System.Data.OleDb.OleDbCommand();

                case DataProviderType.SQLite:
                    // Created bare; the caller sets CommandText and Connection afterwards.
                    var cmd = new System.Data.SQLite.SQLiteCommand();

                    return cmd;

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeCommand();

                default:
                    return null;
            }
        }

        /// <summary>
        /// Finds the provider from the connection, so a null or unknown connection throws before
        /// any command is made.
        /// </summary>
        public static System.Data.Common.DbCommand GetCommand(string cmdText, System.Data.IDbConnection conn)
        {
            DataProviderType providerType = GetDataProviderTypeFromConnection(conn);
            return GetCommand(providerType, cmdText, conn);
        }
        /// <summary>
        /// The connection is cast to the provider's own class, so passing a connection from a
        /// different provider than providerType fails with InvalidCastException. A null connection
        /// casts cleanly and gives a command with no connection yet.
        /// </summary>
        public static System.Data.Common.DbCommand GetCommand(DataProviderType providerType, string sSQL, System.Data.IDbConnection conn)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new System.Data.OleDb.OleDbCommand(sSQL, (System.Data.OleDb.OleDbConnection)conn);

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteCommand(sSQL, (System.Data.SQLite.SQLiteConnection)conn);

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeCommand(sSQL, (System.Data.SqlServerCe.SqlCeConnection)conn);

                default:
                    return null;
            }
        }

        /// <summary>
        /// Same as the two-argument form, also enlisting the command in the transaction; the
        /// provider is still found from the connection, not the transaction.
        /// </summary>
        public static System.Data.Common.DbCommand GetCommand(string cmdText, System.Data.IDbConnection connection, System.Data.IDbTransaction transaction)
        {
            DataProviderType providerType = GetDataProviderTypeFromConnection(connection);
            return GetCommand(providerType, cmdText, connection, transaction);
        }

        /// <summary>
        /// Both connection and transaction are cast to the provider's classes, so all three must
        /// come from the same provider; null for either is allowed by the casts.
        /// </summary>
        public static System.Data.Common.DbCommand GetCommand(DataProviderType providerType, string sSQL, System.Data.IDbConnection conn, System.Data.IDbTransaction trans)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new System.Data.OleDb.OleDbCommand(sSQL, (System.Data.OleDb.OleDbConnection)conn, (System.Data.OleDb.OleDbTransaction)trans);

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteCommand(sSQL, (System.Data.SQLite.SQLiteConnection)conn, (System.Data.SQLite.SQLiteTransaction)trans);

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeCommand(sSQL, (System.Data.SqlServerCe.SqlCeConnection)conn, (System.Data.SqlServerCe.SqlCeTransaction)trans);

                default:
                    return null;
            }
        }
        #endregion

        #region GetDataAdapter

        /// <summary>
        /// Returns an adapter with no commands; the caller assigns SelectCommand and the others.
        /// </summary>
        public static System.Data.Common.DbDataAdapter GetDataAdapter(DataProviderType providerType)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new System.Data.OleDb.OleDbDataAdapter();

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteDataAdapter();

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeDataAdapter();

                default:
                    return null;
            }
        }

        /// <summary>
        /// The adapter's provider follows the command's concrete class, found by
        /// GetDataProviderTypeFromCommand, so a null command throws NullReferenceException there.
        /// </summary>
        public static System.Data.Common.DbDataAdapter GetDataAdapter(System.Data.IDbCommand cmd)
        {
            DataProviderType providerType = GetDataProviderTypeFromCommand(cmd);
            return GetDataAdapter(providerType, cmd);
        }

        /// <summary>
        /// The command becomes the adapter's SelectCommand; a command of another provider's class
        /// fails the cast.
        /// </summary>
        public static System.Data.Common.DbDataAdapter GetDataAdapter(DataProviderType providerType, System.Data.IDbCommand comm)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new System.Data.OleDb.OleDbDataAdapter((System.Data.OleDb.OleDbCommand)comm);

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteDataAdapter((System.Data.SQLite.SQLiteCommand)comm);

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeDataAdapter((System.Data.SqlServerCe.SqlCeCommand)comm);

                default:
                    return null;
            }
        }
        #endregion

        /// <summary>
        /// Matching is on the lower-cased extension, so ".SDF" and ".sdf" both give SQLCE. Any
        /// other extension, or none at all, also falls to SQLCE; for example "notes.txt" is treated
        /// as SQL CE.
        /// </summary>
        public static DataProviderType GetDataProviderType(string fileName)
        {
            switch (Path.GetExtension(fileName).ToLower())
            {
                case ".sdf": return DataProviderType.SQLCE;
                case ".db3": return DataProviderType.SQLite;
                case ".mdb": return DataProviderType.OleDb;
                default: return DataProviderType.SQLCE;
            }
        }

        /// <summary>
        /// Returned without a leading dot, unlike Path.GetExtension, which is why
        /// GetDataProviderTypeFromDirectory adds one.
        /// </summary>
        public static string GetDbFileExtension(DataProviderType providerType)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return "mdb";

                case DataProviderType.SQLite:
                    return "db3";

                case DataProviderType.SQLCE:
                    return "sdf";

                default:
                    return null;
            }
        }

        /// <summary>
        /// The parameter named Path hides the System.IO.Path class inside this method, which is why
        /// the SQLite branch spells out System.IO.Path. The password is pasted into the string
        /// as-is. For example, OleDb with data\a.mdb and "pw" gives
        /// "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password=pw;Data
        /// Source=data\a.mdb;".
        /// </summary>
        public static string GetConnectionString(DataProviderType providerType, string Path, string dbPassword)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    // A null or empty password selects the form without any password key, for all
                    // three providers.
                    if (dbPassword != null && dbPassword.Length > 0)
                        return "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password=" + dbPassword + ";Data Source=" + Path + ";";
                    else
                        return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Path + ";";

                case DataProviderType.SQLite:
                    // GUIDs are kept as text, as GetGuidSyntax writes them and GetGUID reads them. The native library
                    // gets the path with this system's separators.
                    string sqlitePath = Path.Replace('\\', System.IO.Path.DirectorySeparatorChar);
                    if (dbPassword != null && dbPassword.Length > 0)
                        return "Data Source=" + sqlitePath + ";Version=3;New=True;Compress=True;Password=" + dbPassword + ";Page Size=4096;BinaryGUID=False;";
                    else
                        return "Data Source=" + sqlitePath + ";Version=3;New=True;Compress=True;Page Size=4096;BinaryGUID=False;";

                case DataProviderType.SQLCE:
                    // With a password the database is opened as encrypted. Both forms append the
                    // current LockTimeout, so an unset timeout gives "default lock timeout=5000;".
                    if (dbPassword != null && dbPassword.Length > 0)
                        return "Data Source=" + Path + ";Encrypt Database=True;Password=" + dbPassword + ";File Mode=read write;Persist Security Info=False;max database size=4091;default lock timeout=" + DBFactory.LockTimeout.ToString() + ";";
                    else
                        return "Data Source=" + Path + ";Persist Security Info=False;max database size=4091;default lock timeout=" + DBFactory.LockTimeout.ToString() + ";";

                default:
                    return null;
            }
        }

        /// <summary>
        /// The date text is inserted as given, with no formatting or escaping. Jet wraps it in #
        /// marks, for example #2/3/2020#, while SQLite and SQL CE quote it as a string literal.
        /// </summary>
        public static string GetDateSyntax(DataProviderType providerType, string date)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return "#" + date + "#";

                case DataProviderType.SQLite:
                case DataProviderType.SQLCE:
                    return "'" + date + "'";

                default:
                    return null;
            }
        }

        /// <summary>
        /// Guid.ToString() gives the 36-character hyphenated form. Jet gets it inside the {guid
        /// {...}} escape, while SQLite and SQL CE get a quoted string, which for SQLite matches the
        /// text storage GetGUID parses back.
        /// </summary>
        public static string GetGuidSyntax(DataProviderType providerType, Guid Guid)
        {

            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return "{guid {" + Guid.ToString() + "}}";

                case DataProviderType.SQLite:
                case DataProviderType.SQLCE:
                    return "'" + Guid.ToString() + "'";

                default:
                    return null;
            }
        }

        #region GetParameter Overloads
        public static System.Data.Common.DbParameter GetParameter(DataProviderType providerType)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new System.Data.OleDb.OleDbParameter();

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteParameter();

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeParameter();

                default:
                    return null;
            }
        }

        /// <summary>
        /// SQLite takes the name through its constructor; the other two set ParameterName by
        /// initializer, with the same effect.
        /// </summary>
        public static System.Data.Common.DbParameter GetParameter(DataProviderType providerType, string parameterName)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new System.Data.OleDb.OleDbParameter { ParameterName = parameterName };

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteParameter(parameterName);

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeParameter { ParameterName = parameterName };

                default:
                    return null;
            }
        }

        /// <summary>
        /// Creating the parameter through the command keeps it the same provider class as the
        /// command, so this works for all three providers. SourceColumn ties the parameter to a
        /// DataRow column when an adapter updates rows. A null command throws ArgumentException,
        /// not ArgumentNullException.
        /// </summary>
        public static void AddParameterToCommandWithSourceColumn(System.Data.IDbCommand command, string parameterName, string sourceColumn)
        {
            if (command == null)
                throw new ArgumentException("Database command cannot be null", nameof(command));

            var cmdParam = command.CreateParameter();
            cmdParam.ParameterName = parameterName;
            cmdParam.SourceColumn = sourceColumn;

            command.Parameters.Add(cmdParam);
        }


        /// <summary>
        /// Same result as AddParameterToCommandWithSourceColumn but returned unattached, for
        /// callers that add it themselves.
        /// </summary>
        public static System.Data.Common.DbParameter GetParameterWithSourceColumn(DataProviderType providerType, string parameterName, string sourceColumn)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new System.Data.OleDb.OleDbParameter { ParameterName = parameterName, SourceColumn = sourceColumn };

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteParameter(parameterName) { SourceColumn = sourceColumn };

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeParameter { ParameterName = parameterName, SourceColumn = sourceColumn };

                default:
                    return null;
            }
        }

        /// <summary>
        /// The CLR type is turned into a provider type before the value is set. OleDb goes through
        /// TranslateType and SQLite through TranslateSQLiteType, and either throws for a type they
        /// do not list, such as float.
        /// </summary>
        public static System.Data.Common.DbParameter GetParameter(DataProviderType providerType, String Name, Type Type, object Value)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new System.Data.OleDb.OleDbParameter(Name, TranslateType(Type)) { Value = Value };

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteParameter(Name, TranslateSQLiteType(Type)) { Value = Value };

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeParameter(Name, TranslateType(Type)) { Value = Value };

                default:
                    return null;
            }
        }

        /// <summary>
        /// Adds a parameter with the given name and value to the command, letting the provider
        /// infer the datatype from the value.
        /// </summary>
        /// <param name="command"></param>
        /// <param name="parameterName"></param>
        /// <param name="value"></param>
        public static void AddParameterToCommandWithValue(System.Data.IDbCommand command, string parameterName, object value)
        {
            // As with the source-column helper, a null command throws ArgumentException before any
            // parameter is created.
            if (command == null)
                throw new ArgumentException("Database command cannot be null", nameof(command));

            var cmdParam = command.CreateParameter();
            cmdParam.ParameterName = parameterName;
            cmdParam.Value = value;

            command.Parameters.Add(cmdParam);
        }

        /// <summary>
        /// Maps CLR types to OleDb types by exact Type equality, so subclasses or nullable types
        /// such as int? do not match and reach the throw. byte maps to Boolean, and byte[] to
        /// LongVarBinary.
        /// </summary>
        private static System.Data.OleDb.OleDbType TranslateType(Type type)
        {
            System.Data.OleDb.OleDbType retValue = System.Data.OleDb.OleDbType.IUnknown;
            if (type == typeof(string))
            {
                retValue = System.Data.OleDb.OleDbType.VarChar;
            }
            else if (type == typeof(double))
            {
                retValue = System.Data.OleDb.OleDbType.Double;
            }
            else if (type == typeof(Guid))
            {
                retValue = System.Data.OleDb.OleDbType.Guid;
            }
            else if (type == typeof(Int32))
            {
                retValue = System.Data.OleDb.OleDbType.Integer;
            }
            else if (type == typeof(int))
            {
                retValue = System.Data.OleDb.OleDbType.Integer;
            }
            else if (type == typeof(Int16))
            {
                retValue = System.Data.OleDb.OleDbType.SmallInt;
            }
            else if (type == typeof(Int64))
            {
                retValue = System.Data.OleDb.OleDbType.BigInt;
            }
            else if (type == typeof(DateTime))
            {
                retValue = System.Data.OleDb.OleDbType.Date;
            }
            else if (type == typeof(byte[]))
            {
                retValue = System.Data.OleDb.OleDbType.LongVarBinary;
            }
            else if (type == typeof(bool))
            {
                retValue = System.Data.OleDb.OleDbType.Boolean;
            }
            else if (type == typeof(Boolean))
            {
                retValue = System.Data.OleDb.OleDbType.Boolean;
            }
            else if (type == typeof(byte))
            {
                retValue = System.Data.OleDb.OleDbType.Boolean;
            }
            else if (type == typeof(decimal))
            {
                retValue = System.Data.OleDb.OleDbType.Decimal;
            }
            else
            {
                // Any unlisted type ends here with a plain Exception naming the type.
                throw new Exception("ERROR - unhandled type. " + type.ToString());
            }

            return retValue;
        }

        /// <summary>
        /// Same table as TranslateType but in DbType terms. byte[] becomes Object, DateTime becomes
        /// Date, and byte again becomes Boolean.
        /// </summary>
        private static System.Data.DbType TranslateSQLiteType(Type type)
        {
            System.Data.DbType retValue = System.Data.DbType.Object;
            if (type == typeof(string))
            {
                retValue = System.Data.DbType.String;
            }
            else if (type == typeof(double))
            {
                retValue = System.Data.DbType.Double;
            }
            else if (type == typeof(Guid))
            {
                retValue = System.Data.DbType.Guid;
            }
            else if (type == typeof(Int32))
            {
                retValue = System.Data.DbType.Int32;
            }
            else if (type == typeof(int))
            {
                retValue = System.Data.DbType.Int32;
            }
            else if (type == typeof(Int16))
            {
                retValue = System.Data.DbType.Int16;
            }
            else if (type == typeof(Int64))
            {
                retValue = System.Data.DbType.Int64;
            }
            else if (type == typeof(DateTime))
            {
                retValue = System.Data.DbType.Date;
            }
            else if (type == typeof(byte[]))
            {
                retValue = System.Data.DbType.Object;
            }
            else if (type == typeof(bool))
            {
                retValue = System.Data.DbType.Boolean;
            }
            else if (type == typeof(Boolean))
            {
                retValue = System.Data.DbType.Boolean;
            }
            else if (type == typeof(byte))
            {
                retValue = System.Data.DbType.Boolean;
            }
            else if (type == typeof(decimal))
            {
                retValue = System.Data.DbType.Decimal;
            }
            else
            {
                throw new Exception("ERROR - unhandled type. " + type.ToString());
            }

            return retValue;
        }


        /// <summary>
        /// Only SQL CE is accepted; any other provider throws a plain Exception rather than
        /// returning null.
        /// </summary>
        public static System.Data.Common.DbParameter GetParameter(DataProviderType providerType, string Name, System.Data.SqlDbType type)
        {
            // this function should only be used for SQLCE
            if (providerType == DataProviderType.SQLCE)
            {
                return new System.Data.SqlServerCe.SqlCeParameter(Name, type);
            }

            throw new Exception("this function should only be called for SQLCE databases");
        }

        /// <summary>
        /// Same SQL CE-only rule as the named overload; the name is left for the caller to set.
        /// </summary>
        public static System.Data.Common.DbParameter GetParameter(DataProviderType providerType, System.Data.SqlDbType type)
        {
            // this function should only be used for SQLCE
            if (providerType == DataProviderType.SQLCE)
            {
                return new System.Data.SqlServerCe.SqlCeParameter { SqlDbType = type };
            }

            throw new Exception("this function should only be called for SQLCE databases");
        }

        /// <summary>
        /// No type is given, so each provider infers it from the value's runtime type.
        /// </summary>
        public static System.Data.Common.DbParameter GetParameter(DataProviderType providerType, String Name, object Value)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new System.Data.OleDb.OleDbParameter(Name, Value);

                case DataProviderType.SQLite:
                    return new System.Data.SQLite.SQLiteParameter(Name, Value);

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeParameter(Name, Value);

                default:
                    return null;
            }
        }
        #endregion

        /// <summary>
        /// The builder derives insert, update and delete commands from the adapter's select
        /// command. SQLite shares the default branch, so an unknown provider also gets a SQLite
        /// builder, and a non-SQLite adapter there fails the cast.
        /// </summary>
        public static System.Data.Common.DbCommandBuilder BuildCommand(DataProviderType providerType, System.Data.IDbDataAdapter DataAdapter)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new System.Data.OleDb.OleDbCommandBuilder((System.Data.OleDb.OleDbDataAdapter)DataAdapter);

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeCommandBuilder((System.Data.SqlServerCe.SqlCeDataAdapter)DataAdapter);
                case DataProviderType.SQLite:
                default:
                    return new System.Data.SQLite.SQLiteCommandBuilder((System.Data.SQLite.SQLiteDataAdapter)DataAdapter);
            }
        }

        /// <summary>
        /// Same as the IDbDataAdapter overload; both exist so either adapter type can be passed
        /// without a cast.
        /// </summary>
        public static System.Data.Common.DbCommandBuilder BuildCommand(DataProviderType providerType, System.Data.Common.DbDataAdapter DataAdapter)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return new System.Data.OleDb.OleDbCommandBuilder((System.Data.OleDb.OleDbDataAdapter)DataAdapter);

                case DataProviderType.SQLCE:
                    return new System.Data.SqlServerCe.SqlCeCommandBuilder((System.Data.SqlServerCe.SqlCeDataAdapter)DataAdapter);

                case DataProviderType.SQLite:
                default:
                    return new System.Data.SQLite.SQLiteCommandBuilder((System.Data.SQLite.SQLiteDataAdapter)DataAdapter);
            }
        }

        /// <summary>
        /// Jet and SQL CE hand back a boxed Guid, which is unboxed directly. SQLite stores GUIDs as
        /// text, so its value is parsed from ToString(). A null provider is treated like Jet, so a
        /// text value with no provider fails the unboxing.
        /// </summary>
        public static Guid GetGUID(DataProviderType? providerType, Object GUID)
        {
            if (!providerType.HasValue || providerType == DataProviderType.OleDb || providerType == DataProviderType.SQLCE)
            {
                return (Guid)GUID;
            }
            else
            {
                return new Guid(GUID.ToString());
            }
        }
        /// <summary>
        /// The direct unbox for Jet and SQL CE needs an exact boxed Int32. SQLite integers are
        /// converted instead: a boxed 7L gives 7, while a value beyond the Int32 range throws
        /// OverflowException from Convert.ToInt32.
        /// </summary>
        public static Int32 Getint(DataProviderType providerType, Object num)
        {
            if (providerType == DataProviderType.OleDb || providerType == DataProviderType.SQLCE)
            {
                return (Int32)num;
            }
            else
            {
                return Convert.ToInt32(num);
            }
        }

        // this is a common shortcut and usable across all three data provider types
        public static void AddParameterInt32(System.Data.IDbCommand cmd, string name, int value)
        {
            // Created through the command so the parameter matches its provider; the DbType is set
            // explicitly rather than inferred.
            var paramUID = cmd.CreateParameter();
            paramUID.ParameterName = name;
            paramUID.DbType = System.Data.DbType.Int32;
            paramUID.Value = value;

            cmd.Parameters.Add(paramUID);
        }

        // this is a common shortcut and usable across all three data provider types
        public static void AddParameterNullableInt32(System.Data.IDbCommand cmd, string name, int? value)
        {
            var paramUID = cmd.CreateParameter();
            paramUID.ParameterName = name;
            paramUID.DbType = System.Data.DbType.Int32;
            // A missing value is sent as DBNull.Value, since a plain null Value would not be sent
            // as a database null.
            if (!value.HasValue)
            {
                paramUID.Value = DBNull.Value;
            }
            else
            {
                paramUID.Value = value.Value;
            }

            cmd.Parameters.Add(paramUID);
        }

        // this is a common shortcut and usable across all three data provider types
        public static void AddParameterDate(System.Data.IDbCommand cmd, string name, DateTime value)
        {
            // Always typed as Date. For example, AddParameterDate(cmd, "@d", DateTime.Now) passes
            // the full DateTime value with DbType.Date.
            var paramUID = cmd.CreateParameter();
            paramUID.ParameterName = name;
            paramUID.DbType = System.Data.DbType.Date;
            paramUID.Value = value;

            cmd.Parameters.Add(paramUID);
        }

        // this is a common shortcut and usable across all three data provider types
        public static void AddParameterAnsiString(System.Data.IDbCommand cmd, string name, string value, int size, bool emptyMeansNull)
        {
            var paramUID = cmd.CreateParameter();
            paramUID.ParameterName = name;
            paramUID.DbType = System.Data.DbType.AnsiString;
            // Size sets the declared length of the parameter.
            paramUID.Size = size;
            // With emptyMeansNull, "" becomes null and so DBNull; without it "" is sent as an
            // empty string. A null value always becomes DBNull.
            if (emptyMeansNull && value == string.Empty)
                value = null;
            paramUID.Value = value ?? (object)DBNull.Value;

            cmd.Parameters.Add(paramUID);
        }

        // this is a common shortcut and usable across all three data provider types
        public static void AddParameterUnicodeString(System.Data.IDbCommand cmd, string name, string value, int size, bool emptyMeansNull)
        {
            var paramUID = cmd.CreateParameter();
            paramUID.ParameterName = name;
            paramUID.DbType = System.Data.DbType.String;   // using StringFixedLength kills perf, which is important since we now use exact strings all over the place
            paramUID.Size = size;
            // Same empty-string and null handling as AddParameterAnsiString.
            if (emptyMeansNull && value == string.Empty)
                value = null;
            paramUID.Value = value ?? (object)DBNull.Value;

            cmd.Parameters.Add(paramUID);
        }

        // this is a common shortcut and usable across all three data provider types
        public static void AddParameterGuid(System.Data.IDbCommand cmd, string name, Guid value, DataProviderType? providerType)
        {
            // The provider is needed only to pick the SQLite text form; null or any other provider
            // takes the Guid branch.
            var paramUID = cmd.CreateParameter();
            paramUID.ParameterName = name;

            // if its SQLite and the data type is guid its acting very weird and saving an empty guid
            if (providerType.HasValue && providerType.Value == DataProviderType.SQLite)
            {
                // The GUID goes in as its 36-character hyphenated text, which fits the size of 38
                // and is what GetGUID parses back for SQLite.
                paramUID.DbType = System.Data.DbType.StringFixedLength;
                paramUID.Size = 38;
                paramUID.Value = value.ToString();
            }
            else
            {
                paramUID.DbType = System.Data.DbType.Guid;
                paramUID.Value = value;
            }
            cmd.Parameters.Add(paramUID);
        }



        /// <summary>
        /// Passes empty strings for both passwords. For SQL CE, the current password is then read
        /// from the .dat file and the database is compacted without a password change.
        /// </summary>
        public static void CompactDatabase(DataProviderType providerType, string DatabaseFullPath, out string compactErrorMessage)
        {
            CompactDatabase(providerType, DatabaseFullPath, string.Empty, string.Empty, out compactErrorMessage);
        }

        // note that if you don't want to change the password you should still pass it in the "new" parameters
        public static void CompactDatabase(DataProviderType providerType, string DatabaseFullPath, string currentPassword, string newPassword, out string compactErrorMessage)
        {
            // Starts empty so SQLite, for which nothing is done, returns an empty message.
            compactErrorMessage = string.Empty;

            switch (providerType)
            {
                case DataProviderType.OleDb:
                    CompactJETDatabase(DatabaseFullPath, out compactErrorMessage);
                    break;

                case DataProviderType.SQLCE:
                    // The private method takes the new password before the current one, and the
                    // arguments here follow that order; swapping them would open the database with
                    // the wrong password.
                    CompactSQLCEDatabase(DatabaseFullPath, newPassword, currentPassword, out compactErrorMessage);
                    break;

                case DataProviderType.SQLite:
                default:
                    break;
            }
        }

        /// <summary>
        /// Unlike the Jet path, there is no try/catch here, so a failure to open or compact throws
        /// to the caller and no message is set.
        /// </summary>
        private static void CompactSQLCEDatabase(string DatabaseFullPath, string newPassword, string currentPassword, out string compactErrorMessage)
        {
            compactErrorMessage = string.Empty;

            // because we now store the local database password to a file--try to read it
            // BUT unfortunately if there was no password, its not stored so we have nothing
            // and just pass null in that case.
            string currPass = null;
            // An empty current password means "use the stored one". If the .dat file is missing
            // too, currPass is null and the database is opened without a password.
            if (string.IsNullOrEmpty(currentPassword))
            {
                currPass = GetPassword(DataProviderType.SQLCE, DatabaseFullPath);
            }
            else
            {
                currPass = currentPassword;
            }

            var d = new System.Data.SqlServerCe.SqlCeEngine(GetConnectionString(DataProviderType.SQLCE, DatabaseFullPath, currPass));
            // An empty new password compacts with the same settings; otherwise the destination
            // string carries the new password so the compacted file is keyed with it.
            if (string.IsNullOrEmpty(newPassword))
            {
                // we can use the null version of compact
                d.Compact(null);
                compactErrorMessage = "Successfully compacted and repaired the CenterPoint database";
            }
            else
            {
                // we need to specify the connection string because we are changing the password
                d.Compact(@"Data Source=;Password=" + newPassword + ";");
                compactErrorMessage = "Successfully compacted/repaired/updated password on the CenterPoint database";
            }
        }

        /// <summary>
        /// Any failure is caught and reported through compactErrorMessage, so this path never
        /// throws to its caller.
        /// </summary>
        private static void CompactJETDatabase(string DatabaseFullPath, out string compactErrorMessage)
        {
            // handle Jet differently because the password is hardcoded and we use late-binding here
            try
            {
                // The JRO engine is found by COM ProgID and called by late binding, so it must be
                // registered on the machine or CreateInstance fails into the catch.
                Type oExcelType = Type.GetTypeFromProgID("JRO.JetEngine");
                // Create instance of the JET engine
                object jEngine = Activator.CreateInstance(oExcelType);

                //1) Build parameter array with 2 elements to hold parameter values pass to 
                // JetEngine CompactDatbase method. Parameters+ values -
                // 1. SourceConnectionstring 
                // 2. Destinationconnectionstring 
                object[] args = new object[] { "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password=JET_DB_PASSWORD_PLACEHOLDER;Data Source=" + DatabaseFullPath + ";Jet OLEDB:Engine Type=5;", "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password=JET_DB_PASSWORD_PLACEHOLDER;Data Source=" + Path.GetDirectoryName(DatabaseFullPath) + "\\RepairedCenterPoint.mdb;Jet OLEDB:Engine Type=5;" };

                //3) Call JetEngine invokemember method. Because we are making a COM  
                // invocation use   thre invoke binding flag. Pass the method name and it's argument 
                oExcelType.InvokeMember("CompactDatabase", System.Reflection.BindingFlags.InvokeMethod, null, jEngine, args);
                // Compaction writes a new file beside the original; the original is then deleted
                // and the new file moved into its place. The fixed temporary file name is built in
                // both the args and this Move, so the two must match.
                File.Delete(DatabaseFullPath);
                File.Move(Path.GetDirectoryName(DatabaseFullPath) + "\\RepairedCenterPoint.mdb", DatabaseFullPath);

                compactErrorMessage = "Successfully compacted and repaired the CenterPoint database";
            }
            catch (Exception ex)
            {
                // The message carries the exception text, stack trace and any inner message in one
                // string for display or logging.
                compactErrorMessage = "Failed to compact and repair Centerpoint database before update: " + ex.Message + Environment.NewLine + ex.StackTrace + Environment.NewLine + ex.InnerException?.Message;
            }
        }

        /// <summary>
        /// Returns one row per table. Each branch opens and disposes its own connection from the
        /// connection string, so no open connection is held or needed by the caller.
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
        /// Returns column metadata for one table, one row per column, again on a private connection
        /// per call.
        /// </summary>
        public static System.Data.DataTable GetSchemaForTable(DataProviderType providerType, string conn, string tableName)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    return GetAccessTableSchema(conn, tableName);
                case DataProviderType.SQLCE:
                    return GetSQLCETableSchema(conn, tableName);
                case DataProviderType.SQLite:
                    return GetSQLiteTableSchema(conn, tableName);
                default:
                    return null;
            }
        }

        private static System.Data.DataTable GetAccessTableSchema(string conn, string tableName)
        {
            // TableDirect opens the table by name, and KeyInfo makes the schema table include key
            // and base-column information.
            using (var d = new System.Data.OleDb.OleDbConnection(conn))
            {
                d.Open();
                using (var c = new System.Data.OleDb.OleDbCommand(tableName, d))
                {
                    c.CommandType = System.Data.CommandType.TableDirect;
                    using (var r = c.ExecuteReader(System.Data.CommandBehavior.KeyInfo))
                    {
                        return r.GetSchemaTable();
                    }
                }
            }
        }


        /// <summary>
        /// Same approach as the Jet version, using SQL CE's TableDirect support.
        /// </summary>
        private static System.Data.DataTable GetSQLCETableSchema(string conn, string tableName)
        {
            using (var d = new System.Data.SqlServerCe.SqlCeConnection(conn))
            {
                d.Open();
                using (var c = new System.Data.SqlServerCe.SqlCeCommand(tableName, d))
                {
                    c.CommandType = System.Data.CommandType.TableDirect;
                    using (var r = c.ExecuteReader(System.Data.CommandBehavior.KeyInfo))
                    {
                        return r.GetSchemaTable();
                    }
                }
            }
        }

        /// <summary>
        /// The command is built with the table name as its text, but that text is replaced straight
        /// away with a query.
        /// </summary>
        private static System.Data.DataTable GetSQLiteTableSchema(string conn, string tableName)
        {
            using (var d = new System.Data.SQLite.SQLiteConnection(conn, true))
            {
                d.Open();
                using (var c = new System.Data.SQLite.SQLiteCommand(tableName, d))
                {
                    // The name is put in double quotes with any embedded quote doubled, and "where
                    // 1=0" returns columns but no rows. For example, the name my"t gives select *
                    // from "my""t" where 1=0, and a null name gives "".
                    c.CommandText = "select * from \"" + (tableName ?? string.Empty).Replace("\"", "\"\"") + "\" where 1=0";
                    using (var r = c.ExecuteReader(System.Data.CommandBehavior.KeyInfo))
                    {
                        return r.GetSchemaTable();
                    }
                }
            }
        }

        /// <summary>
        /// The four-slot restriction filters on table type "TABLE", leaving out views and system
        /// tables.
        /// </summary>
        private static System.Data.DataTable GetAccessSchema(string conn)
        {
            using (var d = new System.Data.OleDb.OleDbConnection(conn))
            {
                d.Open();
                return d.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, new object[] { null, null, null, "TABLE" });
            }
        }

        /// <summary>
        /// Fills a DataSet so the rows stay available after the connection is disposed; the query
        /// has one result set, so Tables[0] is it.
        /// </summary>
        private static System.Data.DataTable GetSQLCESchema(string conn)
        {
            using (var d = new System.Data.SqlServerCe.SqlCeConnection(conn))
            {
                d.Open();
                using (var c = new System.Data.SqlServerCe.SqlCeCommand("SELECT * FROM INFORMATION_SCHEMA.TABLES", d))
                {
                    using (var a = new System.Data.SqlServerCe.SqlCeDataAdapter(c))
                    {
                        var ds = new System.Data.DataSet();
                        a.Fill(ds);
                        return ds.Tables[0];
                    }
                }
            }
        }


        /// <summary>
        /// The fourth restriction, "TABLE", limits the result to ordinary tables as in the Jet
        /// version.
        /// </summary>
        private static System.Data.DataTable GetSQLiteSchema(string conn)
        {
            using (var d = new System.Data.SQLite.SQLiteConnection(conn, true))
            {
                d.Open();
                return d.GetSchema("Tables", new[] { null, null, null, "TABLE" });
            }
        }


        /// <summary>
        /// Returns the index rows for one table. The table name is matched by each provider's own
        /// means: the fifth OleDb restriction slot, a bound SQL CE parameter, or the third SQLite
        /// restriction slot.
        /// </summary>
        public static System.Data.DataTable GetIndexesForTable(DataProviderType providerType, string conn, string tableName)
        {
            switch (providerType)
            {
                case DataProviderType.OleDb:
                    using (var d = new System.Data.OleDb.OleDbConnection(conn))
                    {
                        d.Open();
                        return d.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Indexes, new object[] { null, null, null, null, tableName });
                    }
                case DataProviderType.SQLCE:
                    using (var d = new System.Data.SqlServerCe.SqlCeConnection(conn))
                    {
                        d.Open();
                        using (var c = new System.Data.SqlServerCe.SqlCeCommand("SELECT * FROM INFORMATION_SCHEMA.INDEXES WHERE TABLE_NAME = @TableName", d))
                        {
                            // The name is bound as a parameter rather than pasted into the query
                            // text.
                            c.Parameters.AddWithValue("@TableName", tableName);
                            using (var a = new System.Data.SqlServerCe.SqlCeDataAdapter(c))
                            {
                                var ds = new System.Data.DataSet();
                                a.Fill(ds);
                                return ds.Tables[0];
                            }
                        }
                    }
                case DataProviderType.SQLite:
                    using (var d = new System.Data.SQLite.SQLiteConnection(conn, true))
                    {
                        d.Open();
                        return d.GetSchema("Indexes", new[] { null, null, tableName });
                    }
                default:
                    return null;
            }
        }

        /// <summary>
        /// Gives the local SQLCE database a new password: re-keys the database (a compact from the current password,
        /// read as GetPassword reads it, to the new one) and then writes the new password to the .dat file beside it,
        /// encrypted as GetCenterpointLocalDBPasswordFromFile reads it back. Other kinds of database keep no password of
        /// their own here: false, with a message.
        /// </summary>
        internal static bool SetCenterpointLocalDBPassword(string dbLocation, string newPassword, out string errorMessage)
        {
            errorMessage = string.Empty;
            // The type comes from the extension alone, so a name with an unknown extension also
            // counts as SQL CE here.
            if (GetDataProviderType(dbLocation) != DataProviderType.SQLCE)
            {
                errorMessage = "Only a SQL CE local database has a password that can be set.";
                return false;
            }

            string compactMessage;
            // The database is re-keyed before the new .dat is written. If compaction throws, the
            // old .dat is left unchanged and still matches the old password. The message from a
            // completed compact is not passed on.
            CompactDatabase(DataProviderType.SQLCE, dbLocation, GetPassword(DataProviderType.SQLCE, dbLocation), newPassword, out compactMessage);
            // Same .dat path that GetPassword reads, built from the folder and the file name
            // without its extension.
            File.WriteAllBytes(Path.GetDirectoryName(dbLocation) + @"\" + Path.GetFileNameWithoutExtension(dbLocation) + ".dat",
                Encrypt(new WeltaRia.WebCommon.Encryption.Data(newPassword, WeltaRia.WebCommon.Encryption.Data.CODE_PAGE_1252), GetPasswordEncKey()).Bytes);
            return true;
        }

        /// <summary>
        /// Must use the same provider, PackData setting and key as Decrypt, or the password written
        /// here cannot be read back.
        /// </summary>
        private static WeltaRia.WebCommon.Encryption.Data Encrypt(WeltaRia.WebCommon.Encryption.Data value, byte[] key)
        {
            // The inverse of Decrypt: TripleDES, PackData true.
            var provider = new WeltaRia.WebCommon.Encryption.Symmetric(WeltaRia.WebCommon.Encryption.Symmetric.Provider.TripleDES, true);
            return provider.Encrypt(value, new WeltaRia.WebCommon.Encryption.Data(key));
        }

        private static string GetCenterpointLocalDBPasswordFromFile(string sFile)
        {
            string retValue = null;
            // A missing file gives null, which callers treat as "no password".
            if (File.Exists(sFile))
            {
                var encryptedPassword = File.ReadAllBytes(sFile);
                // The text is decoded with code page 1252, matching how the password setter
                // encoded it before encrypting.
                retValue = Decrypt(encryptedPassword, GetPasswordEncKey()).GetText(WeltaRia.WebCommon.Encryption.Data.CODE_PAGE_1252);
            }
            return retValue;
        }

        private static WeltaRia.WebCommon.Encryption.Data Decrypt(byte[] value, byte[] key)
        {
            // Parameters>  Provider: TripleDES, PackData: true
            var provider = new WeltaRia.WebCommon.Encryption.Symmetric(WeltaRia.WebCommon.Encryption.Symmetric.Provider.TripleDES, true);
            return provider.Decrypt(new WeltaRia.WebCommon.Encryption.Data(value), new WeltaRia.WebCommon.Encryption.Data(key));
        }

        /// <summary>
        /// Both Encrypt and Decrypt take their key from here, so any change to it makes .dat files
        /// written before the change unreadable.
        /// </summary>
        private static byte[] GetPasswordEncKey()
        {
            // the stored key bytes are kept in reverse order
            return Enumerable.Reverse(new byte[32]).ToArray();
        }
    }
}
