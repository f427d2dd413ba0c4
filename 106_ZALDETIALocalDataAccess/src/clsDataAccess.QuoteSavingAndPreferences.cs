/*
 * Saves quotes and customer contacts to the local database and reads back line items, preferences
 * and discount codes for quotes, users, contacts and clients. A quote save updates the header row
 * through a data adapter inside one transaction, then writes the quote to the file system, and
 * commits only if that file save succeeds. After a successful save the quote may be written to a
 * cache and, on SqlServer, the method polls until the quote is visible. The readers open a
 * connection from GetDBConnection, build SQL text with GUIDs formatted by SQLHelper.GetGuidSyntax
 * for the configured provider, and map rows onto preference and discount-code objects. The private
 * loaders take an open connection from their caller and leave closing it to that caller.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Text;
using System.Threading;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.IDataAccess;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.StockUnitDataAccess;
using Preferences = ZALDETIA.CommonLibrary.Preferences;

namespace ZALDETIA.LocalDataAccess
{
	public partial class clsDataAccess : IDataAccess.IDataAccess
	{
        #region Save Quote

        #region Save Quote Public Methods

        /// <summary>
        /// Updates an existing quote's header row and its related records in one transaction, then
        /// saves the quote to disk. It returns true only when a row with the quote's ID exists and
        /// the file save succeeds. When no row matches, nothing is written or committed and the
        /// result stays false. A non-null dirtyFlag adds the Dirty column to the select and is
        /// passed on to FillQuoteRow.
        /// </summary>
        public bool EditQuote(clsQuotation quote, bool deleteMissingLines, LocalQuoteDirtyBit? dirtyFlag)
        {
            DataSet dataSet;
            DataRow dataRow;
            bool result = false;
            // The whole save runs under m_oLockObject: the database work, the file write, the
            // cache update and the wait loop. Other locked calls on this instance block until it
            // finishes.
            lock (m_oLockObject)
            {
                DbConnection dbConnection = this.GetDBConnection();
                // Every command below is enlisted in this transaction, so the header row, the
                // relationships and the project are committed or rolled back together.
                DbTransaction dbTransaction = dbConnection.BeginTransaction();

                StringBuilder sbqry = new StringBuilder();
                sbqry.Append("Select QuoteID,UserID,ClientID,ErrorStatus,FlagStatus,ReadOnly,HasNoManufacturerLines,HasLinesThatHaveNotBeenOrdered,ChildType,IsInvoiced,LastServerUpdate,TwoStepCompanyID,QuoteNumber,ProjectName,ProjectID,QuoteName,SalesRepCode,BookDate,CurrencyID,UploadTryCount,Status,QuoteLocation,PartialDataOnly,EarliestLRD,AllLinesPastLRD,HasChildQuotes,ContactID, ContactName, PONumber, CreationDate, ManufacturingStatus, QuoteType, TotalDealerPrice, TotalTwoStepPrice, TotalCustomerPrice, WorkflowQueueStatus, Field1, QuoteShell, Opportunity,JobCity,WBCCategories,FollowupDate,IntegrationID,TabletQuoteType,SiteMeasurementDate,JobState,JobAddress,JobAddress2,JobZip,JobName,JobName2,JobBusinessPhone,JobBusinessPhone2,JobMobilePhone,JobMobilePhone2,JobPhone ");
                if (dirtyFlag != null)
                    sbqry.Append(",Dirty");
                // FillQuoteRow can set only the columns listed above, because a column that is not
                // selected does not exist in the filled table.
                sbqry.Append(" from Quotes where Quoteid = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, quote.QuotationID));
                DbCommand dbCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, sbqry.ToString(), dbConnection);
                // The select and the update the adapter generates both run on the open
                // transaction.
                dbCommand.Transaction = dbTransaction;
                dbCommand.CommandType = CommandType.Text;
                DbDataAdapter dbAdapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, dbCommand);
                try
                {
                    dataSet = new DataSet();
                    DBFactory.BuildCommand(this.m_eCenterpointDBType, dbAdapter);
                    // AddWithKey loads the primary key into the table schema, and the generated
                    // update command needs that key to locate the row.
                    dbAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    dbAdapter.Fill(dataSet, "Quotes");
                    if (dataSet.Tables[0].Rows.Count > 0)
                    {
                        dataRow = dataSet.Tables[0].Rows[0];
                        this.FillQuoteRow(dataRow, quote, dirtyFlag);
                        // Writes the modified header row back. An exception from Fill or Update is
                        // not caught here; it leaves the method after the adapter is disposed.
                        dbAdapter.Update(dataSet, "Quotes");

                        // The flag is passed once as true and once as false, and both calls use
                        // the quote's connection and transaction.
                        this.UpdateQuoteChildrenOrParentRelationships(quote, dbConnection, dbTransaction, true);
                        this.UpdateQuoteChildrenOrParentRelationships(quote, dbConnection, dbTransaction, false);
                        if (quote.ProjectInfo.ProjectID > 0)
                        {
                            // The project is written in the quote's transaction, so it rolls back
                            // with the header row.
                            AddProject(quote.ProjectInfo, false, dbConnection, dbTransaction);
                        }
                        // Holds the exception text, which is appended to the error description. It
                        // stays empty when SaveQuoteToFileSystem returns false without throwing.
                        string sFirstError = "";
                        try
                        {
                            // The file save comes before the commit, so a failed file save, thrown
                            // or returned, rolls back every database change above instead of
                            // propagating.
                            result = SaveQuoteToFileSystem(quote, deleteMissingLines, false);
                        }
                        catch (Exception cex)
                        {
                            sFirstError = cex.ToString();
                            result = false;
                        }
                        if (result)
                        {
                            dbTransaction.Commit();
                        }
                        else
                        {
                            // The failure is reported through m_aOutputErrorList, and the caller
                            // only sees false as the result.
                            OutputError error = new OutputError();
                            error.Description = "An error occurred while saving this quote or order to your computer." + sFirstError;
                            this.m_aOutputErrorList.Add(error);
                            dbTransaction.Rollback();
                        }
                    }
                }
                finally
                {
                    // The adapter is released whether the save succeeded or threw.
                    if (dbAdapter != null)
                    {
                        dbAdapter.Dispose();
                    }
                }
                dbConnection.Close();
                // The quote is cached only when caching is enabled and the save succeeded.
                if (this.m_oCacheOptions.SaveAndOpenQuoteFromCache && result)
                {
                    // Caching is skipped only when dirtyFlag equals the bitwise complement of
                    // QuoteHeader, meaning every bit is set except the header bit. Null and every
                    // other value cache the quote.
                    if (!(dirtyFlag.HasValue && dirtyFlag.Value == ~LocalQuoteDirtyBit.QuoteHeader))
                    {
                        this.SaveQuoteToCache(quote, false);
                    }
                }
                // On SqlServer the method blocks until QuoteDataExists reports the quote,
                // polling up to 40 times at 500 ms, so at most about 20 seconds; it still returns
                // true if the data never appears.
                if (result && quote != null && this.m_eCenterpointDBType == DataProviderType.SqlServer)
                {
                    int num = 0;
                    // QuoteDataExists is checked before each sleep, so a quote that is already
                    // visible adds no delay.
                    while (num < 40 && !QuoteDataExists(quote))
                    {
                        System.Threading.Thread.Sleep(500);
                        num++;
                    }
                }
                return result;
            }
        }

        /// <summary>
        /// Deletes missing lines and passes no dirty flag, so the Dirty column is neither selected
        /// nor set.
        /// </summary>
        public bool EditQuote(clsQuotation oQD)
		{
			return this.EditQuote(oQD,true, null);
		}

	    /// <summary>
	    /// Replaces every contact row stored under CustomerID with the entries in the list. An
	    /// empty list leaves the customer with no contacts.
	    /// </summary>
	    public void SaveCustomerContacts(ref List<CustomerContact> CustomerContacts, Guid CustomerID)
	    {
	        DbConnection pplusConn = this.GetDBConnection();
	        DataSet dataSet = new DataSet();
	        // The existing rows are deleted first, so the list passed in becomes the complete set.
	        // A contact left out of the list is removed.
	        string sqlQuery = "delete from CustomerContacts where ContactID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, CustomerID);
	        DbCommand deleteCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, sqlQuery, pplusConn);
	        deleteCommand.ExecuteNonQuery();
	        // The condition 1=0 returns no rows but gives the adapter the table schema. NewRow
	        // then has the right columns and the command builder can generate the insert.
	        sqlQuery = "Select * from CustomerContacts where 1=0";
	        DbCommand dbCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, sqlQuery, pplusConn);
	        dbCommand.CommandType = CommandType.Text;
	        using (DbDataAdapter dbAdapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, dbCommand))
	        {
	            DBFactory.BuildCommand(this.m_eCenterpointDBType, dbAdapter);
	            dbAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
	            dbAdapter.Fill(dataSet, "CustomerContacts");
	            foreach (CustomerContact contact in CustomerContacts)
	            {
	                DataRow dataRow = dataSet.Tables[0].NewRow();
	                // A contact without an ID gets a new GUID. The GUID is stored in the row and
	                // also written back to the contact object, so the caller sees the ID that was
	                // saved.
	                if (contact.ID == Guid.Empty)
	                {
	                    Guid newID = System.Guid.NewGuid();
	                    dataRow["ID"] = newID;
	                    contact.ID = newID;
	                }
	                else
	                    dataRow["ID"] = contact.ID;
	                // The customer's ID goes into the ContactID column, which is the column
	                // GetCustomerContacts filters on.
	                dataRow["ContactID"] = CustomerID;
	                dataRow["ContactName"] = contact.Name;
	                dataRow["PhoneNumber"] = contact.PhoneNumber;
	                dataRow["IntegrationID"] = contact.IntegrationID;
	                dataSet.Tables[0].Rows.Add(dataRow);
	                // Update runs once per contact. Rows already inserted are marked unchanged
	                // after each call, so each call inserts only the row just added.
	                dbAdapter.Update(dataSet, "CustomerContacts");
	            }
	        }
	        // Cached ClientIntegrationID entries are cleared after the rewrite, so they are not
	        // served against the new contact rows.
	        if (m_oDataAccessCache != null)
	        {
	            m_oDataAccessCache.ClientIntegrationID.Clear();
	        }
	        this.CloseDBConnection(pplusConn);
	    }

	    /// <summary>
	    /// Returns every contact stored under CustomerID, with the same column mapping
	    /// SaveCustomerContacts writes. The list is empty when none exist.
	    /// </summary>
	    public List<CustomerContact> GetCustomerContacts(Guid CustomerID)
	    {
	        List<CustomerContact> CustContacts = new List<CustomerContact>();
	        DbConnection pplusConn = this.GetDBConnection();
	        string sqlQuery = "select ID, ContactName, PhoneNumber, IntegrationID from CustomerContacts where ContactID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, CustomerID);

	        DbCommand dbCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, sqlQuery, pplusConn);
	        dbCommand.CommandType = CommandType.Text;

	        DbDataReader dbReader = dbCommand.ExecuteReader();

	        while (dbReader.Read())
	        {
	            CustomerContact contact = new CustomerContact();
	            // The ID is parsed from its text form, so this works whether the provider returns
	            // a Guid or a string.
	            contact.ID = new Guid(dbReader["ID"].ToString());
	            // A DBNull name, phone number or integration ID becomes an empty string through
	            // ToString.
	            contact.Name = dbReader["ContactName"].ToString();
	            contact.PhoneNumber = dbReader["PhoneNumber"].ToString();
	            contact.IntegrationID = dbReader["IntegrationID"].ToString();
	            CustContacts.Add(contact);
	        }

	        this.CloseDBConnection(pplusConn);
	        return CustContacts;
	    }

        #endregion

        #endregion


        #region Get Quote Public Methods

        /// <summary>
		/// Loads a saved line item master of a quote from the file system.
		/// </summary>
		/// <param name="lineItemMasterId"></param>
		/// <param name="QuoteID"></param>
		/// <returns></returns>
		public clsLineItemMaster LoadLineItemMaster(Guid lineItemMasterId, Guid QuoteID)
		{
			// Files are looked up in the quote's line folder under msSavePath, formed as the quote
			// GUID followed by "-D\" and then sLines.
			string prefix = QuoteID.ToString() + "-D\\";		
			// Every file in the folder is scanned until one whose whole file name is the requested
			// GUID is found.
			foreach (string filepath in System.IO.Directory.GetFiles(this.msSavePath + prefix + sLines))
			{
				string fileName = filepath.Substring(filepath.LastIndexOf("\\") + 1);
				Guid filenameAsId = Guid.Empty;
				try 
				{ 
					// A file name that is not a GUID throws here; the empty catch leaves
					// Guid.Empty and the loop moves to the next file.
					filenameAsId = new Guid(fileName); 
				} 
				catch {}
				
				if (filenameAsId == lineItemMasterId) 
				{
					clsLineItemMaster item = new clsLineItemMaster();
					// The file bytes are unzipped with cPassword and deserialized into the line
					// item master.
					item.LoadSerialization(Zip.UnZipData(System.IO.File.ReadAllBytes(filepath), cPassword));
					// The hash taken right after loading becomes the baseline stored in
					// OriginalHashCode.
					item.OriginalHashCode = item.HashCode;
					// Client SKU descriptions are looked up for the master and for each child
					// line. A zero ClientSKUID, or a lookup that returns null, leaves ClientSKU as
					// it was.
					if (item.ClientSKUID != 0)
					{
						StockUnitDescription clientSKU = this.m_oSKUDataAccess.GetStockUnitDescription(item.BrandID, item.ClientSKUID);
						if (clientSKU != null)
						{
							item.ClientSKU = clientSKU;
						}
					}
					foreach (clsLineItem childItem in item.LineItems)
					{
						if (childItem.ClientSKUID != 0)
						{
							// Child lines use the master's BrandID for the lookup, not a brand of
							// their own.
							StockUnitDescription clientSKU = this.m_oSKUDataAccess.GetStockUnitDescription(item.BrandID, childItem.ClientSKUID);
							if (clientSKU != null)
							{
								childItem.ClientSKU = clientSKU;
							}
						}
					}				
					return item;
				}
			}

			// Returned when no file name in the folder matches lineItemMasterId.
			return null;
		}

		#endregion

		#region LPS 1929 - Discount Programs


		/// <summary>
		/// Fills the given list with the discount codes linked to a contact, using the caller's
		/// open connection, which stays open afterwards.
		/// </summary>
		private void LoadDiscountCodePreferences(Guid ClientID, DiscountCodeList DiscountCodeListToLoad, DiscountCodesContext DiscountCodesContext, DbConnection pplusConn)
		{
			// The list is cleared first, so its previous contents are replaced rather than added
			// to.
			DiscountCodeListToLoad.Clear();

			String contactsDiscountCodeRelationshipTable = "ContactsToDiscountCodes";
			// The context picks the link table. For example, FreightDealerPrice builds "select
			// ContactsToCustomerListPriceCodes.DiscountCodeID, ... inner join DiscountCodes ...
			// where ClientID = ...", and every other context uses ContactsToDiscountCodes.
			if(DiscountCodesContext == DiscountCodesContext.FreightDealerPrice)
			{
				contactsDiscountCodeRelationshipTable = "ContactsToCustomerListPriceCodes";
			}

			//Look up Discounts Codes
			StringBuilder qryDiscountCodes = new StringBuilder();
			qryDiscountCodes.Append("select ");
			qryDiscountCodes.Append(contactsDiscountCodeRelationshipTable);
			qryDiscountCodes.Append(".DiscountCodeID,");
			qryDiscountCodes.Append(contactsDiscountCodeRelationshipTable);
			qryDiscountCodes.Append(".Percentage,DiscountCodes.Name, DiscountCodes.BrandID, DiscountCodes.AutoGenerated from ");
			qryDiscountCodes.Append(contactsDiscountCodeRelationshipTable);
			qryDiscountCodes.Append(" inner join DiscountCodes on ");
			qryDiscountCodes.Append(contactsDiscountCodeRelationshipTable);
			qryDiscountCodes.Append(".DiscountCodeID = DiscountCodes.DiscountCodeID where ClientID = ");
			qryDiscountCodes.Append(SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType,ClientID));

			string sqlDiscountCodes = qryDiscountCodes.ToString();
			DbCommand dbDiscountCodesCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, sqlDiscountCodes, pplusConn);
			dbDiscountCodesCommand.CommandType = CommandType.Text;
			DbDataReader readerDiscountCodes = dbDiscountCodesCommand.ExecuteReader();
			while (readerDiscountCodes.Read())
			{
				DiscountCode discCode = new DiscountCode();
				discCode.ID              = (Guid)readerDiscountCodes["DiscountCodeID"];
				discCode.Name            = (string) readerDiscountCodes["Name"];
				discCode.Percent         = Convert.ToDouble(readerDiscountCodes["Percentage"]);
				if (readerDiscountCodes["BrandID"] != DBNull.Value)
				{
					// BrandID is parsed from its text, so any integer column type converts.
					discCode.BrandID = Int32.Parse(readerDiscountCodes["BrandID"].ToString());
				}
				if (readerDiscountCodes["AutoGenerated"] != (object)DBNull.Value)
				{
					// Enum.Parse on the text accepts either a member name or a numeric value, for
					// example "1".
					discCode.AutoGenerated = (DiscountCode.AutoGeneratedTypes)Enum.Parse(typeof(DiscountCode.AutoGeneratedTypes), readerDiscountCodes["AutoGenerated"].ToString());
				}
				DiscountCodeListToLoad.Add(discCode);
			}
			readerDiscountCodes.Close();
		}

		/// <summary>
		/// Loads both of the client's lists: line discount codes and customer list price codes.
		/// Each list is cleared and then refilled.
		/// </summary>
		private void LoadDiscountCodePreferences(ref ClientsStruct oCD, DbConnection pplusConn)
		{
			Guid ClientID = oCD.ClientID;
			LoadDiscountCodePreferences(ClientID, oCD.DiscountCodes , DiscountCodesContext.QuoteLineDiscountAmount , pplusConn);
			LoadDiscountCodePreferences(ClientID, oCD.CustomerListPriceCodes , DiscountCodesContext.FreightDealerPrice, pplusConn);
		}

		/// <summary>
		/// Returns the client IDs linked to the given ID in ContactsToClients, where the parameter
		/// is matched against the contactid column. The list is empty when no links exist.
		/// </summary>
		private List<Guid> LoadContactClientIDs(Guid clientID, DbConnection pplusConn)
		{
			List<Guid> contactClients = new List<Guid>();
			string sqlQuery = "select clientid from ContactsToClients where contactid = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, clientID);

			DbCommand dbCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, sqlQuery, pplusConn);
			dbCommand.CommandType = CommandType.Text;

			using (DbDataReader dbReader = dbCommand.ExecuteReader())
			{
				while (dbReader.Read())
				{
					// GetGuid needs the provider to return the first column as a GUID.
					contactClients.Add(dbReader.GetGuid(0));
				}
			}
			return contactClients;
		}

		/// <summary>
		/// Only string values are parsed; DBNull and non-string values such as native numbers
		/// return 0. For example, "12,5" becomes "12.5", which gives 12.5f. Text like "1,234.5"
		/// turns into "1.234.5" and makes float.Parse throw FormatException.
		/// </summary>
		static float ConvertTextFieldToFloatMulticulture(Object Field)
		{
			//This team is forcing the field to the user culture, 1.0 in europe is sent to us for float fields like "MarginPct"
			float DesiredFieldConvertToFloat = 0;
			// The invariant culture makes the dot the decimal separator whatever the user's
			// culture is.
			if (Field != DBNull.Value && Field.GetType()==typeof(string))
			{
				//We can fix this 1.0 bug by replacing the , for the .
				//This is indicated by not being System.DBNull.Value, and by being a string field typed rather than native DB field type.
				DesiredFieldConvertToFloat = float.Parse((string)((string)Field).Replace(',', '.'), System.Globalization.CultureInfo.InvariantCulture);
			}
			return DesiredFieldConvertToFloat;
		}

		/// <summary>
		/// The double version of the float conversion, used for Tax1 and Tax2, with the same rules:
		/// it returns 0 for DBNull or non-string values and replaces commas with dots before
		/// parsing.
		/// </summary>
		static double ConvertTextFieldToDoubleMulticulture(Object Field)
		{
			//This team is forcing the field to the user culture, 1.0 in europe is sent to us for float fields like "MarginPct"
			double DesiredFieldConvertToDouble = 0;
			if (Field != DBNull.Value && Field.GetType()==typeof(string))
			{
				//We can fix this 1.0 bug by replacing the , for the .
				//This is indicated by not being System.DBNull.Value, and by being a string field typed rather than native DB field type.
				DesiredFieldConvertToDouble = double.Parse((string)((string)Field).Replace(',', '.'), System.Globalization.CultureInfo.InvariantCulture);
			}
			return DesiredFieldConvertToDouble;
		}

		/// <summary>
		/// Reads every preference row for the client. Known pricing names set typed fields on oCD,
		/// and every other name is added to oCD.ConfiguratorPreferences.
		/// </summary>
		private void LoadContactPreferences(ref ClientsStruct oCD, DbConnection pplusConn)
		{
			//Look up Preferences
			string sqlQuery = "select * from contactpreferences where ClientID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, oCD.ClientID);

			DbCommand dbCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, sqlQuery, pplusConn);
			dbCommand.CommandType = CommandType.Text;
			DbDataReader reader = dbCommand.ExecuteReader();

			while (reader.Read())
			{
				// Rows missing a name or a value are skipped entirely. When a pricing name appears
				// more than once, the last row read wins.
				if (reader["Name"] != DBNull.Value && reader["QuestionAnswerValue"] != DBNull.Value)
				{
					var strAnswerName = (string)reader["Name"];
					// The numeric cases go through the Multiculture converters, which read only
					// string values, so a value stored as a native number comes back as 0.
					switch (strAnswerName)
					{
						case "MarkupPct":
							oCD.MarginPctPreference = ConvertTextFieldToFloatMulticulture(reader["QuestionAnswerValue"]);
							break;
						case "MarkupAmt":
							oCD.MarginAmtPreference = ConvertTextFieldToFloatMulticulture(reader["QuestionAnswerValue"]);
							break;
						case "Tax1":
							oCD.Tax1Preference = ConvertTextFieldToDoubleMulticulture(reader["QuestionAnswerValue"]);
							break;
						case "Tax2":
							oCD.Tax2Preference = ConvertTextFieldToDoubleMulticulture(reader["QuestionAnswerValue"]);
							break;
						case "FreightPct":
							oCD.FreightPctPreference = ConvertTextFieldToFloatMulticulture(reader["QuestionAnswerValue"]);
							break;
						case "FreightAmt":
							oCD.FreightAmtPreference = ConvertTextFieldToFloatMulticulture(reader["QuestionAnswerValue"]);
							break;
						case "LaborAmt":
							oCD.LaborAmtPreference = ConvertTextFieldToFloatMulticulture(reader["QuestionAnswerValue"]);
							break;
						case "LaborPct":
							oCD.LaborPctPreference = ConvertTextFieldToFloatMulticulture(reader["QuestionAnswerValue"]);
							break;
						case "LaborTaxable":
							// For a string value, Convert.ToBoolean accepts "True" or "False" in
							// any case and throws FormatException for text such as "1".
							oCD.LaborTaxablePreference = Convert.ToBoolean(reader["QuestionAnswerValue"]);
							break;
						case "FrieghtTaxable":
							oCD.FreightTaxablePreference = Convert.ToBoolean(reader["QuestionAnswerValue"]);
							break;
						case "PricingType":
							// The stored value is converted to an integer and mapped onto
							// MarkupTypes with no check that it is a defined member. For example,
							// "2" gives the member whose value is 2.
							oCD.MarkupType = (MarkupTypes)Enum.ToObject(typeof(MarkupTypes), Convert.ToInt32(reader["QuestionAnswerValue"]));
							break;
						default:
							ZALDETIA.CommonLibrary.Preferences.clsPreferences oPref = new Preferences.clsPreferences();
							if (reader["Name"] != DBNull.Value)
							{
								oPref.Name = (string)reader["Name"];
							}
							if (reader["QuestionAnswerName"] != DBNull.Value)
							{
								oPref.AnswerName = (string)reader["QuestionAnswerName"];
							}
							if (reader["QuestionAnswerValue"] != DBNull.Value)
							{
								oPref.AnswerValue = (string)reader["QuestionAnswerValue"];
							}
							if (reader["GroupName"] != DBNull.Value)
							{
								oPref.GroupName = (string) reader["GroupName"];
							}
							if (reader["HeaderName"] != DBNull.Value)
							{
								oPref.HeaderName = (string) reader["HeaderName"];
							}
							if (reader["BackendGroupName"] != DBNull.Value)
							{
								// BackendGroupName is read through ToString, so a non-string
								// column type is accepted. BrandID is converted to an integer in
								// the same spirit.
								oPref.BackendGroupName = reader["BackendGroupName"].ToString();
							}
							if (reader["BrandID"] != DBNull.Value)
							{
								oPref.BrandID = Convert.ToInt32(reader["BrandID"]);
							}
							// Any unrecognized name, including a brand-specific one, is kept as a
							// generic preference with whichever optional columns are present.
							oCD.ConfiguratorPreferences.Add(oPref);
							break;
					}				

				}
			}
			reader.Close();
		}

		/// <summary>
		/// Returns a quote's stored preferences under the lock. With AllPrefs false, the ten
		/// pricing names listed below are dropped. PricingType is not among them, so it is still
		/// returned.
		/// </summary>
		public Preferences.clsPreferencesList GetQuotePreferences(Guid QuoteID, bool AllPrefs)
		{
			lock (m_oLockObject)
			{
				//Look up Preferences
				string sqlQuery = "select * from quotepreferences where QuoteID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, QuoteID);

				ZALDETIA.CommonLibrary.Preferences.clsPreferencesList oPreferences = new ZALDETIA.CommonLibrary.Preferences.clsPreferencesList();

				DbConnection pplusConn = this.GetDBConnection();

				DbCommand dbCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, sqlQuery, pplusConn);
				dbCommand.CommandType = CommandType.Text;

				DbDataReader reader = dbCommand.ExecuteReader();
				while (reader.Read())
				{
					// Name, QuestionAnswerName and QuestionAnswerValue are cast directly to
					// string, so each must hold text in every row.
					if (AllPrefs)
					{
						ZALDETIA.CommonLibrary.Preferences.clsPreferences oPref = new Preferences.clsPreferences();
						oPref.Name = (string)reader["Name"];
						oPref.AnswerName = (string)reader["QuestionAnswerName"];
						oPref.AnswerValue = (string)reader["QuestionAnswerValue"];
						oPreferences.Add(oPref);
					}
					else
					{
						// The empty cases drop the pricing names, and the default case keeps every
						// other row.
						switch ((string)reader["Name"])
						{
							case "MarkupPct":
								break;
							case "MarkupAmt":
								break;
							case "Tax1":
								break;
							case "Tax2":
								break;
							case "FreightPct":
								break;
							case "FreightAmt":
								break;
							case "LaborAmt":
								break;
							case "LaborPct":
								break;
							case "LaborTaxable":
								break;
							case "FrieghtTaxable":
								break;
							default:
								ZALDETIA.CommonLibrary.Preferences.clsPreferences oPref = new Preferences.clsPreferences();
								oPref.Name = (string)reader["Name"];
								oPref.AnswerName = (string)reader["QuestionAnswerName"];
								oPref.AnswerValue = (string)reader["QuestionAnswerValue"];
								oPreferences.Add(oPref);
								break;
						}
					}
				}
				reader.Close();
				CloseDBConnection(pplusConn);

				// Translation runs only when the global QuotingPreferences flag is set. It is
				// given this list and true.
				if(Preferences.QuotingPreferences.CheckForTranslation)
				{
					Preferences.QuotingPreferences.TranslatePreferenceList(oPreferences,true);
				}

				return oPreferences;
			}
		}

		/// <summary>
		/// Builds the user's quoting preferences from several reads that share one connection:
		/// configurator preferences, pricing values, both discount-code lists and the disclaimer.
		/// </summary>
		public Preferences.QuotingPreferences GetUserPreferences()
		{
			var oQuoteClient = new Preferences.QuotingPreferences();
			float fMarginPct = 0, fMarginAmt = 0, fCPCMarkupPct = 0, fCPCMarkupAmt = 0;
			double dTax1 = 0, dTax2 = 0;
			float fFreightPct = 0, fFreightAmt = 0;
			float fLaborAmt = 0 , fLaborPct = 0;
			bool bFreightTaxable = false, bLaborTaxable =false;
			var markupType = MarkupTypes.PriceAfterMarkup;
			// The lock is taken only in vendor mode. The release in the finally block checks
			// VendorMode again, so Enter and Exit stay paired as long as VendorMode does not
			// change during the call.
			if (this.VendorMode)
				Monitor.Enter(this.m_oLockObject);
			try
			{
				using (DbConnection pplusConn = this.GetDBConnection())
				{
					oQuoteClient.ConfiguratorPreferences = this.GetUserPreferencesConfigurator(pplusConn);
					// GetUserPreferencesPricing fills these locals by ref. A value it does not set
					// keeps its default of 0, false or PriceAfterMarkup.
					this.GetUserPreferencesPricing(ref fMarginAmt, ref fMarginPct, ref dTax1, ref dTax2
						, ref fFreightPct, ref fFreightAmt, ref fLaborAmt, ref fLaborPct, ref bFreightTaxable
						, ref bLaborTaxable, ref fCPCMarkupAmt, ref fCPCMarkupPct, ref markupType, pplusConn);
					oQuoteClient.DiscountCodes = this.GetUserDiscountCodes(DiscountCodesContext.QuoteLineDiscountAmount, pplusConn);
					oQuoteClient.CustomerListPriceCodes = this.GetUserDiscountCodes(DiscountCodesContext.FreightDealerPrice, pplusConn);
					oQuoteClient.Disclaimer = this.GetDisclaimer(pplusConn);
				}
			}
			finally
			{
				if (this.VendorMode)
					Monitor.Exit(this.m_oLockObject);
			}

			// The pricing values are copied onto the result after the lock is released and the
			// connection is disposed.
			oQuoteClient.MarginAmt = fMarginAmt;
			oQuoteClient.MarginPct = fMarginPct;
			oQuoteClient.Tax1 = dTax1;
			oQuoteClient.Tax2 = dTax2;
			oQuoteClient.FreightPct = fFreightPct;
			oQuoteClient.FreightAmt = fFreightAmt;
			oQuoteClient.LaborAmt = fLaborAmt;
			oQuoteClient.LaborPct = fLaborPct;
			oQuoteClient.FreightTaxable = bFreightTaxable;
			oQuoteClient.LaborTaxable = bLaborTaxable;
			oQuoteClient.CPCMarkupAmt = fCPCMarkupAmt;
			oQuoteClient.CPCMarkupPct = fCPCMarkupPct;
			oQuoteClient.MarkupType = markupType;

			return oQuoteClient;
		}

		/// <summary>
		/// Reads the client's preferences from the first matching ClientPreferences row. With no
		/// row, the object keeps its defaults, and the discount-code lists are still loaded.
		/// </summary>
		public Preferences.QuotingPreferences GetClientPreferences(Guid ClientID)
		{
			var oClientPreferences = new Preferences.QuotingPreferences();
			var sqlQuery = "SELECT * FROM ClientPreferences WHERE ClientID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, ClientID);

			using (DbConnection pplusConn = this.GetDBConnection())
			{
				using (DbCommand dbCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, sqlQuery, pplusConn))
				{
					dbCommand.CommandType = System.Data.CommandType.Text;
					using (DbDataReader reader = dbCommand.ExecuteReader())
					{
						// Only the first row is used, even if several rows share the ClientID.
						if (reader.Read())
						{
							if (reader["PreferencesXmlComp"] != DBNull.Value)
							{
								// The compressed XML is unzipped without a password and
								// deserialized into ConfiguratorPreferences. The translated list
								// replaces it when the application configuration asks for it.
								var xmlPrefs = Zip.UnZipData((byte[])reader["PreferencesXmlComp"]);
								oClientPreferences.ConfiguratorPreferences.LoadSerialization(xmlPrefs);
								if (this.m_oAppConfig.CheckForTranslatedPrefsGlobalChanges)
								{
									oClientPreferences.ConfiguratorPreferences = ZALDETIA.CommonLibrary.Preferences.QuotingPreferences.TranslatePreferenceList(oClientPreferences.ConfiguratorPreferences, true);
								}
							}
							// Each column is copied only when it is not DBNull, so a missing value
							// leaves the object's default in place.
							if (reader["MarginAmt"] != DBNull.Value)
								oClientPreferences.MarginAmt = System.Convert.ToSingle(reader["MarginAmt"]);
							if (reader["MarginPct"] != DBNull.Value)
								oClientPreferences.MarginPct = System.Convert.ToSingle(reader["MarginPct"]);
							if (reader["Tax1"] != DBNull.Value)
								oClientPreferences.Tax1 = System.Convert.ToDouble(reader["Tax1"]);
							if (reader["Tax2"] != DBNull.Value)
								oClientPreferences.Tax2 = System.Convert.ToDouble(reader["Tax2"]);
							if (reader["FreightAmt"] != DBNull.Value)
								oClientPreferences.FreightAmt = System.Convert.ToSingle(reader["FreightAmt"]);
							if (reader["FreightPct"] != DBNull.Value)
								oClientPreferences.FreightPct = System.Convert.ToSingle(reader["FreightPct"]);
							if (reader["FreightTaxable"] != DBNull.Value)
								oClientPreferences.FreightTaxable = System.Convert.ToBoolean(reader["FreightTaxable"]);
							if (reader["LaborAmt"] != DBNull.Value)
								oClientPreferences.LaborAmt = System.Convert.ToSingle(reader["LaborAmt"]);
							if (reader["LaborPct"] != DBNull.Value)
								oClientPreferences.LaborPct = System.Convert.ToSingle(reader["LaborPct"]);
							if (reader["LaborTaxable"] != DBNull.Value)
								oClientPreferences.LaborTaxable = System.Convert.ToBoolean(reader["LaborTaxable"]);
							if (reader["Disclaimer"] != DBNull.Value)
								oClientPreferences.Disclaimer = reader["Disclaimer"].ToString();
							if (reader["PricingProfileID"] != DBNull.Value)
								oClientPreferences.PricingProfileID = System.Convert.ToInt32(reader["PricingProfileID"]);
						}
					}
				}
			}

			// Both lists are loaded after this method's connection is disposed. Each call opens
			// and closes a connection of its own.
			oClientPreferences.DiscountCodes = this.GetClientDiscountCodes(ClientID, DiscountCodesContext.QuoteLineDiscountAmount);
			oClientPreferences.CustomerListPriceCodes = this.GetClientDiscountCodes(ClientID, DiscountCodesContext.FreightDealerPrice);

			return oClientPreferences;
		}

		/// <summary>
		/// Returns a client's discount codes for the given context. The list is empty when there
		/// are none, or when GetDBConnection returns null.
		/// </summary>
		public DiscountCodeList GetClientDiscountCodes(Guid ClientID, DiscountCodesContext eDiscountType)
		{
			DiscountCodeList oDiscountCodes = new DiscountCodeList();

			// FreightDealerPrice reads ClientsToCustomerListPriceCodes; every other context reads
			// ClientsToDiscountCodes.
			string discountContactRelationshipTable = (eDiscountType == DiscountCodesContext.FreightDealerPrice) ? "ClientsToCustomerListPriceCodes" : "ClientsToDiscountCodes";

			//Look up Discounts Codes

			DbConnection pplusConn = this.GetDBConnection();
			// The query runs and the connection is closed only when a connection was obtained.
			if (pplusConn != null)
			{
				StringBuilder sbqry = new StringBuilder();

				sbqry.Append("SELECT ");
				sbqry.Append(discountContactRelationshipTable);
				sbqry.Append(".DiscountCodeID,");
				sbqry.Append(discountContactRelationshipTable);
				sbqry.Append(".Percentage, DiscountCodes.Name, DiscountCodes.BrandID, DiscountCodes.AutoGenerated FROM ");
				sbqry.Append(discountContactRelationshipTable);
				sbqry.Append(" INNER JOIN DiscountCodes ON ");
				sbqry.Append(discountContactRelationshipTable);
				sbqry.Append(".DiscountCodeID = DiscountCodes.DiscountCodeID WHERE ClientID = ");
				sbqry.Append(SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, ClientID));

				string sqlDiscountCodes = sbqry.ToString();

				DbCommand dbDiscountCodesCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, sqlDiscountCodes, pplusConn);

				dbDiscountCodesCommand.CommandType = CommandType.Text;

				DbDataReader dbReaderDiscountCodes = dbDiscountCodesCommand.ExecuteReader();
				while (dbReaderDiscountCodes.Read())
				{
					DiscountCode discCode = new DiscountCode();
					discCode.ID = (Guid)dbReaderDiscountCodes["DiscountCodeID"];
					if (dbReaderDiscountCodes["Percentage"] != DBNull.Value)
					{
						discCode.Percent = Convert.ToDouble(dbReaderDiscountCodes["Percentage"]);
					}
					if (dbReaderDiscountCodes["Name"] != DBNull.Value)
					{
						discCode.Name = Convert.ToString(dbReaderDiscountCodes["Name"]);
					}
					if (dbReaderDiscountCodes["BrandID"] != DBNull.Value)
					{
						// BrandID is unboxed directly, so the provider must return the column as
						// an Int32.
						discCode.BrandID = (int)dbReaderDiscountCodes["BrandID"];
					}
					if (dbReaderDiscountCodes["AutoGenerated"] != (object)DBNull.Value)
					{
						discCode.AutoGenerated = (DiscountCode.AutoGeneratedTypes)Enum.Parse(typeof(DiscountCode.AutoGeneratedTypes), dbReaderDiscountCodes["AutoGenerated"].ToString());
					}
					oDiscountCodes.Add(discCode);
				}
				dbReaderDiscountCodes.Close();

				this.CloseDBConnection(pplusConn);
			}
			return oDiscountCodes;
		}

		#endregion
	
		#region Customer Price Upload

		/// <summary>
		/// Opens a connection, passes it to the overload that takes a connection, and disposes it
		/// when the overload returns or throws.
		/// </summary>
		public CustomerPriceItemList GetQuoteCustomerPriceItems(Guid clientID, Guid quoteID)
		{
			using (DbConnection dbConnection = this.GetDBConnection())
			{
				return this.GetQuoteCustomerPriceItems(clientID, quoteID, dbConnection);
			}
		}

		#endregion
	}
}
