/*
 * Searches the Contacts table by caller-supplied field/value pairs, and reads and writes
 * disclaimer text for a user or a quote in the AppPreferences and QuoteAppPreferences tables. It
 * also upserts deferred-conversion records, deletes a line item master's files from the save
 * folder, and loads a quote with its relationships, attachments, project data and drawings. Most
 * public entry points take m_oLockObject, so they are serialized against each other on one
 * instance. Each uses its own connection from GetDBConnection. The LoadQuote overloads all funnel
 * into the five-argument overload, which calls LoadQuoteFile and then adds the data kept outside
 * the quote file.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
    {
        /// <summary>
        /// Builds a parameterized LIKE query from every search parm with a non-empty value, joined
        /// by AND, and maps each returned row to a ClientsStruct. An empty parm list, or one where
        /// every value is empty, produces "Select * from Contacts" and returns every contact.
        /// Fields named in encryptedSPs are matched against both the plain column and its
        /// E-prefixed encrypted twin, but only when a key is supplied.
        /// </summary>
        public ZALDETIA.CommonLibrary.ClientsStructList SearchForContacts(ZALDETIA.CommonLibrary.SearchParmList searchParms, string LocalDataEncryptionKey, List<string> encryptedSPs)
        {
            ZALDETIA.CommonLibrary.ClientsStructList slist = new ZALDETIA.CommonLibrary.ClientsStructList();
            string sQuery = "";
            System.Data.Common.DbConnection dbConn;
            ZALDETIA.CommonLibrary.Security.Encryption qpEncryption;

            dbConn = this.GetDBConnection();

            // Stays null when the key is empty, which turns off both the encrypted-column matching
            // below and the decryption of E-prefixed columns when rows are read.
            qpEncryption = null;

            if (LocalDataEncryptionKey.Length > 0)
            {
                qpEncryption = new ZALDETIA.CommonLibrary.Security.Encryption(LocalDataEncryptionKey);
            }

            // Read before the loop so that every field name can be validated against the real
            // table schema. Column names are spliced into the SQL text, while values go through
            // parameters.
            HashSet<string> contactColumns = GetContactsColumnNames(dbConn);
            List<System.Data.Common.DbParameter> searchParameters = new List<System.Data.Common.DbParameter>();

            sQuery = "Select * from Contacts";
            // Tracks whether WHERE has been written yet, so the first condition gets WHERE and
            // each later one gets AND.
            bool bwasset = false;
            foreach (ZALDETIA.CommonLibrary.SearchParm sp in searchParms)
            {
                string tempValue = sp.Value;
                if (tempValue.Length > 0)
                {
                    // A name that is null or absent from the schema stops the whole search with an
                    // ArgumentException before any query runs. The check ignores case, because the
                    // column set was built with OrdinalIgnoreCase.
                    if (sp.SPValueName == null || !contactColumns.Contains(sp.SPValueName))
                    {
                        throw new ArgumentException("Unknown search field: " + sp.SPValueName, "searchParms");
                    }

                    string ePlainTextSSPValue = "";

                    // The encrypted comparison value is built from the raw input, before the
                    // wildcard translation below is applied. A lone "*" becomes "%" so it matches
                    // any encrypted value; any other input is encrypted whole.
                    if ((qpEncryption != null) && encryptedSPs.Contains(sp.SPValueName)) //It's in the encrypted set and we encrypted it.
                    {

                        if (tempValue == "*")
                        {
                            ePlainTextSSPValue = "%";
                        }
                        else
                        {
                            ePlainTextSSPValue = qpEncryption.Encrypt(tempValue);
                        }
                    }

                    // Literal percent signs are stripped and each "*" becomes the SQL wildcard.
                    // For example, "Sm*th%" becomes "Sm%th", and "*" alone becomes "%".
                    tempValue = tempValue.Replace("%", "");
                    tempValue = tempValue.Replace("*", "%");

                    // Parameter names follow the list's current size, so they stay unique across
                    // fields. For example, a plain field followed by an encrypted one yields @p0,
                    // then @p1 for the plain value and @p2 for the encrypted one.
                    string valueParamName = "@p" + searchParameters.Count.ToString();
                    var valueParam = DBFactory.GetParameter(m_eCenterpointDBType, valueParamName, tempValue);
                    valueParam.DbType = System.Data.DbType.String;
                    searchParameters.Add(valueParam);

                    if (!bwasset)
                    {
                        sQuery += " WHERE ";
                        bwasset = true;
                    }
                    else
                    {
                        sQuery += " AND ";
                    }
                    // A non-empty encrypted value means this field also has an encrypted twin. The
                    // twin column must exist, and the two comparisons are wrapped in parentheses
                    // so the OR does not bind across neighbouring AND conditions.
                    if (ePlainTextSSPValue != "")
                    {
                        if (!contactColumns.Contains("E" + sp.SPValueName))
                        {
                            throw new ArgumentException("Unknown search field: E" + sp.SPValueName, "searchParms");
                        }

                        string encParamName = "@p" + searchParameters.Count.ToString();
                        var encParam = DBFactory.GetParameter(m_eCenterpointDBType, encParamName, ePlainTextSSPValue);
                        encParam.DbType = System.Data.DbType.String;
                        searchParameters.Add(encParam);

                        sQuery += "(" + sp.SPValueName + " LIKE " + valueParamName + " OR E" + sp.SPValueName + " LIKE " + encParamName + ")";
                    }
                    else
                    {
                        sQuery += sp.SPValueName + " LIKE " + valueParamName;
                    }
                }
            }

            // Parameters are attached in the same order they were named, which matches the
            // placeholders written into sQuery.
            System.Data.Common.DbCommand dbCmd = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_eCenterpointDBType, sQuery, dbConn);
            dbCmd.CommandType = System.Data.CommandType.Text;
            foreach (System.Data.Common.DbParameter searchParameter in searchParameters)
            {
                dbCmd.Parameters.Add(searchParameter);
            }
            System.Data.Common.DbDataReader dbReader = dbCmd.ExecuteReader();
            while (dbReader.Read())
            {
                ZALDETIA.CommonLibrary.ClientsStruct cs = new ZALDETIA.CommonLibrary.ClientsStruct();
                if (dbReader["IntegrationID"] != System.DBNull.Value)
                {
                    cs.IntegrationID = (string)dbReader["IntegrationID"];
                }
                // Each personal field follows the same rule. When a key is present and the
                // E-prefixed column is non-null, its decrypted text is used. Otherwise the plain
                // column is used, and a null in both leaves the struct's default.
                if ((qpEncryption != null) && dbReader["EShipName"] != System.DBNull.Value)
                {
                    cs.ShipName = qpEncryption.DecryptFromString((string)dbReader["EShipName"]);
                }
                else if (dbReader["ShipName"] != System.DBNull.Value)
                {
                    cs.ShipName = (string)dbReader["ShipName"];
                }

                if ((qpEncryption != null) && dbReader["EShipAddr1"] != System.DBNull.Value)
                {
                    cs.ShipAddr1 = qpEncryption.DecryptFromString((string)dbReader["EShipAddr1"]);
                }
                else if (dbReader["ShipAddr1"] != System.DBNull.Value)
                {
                    cs.ShipAddr1 = (string)dbReader["ShipAddr1"];
                }

                if ((qpEncryption != null) && dbReader["EShipAddr2"] != System.DBNull.Value)
                {
                    cs.ShipAddr2 = qpEncryption.DecryptFromString((string)dbReader["EShipAddr2"]);
                }
                else if (dbReader["ShipAddr2"] != System.DBNull.Value)
                {
                    cs.ShipAddr2 = (string)dbReader["ShipAddr2"];
                }


                if ((qpEncryption != null) && dbReader["EShipCity"] != System.DBNull.Value)
                {
                    cs.ShipCity = qpEncryption.DecryptFromString((string)dbReader["EShipCity"]);
                }
                else if (dbReader["ShipCity"] != System.DBNull.Value)
                {
                    cs.ShipCity = (string)dbReader["ShipCity"];
                }

                if ((qpEncryption != null) && dbReader["EShipCounty"] != System.DBNull.Value)
                {
                    cs.ShipCounty = qpEncryption.DecryptFromString((string)dbReader["EShipCounty"]);
                }
                else if (dbReader["ShipCounty"] != System.DBNull.Value)
                {
                    cs.ShipCounty = (string)dbReader["ShipCounty"];
                }

                if ((qpEncryption != null) && dbReader["EShipZip"] != System.DBNull.Value)
                {
                    cs.ShipZip = qpEncryption.DecryptFromString((string)dbReader["EShipZip"]);
                }
                else if (dbReader["ShipZip"] != System.DBNull.Value)
                {
                    cs.ShipZip = (string)dbReader["ShipZip"];
                }

                if ((qpEncryption != null) && dbReader["EShipState"] != System.DBNull.Value)
                {
                    cs.ShipState = qpEncryption.DecryptFromString((string)dbReader["EShipState"]);
                }
                else if (dbReader["ShipState"] != System.DBNull.Value)
                {
                    cs.ShipState = (string)dbReader["ShipState"];
                }

                if ((qpEncryption != null) && dbReader["EShipCountry"] != System.DBNull.Value)
                {
                    cs.ShipCountry = qpEncryption.DecryptFromString((string)dbReader["EShipCountry"]);
                }
                else if (dbReader["ShipCountry"] != System.DBNull.Value)
                {
                    cs.ShipCountry = (string)dbReader["ShipCountry"];
                }

                if ((qpEncryption != null) && dbReader["EShipPhone"] != System.DBNull.Value)
                {
                    cs.ShipPhone = qpEncryption.DecryptFromString((string)dbReader["EShipPhone"]);
                }
                else if (dbReader["ShipPhone"] != System.DBNull.Value)
                {
                    cs.ShipPhone = (string)dbReader["ShipPhone"];
                }

                if ((qpEncryption != null) && dbReader["EShipFax"] != System.DBNull.Value)
                {
                    cs.ShipFax = qpEncryption.DecryptFromString((string)dbReader["EShipFax"]);
                }
                else if (dbReader["ShipFax"] != System.DBNull.Value)
                {
                    cs.ShipFax = (string)dbReader["ShipFax"];
                }

                // Unboxed as double and then narrowed to float, so the column must come back as a
                // double. Any other numeric type would fail the unbox with an
                // InvalidCastException.
                if (dbReader["ShipDiscount"] != System.DBNull.Value)
                {
                    cs.ShipDiscount = (float)(double)dbReader["ShipDiscount"];
                }

                // Payment term, Lot, ClientID, the flags and the disclaimer have no encrypted twin
                // and are always read from their plain columns.
                if (dbReader["ShipPaymentTerm"] != System.DBNull.Value)
                {
                    cs.ShipPaymentTerm = (string)dbReader["ShipPaymentTerm"];
                }

                if ((qpEncryption != null) && dbReader["EShipCustomerInfo"] != System.DBNull.Value)
                {
                    cs.ShipCustomerInfo = qpEncryption.DecryptFromString((string)dbReader["EShipCustomerInfo"]);
                }
                else if (dbReader["ShipCustomerInfo"] != System.DBNull.Value)
                {
                    cs.ShipCustomerInfo = (string)dbReader["ShipCustomerInfo"];
                }

                if (dbReader["Lot"] != System.DBNull.Value)
                {
                    cs.Lot = (string)dbReader["Lot"];
                }

                // Billing fields use the same encrypted-first rule as the shipping fields above.
                if ((qpEncryption != null) && dbReader["EBillName"] != System.DBNull.Value)
                {
                    cs.BillName = qpEncryption.DecryptFromString((string)dbReader["EBillName"]);
                }
                else if (dbReader["BillName"] != System.DBNull.Value)
                {
                    cs.BillName = (string)dbReader["BillName"];
                }

                if ((qpEncryption != null) && dbReader["EBillAddr1"] != System.DBNull.Value)
                {
                    cs.BillAddr1 = qpEncryption.DecryptFromString((string)dbReader["EBillAddr1"]);
                }
                else if (dbReader["BillAddr1"] != System.DBNull.Value)
                {
                    cs.BillAddr1 = (string)dbReader["BillAddr1"];
                }

                if ((qpEncryption != null) && dbReader["EBillAddr2"] != System.DBNull.Value)
                {
                    cs.BillAddr2 = qpEncryption.DecryptFromString((string)dbReader["EBillAddr2"]);
                }
                else if (dbReader["BillAddr2"] != System.DBNull.Value)
                {
                    cs.BillAddr2 = (string)dbReader["BillAddr2"];
                }

                if ((qpEncryption != null) && dbReader["EBillCity"] != System.DBNull.Value)
                {
                    cs.BillCity = qpEncryption.DecryptFromString((string)dbReader["EBillCity"]);
                }
                else if (dbReader["BillCity"] != System.DBNull.Value)
                {
                    cs.BillCity = (string)dbReader["BillCity"];
                }

                if ((qpEncryption != null) && dbReader["EBillCounty"] != System.DBNull.Value)
                {
                    cs.BillCounty = qpEncryption.DecryptFromString((string)dbReader["EBillCounty"]);
                }
                else if (dbReader["BillCounty"] != System.DBNull.Value)
                {
                    cs.BillCounty = (string)dbReader["BillCounty"];
                }

                if ((qpEncryption != null) && dbReader["EBillZip"] != System.DBNull.Value)
                {
                    cs.BillZip = qpEncryption.DecryptFromString((string)dbReader["EBillZip"]);
                }
                else if (dbReader["BillZip"] != System.DBNull.Value)
                {
                    cs.BillZip = (string)dbReader["BillZip"];
                }

                if ((qpEncryption != null) && dbReader["EBillState"] != System.DBNull.Value)
                {
                    cs.BillState = qpEncryption.DecryptFromString((string)dbReader["EBillState"]);
                }
                else if (dbReader["BillState"] != System.DBNull.Value)
                {
                    cs.BillState = (string)dbReader["BillState"];
                }

                if ((qpEncryption != null) && dbReader["EBillCountry"] != System.DBNull.Value)
                {
                    cs.BillCountry = qpEncryption.DecryptFromString((string)dbReader["EBillCountry"]);
                }
                else if (dbReader["BillCountry"] != System.DBNull.Value)
                {
                    cs.BillCountry = (string)dbReader["BillCountry"];
                }

                if ((qpEncryption != null) && dbReader["EBillPhone"] != System.DBNull.Value)
                {
                    cs.BillPhone = qpEncryption.DecryptFromString((string)dbReader["EBillPhone"]);
                }
                else if (dbReader["BillPhone"] != System.DBNull.Value)
                {
                    cs.BillPhone = (string)dbReader["BillPhone"];
                }

                if ((qpEncryption != null) && dbReader["EBillFax"] != System.DBNull.Value)
                {
                    cs.BillFax = qpEncryption.DecryptFromString((string)dbReader["EBillFax"]);
                }
                else if (dbReader["BillFax"] != System.DBNull.Value)
                {
                    cs.BillFax = (string)dbReader["BillFax"];
                }

                if ((qpEncryption != null) && dbReader["EBillCustomerInfo"] != System.DBNull.Value)
                {
                    cs.BillCustomerInfo = qpEncryption.DecryptFromString((string)dbReader["EBillCustomerInfo"]);
                }
                else if (dbReader["BillCustomerInfo"] != System.DBNull.Value)
                {
                    cs.BillCustomerInfo = (string)dbReader["BillCustomerInfo"];
                }

                if (dbReader["ClientID"] != System.DBNull.Value)
                {
                    cs.ClientID = (System.Guid)dbReader["ClientID"];
                }

                // Stored as an integer and unboxed as int; any non-zero value becomes true.
                if (dbReader["BillingAsShip"] != System.DBNull.Value)
                {
                    cs.BillingSameAsShipping = System.Convert.ToBoolean((int)dbReader["BillingAsShip"]);
                }

                if (dbReader["HavePreferences"] != System.DBNull.Value)
                {
                    cs.HavePreferences = System.Convert.ToBoolean((int)dbReader["HavePreferences"]);
                }

                if (dbReader["Disclaimer"] != System.DBNull.Value)
                {
                    cs.DisclaimerPreference = (string)dbReader["Disclaimer"];
                }

                // Convert.ToInt32 is used here instead of a direct unbox, so it also accepts other
                // numeric column types.
                if (dbReader["CustAccountID"] != System.DBNull.Value)
                {
                    cs.CustAccountID = System.Convert.ToInt32(dbReader["CustAccountID"]);
                }

                //Load our Brand Discounts.
                if (dbReader["ShipBrandDiscountsComp"] != System.DBNull.Value)
                {
                    // The column holds compressed bytes. They are unzipped to serialized text and
                    // then loaded into the existing ShipBrandDiscounts collection.
                    cs.ShipBrandDiscounts.LoadSerialization(ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])dbReader["ShipBrandDiscountsComp"]));
                }

                // First name, last name and email are read only from their plain columns; no
                // encrypted column is consulted for them.
                if (dbReader["ShipFirstName"] != System.DBNull.Value)
                {
                    cs.ShipFirstName = (string)dbReader["ShipFirstName"];
                }

                if (dbReader["ShipLastName"] != System.DBNull.Value)
                {
                    cs.ShipLastName = (string)dbReader["ShipLastName"];
                }

                if (dbReader["ShipEmail"] != System.DBNull.Value)
                {
                    cs.ShipEmail = (string)dbReader["ShipEmail"];
                }

                // Called once per row, after every field has been assigned.
                cs.ShippingToContact();

                slist.Add(cs);
            }
            // The reader is closed before the connection is released, because a connection cannot
            // be reused while its reader is still open.
            dbReader.Close();
            this.CloseDBConnection(dbConn);
            return slist;
        }

        /// <summary>
        /// Returns the Contacts column names in a set that ignores case. The condition 1 = 0
        /// returns no rows but still exposes the full schema through FieldCount and GetName.
        /// </summary>
        private HashSet<string> GetContactsColumnNames(System.Data.Common.DbConnection dbConn)
        {
            HashSet<string> columns = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            System.Data.Common.DbCommand dbCmd = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_eCenterpointDBType, "Select * from Contacts where 1 = 0", dbConn);
            dbCmd.CommandType = System.Data.CommandType.Text;
            using (System.Data.Common.DbDataReader reader = dbCmd.ExecuteReader())
            {
                for (int i = 0; i < reader.FieldCount; i++)
                {
                    columns.Add(reader.GetName(i));
                }
            }
            return columns;
        }

        /// <summary>
        /// Removes a line item master from the cache, if caching is enabled, and then from disk.
        /// Files live under msSavePath, in "&lt;QuoteID&gt;-D\Lines\&lt;id&gt;", with drawings in
        /// "LineItemDrawings" and a unit configuration in "UnitConfigurations\&lt;id&gt;". Missing
        /// folders or files are skipped, and the method always returns true.
        /// </summary>
        public bool DeleteLineItemMaster(System.Guid oIMid, System.Guid QuoteID)
        {
            if (m_oCacheOptions.Enabled)
            {
                //we may lose what line item master we have deleted when this method returns
                DeleteLineItemMasterFromCache(oIMid, QuoteID);
            }

            string sPath;
            string sSave = QuoteID.ToString() + "-D\\";

            string sLineItemMasterDir = "Lines\\";

            if (System.IO.Directory.Exists(msSavePath + sSave + sLineItemMasterDir))
            {
                // The master is loaded before its file under Lines is deleted, and is used to find
                // the drawing files to remove. A null result skips drawing cleanup but still
                // deletes the master file.
                ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim = LoadLineItemMaster(oIMid, QuoteID);
                if (lim != null)
                {
                    DeleteDrawingFiles(lim, msSavePath + sSave + "LineItemDrawings\\");
                }

                if (System.IO.File.Exists(msSavePath + sSave + sLineItemMasterDir + oIMid.ToString()))
                {
                    System.IO.File.Delete(msSavePath + sSave + sLineItemMasterDir + oIMid.ToString());
                }
            }


            // The unit configuration file is removed whether or not the quote's folder existed.
            sPath = "UnitConfigurations\\";
            if (System.IO.Directory.Exists(msSavePath + sPath) && System.IO.File.Exists(msSavePath + sPath + oIMid.ToString()))
            {
                System.IO.File.Delete(msSavePath + sPath + oIMid.ToString());
            }

            return true;
        }

        /// <summary>
        /// Returns the Data value from the first AppPreferences row for gUserID. It returns an
        /// empty string when there is no row or when Data is null, so a disclaimer saved as empty
        /// reads back as "". Any rows after the first are ignored.
        /// </summary>
        private string GetDisclaimer(System.Data.Common.DbConnection pplusConn)
        {
            string sQuery;
            string sReturnValue = "";

            sQuery = "Select * from AppPreferences where UserID = '" + gUserID.ToString() + "'";

            System.Data.Common.DbCommand dbCmd = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_eCenterpointDBType, sQuery, pplusConn);
            dbCmd.CommandType = System.Data.CommandType.Text;

            System.Data.DataSet dSet;
            using (System.Data.Common.DbDataAdapter dAdapter = ZALDETIA.LocalDataAccess.DBFactory.GetDataAdapter(m_eCenterpointDBType, dbCmd))
            {
                dSet = new System.Data.DataSet();
                dAdapter.Fill(dSet, "AppPreferences");
            }
            if (dSet.Tables[0].Rows.Count > 0)
            {
                if (!dSet.Tables[0].Rows[0].IsNull("Data"))
                {
                    sReturnValue = (string)dSet.Tables[0].Rows[0]["Data"];
                }
            }
            return sReturnValue;
        }

        /// <summary>
        /// Gets the disclaimer value from the database or file for the current user.
        /// </summary>
        /// <returns></returns>
        public string GetDisclaimer()
        {
            // The using block disposes the connection when the private overload returns.
            lock (m_oLockObject)
            {
                using (System.Data.Common.DbConnection dbConn = this.GetDBConnection())
                {
                    return this.GetDisclaimer(dbConn);
                }
            }
        }

        /// <summary>
        /// Gets the Disclaimer value from the database or file for the indicated quote.
        /// </summary>
        /// <param name="QuoteID"></param>
        /// <returns></returns>
        public string GetQuoteDisclaimer(System.Guid QuoteID)
        {
            lock (m_oLockObject)
            {
                string sQuery;
                string sReturnValue = "";

                System.Data.Common.DbConnection dbConn = this.GetDBConnection();

                // GetGuidSyntax formats the GUID as a literal suited to the current database type,
                // because it is placed directly into the query text. Only the first matching row
                // is read, and a missing row or null Data yields "".
                sQuery = "Select * from QuoteAppPreferences where QuoteID = " + CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);

                System.Data.Common.DbCommand dbCmd = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_eCenterpointDBType, sQuery, dbConn);
                dbCmd.CommandType = System.Data.CommandType.Text;

                System.Data.DataSet dSet;
                using (System.Data.Common.DbDataAdapter dAdapter = ZALDETIA.LocalDataAccess.DBFactory.GetDataAdapter(m_eCenterpointDBType, dbCmd))
                {
                    dSet = new System.Data.DataSet();
                    dAdapter.Fill(dSet, "QuoteAppPreferences");
                }

                if (dSet.Tables[0].Rows.Count > 0)
                {
                    if (!dSet.Tables[0].Rows[0].IsNull("Data"))
                    {
                        sReturnValue = (string)dSet.Tables[0].Rows[0]["Data"];
                    }
                }

                this.CloseDBConnection(dbConn);

                return sReturnValue;
            }
        }

        /// <summary>
        /// Upserts each deferred conversion by ID. An item whose ID is absent from the stored list
        /// is inserted, and any other item updates the existing row. Returns true once every item
        /// has been executed.
        /// </summary>
        public bool SaveDeferredConversionData(CommonLibrary.DeferredConversionDataList deferredConversionData)
        {
            //Clear the cached data so that it's refreshed the next time it's retrieved.
            m_lDeferredConversionData = null;

            // Because the cached list was just cleared, this call reads the stored rows afresh. It
            // is read only once, so each insert-or-update choice depends only on what was stored
            // before this call.
            CommonLibrary.DeferredConversionDataList previousDeferredConversionData = GetDeferredConversionData();

            using (System.Data.Common.DbConnection dbConnection = GetDBConnection())
            {
                using (System.Data.Common.DbCommand dbCommand = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_eCenterpointDBType))
                {
                    dbCommand.CommandType = System.Data.CommandType.Text;
                    dbCommand.Connection = dbConnection;

                    // The placeholders are positional "?" marks, so parameters must be added in
                    // the order Name, Completed, ID. Both statements list their columns in that
                    // same order.
                    System.Data.Common.DbParameter dbName = DBFactory.GetParameter(m_eCenterpointDBType);
                    dbName.DbType = System.Data.DbType.String;
                    dbCommand.Parameters.Add(dbName);

                    System.Data.Common.DbParameter dbCompleted = DBFactory.GetParameter(m_eCenterpointDBType);
                    dbCommand.Parameters.Add(dbCompleted);

                    System.Data.Common.DbParameter dbID = DBFactory.GetParameter(m_eCenterpointDBType);
                    dbID.DbType = System.Data.DbType.Int32;
                    dbCommand.Parameters.Add(dbID);

                    string updateCommandText = @"UPDATE DeferredConversions SET Name = ?, Completed = ? WHERE ID = ?";
                    string insertCommandText = @"INSERT INTO DeferredConversions (Name, Completed, ID) VALUES (?, ?, ?)";

                    foreach (CommonLibrary.DeferredConversionData deferredConversion in deferredConversionData)
                    {
                        dbName.Value = deferredConversion.Name;
                        // The boolean is stored as an integer, so true is written as 1 and false
                        // as 0.
                        dbCompleted.Value = Convert.ToInt32(deferredConversion.Completed);
                        dbID.Value = deferredConversion.ID;
                        // A single command object is reused for every item; only its text and
                        // parameter values change between executions.
                        dbCommand.CommandText = previousDeferredConversionData.FirstOrDefault(conversion => conversion.ID == deferredConversion.ID) == null ? insertCommandText : updateCommandText;

                        dbCommand.ExecuteNonQuery();
                    }
                }
            }

            //Clear the cached data so that it's refreshed the next time it's retrieved.
            m_lDeferredConversionData = null;

            return true;
        }

        /// <summary>
        /// Saves the information for the Disclaimer to the file or database for the current user.
        /// </summary>
        /// <param name="Disclaimer"></param>
        public void SaveDisclaimer(string Disclaimer)
        {
            lock (m_oLockObject)
            {
                using (System.Data.Common.DbConnection dbConn = this.GetDBConnection())
                {
                    this.SaveDisclaimer(dbConn, Disclaimer);
                    this.CloseDBConnection(dbConn);
                }
            }
        }

        /// <summary>
        /// Loads the user's AppPreferences row, or creates one with a new ID, then sets UserID,
        /// Name and Data and writes it back through the adapter. A null or empty disclaimer is
        /// stored as a database null.
        /// </summary>
        private void SaveDisclaimer(System.Data.Common.DbConnection localDatabaseConnection, string disclaimer)
        {
            System.Data.DataRow row = null;
            bool newRow = false;

            string sCmd = "Select * from AppPreferences where UserID = @UserID";

            System.Data.Common.DbCommand dCmd = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_eCenterpointDBType, sCmd, localDatabaseConnection);

            var sParam = DBFactory.GetParameter(m_eCenterpointDBType, "@UserID", this.UserID);
            sParam.DbType = System.Data.DbType.Guid;

            dCmd.Parameters.Add(sParam);
            dCmd.CommandType = System.Data.CommandType.Text;
            using (System.Data.Common.DbDataAdapter dAdapter = ZALDETIA.LocalDataAccess.DBFactory.GetDataAdapter(m_eCenterpointDBType, dCmd))
            {
                // BuildCommand is applied to the adapter before Fill and Update, so that Update
                // can write both new and changed rows.
                ZALDETIA.LocalDataAccess.DBFactory.BuildCommand(m_eCenterpointDBType, dAdapter);

                System.Data.DataSet dSet = new System.Data.DataSet();
                dAdapter.Fill(dSet, "AppPreferences");
                if (dSet.Tables[0].Rows.Count > 0)
                {
                    row = dSet.Tables[0].Rows[0];
                }
                else
                {
                    row = dSet.Tables[0].NewRow();
                    row["ID"] = System.Guid.NewGuid();
                    newRow = true;
                }

                row["UserID"] = this.gUserID;
                row["Name"] = "disclaimer";

                if (!string.IsNullOrEmpty(disclaimer))
                {
                    row["Data"] = disclaimer;
                }
                else
                {
                    row["Data"] = System.DBNull.Value;
                }

                // A new row is added to the table only after all of its fields are set, so Update
                // sends it as an insert; an existing row is sent as an update.
                if (newRow)
                {
                    dSet.Tables[0].Rows.Add(row);
                }

                dAdapter.Update(dSet, "AppPreferences");
            }
        }

        /// <summary>
        /// Does the same as the per-user save, but for the single QuoteAppPreferences row keyed by
        /// QuoteID. The GUID is written into the select text through GetGuidSyntax.
        /// </summary>
        public void SaveDisclaimer(string Disclaimer, System.Guid QuoteID)
        {
            lock (m_oLockObject)
            {
                string sQuery;
                System.Data.Common.DbCommand dCmd;
                System.Data.DataSet dSet;
                System.Data.DataRow row;
                bool newRow = false;

                System.Data.Common.DbConnection dbConn = this.GetDBConnection();

                sQuery = "Select * from QuoteAppPreferences where quoteid = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);

                dCmd = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_eCenterpointDBType, sQuery, dbConn);
                dCmd.CommandType = System.Data.CommandType.Text;
                using (System.Data.Common.DbDataAdapter dAdapter = ZALDETIA.LocalDataAccess.DBFactory.GetDataAdapter(m_eCenterpointDBType, dCmd))
                {
                    dSet = new System.Data.DataSet();
                    DBFactory.BuildCommand(m_eCenterpointDBType, dAdapter);
                    dAdapter.Fill(dSet, "QuoteAppPreferences");
                    if (dSet.Tables[0].Rows.Count > 0)
                    {
                        row = dSet.Tables[0].Rows[0];
                    }
                    else
                    {
                        row = dSet.Tables[0].NewRow();
                        row["ID"] = System.Guid.NewGuid();
                        newRow = true;
                    }

                    row["QuoteID"] = QuoteID;
                    row["Name"] = "disclaimer";
                    if (Disclaimer != null && Disclaimer.Length > 0)
                    {
                        row["Data"] = Disclaimer;
                    }
                    else
                    {
                        row["Data"] = System.DBNull.Value;
                    }
                    if (newRow)
                    {
                        dSet.Tables[0].Rows.Add(row);
                    }

                    dAdapter.Update(dSet, "QuoteAppPreferences");
                }

                this.CloseDBConnection(dbConn);
            }
        }

        /// <summary>
        /// Loads a Quote and its Detail from a file.
        /// </summary>
        public ZALDETIA.CommonLibrary.Quotation.clsQuotation LoadQuote(string FileNameAndPath)
        {
            lock (m_oLockObject)
            {
                // Reads the quote directly from the given path. SetLoadedLineItemMasters(false) is
                // called only when a quote was actually returned.
                ZALDETIA.CommonLibrary.Quotation.clsQuotation lQuote = LoadQuoteFile(FileNameAndPath);
                if (lQuote != null)
                {
                    lQuote.SetLoadedLineItemMasters(false);
                }

                return lQuote;
            }
        }

        public ZALDETIA.CommonLibrary.Quotation.clsQuotation LoadQuoteFromQuoteNumber(string QuoteNumber)
        {
            lock (m_oLockObject)
            {
                string sQuery;
                System.Data.Common.DbDataReader dbReader;
                System.Guid QuoteID = System.Guid.Empty;
                ZALDETIA.CommonLibrary.Quotation.clsQuotation lQuote = null;

                System.Data.Common.DbConnection dbConn = GetDBConnection();

                // Returns null when no quote has the number, or when the stored QuoteID is null or
                // Guid.Empty. A null number is sent as a database null, which an equality test in
                // SQL never matches.
                sQuery = "Select QuoteID from Quotes where QuoteNumber = @QuoteNumber";

                System.Data.Common.DbCommand dbCmd = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_eCenterpointDBType, sQuery, dbConn);
                dbCmd.CommandType = System.Data.CommandType.Text;

                var qParam = DBFactory.GetParameter(m_eCenterpointDBType, "@QuoteNumber", (object)QuoteNumber ?? System.DBNull.Value);
                qParam.DbType = System.Data.DbType.String;
                dbCmd.Parameters.Add(qParam);

                using (dbReader = dbCmd.ExecuteReader())
                {
                    if (dbReader.Read())
                    {
                        if (dbReader["QuoteID"] != System.DBNull.Value)
                        {
                            // Index 0 is the QuoteID column, because the query selects only that
                            // one column.
                            QuoteID = (System.Guid)dbReader[0];
                        }
                    }
                }

                if (QuoteID != System.Guid.Empty)
                {
                    // LoadQuote takes the same lock again. C# locks are re-entrant for the owning
                    // thread, so this nested call does not deadlock.
                    lQuote = LoadQuote(QuoteID);

                }

                CloseDBConnection(dbConn);

                return lQuote;
            }
        }

        /// <summary>
        /// Loads the drawings for all line item masters of the quote.
        /// </summary>
        public void LoadDrawings(ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote)
        {
            if (Quote == null)
            {
                return;
            }
            string QuoteDrawingBaseDirectory;

            // The candidate drawing file names and the base directory are gathered once for the
            // whole quote, then shared by every master in the recursive walk below.
            List<string> lQuoteDrawingFileNames = GetPossibleDrawingFileNames((Quote.QuotationID), false, out QuoteDrawingBaseDirectory);

            foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim in Quote.LineItemMasters)
            {
                LoadDrawingsForLIM(lim, lQuoteDrawingFileNames, QuoteDrawingBaseDirectory);
            }
        }

        /// <summary>
        /// Loads drawings for this master first and then for each of its children, depth-first,
        /// through the whole tree of nested masters.
        /// </summary>
        private void LoadDrawingsForLIM(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oMaster, List<string> DrawingFileNames, string DrawingBaseDirectory)
        {
            //Load any drawings.
            LoadDrawings(oMaster, DrawingFileNames, DrawingBaseDirectory);
            foreach (CommonLibrary.Quotation.clsLineItemMaster child in oMaster.LineItemMasters)
            {
                LoadDrawingsForLIM(child, DrawingFileNames, DrawingBaseDirectory);
            }
        }

        /// <summary>
        /// Loads a Quote and its Detail from the database or file.
        /// LoadLines indicates if the Quote lines and their sublines should be loaded.
        /// </summary>
        /// <param name="quoteId"></param>
        /// <param name="LoadLines"></param>
        /// <param name="LoadUnitConfigurationsForAllLines">Setting this to false means we won't load Unit Configurations for Lines we didn't load</param>
        /// <returns></returns>
        public ZALDETIA.CommonLibrary.Quotation.clsQuotation LoadQuote(System.Guid quoteId, bool LoadLines, bool LoadUnitConfigurationsForAllLines)
        {
            bool FileNotFound = false;
            return this.LoadQuote(quoteId, LoadLines, LoadUnitConfigurationsForAllLines, ref FileNotFound);
        }

        /// <summary>
        /// Loads a Quote and its Detail from the database or file.
        /// LoadLines indicates if the Quote lines and their sublines should be loaded.
        /// </summary>
        /// <param name="quoteId"></param>
        /// <param name="LoadLines"></param>
        /// <param name="LoadUnitConfigurationsForAllLines">Setting this to false means we won't load Unit Configurations for Lines we didn't load</param>
        /// <returns></returns>
        public ZALDETIA.CommonLibrary.Quotation.clsQuotation LoadQuote(System.Guid quoteId, bool LoadLines, bool LoadUnitConfigurationsForAllLines, ref bool fileNotFound)
        {
            // Passes false for attachment loading.
            return this.LoadQuote(quoteId, LoadLines, LoadUnitConfigurationsForAllLines, false, ref fileNotFound);
        }

        /// <summary>
        /// Loads a Quote and its Detail from the database or file.
        /// LoadLines indicates if the Quote lines and their sublines should be loaded.
        /// </summary>
        /// <param name="quoteId"></param>
        /// <param name="LoadLines"></param>
        /// <param name="LoadUnitConfigurationsForAllLines">Setting this to false means we won't load Unit Configurations for Lines we didn't load</param>
        /// <param name="LoadAttachmentData">Setting this to false means we won't load Quote Level Attachments</param>
        /// <returns></returns>
        public ZALDETIA.CommonLibrary.Quotation.clsQuotation LoadQuote(System.Guid quoteId, bool LoadLines, bool LoadUnitConfigurationsForAllLines, bool LoadAttachmentData)
        {
            bool FileNotFound = false;
            return this.LoadQuote(quoteId, LoadLines, LoadUnitConfigurationsForAllLines, LoadAttachmentData, ref FileNotFound);
        }

        /// <summary>
        /// Every LoadQuote overload ends here. It loads the quote file, then fills in parent and
        /// child quote relationships, attachment data, project details and, when configured,
        /// promotional customer prices. fileNotFound is passed straight through to LoadQuoteFile. A
        /// null quote skips all of this enrichment and is returned as null.
        /// </summary>
        public ZALDETIA.CommonLibrary.Quotation.clsQuotation LoadQuote(System.Guid quoteId, bool LoadLines, bool LoadUnitConfigurationsForAllLines, bool LoadAttachmentData, ref bool fileNotFound)
        {
            lock (m_oLockObject)
            {
                ZALDETIA.CommonLibrary.Quotation.clsQuotation lQuote = this.LoadQuoteFile(quoteId, LoadLines, LoadUnitConfigurationsForAllLines, ref fileNotFound);
                if (lQuote != null)
                {
                    lQuote.ParentQuotes = this.LoadParentQuotes(lQuote.QuotationID);
                    lQuote.ChildQuotes = this.LoadChildQuotes(lQuote.QuotationID);
                    foreach (ZALDETIA.CommonLibrary.Quotation.QuoteAttachmentBase qa in lQuote.QuoteAttachments)
                    {
                        // Attachment data is fetched for every attachment when LoadAttachmentData
                        // is true. Otherwise it is fetched only for attachments marked dirty.
                        if (LoadAttachmentData || qa.Dirty)
                        {
                            qa.AttachmentData = this.FillQuoteAttachmentData(qa.AttachmentID, qa.QuoteID, qa.AttachmentHashCode);
                        }
                    }

                    //Load project information from file. If the quote and file contain different project IDs, we'll stick with the project ID from the quote file and assume the project information from
                    //the project file is invalid.
                    var projectInfo = lQuote.ProjectInfo;
                    // An ID of -1 together with a project name means the project has no known ID
                    // yet. A lookup by name and opportunity ID is tried, and the quote's own
                    // ProjectID is set only when that lookup returns 0 or more.
                    if (projectInfo.ProjectID == -1 && !string.IsNullOrEmpty(projectInfo.ProjectName))
                    {
                        //Try to find an existing project with the same name and opportunity id as the project info
                        projectInfo.ProjectID = this.GetProjectID(projectInfo.ProjectName, projectInfo.OpportunityID);
                        if (projectInfo.ProjectID > -1)
                        {
                            //If we found a project, assign it to lQuote.ProjectID to load below
                            lQuote.ProjectID = projectInfo.ProjectID;
                        }
                    }

                    // Now try to load the project from the LDB
                    if (lQuote.ProjectID < 0 || !this.LoadProjectFile(lQuote.ProjectID, ref projectInfo))
                    {
                        if (!this.m_oAppConfig.ProjectLevelDataForOpportunities)
                        {
                            lQuote.ProjectInfo.ProjectName = lQuote.ProjectName;
                        }
                    }
                    // projectInfo is written back so that the ID found by name, or the project
                    // loaded from file, ends up on the quote.
                    lQuote.ProjectInfo = projectInfo;

                    //Get Promotional Customer Price Data (used for SalesLogix to N10 Sales Order conversion)
                    if (this.m_oAppConfig.ShowPromotionalCustomerPricing)
                    {
                        lQuote.CustomerPriceItems = this.GetQuoteCustomerPriceItems(lQuote.ClientID, lQuote.QuotationID);
                    }
                }

                // Set the loaded line item masters and sublines to all be brand new.
                if (lQuote != null)
                {
                    lQuote.SetLoadedLineItemMasters(false);
                }

                return lQuote;
            }
        }
        /// <summary>
        /// The default chain runs from LoadQuote(id) to (id, true), then (id, true, false), then
        /// (id, true, false, ref), and finally (id, true, false, false, ref). So it loads lines,
        /// but not unit configurations for all lines, and not attachment data for clean
        /// attachments.
        /// </summary>
        public ZALDETIA.CommonLibrary.Quotation.clsQuotation LoadQuote(System.Guid quoteId, bool LoadLines)
        {
            return LoadQuote(quoteId, LoadLines, false);
        }
        public ZALDETIA.CommonLibrary.Quotation.clsQuotation LoadQuoteWithoutLineInformation(System.Guid quoteId)
        {
            return LoadQuote(quoteId, false);
        }
        public ZALDETIA.CommonLibrary.Quotation.clsQuotation LoadQuote(System.Guid quoteId)
        {
            return LoadQuote(quoteId, true);
        }

        /// <summary>
        /// Looks for "Projects\&lt;projectID&gt;" first under msSavePath and then under the cache
        /// directory, and uses the first file found. For example, ID 42 checks msSavePath +
        /// "Projects\42". The file is unzipped with cPassword and deserialized. The ref argument is
        /// replaced only on success, and the method returns false when no file exists or its
        /// content is empty.
        /// </summary>
        public bool LoadProjectFile(int projectID, ref ZALDETIA.CommonLibrary.Quotation.ProjectData project)
        {
            ZALDETIA.CommonLibrary.Quotation.ProjectData lProject = new CommonLibrary.Quotation.ProjectData();
            bool loadProjectSuccess = false;
            string filePath = string.Empty;

            string sSave = "Projects\\";

            // First - Check Database storage for the File
            string path = this.msSavePath;
            if (System.IO.Directory.Exists(path + sSave) && System.IO.File.Exists(path + sSave + projectID.ToString()))
            {
                filePath = path + sSave + projectID.ToString();
            }

            // Second - Check Cache for the File
            if (string.IsNullOrEmpty(filePath) && !string.IsNullOrEmpty(this.m_oCacheOptions.CacheDirectory))
            {
                path = this.m_oCacheOptions.CacheDirectory;
                if (System.IO.Directory.Exists(path + sSave) && System.IO.File.Exists(path + sSave + projectID.ToString()))
                {
                    filePath = path + sSave + projectID.ToString();
                }
            }

            // Last - Load the File if it Exists
            if (!string.IsNullOrEmpty(filePath))
            {
                string serializedData = ZALDETIA.CommonLibrary.Zip.UnZipData(System.IO.File.ReadAllBytes(filePath), cPassword);
                if (!string.IsNullOrEmpty(serializedData))
                {
                    lProject.LoadSerialization(serializedData);
                    loadProjectSuccess = true;
                    project = lProject;
                }
            }

            return loadProjectSuccess;
        }

        /// <summary>
        /// Returns the relationships in which this quote is the child, so each entry's ParentID
        /// names a parent quote. ChildQuoteID and ParentQuoteID are cast without a null check, so
        /// both columns must be non-null. The other columns are optional.
        /// </summary>
        public ZALDETIA.CommonLibrary.Quotation.QuoteRelationShipList LoadParentQuotes(System.Guid QuoteID)
        {
            System.Data.Common.DbConnection dbConn = GetDBConnection();
            string sQuery;
            System.Data.Common.DbDataReader dbReader;
            ZALDETIA.CommonLibrary.Quotation.QuoteRelationShipList rsl = new ZALDETIA.CommonLibrary.Quotation.QuoteRelationShipList();
            ZALDETIA.CommonLibrary.Quotation.QuoteRelationShip qr;

            sQuery = "Select * from QuotesToQuotes where ChildQuoteID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);

            System.Data.Common.DbCommand dbCmd = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_eCenterpointDBType, sQuery, dbConn);
            dbCmd.CommandType = System.Data.CommandType.Text;
            dbReader = dbCmd.ExecuteReader();

            while (dbReader.Read())
            {
                qr = new ZALDETIA.CommonLibrary.Quotation.QuoteRelationShip();
                qr.ChildID = (System.Guid)dbReader["ChildQuoteID"];
                qr.ParentID = (System.Guid)dbReader["ParentQuoteID"];
                if (dbReader["comment"] != System.DBNull.Value)
                {
                    qr.Comment = (string)dbReader["comment"];
                }
                if (dbReader["Parentquotenumber"] != System.DBNull.Value)
                {
                    qr.ParentQuoteNumber = (string)dbReader["Parentquotenumber"];
                }
                if (dbReader["Childquotenumber"] != System.DBNull.Value)
                {
                    qr.ChildQuoteNumber = (string)dbReader["Childquotenumber"];
                }
                if (dbReader["ChildType"] != System.DBNull.Value)
                {
                    // The stored integer is converted to the ChildQuoteTypes enumeration.
                    qr.ChildType = (CommonLibrary.Quotation.ChildQuoteTypes)Convert.ToInt32(dbReader["ChildType"]);
                }
                rsl.Add(qr);
            }
            dbReader.Close();
            dbConn.Close();

            return rsl;
        }

        /// <summary>
        /// Mirrors LoadParentQuotes, but filters on ParentQuoteID, returning the relationships in
        /// which this quote is the parent. The same rules apply: non-null ID columns are required,
        /// and the other columns are optional.
        /// </summary>
        public ZALDETIA.CommonLibrary.Quotation.QuoteRelationShipList LoadChildQuotes(System.Guid QuoteID)
        {
            System.Data.Common.DbConnection dbConn = GetDBConnection();
            string sQuery;
            System.Data.Common.DbDataReader dbReader;
            ZALDETIA.CommonLibrary.Quotation.QuoteRelationShipList rsl = new ZALDETIA.CommonLibrary.Quotation.QuoteRelationShipList();
            ZALDETIA.CommonLibrary.Quotation.QuoteRelationShip qr;

            sQuery = "Select * from QuotesToQuotes where ParentQuoteID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);

            System.Data.Common.DbCommand dbCmd = ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_eCenterpointDBType, sQuery, dbConn);
            dbCmd.CommandType = System.Data.CommandType.Text;
            dbReader = dbCmd.ExecuteReader();

            while (dbReader.Read())
            {
                qr = new ZALDETIA.CommonLibrary.Quotation.QuoteRelationShip();
                qr.ChildID = (System.Guid)dbReader["ChildQuoteID"];
                qr.ParentID = (System.Guid)dbReader["ParentQuoteID"];
                if (dbReader["comment"] != System.DBNull.Value)
                {
                    qr.Comment = (string)dbReader["comment"];
                }
                if (dbReader["Parentquotenumber"] != System.DBNull.Value)
                {
                    qr.ParentQuoteNumber = (string)dbReader["Parentquotenumber"];
                }
                if (dbReader["Childquotenumber"] != System.DBNull.Value)
                {
                    qr.ChildQuoteNumber = (string)dbReader["Childquotenumber"];
                }
                if (dbReader["ChildType"] != System.DBNull.Value)
                {
                    qr.ChildType = (CommonLibrary.Quotation.ChildQuoteTypes)Convert.ToInt32(dbReader["ChildType"]);
                }
                rsl.Add(qr);
            }
            dbReader.Close();
            dbConn.Close();

            return rsl;
        }
    }
}
