using System;
using System.Text;
using System.Data;
using System.Xml;
using System.Data.OleDb;
using System.IO;
using Ionic.Zip;
using System.Globalization;
using System.Text.RegularExpressions;

namespace ZALDETIA.AutoloaderLib
{
    public class DBPatch
    {
        const string CompressionLicense = "<COMPRESSION_LICENSE_KEY>";
        /// <summary>
        /// Password handed to UnZipData for every patch file, so all files in one run must share
        /// it.
        /// </summary>
        const string m_cPassword = "<PATCH_ZIP_PASSWORD>";
        /// <summary>
        /// Path of the local database. Its directory is also where the SQLite key file is looked
        /// for.
        /// </summary>
        string m_sFileName;
        /// <summary>
        /// Patch file paths, applied strictly in array order.
        /// </summary>
        string[] m_sFiles;
        /// <summary>
        /// Set once by the constructor. SQLite enables per-table transactions, the NewColumns
        /// handling and the key-file password; OleDb runs every command without a transaction.
        /// </summary>
        DataProviderType m_ProviderType;

        /// <summary>
        /// Any value of isSQLite other than true selects OleDb; no other provider can be chosen
        /// here.
        /// </summary>
        public DBPatch(string FileName, string[] sFiles, bool isSQLite)
        {
            this.m_sFileName = FileName;
            m_sFiles = sFiles;
            if (isSQLite)
            {
                m_ProviderType = DataProviderType.SQLite;
            }
            else
            {
                m_ProviderType = DataProviderType.OleDb;
            }
        }

        //Use a fixed PK Key for SQLITE databases
        private byte[] m_btPKDatKey = Encoding.UTF8.GetBytes("<PK_DAT_KEY>");

        /// <summary>
        /// Returns true only when every file has been applied; any failure leaves as an exception
        /// instead of returning false. Under OleDb, rows written before a failure stay written,
        /// because there is no transaction. Under SQLite, only the table being processed at the
        /// time of the failure is rolled back.
        /// </summary>
        public bool ApplyPatches()
        {
            // The password is resolved before the connection is built; for SQLite this may read
            // the key file next to the database.
            IDbConnection thisConnection = DBFactory.GetConnection(m_ProviderType, DBFactory.GetConnectionString(m_ProviderType, this.m_sFileName, GetLocalDBPassword(this.m_sFileName)));

            // start a loop to goto each patch file..

            try
            {
            // Opening inside the try means the finally below still closes and disposes the
            // connection if Open throws.
            thisConnection.Open();

            // An exception in one file stops all later files; tables already committed from
            // earlier files stay committed.
            foreach (string sFile in this.m_sFiles)
            {
                XmlDocument thisXML = new XmlDocument();

                // Each file must be a zip with exactly one entry holding UTF-8 XML; LoadXml throws
                // XmlException on malformed text.
                thisXML.LoadXml(UnZipData(GetFile(sFile), m_cPassword));

                // Root element, then Database, then Versions; each child of Versions is handled in
                // document order, and a missing element ends in a NullReferenceException.
                foreach (XmlNode thisVersion in thisXML.DocumentElement.SelectSingleNode("Database").SelectSingleNode("Versions").ChildNodes)
                {
                    // Each table node is its own unit of work: its column additions and all its
                    // rows commit or roll back together under SQLite.
                    foreach (XmlNode thisTable in thisVersion.SelectSingleNode("Tables").ChildNodes)
                    {
                        // Stays null for OleDb, and the commands below then receive a null
                        // transaction.
                        IDbTransaction trans = null;
                        if(m_ProviderType == DataProviderType.SQLite)
                        {
                            trans = thisConnection.BeginTransaction();
                        }

                        try
                        {
                            // Every table node needs a Name attribute; it is quoted by
                            // QuoteIdentifier in every statement built for this table.
                            string sTableName = thisTable.Attributes["Name"].Value;

                            if(m_ProviderType == DataProviderType.SQLite)
                            {
                                // NewColumns is optional; tables without it go straight to their
                                // rows.
                                XmlNode newColumns = thisTable.SelectSingleNode("NewColumns");
                                if(newColumns != null)
                                {
                                    //Make sure that the columns exist in the database before trying to apply the patches..
                                    foreach(XmlNode node in newColumns.ChildNodes)
                                    {
                                        string columnName = node.Attributes["Name"].Value;
                                        string columnType = node.Attributes["Type"].Value;
                                        // For table Items, column Note and type TEXT this builds
                                        // ALTER TABLE [Items] ADD [Note] TEXT NULL.
                                        // QuoteIdentifier and CheckColumnType run while the string
                                        // is built, so a bad name or type throws before any
                                        // command exists and rolls back the table.
                                        using (IDbCommand addCommand = DBFactory.GetCommand(m_ProviderType, "ALTER TABLE " + QuoteIdentifier(sTableName) + " ADD " + QuoteIdentifier(columnName) + " " + CheckColumnType(columnType) + " NULL", thisConnection, trans))
                                        {
                                            bool success = false;
                                            //try execute non query
                                            try
                                            {
                                                // A failure here is not fatal yet, because the
                                                // column may already exist; the check below decides.
                                                addCommand.ExecuteNonQuery();
                                                success = true;
                                            }
                                            catch
                                            {
                                                //ignore it, column may already exist..
                                            }
                                            // Reuses the same command and transaction to test
                                            // whether the column is now readable. Only if that
                                            // also fails is the add treated as a real error, with
                                            // the first SELECT failure as the inner exception.
                                            if(!success)
                                            {
                                                ////////////////////
                                                //try execute scalar
                                                ////////////////////
                                                addCommand.CommandText = "SELECT " + QuoteIdentifier(columnName) + " FROM " + QuoteIdentifier(sTableName) + " LIMIT 1";
                                                try
                                                {
                                                    // The returned value is ignored; only whether the
                                                    // query throws matters. LIMIT is SQLite syntax,
                                                    // which is why this branch runs only for SQLite.
                                                    addCommand.ExecuteScalar();
                                                    success = true;
                                                }
                                                catch (Exception ex)
                                                {
                                                    throw new Exception("Failed to add column " + columnName + " " + columnType + " to table " + sTableName, ex);
                                                }
                                            }
                                        }
                                    }
                                }
                            }

                            // Every table node needs a Rows element, even one with no children.
                            foreach (XmlNode thisRow in thisTable.SelectSingleNode("Rows").ChildNodes)
                            {
                                // The Action text must be an integer; int.Parse throws on anything
                                // else. Values other than 0, 1 and 2 reach the default branch and
                                // the row is skipped without notice.
                                switch ((ActionTypes)int.Parse(thisRow.Attributes["Action"].Value))
                                {
                                    case ActionTypes.Add:
                                        AddRecord(sTableName, thisRow, thisConnection, trans);
                                        break;
                                    case ActionTypes.Update:
                                        UpdateRecord(sTableName, thisRow, thisConnection, trans);
                                        break;
                                    case ActionTypes.Delete:
                                        DeleteRecord(sTableName, thisRow, thisConnection, trans);
                                        break;
                                    default:
                                        break;
                                }
                            }
                            // Commit happens only after all columns and rows of this table
                            // succeeded. Nulling trans afterward keeps the finally block from
                            // rolling back a committed transaction.
                            if (trans != null)
                            {
                                trans.Commit();
                                trans.Dispose();
                                trans = null;
                            }
                        }
                        finally
                        {
                            // Trans is still non-null here only when an exception escaped before
                            // the commit. The rollback undoes this table's column additions and
                            // rows, then the exception keeps propagating.
                            if(trans != null)
                            {
                                trans.Rollback();
                                trans.Dispose();
                                trans = null;
                            }
                        }
                    }
                }
            }
            }
            finally
            {
                // Runs on both success and failure, so the database file is released even after a
                // broken patch.
                thisConnection.Close();
                thisConnection.Dispose();
            }

            return true;
        }

        /// <summary>
        /// Loads the whole file into a byte array sized to the file's length. A missing path throws
        /// FileNotFoundException from FileMode.Open.
        /// </summary>
        private byte[] GetFile(string FileAndPath)
        {
            byte[] byteArray = null;

            FileStream fs = new FileStream(FileAndPath, FileMode.Open, FileAccess.Read);

            BinaryReader br = new BinaryReader(fs);

            byteArray = new byte[fs.Length];

            // Convert.ToInt32 throws OverflowException if the length is beyond Int32.MaxValue.
            br.Read(byteArray, 0, Convert.ToInt32(fs.Length));

            br.Close();

            fs.Close();

            return byteArray;
        }

        /// <summary>
        /// Returns the single entry's bytes decoded as UTF-8. A null or empty Password leaves the
        /// archive without a password, so only unencrypted entries can be read that way.
        /// </summary>
        private string UnZipData(byte[] indata, string Password)
        {
            using (var inStream = new MemoryStream(indata))
            {
                using (ZipFile zip = ZipFile.Read(inStream))
                {
                    zip.UseZip64WhenSaving = Zip64Option.AsNecessary;
                    // Archives with zero entries or with more than one entry are rejected with a
                    // BadReadException that reports the count.
                    if (zip.Entries.Count == 1)
                    {
                        //Password was set:
                        if (!string.IsNullOrEmpty(Password))
                        {
                            // The password is set on the ZipFile before any extraction, so it
                            // applies to the entry extracted below.
                            zip.Password = Password;
                        }

                        // The loop returns on its first pass; with exactly one entry that is the
                        // only entry.
                        foreach (ZipEntry e in zip)
                        {
                            using (MemoryStream memoryStream = new MemoryStream())
                            {
                                e.Extract(memoryStream);
                                return Encoding.UTF8.GetString(memoryStream.ToArray());
                            }
                        }
                    }
                    else
                    {
                        throw new BadReadException("Expected 1 file in input zip stream, found: " + zip.Entries.Count);
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// OleDb uses a fixed password; SQLite reads one from the key file. Any other provider
        /// value yields null.
        /// </summary>
        private string GetLocalDBPassword(string fileName)
        {
            switch (m_ProviderType)
            {
                case DataProviderType.OleDb:
                    return "<LOCAL_DB_PASSWORD>";
                case DataProviderType.SQLite:
                    return GetLocalDBPasswordForSQLLite(fileName);
            }
            return null;
        }

        /// <summary>
        /// Returns an empty string when PKInfo.dat is absent from the database's directory, so the
        /// connection string is built with an empty password.
        /// </summary>
        private string GetLocalDBPasswordForSQLLite(string fileName)
        {
            string m_sDBPassword = string.Empty;

            // The path is built with a literal backslash, so the key file must sit in the same
            // directory as the database file.
            if (System.IO.File.Exists(System.IO.Path.GetDirectoryName(fileName) + "\\PKInfo.dat"))
            {
                // The fixed key bytes are turned back into text and passed through
                // XOREncryptorDecryptor.EncryptDecrypt, and the result keys the Encryption object.
                // Its Decrypt is then given the key file path, and whatever it returns becomes the
                // password.
                Encryption oEncryption = new Encryption(XOREncryptorDecryptor.EncryptDecrypt(Encoding.UTF8.GetString(m_btPKDatKey)));
                m_sDBPassword = oEncryption.Decrypt(System.IO.Path.GetDirectoryName(fileName) + "\\PKInfo.dat");
            }
            return m_sDBPassword;
        }

        /// <summary>
        /// Behaves as an upsert. When a row with the same key values exists it is updated instead,
        /// so an Add action for a present key overwrites the non-key columns. Insert failures are
        /// rethrown with the SQL text prepended to the message; only the message of the original
        /// exception is kept.
        /// </summary>
        private void AddRecord(string TableName, XmlNode Row, IDbConnection conn, IDbTransaction trans)
        {
            if (!RecordExists(TableName, Row, conn, trans))
            {
                string SQL = CreateInsertSQL(TableName, Row);

                try
                {
                    using (IDbCommand thisCommand = DBFactory.GetCommand(m_ProviderType, SQL, conn, trans))
                    {
                        // Parameters are added in Row.ChildNodes order, the same order
                        // CreateInsertSQL used for its column list and placeholders.
                        CreateInsertSQLParms(Row, thisCommand);
                        thisCommand.ExecuteNonQuery();
                    }
                }
                catch (Exception e)
                {
                    throw new Exception(SQL + " " + e.Message);
                }
            }
            else
            {
                UpdateRecord(TableName, Row, conn, trans);
            }
        }

        /// <summary>
        /// Mirror of AddRecord: a row whose key is absent is inserted instead, so an Update action
        /// can create rows.
        /// </summary>
        private void UpdateRecord(string TableName, XmlNode Row, IDbConnection conn, IDbTransaction trans)
        {
            if (RecordExists(TableName, Row, conn, trans))
            {
                // An empty string comes back when every column is a key column; there is then
                // nothing to set, and the update is skipped.
                string SQL = CreateUpdateSQL(TableName, Row);

                //////////////////////////////////
                //If all columns are key columns then there is no reason to update..
                //////////////////////////////////
                if (0 < SQL.Length)
                {
                    try
                    {
                        using (IDbCommand thisCommand = DBFactory.GetCommand(m_ProviderType, SQL, conn, trans))
                        {
                            // Non-key values come first, then key values, matching the set clause
                            // followed by the where clause.
                            CreateUpdateSQLParms(Row, thisCommand);
                            thisCommand.ExecuteNonQuery();
                        }
                    }
                    catch (Exception e)
                    {
                        throw new Exception(SQL + " " + e.Message);
                    }
                }
            }
            else
            {
                AddRecord(TableName, Row, conn, trans);
            }
        }

        /// <summary>
        /// Deletes every row matching all key columns. There is no existence check, so zero matches
        /// is not an error, and failures propagate without the SQL text attached.
        /// </summary>
        private void DeleteRecord(string TableName, XmlNode Row, IDbConnection conn, IDbTransaction trans)
        {
            string SQL = CreateDeleteSQL(TableName, Row);
            using (IDbCommand thisCommand = DBFactory.GetCommand(m_ProviderType, SQL, conn, trans))
            {
                // Key parameters follow the same child order as the where clause built by
                // CreateDeleteSQL.
                CreateKeySQLParms(Row, thisCommand);
                thisCommand.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// A row counts as present when the key-column SELECT returns at least one row. Non-key
        /// columns play no part in the match.
        /// </summary>
        private bool RecordExists(string TableName, XmlNode Row, IDbConnection conn, IDbTransaction trans)
        {
            bool recordExists = false;

            string SQL = CreateRecordExistsSQL(TableName, Row);

            using (IDbCommand thisCommand = DBFactory.GetCommand(m_ProviderType, SQL, conn, trans))
            {
                CreateKeySQLParms(Row, thisCommand);
                // The reader is disposed before returning so the connection is free for the insert
                // or update that follows.
                using (IDataReader rdr = thisCommand.ExecuteReader())
                {
                    recordExists = rdr.Read();
                }
            }
            return recordExists;
        }

        /// <summary>
        /// Children Id (Key=True), Name and Qty (Key=False) on table Items give "update [Items] set
        /// [Name] = ?, [Qty] = ? where [Id] = ?". Every child needs a Key attribute that bool.Parse
        /// accepts; anything else throws FormatException.
        /// </summary>
        private string CreateUpdateSQL(string TableName, XmlNode Row)
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("update " + QuoteIdentifier(TableName) + " ");
            
            // Stays true while no non-key column has been written. Still true after the loop means
            // the row has only key columns.
            bool firstRun = true;
            foreach (XmlNode child in Row.ChildNodes)
            {
                //Only add fields that are not the primary key..
                if (!bool.Parse(child.Attributes["Key"].Value))
                {
                    if(!firstRun)
                    {
                        sb.Append(", ");
                        sb.Append(QuoteIdentifier(child.Attributes["Name"].Value) + " = ?");
                    }
                    else
                    {
                        firstRun = false;
                        sb.Append("set " + QuoteIdentifier(child.Attributes["Name"].Value) + " = ?");
                    }
                }
            }
            /////////////////////////////////
            //Return empty if there are only primary key(s) fields
            /////////////////////////////////
            if(firstRun) { return string.Empty; }

            // Key columns are joined with AND, so all of them must match for the update to touch a
            // row.
            sb.Append(" where ");
            firstRun = true;
            foreach (XmlNode child in Row.ChildNodes)
            {
                if (bool.Parse(child.Attributes["Key"].Value))
                {
                    if(!firstRun)
                    {
                        sb.Append(" AND ");
                    }
                    else
                    {
                        firstRun = false;
                    }
                    sb.Append(QuoteIdentifier(child.Attributes["Name"].Value) + " = ?");
                }
            }

            return sb.ToString();
        }

        /// <summary>
        /// Includes every child whether key or not. Children Id and Name on Items give "insert into
        /// [Items] ( [Id], [Name] ) VALUES  ( ?, ? )", with two spaces after VALUES from the
        /// appended fragments.
        /// </summary>
        private string CreateInsertSQL(string TableName, XmlNode Row)
        {
            bool firstRun = true;
            StringBuilder sb = new StringBuilder();

            sb.Append("insert into " + QuoteIdentifier(TableName));
            sb.Append(" ( ");
            foreach (XmlNode child in Row.ChildNodes)
            {
                if(!firstRun)
                {
                    sb.Append(", ");
                }
                else
                {
                    firstRun = false;
                }
                
                sb.Append(QuoteIdentifier(child.Attributes["Name"].Value));
            }
            sb.Append(" )");

            sb.Append(" VALUES ");

            sb.Append(" ( ");
            firstRun = true;
            // One ? is written per child, so the placeholder count always equals the column count
            // above.
            foreach (XmlNode child in Row.ChildNodes)
            {
                if (!firstRun)
                {
                    sb.Append(", ");
                }
                else
                {
                    firstRun = false;
                }

                sb.Append("?");
            }
            sb.Append(" )");

            return sb.ToString();
        }

        /// <summary>
        /// Selects only the key columns and filters on all of them. Keys Id and Region on Items
        /// give "select [Id], [Region] from [Items] where [Id] = ? AND [Region] = ?".
        /// </summary>
        private string CreateRecordExistsSQL(string TableName, XmlNode Row)
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("select ");
            
            bool firstRun = true;
            foreach (XmlNode child in Row.ChildNodes)
            {
                if (bool.Parse(child.Attributes["Key"].Value))
                {
                    if(!firstRun)
                    {
                        sb.Append(", ");
                    }
                    else
                    {
                        firstRun = false;
                    }
                    sb.Append(QuoteIdentifier(child.Attributes["Name"].Value));
                }
            }
            sb.Append(" from " + QuoteIdentifier(TableName));
            sb.Append(" where ");
            firstRun = true;
            foreach (XmlNode child in Row.ChildNodes)
            {
                if (bool.Parse(child.Attributes["Key"].Value))
                {
                    if(!firstRun)
                    {
                        sb.Append(" AND ");
                    }
                    else
                    {
                        firstRun = false;
                    }
                    sb.Append(QuoteIdentifier(child.Attributes["Name"].Value) + " = ?");
                }
            }
            
            return sb.ToString();
        }

        /// <summary>
        /// Keys Id and Region on Items give "delete from [Items] where [Id] = ? AND [Region] = ?".
        /// </summary>
        private string CreateDeleteSQL(string TableName, XmlNode Row)
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("delete from " + QuoteIdentifier(TableName));
            sb.Append(" where ");
            bool firstRun = true;
            foreach (XmlNode child in Row.ChildNodes)
            {
                if (bool.Parse(child.Attributes["Key"].Value))
                {
                    if(!firstRun)
                    {
                        sb.Append(" AND ");
                    }
                    else
                    {
                        firstRun = false;
                    }
                    sb.Append(QuoteIdentifier(child.Attributes["Name"].Value) + " = ?");
                }
            }
            
            return sb.ToString();
        }

        /// <summary>
        /// Wraps a name in square brackets, for example Order Lines becomes [Order Lines]. A ']'
        /// inside the name would close the bracket early, so such names, as well as null or empty
        /// ones, throw ArgumentException.
        /// </summary>
        private static string QuoteIdentifier(string name)
        {
            if (string.IsNullOrEmpty(name) || name.IndexOf(']') >= 0)
            {
                throw new ArgumentException("Invalid identifier: " + name);
            }
            return "[" + name + "]";
        }

        /// <summary>
        /// Accepts a type name made of letters, digits, underscores and spaces, optionally followed
        /// by one or two signed integers in parentheses. VARCHAR(50), DECIMAL(10, 2) and UNSIGNED
        /// BIG INT pass; TEXT DEFAULT 'x' fails on the quote. The input is returned unchanged,
        /// surrounding whitespace included.
        /// </summary>
        private static string CheckColumnType(string columnType)
        {
            if (columnType == null || !Regex.IsMatch(columnType, @"^\s*[A-Za-z_][A-Za-z0-9_ ]*(\(\s*[+-]?\d+\s*(,\s*[+-]?\d+\s*)?\))?\s*$"))
            {
                throw new ArgumentException("Invalid column type: " + columnType);
            }
            return columnType;
        }

        /// <summary>
        /// Adds one parameter per key child in document order, matching the order of the "= ?"
        /// terms in every where clause built above. An empty key text makes TranslateData return
        /// null as the value.
        /// </summary>
        private void CreateKeySQLParms(XmlNode Row, IDbCommand c)
        {
            foreach (XmlNode child in Row.ChildNodes)
            {
                if (bool.Parse(child.Attributes["Key"].Value))
                {
                    Type type = Type.GetType(child.Attributes["DataType"].Value);
                    IFormatProvider format = CultureInfo.InvariantCulture;
                    // The optional CultureInfo attribute, such as de-DE, sets the format used to
                    // parse doubles, decimals and dates. Without it, the invariant culture is
                    // used.
                    if(child.Attributes["CultureInfo"] != null)
                    {
                        format = new CultureInfo(child.Attributes["CultureInfo"].Value, true);
                    }

                    // The text is trimmed before conversion, so surrounding whitespace in the XML
                    // never reaches the value.
                    IDbDataParameter iPar = DBFactory.GetParameter(m_ProviderType, child.Attributes["Name"].Value, type, TranslateData(type, child.InnerText.Trim(), format));
                    c.Parameters.Add(iPar);
                }
            }
        }

        /// <summary>
        /// Creates the parameter collections for a insert statement..
        /// </summary>
        /// <param name="Row">The XMLNode representing the row that we are insert into the Local database</param>
        /// <param name="c">The database command.</param>
        private void CreateInsertSQLParms(XmlNode Row, IDbCommand c)
        {
            // Adds one parameter per child, key columns included, in the order CreateInsertSQL
            // listed them. Non-empty text is converted with TranslateData; empty text is handled
            // by the IsNull rule below.
            foreach (XmlNode child in Row.ChildNodes)
            {
                /////////////////////////////////////
                //If we get an empty string then use null or the empty value of the type
                ////////////////////////////////////
                if (child.InnerText.Trim().Length > 0)
                {
                    Type type = Type.GetType(child.Attributes["DataType"].Value);
                    IFormatProvider format = CultureInfo.InvariantCulture;
                    if (child.Attributes["CultureInfo"] != null)
                    {
                        format = new CultureInfo(child.Attributes["CultureInfo"].Value, true);
                    }
                        
                    IDbDataParameter iPar = DBFactory.GetParameter(m_ProviderType, child.Attributes["Name"].Value, type, TranslateData(type, child.InnerText.Trim(), format));
                    c.Parameters.Add(iPar);
                }
                else
                {
                    Type type = Type.GetType(child.Attributes["DataType"].Value);
                                        
                    IDbDataParameter iPar;
                    // When the text is empty, IsNull equal to True gives NULL, any other IsNull
                    // value gives the type's empty value, and a missing IsNull gives NULL. For
                    // example, a string column with empty text and IsNull="False" stores "" rather
                    // than NULL.
                    if (child.Attributes["IsNull"] != null)
                    {
                        // This is an exact, case-sensitive comparison, unlike bool.Parse used for
                        // Key, so the value true takes the empty-value path.
                        if (child.Attributes["IsNull"].Value == "True")
                        {
                            iPar = DBFactory.GetParameter(m_ProviderType, child.Attributes["Name"].Value, type, DBNull.Value);
                        }
                        else
                        {
                            iPar = DBFactory.GetParameter(m_ProviderType, child.Attributes["Name"].Value, type, TranslateTypeToEmptyValue(type));
                        }
                    }
                    else
                    {
                        iPar = DBFactory.GetParameter(m_ProviderType, child.Attributes["Name"].Value, type, DBNull.Value);
                    }
                    c.Parameters.Add(iPar);
                }
            }
        }

        /// <summary>
        /// Creates the parameter collections for a udate statement..
        /// </summary>
        /// <param name="Row">The XMLNode represeinting the row that we are updating in the local database</param>
        /// <param name="c">The database command</param>
        private void CreateUpdateSQLParms(XmlNode Row, IDbCommand c)
        {
            // Only non-key children are added here, in set-clause order, with the same empty-text
            // and IsNull rules as inserts. The key parameters are appended last by
            // CreateKeySQLParms.
            foreach (XmlNode child in Row.ChildNodes)
            {
                ////////////////////////////////
                //Only add parameters to the update statement that relate to the fields that will be updated..
                ////////////////////////////////
                if (!bool.Parse(child.Attributes["Key"].Value))
                {
                    string sData = child.InnerText.Trim();
                    if (sData.Length > 0)
                    {
                        Type type = Type.GetType(child.Attributes["DataType"].Value);
                        IFormatProvider format = CultureInfo.InvariantCulture;
                        if (child.Attributes["CultureInfo"] != null)
                        {
                            format = new CultureInfo(child.Attributes["CultureInfo"].Value, true);
                        }
                        IDbDataParameter iPar = DBFactory.GetParameter(m_ProviderType, child.Attributes["Name"].Value, type, TranslateData(type, sData, format));
                        c.Parameters.Add(iPar);
                    }
                    else
                    {
                        Type type = Type.GetType(child.Attributes["DataType"].Value);

                        IDbDataParameter iPar = null;
                        if (child.Attributes["IsNull"] != null)
                        {
                            if (child.Attributes["IsNull"].Value == "True")
                            {
                                iPar = DBFactory.GetParameter(m_ProviderType, child.Attributes["Name"].Value, type, DBNull.Value);
                            }
                            else
                            {
                                iPar = DBFactory.GetParameter(m_ProviderType, child.Attributes["Name"].Value, type, TranslateTypeToEmptyValue(type));
                            }
                        }
                        else
                        {
                            iPar = DBFactory.GetParameter(m_ProviderType, child.Attributes["Name"].Value, type, DBNull.Value);
                        }

                        c.Parameters.Add(iPar);
                    }
                }
            }
            ////////////////////////////////
            //Always add parameters to the update statment for the primary key values. 
            ////////////////////////////////
            CreateKeySQLParms(Row, c);
        }

        /// <summary>
        /// Returns the empty value used for the given type.
        /// </summary>
        /// <param name="type">The type to get the empty value for.</param>
        /// <returns>Returns an object to be used as the value of the parameter</returns>
        private object TranslateTypeToEmptyValue(Type type)
        {
            // Supplies the value used when a column's text is empty and IsNull is not True.
            // Unlisted types throw.
            object returnObj = null;

            if (type == typeof(string))
            {
                returnObj = string.Empty;
            }
            else if (type == typeof(double))
            {
                // The literal 0 is a boxed Int32; the Int64, Int16 and long branches below return
                // the same boxed Int32.
                returnObj = 0;
            }
            else if (type == typeof(Guid))
            {
                returnObj = Guid.Empty;
            }
            else if (type == typeof(Int64))
            {
                returnObj = 0;
            }
            else if (type == typeof(Int32))
            {
                returnObj = 0;
            }
            else if (type == typeof(Int16))
            {
                returnObj = 0;
            }
            else if (type == typeof(long))
            {
                returnObj = 0;
            }
            else if (type == typeof(byte[]))
            {
                // Byte arrays have no empty value here, and the parameter value is null.
                returnObj = null;
            }
            else if (type == typeof(DateTime))
            {
                returnObj = DateTime.MinValue;
            }
            else if (type == typeof(Boolean))
            {
                returnObj = false;
            }
            else if (type == typeof(bool))
            {
                returnObj = false;
            }
            else if (type == typeof(byte))
            {
                // The result of this branch is the bool false, not a byte.
                returnObj = Convert.ToBoolean(Convert.ToInt32(0));
            }
            else if (type == typeof(decimal))
            {
                returnObj = Decimal.Zero;
            }
            else
            {
                // A type such as float that matches none of the branches above reaches this throw.
                throw (new Exception("ERROR - unhandled type. " + type.ToString()));
            }

            return returnObj;
        }

        private object TranslateData(Type type, string Data, IFormatProvider format)
        {
            // Null or empty Data returns null; otherwise the text is parsed according to the .NET
            // type named in DataType.
            object returnObj = null;

            if ((Data != null) && (Data.Length > 0))
            {
                if (type == typeof(string))
                {
                    returnObj = Data;
                }
                else if (type == typeof(double))
                {
                    //Patch for double values that have a comma (,) as the descimal separator - csharp doesn't like it.
                    if (CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator == ",")
                    {
                        // On a machine whose current culture uses a comma separator, the value is
                        // parsed with the supplied format and turned back into current-culture
                        // text. For example, "1.5" under the invariant format becomes the string
                        // "1,5", so the parameter carries a string rather than a double.
                        returnObj = double.Parse(Data, format).ToString(CultureInfo.CurrentCulture);
                    }
                    else
                    {
                        returnObj = double.Parse(Data, format);
                    }
                }
                else if (type == typeof(Guid))
                {
                    // The Guid constructor accepts the standard hyphenated and braced forms and
                    // throws FormatException otherwise.
                    returnObj = new Guid(Data);
                }
                else if (type == typeof(Int64))
                {
                    // The integer branches parse with the current culture and ignore the format
                    // argument.
                    returnObj = Int64.Parse(Data);
                }
                else if (type == typeof(Int32))
                {
                    returnObj = Int32.Parse(Data);
                }
                else if (type == typeof(Int16))
                {
                    returnObj = Int16.Parse(Data);
                }
                else if (type == typeof(long))
                {
                    returnObj = long.Parse(Data);
                }
                else if (type == typeof(byte[]))
                {
                    // Binary columns are carried as base64 text in the XML.
                    returnObj = System.Convert.FromBase64String(Data);
                }
                else if (type == typeof(DateTime))
                {
                    // Only a date with a four-digit year, a two-digit month and a two-digit day,
                    // separated by hyphens, is accepted; any time part makes ParseExact throw.
                    returnObj = DateTime.ParseExact(Data, "yyyy-MM-dd", format);
                }
                else if (type == typeof(Boolean))
                {
                    // Convert.ToBoolean accepts True or False in any letter case, but not 1 or 0.
                    returnObj = System.Convert.ToBoolean(Data);
                }
                else if (type == typeof(bool))
                {
                    returnObj = System.Convert.ToBoolean(Data);
                }
                else if (type == typeof(byte))
                {
                    // Values outside 0 to 255 throw OverflowException.
                    returnObj = System.Convert.ToByte(Data);
                }
                else if (type == typeof(decimal))
                {
                    //Patch for decimals that have a comma (,) as the decimal separator - csharp doesn't like it.
                    if (CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator == ",")
                    {
                        // Same comma-separator conversion as the double branch, so the parameter
                        // again carries current-culture text.
                        returnObj = decimal.Parse(Data, format).ToString(CultureInfo.CurrentCulture);
                    }
                    else
                    {
                        returnObj = decimal.Parse(Data, format);
                    }
                }
                else
                {
                    throw (new Exception("ERROR - unhandled type. " + type.ToString()));
                }
            }

            return returnObj;
        }

        /// <summary>
        /// Returns the OleDb Type from the common type either contained in an XMLNode or from reflection.
        /// </summary>
        /// <param name="type">The type that we are converting into an OleDbType</param>
        /// <returns>Returns the OleDbType</returns>
        private OleDbType TranslateType(Type type)
        {
            OleDbType DataType = OleDbType.IUnknown;

            if (type == typeof(string))
            {
                DataType = OleDbType.VarChar;
            }
            else if (type == typeof(double))
            {
                //Patch for double values that have a comma (,) as the descimal separator - csharp doesn't like it.
                //This is to be consistent with code in the TranslateData method.
                if (CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator == ",")
                {
                    DataType = OleDbType.VarChar;
                }
                else
                {
                    DataType = OleDbType.Double;
                }
            }
            else if (type == typeof(Guid))
            {
                DataType = OleDbType.Guid;
            }
            else if (type == typeof(Int64))
            {
                DataType = OleDbType.Integer;
            }
            else if (type == typeof(Int32))
            {
                DataType = OleDbType.Integer;
            }
            else if (type == typeof(Int16))
            {
                DataType = OleDbType.SmallInt;
            }
            else if (type == typeof(long))
            {
                DataType = OleDbType.BigInt;
            }
            else if (type == typeof(DateTime))
            {
                DataType = OleDbType.Date;
            }
            else if (type == typeof(byte[]))
            {
                DataType = OleDbType.LongVarBinary;
            }
            else if (type == typeof(Boolean))
            {
                DataType = OleDbType.Boolean;
            }
            else if (type == typeof(bool))
            {
                DataType = OleDbType.Boolean;
            }
            else if (type == typeof(byte))
            {
                DataType = OleDbType.Boolean;
            }
            else if (type == typeof(decimal))
            {
                //Patch for decimal values that have a comma (,) as the descimal separator - csharp doesn't like it.
                //This is to be consistent with code in the TranslateData method.
                if (CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator == ",")
                {
                    DataType = OleDbType.VarChar;
                }
                else
                {
                    DataType = OleDbType.Decimal;
                }
            }
            else
            {
                throw (new Exception("ERROR - unhandled type. " + type.ToString()));
            }

            return DataType;
        }

        /// <summary>
        /// The numbers match the integer values of a row's Action attribute.
        /// </summary>
        private enum ActionTypes
        {
            Add = 0, Update = 1, Delete = 2
        }
    }
}
