/*
 * Applies data patches to a local OLE DB or SQLite database. Each patch file is read from disk,
 * unzipped in memory with a password, and parsed as XML that lists versions, tables and rows.
 * ApplyPatches opens one connection for all files and walks Database, Versions, Tables and Rows,
 * sending each row by its Action attribute to the add, update or delete helpers. Those helpers
 * first look the row up by its key fields, then build bracket-quoted SQL with positional ?
 * placeholders and fill parameters from the row's field nodes, converting the text to typed
 * values. SQL text and parameter lists are built by separate methods that must walk the fields in
 * the same order.
 */
using System;

using System.Text;
using System.Xml;
using System.IO;
using System.Data;

using System.Data.OleDb;
using System.Globalization;

using Xceed.Zip;
using Xceed.FileSystem;

namespace ZALDETIA.AutoloaderLib
{
    public class DBPatch
    {
        /// <summary>
        /// Assigned to the Xceed Licenser in UnZipData only when no license key is already set.
        /// </summary>
        const string CompressionLicense = "YOUR-XCEED-ZIP-LICENSE-KEY";
        /// <summary>
        /// Decryption password passed to UnZipData for every patch archive in ApplyPatches.
        /// </summary>
        const string m_cPassword = "YOUR-PATCH-ARCHIVE-PASSWORD";
        private string m_sFileName;
        private string[] m_sFiles;
        /// <summary>
        /// Set by the constructor; it selects the connection, command and parameter kinds obtained
        /// from DBFactory, and which password source GetLocalDBPassword uses.
        /// </summary>
        private DataProviderType m_ProviderType = DataProviderType.OleDb;
        /// <summary>
        /// Key material for PKInfo.dat: it is decoded back to a UTF-8 string and passed through
        /// XOREncryptorDecryptor.EncryptDecrypt, and the result builds the Encryption that decrypts
        /// that file.
        /// </summary>
        private byte[] m_btPKDatKey = Encoding.UTF8.GetBytes("YOUR-PKDAT-KEY");
        /// <summary>
        /// Values of a row's Action attribute, parsed as integers: 0 is Add, 1 is Update, 2 is
        /// Delete.
        /// </summary>
        private enum ActionTypes
        {
            Add,
            Update,
            Delete
        }
        /// <summary>
        /// sFiles holds the patch archive paths, applied in array order; isSQLite false selects OLE
        /// DB.
        /// </summary>
        public DBPatch(string FileName, string[] sFiles, bool isSQLite)
        {
            m_sFileName = FileName;
            m_sFiles = sFiles;
            if (isSQLite)
                m_ProviderType = DataProviderType.SQLite;
            else
                m_ProviderType = DataProviderType.OleDb;
        }
        #region Public
        /// <summary>
        /// Opens one connection for all patch files and closes it in the finally block even when a
        /// row fails. Exceptions propagate to the caller, so the true return only signals that
        /// every file ran to the end. Tables already committed (SQLite) or statements already
        /// executed (OLE DB) stay in place when a later row fails.
        /// </summary>
        public bool ApplyPatches()
        {
            // The connection string carries the password from GetLocalDBPassword, which depends on
            // the provider type.
            IDbConnection conn = DBFactory.GetConnection(m_ProviderType, DBFactory.GetConnectionString(m_ProviderType, m_sFileName, GetLocalDBPassword(m_sFileName)));
            conn.Open();
            try
            {

            foreach (string sFile in m_sFiles)
            {
                XmlDocument xmlDoc = new XmlDocument();
                // The decompressed text is parsed directly; the expected shape is root, then
                // Database, Versions, version nodes, Tables, table nodes with a Name attribute,
                // Rows, row nodes with an Action attribute, and finally field nodes.
                xmlDoc.LoadXml(UnZipData(GetFile(sFile), m_cPassword));

                XmlNode oDatabaseXml = xmlDoc.DocumentElement;
                XmlNode oDatabaseNode = oDatabaseXml.SelectSingleNode("Database");
                XmlNode oVersionsNode = oDatabaseNode.SelectSingleNode("Versions");

                // Versions and the tables inside them are applied in document order.
                foreach (XmlNode oVersionNode in oVersionsNode.ChildNodes)
                {
                    XmlNode oTablesNode = oVersionNode.SelectSingleNode("Tables");

                    foreach (XmlNode oTableNode in oTablesNode.ChildNodes)
                    {
                        // Only SQLite gets a transaction, one per table; on OLE DB trans stays
                        // null and each statement takes effect as soon as it runs.
                        IDbTransaction trans = null;
                        if (m_ProviderType == DataProviderType.SQLite)
                        {
                            trans = conn.BeginTransaction();
                        }
                        try
                        {
                            string sTableName = oTableNode.Attributes["Name"].Value;

                            XmlNode oRowsNode = oTableNode.SelectSingleNode("Rows");

                            foreach (XmlNode oRowNode in oRowsNode.ChildNodes)
                            {
                                // Int32.Parse throws FormatException for non-numeric text; a
                                // number outside 0 to 2 casts without error, matches no case, and
                                // the row is skipped.
                                ActionTypes nAction = (ActionTypes)Int32.Parse(oRowNode.Attributes["Action"].Value);

                                switch (nAction)
                                {
                                    case ActionTypes.Add:
                                        AddRecord(sTableName, oRowNode, conn, trans);
                                        break;
                                    case ActionTypes.Update:
                                        UpdateRecord(sTableName, oRowNode, conn, trans);
                                        break;
                                    case ActionTypes.Delete:
                                        DeleteRecord(sTableName, oRowNode, conn, trans);
                                        break;
                                }
                            }
                            // The reference is set to null after the commit so the finally block
                            // finds no pending transaction.
                            if (trans != null)
                            {
                                trans.Commit();
                                trans.Dispose(); trans = null;
                            }

                        }
                        finally
                        {
                            // trans is still set only when an exception left the table unfinished,
                            // so all of that table's rows roll back together before the exception
                            // continues upward.
                            if (trans != null)
                            {
                                trans.Rollback();
                                trans.Dispose(); trans = null;
                            }
                        }
                    }
                }
            }
            }
            finally
            {
                conn.Close();
            }

            return true;
        }
        #endregion

        #region Private
        /// <summary>
        /// Reads the whole file into a byte array sized from the stream length. Convert.ToInt32
        /// throws OverflowException for files larger than Int32.MaxValue bytes, and a missing path
        /// throws from the FileStream constructor.
        /// </summary>
        private byte[] GetFile(string FileAndPath)
        {
            byte[] oFileContents = null;

            FileStream oFile = new FileStream(FileAndPath, FileMode.Open, FileAccess.Read);
            BinaryReader oReader = new BinaryReader(oFile);

            oFileContents = new byte[oFile.Length];
            oReader.Read(oFileContents, 0, Convert.ToInt32(oFile.Length));

            oReader.Close();
            oFile.Close();

            return oFileContents;
        }
        /// <summary>
        /// Xceed works on file-system abstractions, so the bytes are written into an in-memory
        /// file, which is opened as a zip archive with the given password. The contents are
        /// extracted into an in-memory folder and the first extracted file is read back as text.
        /// Each call uses fresh GUID names for its memory file and folder, and deletes both at the
        /// end.
        /// </summary>
        private string UnZipData(byte[] indata, string Password)
        {
            byte[] oOutData = null;

            // The library license is set only when none is present, so a key supplied elsewhere
            // stays in place.
            if (Licenser.LicenseKey.Trim().Length == 0)
                Licenser.LicenseKey = CompressionLicense;

            Guid oGuid = Guid.NewGuid();
            Guid oGuid2 = Guid.NewGuid();

            MemoryFile oTempFileZip = new MemoryFile(oGuid2.ToString(), oGuid.ToString()); //memory file
            if (!oTempFileZip.Exists)
                oTempFileZip.Create();

            //fill temp file with our encrypted data for decompressing
            Stream oStream = oTempFileZip.OpenWrite(true);
            try
            {
                //This sucks there is not a AbstractFolder.AddFileFomByteArray()
                oStream.Write(indata, 0, indata.Length);
            }
            finally
            {
                if (oStream != null)
                    oStream.Dispose();
            }

            ZipArchive zip = new ZipArchive(oTempFileZip);
            // This password is used to decrypt the encrypted entries that CopyFilesTo extracts.
            zip.DefaultDecryptionPassword = Password;

            //used for uncompressing
            Guid oTempID = Guid.NewGuid();
            MemoryFolder oTemp = new MemoryFolder(Guid.NewGuid().ToString(), oTempID.ToString());
            // Extracts the archive contents into the memory folder, which is then listed by
            // GetFiles.
            zip.CopyFilesTo(oTemp, true, true, new object[0]);

            //set our path to decompress the data
            AbstractFile[] gArray = oTemp.GetFiles(true, null);

            //get the first one.
            if (gArray.Length > 0)
            {
                // Only the first listed file is read and any other entries are ignored. With no
                // entries, oOutData stays null and Encoding.GetString throws
                // ArgumentNullException.
                Stream oOutStream = gArray[0].OpenRead();
                try
                {
                    oOutData = new byte[oOutStream.Length];
                    oOutStream.Read(oOutData, 0, Convert.ToInt32(oOutStream.Length));

                }
                finally
                {
                    if (oOutStream != null)
                        oOutStream.Dispose();
                }
            }

            //cleanup
            oTempFileZip.Delete();
            oTemp.Delete();

            // The bytes are decoded with Encoding.Default, so the text depends on the runtime's
            // default encoding.
            return System.Text.Encoding.Default.GetString(oOutData);
        }
        /// <summary>
        /// SQLite databases take the password from PKInfo.dat beside the database file, OLE DB uses
        /// a fixed password, and any other provider type gets null.
        /// </summary>
        private string GetLocalDBPassword(string fileName)
        {
            switch (m_ProviderType)
            {
                case DataProviderType.SQLite:
                    return GetLocalDBPasswordForSQLLite(fileName);
                case DataProviderType.OleDb:
                    return "YOUR-MDB-PASSWORD";

            }
            return null;
        }
        /// <summary>
        /// Looks for PKInfo.dat in the database file's directory. When the file is absent the
        /// result is an empty string rather than null; otherwise the file is decrypted with an
        /// Encryption built from m_btPKDatKey.
        /// </summary>
        private string GetLocalDBPasswordForSQLLite(string fileName)
        {
            string decryptedPKDat = string.Empty;
            if (System.IO.File.Exists(System.IO.Path.GetDirectoryName(fileName) + "\\PKInfo.dat"))
            {
                Encryption enc = new Encryption(XOREncryptorDecryptor.EncryptDecrypt(Encoding.UTF8.GetString(m_btPKDatKey)));
                decryptedPKDat = enc.Decrypt(System.IO.Path.GetDirectoryName(fileName) + "\\PKInfo.dat");
            }
            return decryptedPKDat;
        }
        /// <summary>
        /// Doubles closing brackets so a name cannot end the [..] quoting early; for example a]b
        /// becomes a]]b, written as [a]]b]. A null name is returned unchanged.
        /// </summary>
        private static string EscapeName(string name)
        {
            return name == null ? name : name.Replace("]", "]]");
        }
        /// <summary>
        /// An Add for a row whose key already exists becomes an update, so applying a patch again
        /// does not insert duplicates. Failures are rethrown as a plain Exception whose message is
        /// the SQL text followed by the original message.
        /// </summary>
        private void AddRecord(string TableName, XmlNode Row, IDbConnection conn, IDbTransaction trans)
        {
            if (!RecordExists(TableName, Row, conn, trans))
            {
                string SQL = CreateInsertSQL(TableName, Row);
                try
                {

                    IDbCommand oCommand = DBFactory.GetCommand(m_ProviderType, SQL, conn, trans);
                    oCommand = CreateInsertSQLParms(Row, oCommand);
                    oCommand.ExecuteNonQuery();
                }
                catch (Exception e)
                {
                    string txt = SQL + " " + e.Message;
                    throw new Exception(txt);
                }
            }
            else
            {
                UpdateRecord(TableName, Row, conn, trans);
            }
        }
        /// <summary>
        /// Mirror of AddRecord: an update for a missing key becomes an insert. The two cannot call
        /// each other in a loop, because AddRecord checks existence again and inserts when
        /// RecordExists is still false.
        /// </summary>
        private void UpdateRecord(string TableName, XmlNode Row, IDbConnection conn, IDbTransaction trans)
        {
            if (RecordExists(TableName, Row, conn, trans))
            {
                string SQL = CreateUpdateSQL(TableName, Row);
                // Empty SQL means every field is a key, so there is nothing to set and the
                // existing row is left unchanged.
                if (SQL.Length > 0)
                {
                    try
                    {
                        IDbCommand oCommand = DBFactory.GetCommand(m_ProviderType, SQL, conn, trans);
                        oCommand = CreateUpdateSQLParms(Row, oCommand);
                        oCommand.ExecuteNonQuery();
                    }
                    catch (Exception e)
                    {
                        string txt = SQL + " " + e.Message;
                        throw new Exception(txt);
                    }
                }
            }
            else
            {
                AddRecord(TableName, Row, conn, trans);
            }
        }
        /// <summary>
        /// Deletes by key fields only; a key with no matching row deletes nothing and raises no
        /// error.
        /// </summary>
        private void DeleteRecord(string TableName, XmlNode Row, IDbConnection conn, IDbTransaction trans)
        {
            string SQL = CreateDeleteSQL(TableName, Row);
            IDbCommand oCommand = DBFactory.GetCommand(m_ProviderType, SQL, conn, trans);
            oCommand = CreateKeySQLParms(Row, oCommand);
            oCommand.ExecuteNonQuery();
        }
        /// <summary>
        /// Runs the key-only select and reports whether at least one row came back; the reader is
        /// closed before the result is returned.
        /// </summary>
        private bool RecordExists(string TableName, XmlNode Row, IDbConnection conn, IDbTransaction trans)
        {
            bool returnResult = false;
            string SQL = CreateRecordExistsSQL(TableName, Row);

            IDbCommand oCommand = DBFactory.GetCommand(m_ProviderType, SQL, conn, trans);
            oCommand = CreateKeySQLParms(Row, oCommand);

            IDataReader odr = oCommand.ExecuteReader();
            returnResult = odr.Read();
            odr.Close();

            return returnResult;
        }
        /// <summary>
        /// Non-key fields form the SET list and key fields the WHERE clause, in child order. For
        /// example, fields Id (key), Name and Qty on table Items give: update [Items] set [Name] =
        /// ?, [Qty] = ? where [Id] = ?. CreateUpdateSQLParms adds parameters in this same order
        /// because the ? placeholders are positional.
        /// </summary>
        private string CreateUpdateSQL(string TableName, XmlNode Row)
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("update [" + EscapeName(TableName) + "] ");
            bool bFirst = true;
            //Get the fields only first
            foreach (XmlNode oFieldNode in Row.ChildNodes)
            {
                // Key must parse as a Boolean (True or False, in any case); a missing Key
                // attribute throws NullReferenceException.
                if ((Boolean.Parse(oFieldNode.Attributes["Key"].Value) == false))
                {
                    if (!bFirst)
                    {
                        sb.Append(", [");
                        sb.Append(EscapeName(oFieldNode.Attributes["Name"].Value) + "] = ?");
                    }
                    else
                    {
                        bFirst = false;
                        sb.Append("set [" + EscapeName(oFieldNode.Attributes["Name"].Value) + "] = ?");
                    }
                }
            }
            //bFirst is still true then nothing to update
            if (bFirst)
                return string.Empty;
            sb.Append(" where ");
            bFirst = true;
            foreach (XmlNode oFieldNode in Row.ChildNodes)
            {
                if (Boolean.Parse(oFieldNode.Attributes["Key"].Value) == true)
                {
                    if (!bFirst)
                        sb.Append(" AND ");
                    else
                        bFirst = false;

                    sb.Append("[");
                    sb.Append(EscapeName(oFieldNode.Attributes["Name"].Value) + "] = ?");
                }
            }
            return sb.ToString();
        }
        /// <summary>
        /// Lists every field node, key or not, then one ? per field. For example, Id and Name on
        /// Items give: insert into [Items] ( [Id], [Name] ) VALUES  ( ?, ? ). CreateInsertSQLParms
        /// adds exactly one parameter per field in the same order, including null ones.
        /// </summary>
        private string CreateInsertSQL(string TableName, XmlNode Row)
        {
            bool bFirst = true;
            StringBuilder sb = new StringBuilder();
            sb.Append("insert into [" + EscapeName(TableName));


            sb.Append("] ( ");
            foreach (XmlNode oFieldNode in Row.ChildNodes)
            {
                if (!bFirst)
                    sb.Append(", ");
                else
                    bFirst = false;
                sb.Append("[" + EscapeName(oFieldNode.Attributes["Name"].Value) + "]");
            }
            sb.Append(" )");
            sb.Append(" VALUES ");
            sb.Append(" ( ");
            bFirst = true;
            foreach (XmlNode oFieldNode in Row.ChildNodes)
            {
                if (!bFirst)
                    sb.Append(", ");
                else
                    bFirst = false;
                sb.Append("?");
            }
            sb.Append(" )");
            return sb.ToString();
        }
        /// <summary>
        /// Selects and filters on the key fields only, for example: select [Id] from [Items] where
        /// [Id] = ?. RecordExists only checks whether any row is returned.
        /// </summary>
        private string CreateRecordExistsSQL(string TableName, XmlNode Row)
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("select ");
            bool bFirst = true;
            foreach (XmlNode oFieldNode in Row.ChildNodes)
            {
                if (Boolean.Parse(oFieldNode.Attributes["Key"].Value))
                {
                    if (!bFirst)
                        sb.Append(", ");
                    else
                        bFirst = false;

                    sb.Append("[");
                    sb.Append(EscapeName(oFieldNode.Attributes["Name"].Value));
                    sb.Append("]");
                }
            }
            sb.Append(" from [" + EscapeName(TableName));
            sb.Append("] where ");
            bFirst = true;
            foreach (XmlNode oFieldNode in Row.ChildNodes)
            {
                if (Boolean.Parse(oFieldNode.Attributes["Key"].Value))
                {
                    if (!bFirst)
                        sb.Append(" AND ");
                    else
                        bFirst = false;

                    sb.Append("[");
                    sb.Append(EscapeName(oFieldNode.Attributes["Name"].Value) + "] = ?");
                }
            }

            return sb.ToString();
        }
        /// <summary>
        /// The WHERE clause is built the same way as in CreateRecordExistsSQL, so both take their
        /// parameters from CreateKeySQLParms.
        /// </summary>
        private string CreateDeleteSQL(string TableName, XmlNode Row)
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("delete from [" + EscapeName(TableName));
            sb.Append("] where ");
            bool bFirst = true;
            foreach (XmlNode oFieldNode in Row.ChildNodes)
            {
                if (Boolean.Parse(oFieldNode.Attributes["Key"].Value))
                {
                    if (!bFirst)
                        sb.Append(" AND ");
                    else
                        bFirst = false;

                    sb.Append("[");
                    sb.Append(EscapeName(oFieldNode.Attributes["Name"].Value) + "] = ?");
                }
            }
            return sb.ToString();
        }
        /// <summary>
        /// Adds one parameter per key field in child order, matching the WHERE placeholders.
        /// DataType is a type name resolved with Type.GetType, such as System.Int32. Values are
        /// parsed with the invariant culture unless the field carries a CultureInfo attribute.
        /// Empty key text yields a null value from TranslateData.
        /// </summary>
        private IDbCommand CreateKeySQLParms(XmlNode Row, IDbCommand oCommand)
        {
            Type dataType;
            IFormatProvider format;
            IDbDataParameter prm;

            //Get the key fields only
            foreach (XmlNode oFieldNode in Row.ChildNodes)
            {
                if (Boolean.Parse(oFieldNode.Attributes["Key"].Value) == true)
                {
                    dataType = Type.GetType(oFieldNode.Attributes["DataType"].Value);
                    format = CultureInfo.InvariantCulture;
                    if (oFieldNode.Attributes["CultureInfo"] != null)
                        format = new CultureInfo(oFieldNode.Attributes["CultureInfo"].Value, true);

                    prm = DBFactory.GetParameter(m_ProviderType, oFieldNode.Attributes["Name"].Value, dataType, TranslateData(dataType, oFieldNode.InnerText.Trim(), format));
                    oCommand.Parameters.Add(prm);
                }
            }

            return oCommand;
        }
        /// <summary>
        /// Empty or whitespace-only text becomes DBNull when IsNull is absent or exactly True;
        /// otherwise it becomes the type's empty value from TranslateTypeToEmptyValue. The
        /// comparison is case-sensitive, so IsNull=true takes the empty-value branch.
        /// </summary>
        private IDbCommand CreateInsertSQLParms(XmlNode Row, IDbCommand oCommand)
        {
            string data;
            Type dataType;
            IFormatProvider format;
            IDbDataParameter prm;
            foreach (XmlNode oFieldNode in Row.ChildNodes)
            {
                data = oFieldNode.InnerText.Trim();
                if (data.Length > 0)
                {
                    dataType = Type.GetType(oFieldNode.Attributes["DataType"].Value);
                    format = CultureInfo.InvariantCulture;
                    if (oFieldNode.Attributes["CultureInfo"] != null)
                        format = new CultureInfo(oFieldNode.Attributes["CultureInfo"].Value, true);

                    prm = DBFactory.GetParameter(m_ProviderType, oFieldNode.Attributes["Name"].Value, dataType, TranslateData(dataType, oFieldNode.InnerText.Trim(), format));
                    oCommand.Parameters.Add(prm);
                }
                else
                {
                    Type oType = Type.GetType(oFieldNode.Attributes["DataType"].Value);
                    if (oFieldNode.Attributes["IsNull"] != null)
                    {
                        if (oFieldNode.Attributes["IsNull"].Value == "True")
                        {
                            prm = DBFactory.GetParameter(m_ProviderType, oFieldNode.Attributes["Name"].Value, oType, DBNull.Value);
                        }
                        else
                        {
                            prm = DBFactory.GetParameter(m_ProviderType, oFieldNode.Attributes["Name"].Value, oType, TranslateTypeToEmptyValue(oType));
                        }
                    }
                    else
                    {
                        prm = DBFactory.GetParameter(m_ProviderType, oFieldNode.Attributes["Name"].Value, oType, DBNull.Value);
                    }
                    oCommand.Parameters.Add(prm);
                }
            }

            return oCommand;
        }
        /// <summary>
        /// Adds the non-key parameters in the order of the SET list, then appends the key
        /// parameters for the WHERE clause; swapping these two steps would bind values to the wrong
        /// placeholders.
        /// </summary>
        private IDbCommand CreateUpdateSQLParms(XmlNode Row, IDbCommand oCommand)
        {
            string data;
            Type dataType;
            IFormatProvider format;
            IDbDataParameter prm;

            //Get the fields first
            foreach (XmlNode oFieldNode in Row.ChildNodes)
            {
                if (Boolean.Parse(oFieldNode.Attributes["Key"].Value) == false)
                {
                    data = oFieldNode.InnerText.Trim();
                    if (data.Length > 0)
                    {
                        dataType = Type.GetType(oFieldNode.Attributes["DataType"].Value);
                        format = CultureInfo.InvariantCulture;
                        if (oFieldNode.Attributes["CultureInfo"] != null)
                            format = new CultureInfo(oFieldNode.Attributes["CultureInfo"].Value, true);

                        prm = DBFactory.GetParameter(m_ProviderType, oFieldNode.Attributes["Name"].Value, dataType, TranslateData(dataType, data, format));
                        oCommand.Parameters.Add(prm);
                    }
                    else
                    {
                        Type oType = Type.GetType(oFieldNode.Attributes["DataType"].Value);
                        if (oFieldNode.Attributes["IsNull"] != null)
                        {
                            if (oFieldNode.Attributes["IsNull"].Value == "True")
                            {
                                prm = DBFactory.GetParameter(m_ProviderType, oFieldNode.Attributes["Name"].Value, oType, DBNull.Value);
                            }
                            else
                            {
                                prm = DBFactory.GetParameter(m_ProviderType, oFieldNode.Attributes["Name"].Value, oType, TranslateTypeToEmptyValue(oType));
                            }
                        }
                        else
                        {
                            prm = DBFactory.GetParameter(m_ProviderType, oFieldNode.Attributes["Name"].Value, oType, DBNull.Value);
                        }
                        oCommand.Parameters.Add(prm);
                    }
                }
            }

            //Now get the key fields
            oCommand = CreateKeySQLParms(Row, oCommand);

            return oCommand;
        }
        /// <summary>
        /// Supplies the value written for an empty field whose IsNull attribute is present but not
        /// True. Depending on the type this is an empty string, zero, Guid.Empty, DateTime.MinValue
        /// or false; Byte[] gets null. Any other type throws.
        /// </summary>
        private object TranslateTypeToEmptyValue(Type type)
        {
            object retObj = null;
            if (type == typeof(System.String))
            {
                retObj = string.Empty;
            }
            else if (type == typeof(System.Double))
            {
                retObj = 0;
            }
            else if (type == typeof(System.Guid))
            {
                retObj = Guid.Empty;
            }
            else if (type == typeof(System.Int32))
            {
                retObj = 0;
            }
            else if (type == typeof(System.Int16))
            {
                retObj = 0;
            }
            else if (type == typeof(System.Int64))
            {
                retObj = 0;
            }
            else if (type == typeof(Byte[]))
            {
                retObj = null;
            }
            else if (type == typeof(System.DateTime))
            {
                retObj = DateTime.MinValue;
            }
            else if (type == typeof(System.Boolean))
            {
                retObj = false;
            }
            else if (type == typeof(System.Byte))
            {
                retObj = Convert.ToBoolean(Convert.ToInt32(0));
            }
            else if (type == typeof(System.Decimal))
            {
                retObj = 0m;
            }
            else
                throw new Exception("ERROR - unhandled type. " + type.ToString());

            return retObj;
        }
        /// <summary>
        /// Converts field text into a value of the named type; null or empty text returns null
        /// without checking the type.
        /// </summary>
        private object TranslateData(Type type, string Data, IFormatProvider format)
        {
            object retObj = null;
            if (Data != null && Data.Length > 0)
            {
                if (type == typeof(System.String))
                {
                    retObj = Data;
                }
                else if (type == typeof(System.Double))
                {
                    // When the current culture uses a comma decimal separator, the value is parsed
                    // with the supplied format and then passed on as a current-culture string
                    // instead of a double. For example, text 2.5 read with the invariant culture
                    // becomes the string 2,5.
                    if (System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator == ",")
                        retObj = double.Parse(Data, format).ToString(System.Globalization.CultureInfo.CurrentCulture);
                    else
                        retObj = double.Parse(Data, format);
                }
                else if (type == typeof(System.Guid))
                {
                    retObj = new Guid(Data);
                }
                else if (type == typeof(System.Int32))
                {
                    // Integer parses use the current culture, not the field's format provider.
                    retObj = int.Parse(Data);
                }
                else if (type == typeof(System.Int16))
                {
                    retObj = short.Parse(Data);
                }
                else if (type == typeof(System.Int64))
                {
                    retObj = long.Parse(Data);
                }
                else if (type == typeof(Byte[]))
                {
                    // Binary values are carried as Base64 text.
                    retObj = Convert.FromBase64String(Data);
                }
                else if (type == typeof(System.DateTime))
                {
                    // Dates must match yyyy-MM-dd exactly; any time part makes ParseExact throw
                    // FormatException.
                    retObj = DateTime.ParseExact(Data, "yyyy-MM-dd", format);
                }
                else if (type == typeof(System.Boolean))
                {
                    // Accepts True or False in any case.
                    retObj = Convert.ToBoolean(Data);
                }
                else if (type == typeof(System.Byte))
                {
                    retObj = Convert.ToByte(Data);
                }
                else if (type == typeof(System.Decimal))
                {
                    if (System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator == ",")
                        retObj = decimal.Parse(Data, format).ToString(System.Globalization.CultureInfo.CurrentCulture);
                    else
                        retObj = decimal.Parse(Data, format);
                }
                else
                    throw new Exception("ERROR - unhandled type. " + type.ToString());
            }
            return retObj;
        }

        /// <summary>
        /// Maps a .NET type to an OleDbType. Double and Decimal map to VarChar under a comma
        /// decimal separator, matching the string values TranslateData produces in that case, and
        /// Byte maps to Boolean. Unlisted types throw.
        /// </summary>
        private OleDbType TranslateType(Type type)
        {
            OleDbType retType = OleDbType.IUnknown;
            if (type == typeof(System.String))
            {
                retType = OleDbType.VarChar;
            }
            else if (type == typeof(System.Double))
            {
                if (System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator == ",")
                    retType = OleDbType.VarChar;
                else
                    retType = OleDbType.Double;
            }
            else if (type == typeof(System.Guid))
            {
                retType = OleDbType.Guid;
            }
            else if (type == typeof(System.Int32))
            {
                retType = OleDbType.Integer;
            }
            else if (type == typeof(System.Int16))
            {
                retType = OleDbType.SmallInt;
            }
            else if (type == typeof(System.Int64))
            {
                retType = OleDbType.BigInt;
            }
            else if (type == typeof(System.DateTime))
            {
                retType = OleDbType.Date;
            }
            else if (type == typeof(Byte[]))
            {
                retType = OleDbType.LongVarBinary;
            }
            else if (type == typeof(System.Boolean))
            {
                retType = OleDbType.Boolean;
            }
            else if (type == typeof(System.Byte))
            {
                retType = OleDbType.Boolean;
            }
            else if (type == typeof(System.Decimal))
            {
                if (System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator == ",")
                    retType = OleDbType.VarChar;
                else
                    retType = OleDbType.Decimal;
            }
            else
                throw new Exception("ERROR - unhandled type. " + type.ToString());

            return retType;
        }

        #endregion
    }
}
