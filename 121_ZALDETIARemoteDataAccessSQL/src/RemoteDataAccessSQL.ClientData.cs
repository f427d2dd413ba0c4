/*
 * Loads client records from SQL Server and turns them into ClientData, QuotingPreferences,
 * DiscountCodeList, UserClientDataList and ClientContactList objects. Each public read hands a
 * delegate to m_oRetry.ExecuteWithRetry, which supplies the SqlConnection. The delegate builds its
 * result object, runs one query or stored procedure and maps reader columns onto properties,
 * skipping DBNull values. GetClientData is the widest path: it copies the client row and then
 * calls GetClientPreferencesSerialized, GetClientContacts and other loaders, which fetch their own
 * data through their own calls. GetClientPreferences in turn calls GetClientDiscountCodes once for
 * each discount context.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;
using FENMERO.ParadigmSqlRetry.SqlServer;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Text;

namespace ZALDETIA.RemoteDataAccessSQL
{
	/// <summary>
	/// A version of ARemoteDataAccessSQL that will use ADO.NET and SQL directly
	/// </summary>
	public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
	{
		#region Public methods

		/// <summary>
		/// Builds one ClientData from the Clients row for ClientID, plus its parent link, then
		/// attaches preferences, brand, warranty, contact and company data from separate loader
		/// calls.
		/// </summary>
		public override ClientData GetClientData(Guid ClientID)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				// If no row matches ClientID, this default ClientData is returned as it is, so
				// callers get an object with unset fields rather than null.
				ClientData oClientData = new ClientData();

				// The LEFT OUTER JOIN keeps clients that have no ClientsToClients parent row; for
				// them ParentID comes back as DBNull.
				string strSql = "SELECT Clients.*, ClientsToClients.ClientID AS ParentID " +
				 " FROM Clients LEFT OUTER JOIN ClientsToClients ON Clients.ClientID = ClientsToClients.ChildClientID" +
				 " WHERE Clients.ClientID = @ClientID";

				// create the command with SQL text and Timeout 
				var command = new SqlCommand(strSql, conn);

				// add parameters to the statement
				command.Parameters.AddWithValue("@ClientID", ClientID);

				command.CommandType = CommandType.Text;
				// CommandTimeOut is applied only to this query and to LoadClientsForUser; the
				// other commands built here keep the SqlCommand default.
				command.CommandTimeout = CommandTimeOut;

				// Run SQL Statement / Execute the Command
				using (SqlDataReader reader = command.ExecuteReader())
				{
					// Only the first row is read, so if the join yields several parent rows for
					// one client, only the first one's ParentID is used.
					if (reader.Read())
					{
						oClientData = new ClientData();

						// A direct (int), (string) or (Guid) cast unboxes the value and needs the
						// column's exact CLR type, while the Convert.To* calls further down accept
						// any convertible type.
						if (reader["InvoiceMethod"] != DBNull.Value)
							oClientData.InvoiceMethod = (int)reader["InvoiceMethod"];
						if (reader["OrderAckType"] != DBNull.Value)
							oClientData.OrderAckType = (int)reader["OrderAckType"];

						if (reader["BillCounty"] != DBNull.Value)
							oClientData.BillCounty = (string)reader["BillCounty"];
						if (reader["Status"] != DBNull.Value)
							oClientData.Status = (int)reader["Status"];
						if (reader["ClientID"] != DBNull.Value)
							oClientData.ClientID = (Guid)reader["ClientID"];
						if (reader["ClientName"] != DBNull.Value)
							oClientData.ClientName = (string)reader["ClientName"];
						if (reader["BillTo"] != DBNull.Value)
							oClientData.BillTo = (string)reader["BillTo"];
						if (reader["BillName"] != DBNull.Value)
							oClientData.BillName = (string)reader["BillName"];
						if (reader["BillAddress1"] != DBNull.Value)
							oClientData.BillAddress1 = (string)reader["BillAddress1"];
						if (reader["BillAddress2"] != DBNull.Value)
							oClientData.BillAddress2 = (string)reader["BillAddress2"];
						if (reader["BillAddress3"] != DBNull.Value)
							oClientData.BillAddress3 = (string)reader["BillAddress3"];
						if (reader["BillCity"] != DBNull.Value)
							oClientData.BillCity = (string)reader["BillCity"];
						if (reader["BillState"] != DBNull.Value)
							oClientData.BillState = (string)reader["BillState"];
						if (reader["BillZip"] != DBNull.Value)
							oClientData.BillZip = (string)reader["BillZip"];
						if (reader["BillCountry"] != DBNull.Value)
							oClientData.BillCountry = (string)reader["BillCountry"];
						if (reader["BillPhone"] != DBNull.Value)
							oClientData.BillPhone = (string)reader["BillPhone"];
						if (reader["BillMobilePhone"] != DBNull.Value)
							oClientData.BillMobilePhone = (string)reader["BillMobilePhone"];
						if (reader["BillFax"] != DBNull.Value)
							oClientData.BillFax = (string)reader["BillFax"];
						// Convert.ToString accepts a column of any type, so IntegrationID becomes
						// text whatever its SQL type is.
						if (reader["IntegrationID"] != DBNull.Value)
							oClientData.IntegrationID = Convert.ToString(reader["IntegrationID"]);
						if (reader["ExtraData"] != DBNull.Value)
							oClientData.ExtraData = (string)reader["ExtraData"];

						// Columns ExtraField1 to ExtraFieldN fill slots 0 to N-1; with
						// NumberOfExtraFields = 3, ExtraField3 lands in ExtraFields[2], so the
						// array must hold at least NumberOfExtraFields entries and each column
						// must exist in the row.
						for (int ii = 1; ii <= NumberOfExtraFields; ii++)
						{
							string strFieldName = "ExtraField" + ii.ToString();
							if (reader[strFieldName] != DBNull.Value)
								oClientData.ExtraFields[ii - 1] = reader[strFieldName].ToString();
						}

						// The markup and upcharge values are narrowed to float by
						// Convert.ToSingle, whereas the tax and credit values below are read as
						// double.
						if (reader["MinMarkupPct"] != DBNull.Value)
							oClientData.MinMarkupPct = Convert.ToSingle(reader["MinMarkupPct"]);
						if (reader["MaxMarkupPct"] != DBNull.Value)
							oClientData.MaxMarkupPct = Convert.ToSingle(reader["MaxMarkupPct"]);
						if (reader["MinMarkupAmt"] != DBNull.Value)
							oClientData.MinMarkupAmt = Convert.ToSingle(reader["MinMarkupAmt"]);
						if (reader["MaxMarkupAmt"] != DBNull.Value)
							oClientData.MaxMarkupAmt = Convert.ToSingle(reader["MaxMarkupAmt"]);

						if (reader["Tax1"] != DBNull.Value)
							oClientData.Tax1 = Convert.ToDouble(reader["Tax1"]);
						if (reader["Tax2"] != DBNull.Value)
							oClientData.Tax2 = Convert.ToDouble(reader["Tax2"]);
						if (reader["clientSecurityXML"] != DBNull.Value)
							oClientData.clientSecurityXML = (string)reader["clientSecurityXML"];
						if (reader["Comment"] != DBNull.Value)
							oClientData.Comment = (string)reader["Comment"];
						if (reader["ClientTerms"] != DBNull.Value)
							oClientData.ClientTerms = (string)reader["ClientTerms"];

						if (reader["CreditHold"] != DBNull.Value)
							oClientData.CreditHold = Convert.ToBoolean(reader["CreditHold"]);
						if (reader["PrepayStatus"] != DBNull.Value)
							oClientData.PrepayStatus = Convert.ToBoolean(reader["PrepayStatus"]);
						if (reader["NeedsAttention"] != DBNull.Value)
							oClientData.NeedsAttention = Convert.ToBoolean(reader["NeedsAttention"]);
						if (reader["UsedForTesting"] != DBNull.Value)
							oClientData.UsedForTesting = Convert.ToBoolean(reader["UsedForTesting"]);
						if (reader["AutomaticOrderHold"] != DBNull.Value)
							oClientData.AutomaticOrderHold = Convert.ToBoolean(reader["AutomaticOrderHold"]);
						if (reader["AutomaticOrderHoldDuration"] != DBNull.Value)
							oClientData.AutomaticOrderHoldDuration = (int)reader["AutomaticOrderHoldDuration"];

						if (reader["CreditLimit"] != DBNull.Value)
							oClientData.CreditLimit = Convert.ToDouble(reader["CreditLimit"]);
						if (reader["HasCreditLimit"] != DBNull.Value)
							oClientData.ClientHasCreditLimit = Convert.ToBoolean(reader["HasCreditLimit"]);

						if (reader["ProductionPriority"] != DBNull.Value)
							oClientData.ProductionPriority = Convert.ToInt32(reader["ProductionPriority"]);

						if (reader["Email"] != DBNull.Value)
							oClientData.Email = (string)reader["email"];
						if (reader["MarkupType"] != DBNull.Value)
							oClientData.MarkupType = (int)reader["MarkupType"];
						if (reader["UseShipToFax"] != DBNull.Value)
							oClientData.UseShipToFax = Convert.ToBoolean(reader["UseShipToFax"]);
						if (reader["ClientTaxCodeID"] != DBNull.Value)
							oClientData.ClientTaxCodeID = (int)reader["ClientTaxCodeID"];
						if (reader["DefaultShipAddressID"] != DBNull.Value)
							oClientData.DefaultShipAddressID = (Guid)reader["DefaultShipAddressID"];
						if (reader["CustomUpcharge"] != DBNull.Value)
							oClientData.CustomUpcharge = Convert.ToSingle(reader["CustomUpcharge"]);
						if (reader["ReleaseScreensOption"] != DBNull.Value)
							oClientData.ReleaseScreensOption = Convert.ToInt32(reader["ReleaseScreensOption"]);
						if (reader["RequireQuoteVerification"] != DBNull.Value)
							oClientData.RequireQuoteVerification = Convert.ToBoolean(reader["RequireQuoteVerification"]);
						if (reader["ContractAdjustments"] != DBNull.Value)
							oClientData.ContractAdjustments = Convert.ToBoolean(reader["ContractAdjustments"]);
						if (reader["PORequired"] != DBNull.Value)
							oClientData.PORequired = Convert.ToBoolean(reader["PORequired"]);
						if (reader["CurrencyID"] != DBNull.Value)
							oClientData.CurrencyID = Convert.ToInt32(reader["CurrencyID"]);
						if (reader["DealerClientType"] != DBNull.Value)
							oClientData.DealerClientType = Convert.ToInt32(reader["DealerClientType"]);
						if (reader["CreditCardType"] != DBNull.Value)
							oClientData.CreditCardType = Convert.ToInt32(reader["CreditCardType"]);
						// The stored card number is a byte array that is decrypted with the
						// instance's m_EncryptionKey and m_EncryptionIV; the column must unbox to
						// byte[] for the cast to succeed.
						if (reader["CreditCardNumberEnc"] != DBNull.Value)
							oClientData.CreditCardNumber = EncryptionTripleDES.DeCrypt((byte[])reader["CreditCardNumberEnc"], this.m_EncryptionKey, this.m_EncryptionIV);
						if (reader["CreditCardExpirationDate"] != DBNull.Value)
							oClientData.CreditCardExpirationDate = reader["CreditCardExpirationDate"].ToString();
						if (reader["CreditCardNameOnCard"] != DBNull.Value)
							oClientData.CreditCardNameOnCard = reader["CreditCardNameOnCard"].ToString();
						if (reader["CreditCardStreetAddress"] != DBNull.Value)
							oClientData.CreditCardStreetAddress = reader["CreditCardStreetAddress"].ToString();
						if (reader["CreditCardZipCode"] != DBNull.Value)
							oClientData.CreditCardZipCode = reader["CreditCardZipCode"].ToString();
						if (reader["UseCustomerListPriceCodes"] != DBNull.Value)
							oClientData.UseCustomerListPriceCodes = Convert.ToBoolean(reader["UseCustomerListPriceCodes"]);
						if (reader["LastPricingUpdate"] != DBNull.Value)
							oClientData.LastPricingUpdate = Convert.ToDateTime(reader["LastPricingUpdate"]);
						if (reader["QuoteClientMarkupSetupChargePct"] != DBNull.Value)
							oClientData.QuoteClientMarkupSetupCharge = Convert.ToDouble(reader["QuoteClientMarkupSetupChargePct"]);
						if (reader["SalesTerritoryID"] != DBNull.Value)
							oClientData.SalesTerritoryID = Convert.ToInt32(reader["SalesTerritoryID"]);
						if (reader["IntegrationGroup"] != DBNull.Value)
							oClientData.IntegrationGroup = Convert.ToString(reader["IntegrationGroup"]);
						// Right after this field, the preference, brand, warranty and contact
						// loaders run while this reader is still open;
						// GetClientPreferencesSerialized and GetClientContacts go through m_oRetry
						// themselves instead of using this conn.
						if (reader["DefaultSalesRep"] != DBNull.Value)
							oClientData.SalesRepID = (Guid)reader["DefaultSalesRep"];
						// Client Preferences
						oClientData.SerializedQuotingPreferences = GetClientPreferencesSerialized(ClientID);
						// Client to Brands
						oClientData.BrandIDs = GetClientsToBrands(ClientID);
						// GetClientsToWarranties
						oClientData.WarrantyIDs = GetClientsToWarranties(ClientID);
						// Client Contacts
						oClientData.ClientContacts = GetClientContacts(ClientID, true);

						if (reader["RequiresRetention"] != DBNull.Value)
							oClientData.RequiresRetention = Convert.ToBoolean(reader["RequiresRetention"]);
						if (reader["DefaultRetentionPct"] != DBNull.Value)
							oClientData.DefaultRetentionPct = Convert.ToSingle(reader["DefaultRetentionPct"]);
						if (reader["DefaultHeldItemDeliveryMethod"] != DBNull.Value)
							oClientData.DefaultHeldItemDeliveryMethod = Convert.ToInt32(reader["DefaultHeldItemDeliveryMethod"]);
						if (reader["RetentionBillDateTimespan"] != DBNull.Value)
							oClientData.RetentionBillDateTimespan = Convert.ToInt32(reader["RetentionBillDateTimespan"]);
						if (reader["InvoiceEDIAssembly"] != DBNull.Value)
							oClientData.InvoiceEDIAssembly = reader["InvoiceEDIAssembly"].ToString();
						if (reader["InvoiceEDIClass"] != DBNull.Value)
							oClientData.InvoiceEDIClass = reader["InvoiceEDIClass"].ToString();
						if (reader["InvoiceEDIPath"] != DBNull.Value)
							oClientData.InvoiceEDIPath = reader["InvoiceEDIPath"].ToString();
						if (reader["OrderAckEDIAssembly"] != DBNull.Value)
							oClientData.OrderAckEDIAssembly = reader["OrderAckEDIAssembly"].ToString();
						if (reader["OrderAckEDIClass"] != DBNull.Value)
							oClientData.OrderAckEDIClass = reader["OrderAckEDIClass"].ToString();
						if (reader["OrderAckEDIDirectory"] != DBNull.Value)
							oClientData.OrderAckEDIDirectory = reader["OrderAckEDIDirectory"].ToString();
						if (reader["OrderIntegrationAssembly"] != DBNull.Value)
							oClientData.OrderIntegrationAssembly = (string)reader["OrderIntegrationAssembly"];
						if (reader["OrderIntegrationClass"] != DBNull.Value)
							oClientData.OrderIntegrationClass = (string)reader["OrderIntegrationClass"];
						if (reader["OrderIntegrationCaption"] != DBNull.Value)
							oClientData.OrderIntegrationCaption = (string)reader["OrderIntegrationCaption"];
						if (reader["TwoStep"] != DBNull.Value)
							oClientData.TwoStep = Convert.ToBoolean(reader["TwoStep"]);

						// ParentID comes from the joined ClientsToClients.ClientID aliased in the
						// SELECT, not from the Clients table.
						if (reader["ParentID"] != DBNull.Value)
							oClientData.ParentID = (Guid)reader["ParentID"];

						// AutoInvoice and AutoSendInvoice are read without a DBNull check, so the
						// row needs a non-null value in both columns for this conversion to
						// succeed.
						oClientData.AutoInvoice = Convert.ToBoolean(reader["AutoInvoice"]);
						oClientData.AutoSendInvoice = Convert.ToBoolean(reader["AutoSendInvoice"]);

						if (reader["AllowTwoStepCompanyDiscounts"] != DBNull.Value)
							oClientData.AllowTwoStepCompanyDiscounts = (bool)reader["AllowTwoStepCompanyDiscounts"];

						// The company list is loaded by ClientID through its own call, separately
						// from this reader.
						oClientData.Company = GetCompanyList(ClientID);

						if (reader["EnableAutoGenerateSentQuoteXMLFile"] != DBNull.Value)
							oClientData.EnableAutoGenerateSentQuoteXMLFile = Convert.ToBoolean(reader["EnableAutoGenerateSentQuoteXMLFile"]);

						// Like AutoInvoice, AutoAddNewBrands is converted without a DBNull check.
						oClientData.AutoAddNewBrands = Convert.ToBoolean(reader["AutoAddNewBrands"]);
					}
					 
				}


				return oClientData;

			});

		}

		/// <summary>
		/// Loads the full QuotingPreferences, including both discount code lists, and returns only
		/// its serialized form.
		/// </summary>
		public override string GetClientPreferencesSerialized(Guid ClientID)
		{
			return GetClientPreferences(ClientID).GetSerialization();
		}

		/// <summary>
		/// Reads the GetClientPreferences procedure's first row into QuotingPreferences; the
		/// discount code lists are filled only when a row exists.
		/// </summary>
		public override QuotingPreferences GetClientPreferences(Guid ClientID)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				// When the procedure returns no row, this default QuotingPreferences is returned
				// with no discount code lists attached.
				QuotingPreferences oQuotingPrefs = new QuotingPreferences();
				using (SqlCommand command = new SqlCommand("GetClientPreferences", conn))
				{
					command.CommandType = CommandType.StoredProcedure;
					command.Parameters.AddWithValue("@ClientID", ClientID);
					using (SqlDataReader reader = command.ExecuteReader())
					{
						if (reader.Read())
						{
							if (reader["PreferencesXmlComp"] != DBNull.Value)
							{
								// PreferencesXmlComp holds compressed bytes; Zip.UnZipData turns
								// them back into the serialized text that LoadSerialization
								// parses.
								string serializedPreferences = Zip.UnZipData((byte[])reader["PreferencesXmlComp"]);
								oQuotingPrefs.ConfiguratorPreferences.LoadSerialization(serializedPreferences);

								// The translation step runs only when AppConfig is set and its
								// flag is on; a null AppConfig simply skips it.
								if (AppConfig != null &&
								    AppConfig.CheckForTranslatedPrefsGlobalChanges)
								{
									// TranslatePreferenceList returns a list that replaces the one
									// just loaded, so it must run after LoadSerialization.
									oQuotingPrefs.ConfiguratorPreferences = QuotingPreferences.TranslatePreferenceList(oQuotingPrefs.ConfiguratorPreferences, true);
								}
							}

							//Pricing stuff
							if (reader["MarginAmt"] != DBNull.Value)
								oQuotingPrefs.MarginAmt = Convert.ToSingle(reader["MarginAmt"]);
							if (reader["MarginPct"] != DBNull.Value)
								oQuotingPrefs.MarginPct = Convert.ToSingle(reader["MarginPct"]);
							if (reader["Tax1"] != DBNull.Value)
								oQuotingPrefs.Tax1 = Convert.ToDouble(reader["Tax1"]);
							if (reader["Tax2"] != DBNull.Value)
								oQuotingPrefs.Tax2 = Convert.ToDouble(reader["Tax2"]);
							if (reader["FreightAmt"] != DBNull.Value)
								oQuotingPrefs.FreightAmt = Convert.ToSingle(reader["FreightAmt"]);
							if (reader["FreightPct"] != DBNull.Value)
								oQuotingPrefs.FreightPct = Convert.ToSingle(reader["FreightPct"]);
							if (reader["FreightTaxable"] != DBNull.Value)
								oQuotingPrefs.FreightTaxable = Convert.ToBoolean(reader["FreightTaxable"]);
							if (reader["LaborAmt"] != DBNull.Value)
								oQuotingPrefs.LaborAmt = Convert.ToSingle(reader["LaborAmt"]);
							if (reader["LaborPct"] != DBNull.Value)
								oQuotingPrefs.LaborPct = Convert.ToSingle(reader["LaborPct"]);
							if (reader["LaborTaxable"] != DBNull.Value)
								oQuotingPrefs.LaborTaxable = Convert.ToBoolean(reader["LaborTaxable"]);
							if (reader["Disclaimer"] != DBNull.Value)
								oQuotingPrefs.Disclaimer = reader["Disclaimer"].ToString();
							// PricingProfileID keeps its default when the column is null.
							if (reader["PricingProfileID"] != DBNull.Value)
								oQuotingPrefs.PricingProfileID = Convert.ToInt32(reader["PricingProfileID"]);

							// The same procedure is called twice with different contexts, so the
							// discount codes and the customer list price codes come back as two
							// separate lists.
							oQuotingPrefs.DiscountCodes = GetClientDiscountCodes(ClientID, DiscountCodesContext.Discount);
							oQuotingPrefs.CustomerListPriceCodes = GetClientDiscountCodes(ClientID, DiscountCodesContext.CustomerListPrice);
						}
					}
				}
				return oQuotingPrefs;
			});
		}

		/// <summary>
		/// Returns every row of GetClientDiscountCodes for the client and context as DiscountCode
		/// items, in reader order; no rows gives an empty list.
		/// </summary>
		public override DiscountCodeList GetClientDiscountCodes(Guid ClientID, DiscountCodesContext eDiscountType)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				DiscountCodeList oDiscounts = new DiscountCodeList();
				using (SqlCommand command = new SqlCommand("GetClientDiscountCodes", conn))
				{
					command.CommandType = CommandType.StoredProcedure;
					command.Parameters.AddWithValue("@ClientID", ClientID);
					// The enum is sent as its integer value, so the procedure filters on the
					// numeric code of DiscountCodesContext.
					command.Parameters.AddWithValue("@DiscountType", (int)eDiscountType);
					using (SqlDataReader reader = command.ExecuteReader())
					{
						while (reader.Read())
						{
							var tDiscountCode = new DiscountCode();
							// DiscountCodeID is cast without a null check, so each row must carry
							// a non-null uniqueidentifier.
							tDiscountCode.ID = (Guid)reader["DiscountCodeID"];
							if (reader["Percentage"] != DBNull.Value)
								tDiscountCode.Percent = Convert.ToDouble(reader["Percentage"]);
							if (reader["Name"] != DBNull.Value)
								tDiscountCode.Name = Convert.ToString(reader["Name"]);
							// BrandID goes through ToString and int.Parse, so any column type
							// whose text is an integer works; non-integer text throws a
							// FormatException.
							if (reader["BrandID"] != DBNull.Value)
								tDiscountCode.BrandID = int.Parse(reader["BrandID"].ToString());
							if (reader["AutoGenerated"] != DBNull.Value)
								tDiscountCode.AutoGenerated = (DiscountCode.AutoGeneratedTypes)Enum.Parse(typeof(DiscountCode.AutoGeneratedTypes), reader["AutoGenerated"].ToString());
							oDiscounts.Add(tDiscountCode);
						}
					}
				}
				return oDiscounts;
			});
		}

		// Abstract method requires we do this at client level 
		private UserClientDataList GetClientList(Guid UserID, bool Manufacturer, string ClientIDs)
		{
			// A null list is treated as empty; anything longer than 8000 characters is rejected
			// before any database call.
			if (ClientIDs == null)
				ClientIDs = "";
			else if (ClientIDs.Length > 8000)
				throw new ArgumentException("Cannot retrieve client list of more than 8000 characters", "ClientIDs");

			// Runs dbo.LoadClientsForUser and maps each row to a UserClientData, reading columns
			// by ordinal as well as by name.
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				UserClientDataList oClientList = new UserClientDataList();
				using (SqlCommand command = new SqlCommand("dbo.LoadClientsForUser", conn))
				{
					command.CommandType = CommandType.StoredProcedure;
					command.CommandTimeout = CommandTimeOut;

					SqlParameter sqlClientIDParameter = new SqlParameter("@ClientIDs", ClientIDs);
					command.Parameters.Add(sqlClientIDParameter);

					SqlParameter Manufacturerparameter = new SqlParameter("@Manufacturer", Manufacturer);
					command.Parameters.Add(Manufacturerparameter);

					// UserID is passed as its string form rather than as a Guid parameter.
					SqlParameter Userparameter = new SqlParameter("@UserID", UserID.ToString());
					command.Parameters.Add(Userparameter);

					// Run SQL Statement / Execute the Command
					using (SqlDataReader reader = command.ExecuteReader())
					{
						while (reader.Read())
						{
							// The two branches read the result columns by different ordinals, so
							// the procedure's column order must match the Manufacturer flag that
							// was sent.
							UserClientData oData = new UserClientData();
							/// This If-Else  has little meaning because the only place Manufactuer is true is
							/// in the manufacturer home screen--where only Login and Client ID are being used. 
							if (Manufacturer)
							{
								// In this branch the row has no user column; UserID is the
								// caller's argument and ordinal 0 is the client ID.
								oData.UserID = UserID;
								oData.ClientID = reader.GetGuid(0);
								if (!reader.IsDBNull(1))
								{
									oData.clientName = reader.GetString(1);
								}
								// Ordinal 3, when present, is appended after " - ", so a name
								// "Acme" and value "1042" give "Acme - 1042".
								if (!reader.IsDBNull(3))
								{
									oData.clientName += " - " +reader.GetString(3);
								}
								// Manufacturer rows get a fixed, empty security element instead of
								// one read from the database.
								oData.SecurityXML = "<ZALDETIASecurity />";
							}
							else
							{
								// Here ordinals 0 to 3 are user ID, client ID, name and security
								// XML, and the name and security XML are read without null checks.
								oData.UserID = reader.GetGuid(0);
								oData.ClientID = reader.GetGuid(1);
								oData.clientName = reader.GetString(2);
								if (reader["ClientNumber"] != DBNull.Value)
								{
									oData.clientName += " - " + (string) reader["ClientNumber"];
								}
								oData.SecurityXML = reader.GetString(3);
							}

							if (reader["NeedsAttention"] != DBNull.Value)
							{
								oData.NeedsAttention = Convert.ToBoolean(reader["NeedsAttention"]);
							}
							else
							{
								oData.NeedsAttention = false;
							}

							// Only a Status of exactly 1 marks the client inactive; 0, 2 or a null
							// Status all leave IsInactive false.
							if (reader["Status"] != DBNull.Value)
							{
								oData.IsInactive = Convert.ToInt32(reader["Status"]) == 1;
							}
							else
							{
								oData.IsInactive = false;
							}

							oClientList.Add(oData);
						}
					}
				}

				return oClientList;
			});
		}

		/// <summary>
		/// Used by the 3rd Party API method. 
		/// </summary>
		public override UserClientDataList GetClientListForUserFromClientIDs(Guid UserID, bool Manufacturer, List<Guid> clientIDs)
		{
			// Each GUID is written followed by a comma, so two IDs produce "id1,id2,", with a
			// trailing comma.
			bool status = false;
			StringBuilder sb = new StringBuilder();
			foreach (var item in clientIDs)
			{
				status = true;
				sb.Append(item.ToString());
				sb.Append(",");
			}

			// An empty ID list returns an empty result without touching the database.
			if (status == false)
				return new UserClientDataList();

			// Each GUID adds 37 characters, so up to 216 IDs (7992 characters) fit, and 217 IDs
			// (8029) make GetClientList throw ArgumentException.
			return this.GetClientList(UserID, Manufacturer, sb.ToString());
		}

		/// <summary>
		/// Passing an empty string sends no client ID filter to LoadClientsForUser.
		/// </summary>
		public override UserClientDataList GetClientListForUser(Guid UserID, bool Manufacturer)
		{
			return GetClientList(UserID, Manufacturer, "");
		}
		#endregion

		#region Private methods
		/// <summary>
		/// Public entry point that gets a connection from m_oRetry and passes no transaction to the
		/// overload below.
		/// </summary>
		public ClientContactList GetClientContacts(Guid gClientID, bool bForClient)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				return GetClientContacts(gClientID, bForClient, conn, null);
			});
		}

		/// <summary>
		/// Takes an existing connection and an optional transaction so the query can run inside a
		/// caller's transaction; when trans is null it runs outside any transaction.
		/// </summary>
		private ClientContactList GetClientContacts(Guid gClientID, bool bForClient, SqlConnection conn, SqlTransaction trans)
		{

			string strSql;
			ClientContactList oClientContactList = new ClientContactList();

			strSql = "SELECT ClientContacts.* FROM ClientContacts ";
			// The flag picks the link table: true matches contacts linked to a client, false
			// matches contacts linked to a shipping address, and @ClientID then holds a
			// ClientShippingAddressID.
			if (bForClient == true)
			{
				strSql += "JOIN ClientsToClientContacts ON ClientsToClientContacts.ClientContactID = ClientContacts.ClientContactID ";
				strSql += "WHERE ClientsToClientContacts.ClientID = @ClientID";
			}
			else
			{
				strSql += "JOIN ClientShippingAddressesToClientContacts ON ClientShippingAddressesToClientContacts.ClientContactID = ClientContacts.ClientContactID ";
				strSql += "WHERE ClientShippingAddressesToClientContacts.ClientShippingAddressID = @ClientID";
			}

			// create a command with sql text and timeout
			using (SqlCommand command = new SqlCommand(strSql, conn, trans))
			{
				command.CommandType = System.Data.CommandType.Text;

				// add parameters to the statement
				command.Parameters.AddWithValue("@ClientID", gClientID);

				// Run SQL Statement / Execute the Command
				using (SqlDataReader reader = command.ExecuteReader())
				{
					while (reader.Read())
					{
						ClientContact oClientContact = new ClientContact();

						// Name, Role, FaxNumber, PhoneNumber, EmailAddress and
						// SendOrderAckToThisFax are cast directly, so a DBNull in any of them
						// throws InvalidCastException for the whole list.
						oClientContact.ClientContactID = (int) reader["ClientContactID"];
						oClientContact.Name = (string)reader["Name"];
						oClientContact.Role = (string)reader["Role"];
						oClientContact.Fax = (string)reader["FaxNumber"];
						oClientContact.Phone = (string)reader["PhoneNumber"];


						// MobilePhoneNumber is the one nullable contact column handled here, and
						// it falls back to an empty string rather than null.
						if (reader["MobilePhoneNumber"] != DBNull.Value)
						{
							oClientContact.MobilePhone = (string)reader["MobilePhoneNumber"];
						}
						else
						{
							oClientContact.MobilePhone = string.Empty;
						}

						oClientContact.Email = (string)reader["EmailAddress"];
						oClientContact.SendOrderAckToThisFax = (Boolean)reader["SendOrderAckToThisFax"];


						oClientContactList.Add(oClientContact);
					}
				}
			}

			return oClientContactList;
		}
		#endregion
	}
}
