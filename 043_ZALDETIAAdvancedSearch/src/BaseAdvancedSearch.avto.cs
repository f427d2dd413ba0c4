/*
 * Builds the quote advanced-search support for BaseAdvancedSearch. It assembles the result columns
 * in m_oResult, shaped by m_oAppConfig. It also fetches the client and user lists for m_gUserID
 * and runs one of two search paths. The local path takes one XmlReader per quote from
 * m_oDataAccess and copies each reader's elements into local values. It passes those values to
 * DoFilter, and for every quote that passes it loads the quote and converts it to a result row.
 * The remote path sends m_oSearch to m_oRemoteDataAccess, deserializes a binary SearchResult and
 * shows a message box for error codes.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.CommonLibrary;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using ZALDETIA.CommonLibrary.NameValue;

using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationConfiguration;
using WeltaRia.WebCommon;
using System.Data.SqlClient;

namespace ZALDETIA.AdvancedSearch
{
	public partial class BaseAdvancedSearch : WeltaRia.IAdvancedSearch
	{
		#region Private methods

		/// <summary>
		/// Shorthand overload that passes false, so the second address column is fieldPrefix +
		/// "Address1".
		/// </summary>
		private List<Field> AddAddressSearchFields(string addressTable, string fieldPrefix)
		{
			return this.AddAddressSearchFields(addressTable, fieldPrefix, false);
		}

		/// <summary>
		/// Returns nine Field descriptors for one address table: name, address line, Address2,
		/// PostalCode, City, State, Phone, Mobile and Email. Each column name is fieldPrefix
		/// followed by the suffix, so the prefix "Bill" gives "BillName", "BillAddress1" and so on.
		/// The one variable is reassigned each time, but every Add stores a new Field instance.
		/// </summary>
		private List<Field> AddAddressSearchFields(string addressTable, string fieldPrefix, bool useAddressforAddress1)
		{
			List<Field> fields = new List<Field>();
			Field field;

			field = new Field(String.Empty, fieldPrefix + "Name", addressTable, String.Empty, true, false, false);
			fields.Add(field);

			// Picks one of the two column names for the second entry; the list never holds both
			// "Address" and "Address1".
			if (useAddressforAddress1)
			{
				field = new Field(String.Empty, fieldPrefix + "Address", addressTable, String.Empty, true, false, false);
			}
			else
			{
				field = new Field(String.Empty, fieldPrefix + "Address1", addressTable, String.Empty, true, false, false);
			}

			fields.Add(field);

			field = new Field(String.Empty, fieldPrefix + "Address2", addressTable, String.Empty, true, false, false);
			fields.Add(field);

			field = new Field(String.Empty, fieldPrefix + "PostalCode", addressTable, String.Empty, true, false, false);
			fields.Add(field);

			field = new Field(String.Empty, fieldPrefix + "City", addressTable, String.Empty, true, false, false);
			fields.Add(field);

			field = new Field(String.Empty, fieldPrefix + "State", addressTable, String.Empty, true, false, false);
			fields.Add(field);

			field = new Field(String.Empty, fieldPrefix + "Phone", addressTable, String.Empty, true, false, false);
			fields.Add(field);

			field = new Field(String.Empty, fieldPrefix + "Mobile", addressTable, String.Empty, true, false, false);
			fields.Add(field);

			field = new Field(String.Empty, fieldPrefix + "Email", addressTable, String.Empty, true, false, false);
			fields.Add(field);

			return fields;
		}

		/// <summary>
		/// Fills m_oResult with the columns the search form offers. Most optional columns need
		/// m_oAppConfig to be non-null. With a null config, only 13 columns are added: QuoteNumber
		/// (non-dealer label), ProjectName, QuoteName, ClientIntegrationID, QuoteAddress,
		/// CreationDate, LastServerUpdate, ClientName, UserName, Field4, OrderDate, ShipDate and
		/// ChildType. The list is sorted once at the end, so the order of the Add calls here does
		/// not fix the display order.
		/// </summary>
		private void InitializeResultObject()
		{
			// Dealer and non-dealer systems get the same QuoteNumber column; only the resource
			// label differs.
			if (m_oAppConfig != null && m_oAppConfig.DealerSystem)
			{
				m_oResult.Add(new Field(BaseAdvancedSearchResources.Strings.DealerQuoteNumber, "QuoteNumber", "Quotes", "", false, true, true));
			}
			else
			{
				m_oResult.Add(new Field(BaseAdvancedSearchResources.Strings.QuoteNumber, "QuoteNumber", "Quotes", "", false, true, true));
			}


			if (m_oAppConfig != null && m_oAppConfig.ShowIntegrationIDOnSearchForm)
			{
				m_oResult.Add(new Field(m_oAppConfig.QuoteIntegrationIDSearchName, "IntegrationID", "Quotes", "", false, true, true));
			}

            if (m_oAppConfig != null && m_oAppConfig.ShowIntegrationID2OnSearchForm)
            {
                m_oResult.Add(new Field(m_oAppConfig.QuoteIntegrationID2SearchName, "IntegrationID2", "Quotes", "", false, true, true));
            }

            // The PO number column is added only for non-dealer systems, and its label comes from
            // configuration rather than resources.
            if (m_oAppConfig != null && !m_oAppConfig.DealerSystem)
			{
				m_oResult.Add(new Field(m_oAppConfig.QuotePONumberSearchName, "PONumber", "Quotes", "", false, true, true));
			}

			// DealerPONumber is added for every setting value other than Editable, including any
			// read-only or hidden state.
			if (m_oAppConfig != null && m_oAppConfig.ShowPONumberFieldInQuoteSoldToTab != ControlStateEnum.Editable)
			{
				m_oResult.Add(new Field(BaseAdvancedSearchResources.Strings.DealerPONumber, "DealerPONumber", "Quotes", "", false, true, true));
			}

			if (m_oAppConfig != null && m_oAppConfig.ShowQuoteStatusTab == true)
			{
				m_oResult.Add(new Field(BaseAdvancedSearchResources.Strings.Status, "Status", "Quotes", "", false, true, true));
			}

			if (m_oAppConfig != null && m_oAppConfig.ShowCustomQuoteStatusTab == true)
			{
				m_oResult.Add(new Field(m_oAppConfig.CustomQuoteStatusName, "CustomQuoteStatus", "Quotes", "", false, true, true));
			}

			m_oResult.Add(new Field(BaseAdvancedSearchResources.Strings.ProjectName, "ProjectName", "Quotes", "", false, true, true));
			m_oResult.Add(new Field(BaseAdvancedSearchResources.Strings.QuoteName, "QuoteName", "Quotes", "", false, true, true));

			m_oResult.Add(new Field(BaseAdvancedSearchResources.Strings.ClientIntegrationID, "ClientIntegrationID", "Clients", "", false, true, false));

			if (m_oAppConfig != null && m_oAppConfig.ShowClientIntegrationID2FieldInAdvancedSearch)
			{
				// Uses its own column name, with a label distinct from the first client
				// integration ID.
				m_oResult.Add(new Field(BaseAdvancedSearchResources.Strings.ClientIntegrationID2, "ClientIntegrationID2", "Clients", "", false, true, false));
			}

			m_oResult.Add(new Field(BaseAdvancedSearchResources.Strings.QuoteAddress, "QuoteAddress", "Quotes", "", false, true, true));

			Field field;
			// All QuoteShippingAddress columns depend on three checks: a config is present, it has
			// a header configuration, and SwitchToLatestDBSchemaVersion is set. If any check
			// fails, none of the shipping columns are added.
			if (m_oAppConfig != null && m_oAppConfig.baseQuoteHeaderConfiguration != null && m_oAppConfig.SwitchToLatestDBSchemaVersion)
			{
				m_oResult.Add(new Field(BaseAdvancedSearchResources.Strings.QuoteShippingAddress, "Address1", "QuoteShippingAddress", "", false, true, true));

				/// QuoteLot filed will be used instead of Lot from QuoteShippingInfo object since this value will
				/// be automatically updated whenever Lot gets updated. It is very well possible that QuoteShippingInfo
				/// object may not be available to have shipping address information present
				///
				if (m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey("ShippingLot") == true)
				{
					m_oResult.Add(new Field(BaseAdvancedSearchResources.Strings.QuoteShippingLot, "QuoteLot", "QuoteShippingAddress", "", false, true, true));
				}

				// Each shipping custom field needs both its key present and a non-null entry. The
				// label is the entry's Name, or the matching resource string when Name is null or
				// "". The column names stay QSACustomField1 to QSACustomField3 whatever the label.
				string fieldName = String.Empty;
				BaseQuoteHeaderField baseQuoteHeaderField;
				if (m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey("ShippingCustomField1") == true)
				{
					baseQuoteHeaderField = m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues["ShippingCustomField1"];
					if (baseQuoteHeaderField != null)
					{
						fieldName = !String.IsNullOrEmpty(baseQuoteHeaderField.Name) ? baseQuoteHeaderField.Name : BaseAdvancedSearchResources.Strings.QuoteShippingCustomField1;
						m_oResult.Add(new Field(fieldName, "QSACustomField1", "QuoteShippingAddress", String.Empty, false, true, true));
					}
				}

				if (m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey("ShippingCustomField2") == true)
				{
					baseQuoteHeaderField = m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues["ShippingCustomField2"];
					if (baseQuoteHeaderField != null)
					{
						fieldName = !String.IsNullOrEmpty(baseQuoteHeaderField.Name) ? baseQuoteHeaderField.Name : BaseAdvancedSearchResources.Strings.QuoteShippingCustomField2;
						m_oResult.Add(new Field(fieldName, "QSACustomField2", "QuoteShippingAddress", String.Empty, false, true, true));
					}
				}

				if (m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey("ShippingCustomField3") == true)
				{
					baseQuoteHeaderField = m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues["ShippingCustomField3"];
					if (baseQuoteHeaderField != null)
					{
						fieldName = !String.IsNullOrEmpty(baseQuoteHeaderField.Name) ? baseQuoteHeaderField.Name : BaseAdvancedSearchResources.Strings.QuoteShippingCustomField3;
						m_oResult.Add(new Field(fieldName, "QSACustomField3", "QuoteShippingAddress", String.Empty, false, true, true));
					}
				}
			}

			// Only these two date columns are marked IsDate; every other column keeps the default
			// of the Field constructor.
			field = new Field(BaseAdvancedSearchResources.Strings.CreationDate, "CreationDate", "Quotes", "", false, true, true);
			field.IsDate = true;
			m_oResult.Add(field);

			field = new Field(BaseAdvancedSearchResources.Strings.LastModifiedDate, "LastServerUpdate", "Quotes", "", false, true, true);
			field.IsDate = true;
			m_oResult.Add(field);

			// Lot, Block and Model use literal English labels, not resource strings. Their columns
			// are the Quotes table's own Lot, Block and Model, separate from the shipping lot
			// above.
			if (m_oAppConfig != null && m_oAppConfig.ShowLotSearchForm)
			{
				m_oResult.Add(new Field("Lot / Unit", "Lot", "Quotes", "", false, true, true));
			}

			if (m_oAppConfig != null && m_oAppConfig.ShowBlockSearchForm)
			{
				m_oResult.Add(new Field("Block / Building", "Block", "Quotes", "", false, true, true));
			}

			if (m_oAppConfig != null && m_oAppConfig.ShowModelSearchForm)
			{
				m_oResult.Add(new Field("Model", "Model", "Quotes", "", false, true, true));
			}

			// The client and contact labels come from m_sClientDisplayName and
			// m_sContactDisplayName, so their text is set wherever those fields are assigned.
			m_oResult.Add(new Field(m_sClientDisplayName, "ClientName", "Clients", "", false, true, false));
			m_oResult.Add(new Field(BaseAdvancedSearchResources.Strings.UserName, "UserName", "Users", "", false, true, false));

			m_oResult.Add(new Field("JDE Sales Order Number", "Field4", "Quotes", "", false, false, true));
			m_oResult.Add(new Field(BaseAdvancedSearchResources.Strings.OrderDate, "OrderDate", "Quotes", "", false, false, true));
			m_oResult.Add(new Field(BaseAdvancedSearchResources.Strings.ShipDate, "ShipDate", "Quotes", "", false, false, true));

			// Contact name and the dealer vendor column exclude each other, but only when a config
			// exists; with a null config neither is added.
			if (m_oAppConfig != null && !m_oAppConfig.DealerSystem)
			{
				m_oResult.Add(new Field(m_sContactDisplayName, "ContactName", "Quotes", "", false, true, true));
			}

			if (m_oAppConfig != null && m_oAppConfig.DealerSystem)
			{
				m_oResult.Add(new Field(BaseAdvancedSearchResources.Strings.Vendors, "VendorQuotes", "DealerVendorQuotes", "", false, true, false));
			}

			m_oResult.Add(new Field(BaseAdvancedSearchResources.Strings.QuoteType, "ChildType", "Quotes", String.Empty, true, true, true));

			// The label rewrite below runs after sorting and changes the Field objects in place,
			// so it does not move them in the list.
			m_oResult.SortFields();

			// replacing Quote in display text with dealers configured particular quote type names
			foreach (Field f in m_oResult.FieldsList)
			{
				// The guard checks m_AppObject, and the replacement name is read from
				// m_AppObject.AppConfig, not from m_oAppConfig. String.Replace is case-sensitive
				// and replaces every match: with "Estimate" configured, "Quote Name" becomes
				// "Estimate Name", but a lowercase "quote" is left as it is. Config-supplied
				// labels that contain "Quote" are rewritten too.
				if (f.DisplayText != null && m_AppObject != null)
				{
					f.DisplayText = f.DisplayText.Replace("Quote", m_AppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
				}
			}
		}
		private void GetAssociatedClients()
		{
			// With no config the flag stays true. With a config it is true only when either
			// client-ID display setting is on, and the value is passed as the third argument to
			// GetClientsForUser.
			bool bControlsInfoPresent = true;

			if (m_oAppConfig != null)
			{
				bControlsInfoPresent = m_oAppConfig.AddClientIDToClientNameInSearch || m_oAppConfig.PrependClientIDToClientNameInSearch;
			}

			m_alClients = m_oDataAccess.GetClientsForUser(m_gUserID, m_bManufacturer, bControlsInfoPresent);
		}
		
		/// <summary>
		/// Manufacturers always use local data access. Other users go through the web service when
		/// it is enabled, which hands back a fresh list.
		/// </summary>
		private void GetAssociatedUsers()
		{
			if(m_bManufacturer)
			{	
				m_alUsers = m_oDataAccess.GetUsersCorrespondingTo(m_gUserID,m_bManufacturer);
			}
			else
			{
				if(m_bWebServiceEnable)
				{
					UserDataMgtList users= new UserDataMgtList();

					// The list created above is replaced by whatever the service assigns to the
					// out argument, and that is what m_alUsers receives.
					m_oRemoteDataAccess.GetUsersCorrespondingTo(this.m_gUserID, m_bManufacturer,out users);

					m_alUsers = users;
				}
				else
				{
					m_alUsers = m_oDataAccess.GetUsersCorrespondingTo(m_gUserID,m_bManufacturer);
				}
			}	
		}	
				
		/// <summary>
		/// Local search path. It asks for every quote reader (the argument is null) and filters
		/// them in FilterXmlQuotes. ComputeResult then turns the surviving rows into the returned
		/// SearchResult.
		/// </summary>
		private SearchResult DoAccessSearch()
		{
			SearchResult oSearchResult = new SearchResult();
				
			ArrayList alXmlQuotes =  m_oDataAccess.SearchForQuoteXMLReaders(null);

			QuoteSearchResultList oQuoteSearchResultList = FilterXmlQuotes(alXmlQuotes); 

			return ComputeResult(oQuoteSearchResultList);
		}

		/// <summary>
		/// Remote search path. The service fills resultBytes (an out argument). A null or empty array is
		/// treated as an error, so the caller always receives a SearchResult, possibly with no
		/// rows.
		/// </summary>
		private SearchResult DoSQLWebServiceSearch()
		{
			SearchResult oSearchResult = new SearchResult();

			byte[] resultBytes = new byte[0];

			// Advanced search binary
			m_oRemoteDataAccess.DoAdvanceSearchBinary2(this.m_oSearch, this.m_gUserID, m_bSearchArchive, out resultBytes, this.SearchContext);

			// LoadBinarySerialization can also set ErrorCode from the payload, so a non-empty
			// response can still lead to an error message below.
			if (resultBytes != null && resultBytes.Length > 0)
				oSearchResult.LoadBinarySerialization(resultBytes);
			else
				oSearchResult.ErrorCode = SearchResultErrorCode.UnknownError;

			// Only UnknownError and TooManyResults show a message box; any other code returns
			// quietly. The SearchResult is returned in every case, so callers must check ErrorCode
			// themselves.
			switch (oSearchResult.ErrorCode)
			{
				case SearchResultErrorCode.UnknownError:

					MessageBox.Show(BaseAdvancedSearchResources.Strings.AnErrorOccuredDuringYourSearchPleaseTryAgain, BaseAdvancedSearchResources.Strings.SearchError);
					break;

				case SearchResultErrorCode.TooManyResults:

					MessageBox.Show(BaseAdvancedSearchResources.Strings.ThisSearchReturnedTooManyResultsPleaseNarrowYourSearchCriteriaAndTryAgain, BaseAdvancedSearchResources.Strings.TooManyResults);
					break;

			}

			return oSearchResult;
		}

		/// <summary>
		/// Parses each quote reader into local values and keeps the quotes that DoFilter accepts. A
		/// null list gives an empty result, and null entries are skipped. Every non-null entry must
		/// be an XmlReader, because the direct cast throws for any other type. All per-quote values
		/// are reset at the top of each pass, so nothing carries over from one quote to the next.
		/// </summary>
		private QuoteSearchResultList FilterXmlQuotes(ArrayList alXmlQuotes)
		{
			QuoteSearchResultList oQuoteSearchResultList = new QuoteSearchResultList();

			if (alXmlQuotes != null)
			{
				for (int iCount = 0; iCount < alXmlQuotes.Count; iCount++)
				{
					if (alXmlQuotes[iCount] != null)
					{
						XmlReader r = (XmlReader)alXmlQuotes[iCount] ;

						// Most elements keep their data in an attribute named "Value", not in
						// element text.
						string sAttributeName = "Value";

						Guid gId = Guid.Empty;
						Guid gClientId = Guid.Empty;

						string sPONumber = "";
						string sDealerPONumber = "";
						string sIntegrationID = "";
						string sIntegrationID2 = "";
						string sQuoteNumber = "";
						CustomQuoteStatus customQuoteStatus = CustomQuoteStatus.NoStatus;
						string sSalesRepCode = "";
						int iStatus = 0;
						int iManufacturingStatus = 0;
						int iWorkFlowQueueStatus = 0;

						string sContactName = "";
						Guid gContactId = Guid.Empty;
						string sClientIntegrationId = "";
						string sClientIntegrationId2 = "";
						string sLot = "";
						string sBlock = "";
						string sModel = "";
						string sQuoteAddressName = "";
						string sQuoteAddress = "";
						string sCreationDate = "";
						string sLastUpdated = "";
						string sTeamMember = "";
						string sProjectName = "";
						Guid gUserId = Guid.Empty;
						string sQuoteName = "";

						string sQuoteShippingAddress = "";
						string sQuoteShippingLot = "";
						string sQuoteShippingCustomField1 = "";
						string sQuoteShippingCustomField2 = "";
						string sQuoteShippingCustomField3 = "";
						//Added new properties to the Advanced Search object
						string sChildType = "";
						string sJDEOrderNumber = "";
						string sOrderDate = "";
						string sShipDate = "";
						string sProjectNumber = "";
						string sSiteMeasurementDate = "";
						string sFollowUpDate = "";
						string sYearBuild = "";
						string sTabletQuoteType = "";

						QuoteShippingInfo oQuoteShippingInfo = new QuoteShippingInfo();
						QuoteBillingInfo oQuoteBillingInfo = new QuoteBillingInfo();

						DealerVendorQuoteList oQuoteVendorList = new DealerVendorQuoteList();

						ClientsStruct oClientsStruct = new ClientsStruct();

						// Filled from the "childtype" element and passed as the last argument to
						// DoFilter; sChildType comes from a different element.
						int iLoadCount = 0;

						// Reads the whole reader forward and dispatches only element nodes.
						// Element names are lowercased, so matching ignores case, and unknown
						// names are skipped. If an element occurs more than once, the last value
						// wins.
						while (r.Read())
						{
							if (r.NodeType == XmlNodeType.Element)
							{

								switch (r.Name.ToLower())
								{
									case "id":
										// If the Value attribute is missing, MoveToAttribute
										// leaves the reader on the element, whose Value is an
										// empty string. new Guid then throws a FormatException,
										// which this method does not catch.
										r.MoveToAttribute(sAttributeName);
										gId = new Guid(r.Value);
										break;

									case "clientid":
										r.MoveToAttribute(sAttributeName);
										gClientId = new Guid(r.Value);
										break;

									case "ponumber":
										r.MoveToAttribute(sAttributeName);
										sPONumber = r.Value;
										break;

									case "dealerponumber":
										r.MoveToAttribute(sAttributeName);
										sDealerPONumber = r.Value;
										break;

									case "integrationid":
										r.MoveToAttribute(sAttributeName);
										sIntegrationID = r.Value;
										break;

									case "integrationid2":
										r.MoveToAttribute(sAttributeName);
										sIntegrationID2 = r.Value;
										break;
									// Enum.IsDefined with a string matches enum member names
									// exactly and case-sensitively. A numeric string such as "2",
									// or a name in different case, therefore falls back to
									// NoStatus instead of throwing.
									case "customquotestatus":
										r.MoveToAttribute(sAttributeName);
										if (String.IsNullOrEmpty(r.Value) == false && 
											Enum.IsDefined(typeof(CustomQuoteStatus), r.Value) == true)
										{
											customQuoteStatus = (CustomQuoteStatus)Enum.Parse(typeof(CustomQuoteStatus), r.Value);
										}
										else
										{
											customQuoteStatus = CustomQuoteStatus.NoStatus;
										}
										break;

									case "quotenumber":
										r.MoveToAttribute(sAttributeName);
										sQuoteNumber = r.Value;
										break;

									case "salesrepcode":
										r.MoveToAttribute(sAttributeName);
										sSalesRepCode = r.Value;
										break;

									case "contactname":
										r.MoveToAttribute(sAttributeName);
										sContactName = r.Value;
										break;

									case "contactid":
										r.MoveToAttribute(sAttributeName);
										gContactId = new Guid(r.Value);
										break;

									case "clientintegrationid":
										r.MoveToAttribute(sAttributeName);
										sClientIntegrationId = r.Value;
										break;

									case "clientintegrationid2":
										// ClientIntegrationID2 is read only when that search
										// column is enabled; otherwise its value stays "" for
										// DoFilter.
										if (m_oAppConfig != null && m_oAppConfig.ShowClientIntegrationID2FieldInAdvancedSearch)
										{
											r.MoveToAttribute(sAttributeName);
											sClientIntegrationId2 = r.Value;
										}
										break;

									case "lot":
										r.MoveToAttribute(sAttributeName);
										sLot = r.Value;
										break;

									case "block":
										r.MoveToAttribute(sAttributeName);
										sBlock = r.Value;
										break;

									case "model":
										r.MoveToAttribute(sAttributeName);
										sModel = r.Value;
										break;

									case "quoteaddress":
										r.MoveToAttribute(sAttributeName);
										sQuoteAddress = r.Value;
										break;

									case "creationdate":
										r.MoveToAttribute(sAttributeName);
										sCreationDate = r.Value;
										break;

									case "quoteaddressname":
										r.MoveToAttribute(sAttributeName);
										sQuoteAddressName = r.Value;
										break;

									case "lastupdated":
										r.MoveToAttribute(sAttributeName);
										sLastUpdated = r.Value;
										break;

									case "teammember":
										r.MoveToAttribute(sAttributeName);
										sTeamMember = r.Value;
										break;

									case "status":
										r.MoveToAttribute(sAttributeName);
										// int.Parse throws on a missing or non-numeric value,
										// unlike workflowqueuestatus below, where TryParse quietly
										// yields 0.
										iStatus = int.Parse(r.Value);
										break;

									case "manufacturingstatus":
										r.MoveToAttribute(sAttributeName);
										iManufacturingStatus = int.Parse(r.Value);
										break;

									case "workflowqueuestatus":
										r.MoveToAttribute(sAttributeName);
										int.TryParse(r.Value, out iWorkFlowQueueStatus);
										break;

									case "childtype":
										r.MoveToAttribute(sAttributeName);

										// childtype must be an integer string, or Int32.Parse
										// throws.
										iLoadCount = Int32.Parse(r.Value);

										break;

									case "projectname":
										r.MoveToAttribute(sAttributeName);
										sProjectName = r.Value;	
										break;

									case "userid":
										r.MoveToAttribute(sAttributeName);
										gUserId = new Guid(r.Value);
										break;

									case "quotename":
										r.MoveToAttribute(sAttributeName);
										sQuoteName = r.Value;
										break;

									case "vendorquote":

										// Each vendorquote element adds one entry, read from four
										// named attributes instead of "Value". A missing or
										// malformed vendorid, quoteid or lineitemcount makes the
										// parse or Guid constructor throw.
										DealerVendorQuote oDealerVendorQuote = new DealerVendorQuote();

										r.MoveToAttribute("vendorid");
										oDealerVendorQuote.VendorID = int.Parse(r.Value);
										r.MoveToAttribute("quotenumber");
										oDealerVendorQuote.QuoteNumber = r.Value;
										r.MoveToAttribute("quoteid");
										oDealerVendorQuote.QuoteID = new Guid(r.Value);
										r.MoveToAttribute("lineitemcount");
										oDealerVendorQuote.LineItemCount = int.Parse(r.Value);

										oQuoteVendorList.Add(oDealerVendorQuote);

										break;

									case "qsalot":
										r.MoveToAttribute(sAttributeName);
										oQuoteShippingInfo.Lot = r.Value;
										break;

									case "qsaaddress":
										r.MoveToAttribute(sAttributeName);
										oQuoteShippingInfo.Address1 = r.Value;
										break;

									case "qsaname":
										r.MoveToAttribute(sAttributeName);
										oQuoteShippingInfo.Name = r.Value;
										break;

									case "qsaaddress2":
										r.MoveToAttribute(sAttributeName);
										oQuoteShippingInfo.Address2 = r.Value;
										break;

									case "qsaaddress3":
										r.MoveToAttribute(sAttributeName);
										oQuoteShippingInfo.Address3 = r.Value;
										break;

									case "qsacity":
										r.MoveToAttribute(sAttributeName);
										oQuoteShippingInfo.City = r.Value;
										break;

									case "qsacounty":
										r.MoveToAttribute(sAttributeName);
										oQuoteShippingInfo.County = r.Value;
										break;

									case "qsastate":
										r.MoveToAttribute(sAttributeName);
										oQuoteShippingInfo.State = r.Value;
										break;

									case "qsapostalcode":
										r.MoveToAttribute(sAttributeName);
										oQuoteShippingInfo.PostalCode = r.Value;
										break;

									case "qsacountry":
										r.MoveToAttribute(sAttributeName);
										oQuoteShippingInfo.Country = r.Value;
										break;

									case "qsafax":
										r.MoveToAttribute(sAttributeName);
										oQuoteShippingInfo.Fax = r.Value;
										break;

									case "qsaphone":
										r.MoveToAttribute(sAttributeName);
										oQuoteShippingInfo.Phone = r.Value;
										break;

									case "qsamobilephone":
										r.MoveToAttribute(sAttributeName);
										oQuoteShippingInfo.MobilePhone = r.Value;
										break;

									case "qsaemail":
										r.MoveToAttribute(sAttributeName);
										oQuoteShippingInfo.Email = r.Value;
										break;

									case "qsacustomfield1":
										r.MoveToAttribute(sAttributeName);
										oQuoteShippingInfo.CustomField1 = r.Value;
										break;

									case "qsacustomfield2":
										r.MoveToAttribute(sAttributeName);
										oQuoteShippingInfo.CustomField2 = r.Value;
										break;

									case "qsacustomfield3":
										r.MoveToAttribute(sAttributeName);
										oQuoteShippingInfo.CustomField3 = r.Value;
										break;

									case "qbaname":
										r.MoveToAttribute(sAttributeName);
										oQuoteBillingInfo.Name = r.Value;
										break;

									case "qbaaddress1":
										r.MoveToAttribute(sAttributeName);
										oQuoteBillingInfo.Address1 = r.Value;
										break;

									case "qbaaddress2":
										r.MoveToAttribute(sAttributeName);
										oQuoteBillingInfo.Address2 = r.Value;
										break;

									case "qbaaddress3":
										r.MoveToAttribute(sAttributeName);
										oQuoteBillingInfo.Address3 = r.Value;
										break;

									case "qbacity":
										r.MoveToAttribute(sAttributeName);
										oQuoteBillingInfo.City = r.Value;
										break;

									case "qbacounty":
										r.MoveToAttribute(sAttributeName);
										oQuoteBillingInfo.County = r.Value;
										break;

									case "qbastate":
										r.MoveToAttribute(sAttributeName);
										oQuoteBillingInfo.State = r.Value;
										break;

									case "qbapostalcode":
										r.MoveToAttribute(sAttributeName);
										oQuoteBillingInfo.PostalCode = r.Value;
										break;

									case "qbacountry":
										r.MoveToAttribute(sAttributeName);
										oQuoteBillingInfo.Country = r.Value;
										break;

									case "qbafax":
										r.MoveToAttribute(sAttributeName);
										oQuoteBillingInfo.Fax = r.Value;
										break;

									case "qbaphone":
										r.MoveToAttribute(sAttributeName);
										oQuoteBillingInfo.Phone = r.Value;
										break;

									case "qbamobilephone":
										r.MoveToAttribute(sAttributeName);
										oQuoteBillingInfo.MobilePhone = r.Value;
										break;

									case "qbaemail":
										r.MoveToAttribute(sAttributeName);
										oQuoteBillingInfo.Email = r.Value;
										break;

									case "qbacustomfield1":
										r.MoveToAttribute(sAttributeName);
										oQuoteBillingInfo.CustomField1 = r.Value;
										break;

									case "qbacustomfield2":
										r.MoveToAttribute(sAttributeName);
										oQuoteBillingInfo.CustomField2 = r.Value;
										break;

									case "qbacustomfield3":
										r.MoveToAttribute(sAttributeName);
										oQuoteBillingInfo.CustomField3 = r.Value;
										break;

									case "customorderverificationfields":
										// MoveToContent keeps the reader on this element, and Read
										// steps to the very next node. JDEOrderNumber is set only
										// if that node is an incidentnumber element; a whitespace
										// or text node in between leaves it "". The consumed child
										// is not dispatched again by the outer switch.
										r.MoveToContent();
										r.Read();
										if (r.Name.ToLower() == "incidentnumber")
										{
											r.MoveToAttribute(sAttributeName);
											sJDEOrderNumber = r.Value;
										}
										break;

									case "tabletquotetype":
										r.MoveToAttribute(sAttributeName);
										sTabletQuoteType = r.Value;
										break;
									case "opportunity":
										// Same one-step look-ahead. Because the inner id element
										// is consumed here, it never reaches the "id" case and
										// cannot overwrite gId; its value becomes sProjectNumber.
										r.MoveToContent();
										r.Read();
										if (r.Name.ToLower() == "id")
										{
											r.MoveToAttribute(sAttributeName);
											sProjectNumber = r.Value;
										}
										break;
									// The value passed to DoFilter as the child type comes from
									// wbcproductcategory.
									case "wbcproductcategory": 
										r.MoveToAttribute(sAttributeName);
										sChildType = r.Value;
										break;
									// The two values passed to DoFilter as order date and ship
									// date are taken from integrationnotes and
									// integrationspecialconsiderations.
									case "integrationnotes":
										r.MoveToAttribute(sAttributeName);
										sOrderDate = r.Value;
										break;
									case "integrationspecialconsiderations":
										r.MoveToAttribute(sAttributeName);
										sShipDate = r.Value;
										break;
									case "sitemeasurementdate":
										r.MoveToAttribute(sAttributeName);
										sSiteMeasurementDate = r.Value;
										break;
									case "followupdate":
										r.MoveToAttribute(sAttributeName);
										sFollowUpDate = r.Value;
										break;
									case "yearbuild":
										r.MoveToAttribute(sAttributeName);
										sYearBuild = r.Value;
										break;
									
									// reading clientsstruct
									case "jobname":
										r.MoveToAttribute(sAttributeName);
										oClientsStruct.JobName = r.Value;
										break;
									case "jobname2":
										r.MoveToAttribute(sAttributeName);
										oClientsStruct.JobName2 = r.Value;
										break;
									case "jobaddress":
										r.MoveToAttribute(sAttributeName);
										oClientsStruct.JobAddress = r.Value;
										break;
									case "jobaddress2":
										r.MoveToAttribute(sAttributeName);
										oClientsStruct.JobAddress2 = r.Value;
										break;
									case "jobcity":
										r.MoveToAttribute(sAttributeName);
										oClientsStruct.JobCity = r.Value;
										break;
									case "jobstate":
										r.MoveToAttribute(sAttributeName);
										oClientsStruct.JobState = r.Value;
										break;
									case "jobzip":
										r.MoveToAttribute(sAttributeName);
										oClientsStruct.JobZip = r.Value;
										break;
									case "jobphone":
										r.MoveToAttribute(sAttributeName);
										oClientsStruct.JobPhone = r.Value;
										break;
									case "jobbusinessphone":
										r.MoveToAttribute(sAttributeName);
										oClientsStruct.JobBusinessPhone = r.Value;
										break;
									case "jobbusinessphone2":
										r.MoveToAttribute(sAttributeName);
										oClientsStruct.JobBusinessPhone2 = r.Value;
										break;
									case "jobmobilephone":
										r.MoveToAttribute(sAttributeName);
										oClientsStruct.JobMobilePhone = r.Value;
										break;
									case "jobmobilephone2":
										r.MoveToAttribute(sAttributeName);
										oClientsStruct.JobMobilePhone2 = r.Value;
										break;
									case "jobfax":
										r.MoveToAttribute(sAttributeName);
										oClientsStruct.JobFax = r.Value;
										break;
									case "jobemail":
										r.MoveToAttribute(sAttributeName);
										oClientsStruct.JobEmail = r.Value;
										break;
								}
							}
						}

						// The reader is closed only after it has been read to the end; an
						// exception thrown while parsing skips this call.
						r.Close();


						// The arguments are positional, so their order must match DoFilter's
						// parameter list exactly. Only a true result costs a further data load for
						// this quote.
						if (DoFilter(
							gId, gClientId, iStatus, sPONumber, sDealerPONumber, sQuoteNumber, sIntegrationID, sIntegrationID2,
							sContactName, gContactId, sQuoteAddress, sClientIntegrationId, sLot, sBlock,
							sModel, sClientIntegrationId2, sSalesRepCode, sCreationDate, sQuoteAddressName,
							sLastUpdated, sTeamMember, sProjectName, gUserId, sQuoteName, oQuoteVendorList,
							oQuoteShippingInfo, oQuoteBillingInfo, iManufacturingStatus, iWorkFlowQueueStatus, customQuoteStatus, 
							sJDEOrderNumber, sProjectNumber, sChildType, sOrderDate, 
							sShipDate, sSiteMeasurementDate, sFollowUpDate, sYearBuild, sTabletQuoteType, oClientsStruct, iLoadCount))
						{
							// The quote is loaded again by the id parsed from XML, without line
							// items. If no "id" element was present, the id is Guid.Empty.
							clsQuotation oQuote = m_oDataAccess.LoadQuoteWithoutLineInformation(gId);
							// The vendor list parsed from the XML replaces DealerVendors on the
							// loaded quote before conversion.
							oQuote.DealerVendors = oQuoteVendorList;

							oQuoteSearchResultList.Add(ConvertToSearchResult(oQuote));
						}
					}
				}
			}

			// m_lstSearchClients is emptied at the end of every call, including when the input
			// list is null.
			m_lstSearchClients.Clear();

			return oQuoteSearchResultList;
		}

		#endregion
	}
}
