/*
 * DoFilter decides whether a single quote or order document, described by its many parameters,
 * passes the advanced search filters currently set on this search object. It works in two phases.
 * First it walks every FieldNameType value, reads that field's filter text through
 * GetFilterValueForField, and copies it into a local criterion, translating the status filter into
 * a document status plus a manufacturing status. Then it runs the criteria one at a time and
 * returns false at the first one that fails, so filters that are not set never reject a document.
 * Text fields use wildCardCompareStrings, date fields use a range parsed from the filter, and
 * client, user, rep and vendor filters may call m_oDataAccess. It also reads m_sUserSecurity and
 * m_oAppConfig, and it keeps the matched client list in m_lstSearchClients for later calls.
 */
using System;
using System.Globalization;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia;

namespace ZALDETIA.AdvancedSearch
{
	public partial class BaseAdvancedSearch: IAdvancedSearch
	{
		/// <summary>
		/// Returns true only when every criterion that was set matches this document. Parsing a
		/// status, child type or contact filter can throw, because int.Parse and new Guid throw on
		/// malformed text and nothing here catches them. The same holds for date-range bounds,
		/// which go through DateTime.Parse.
		/// </summary>
		private bool DoFilter(
			Guid				quoteID, 
			Guid				clientID, 
			int					status, 
			string				PONumber,
			string				DealerPONumber, 
			string				quoteNumber, 
			string				IntegrationID,
			string				integrationID2,
			string				sContactName,
			Guid				gContactID,
			string				sQuoteAddress,
			string				sClientIntegrationID,
			string				sLot,
			string				sBlock,
			string				sModel,
			string				sClientIntegrationID2,
			string				sRepCode,
			string				sCreationDate,
			string				sQuoteAddrName,
			string				sLastUpdated,
			string				sTeamMember,
			string				sProjectName,
			Guid				gUserID,
			string				sQuoteName,
			DealerVendorQuoteList		alVendorQuotes,
			QuoteShippingInfo		quoteShippingInfo,
			QuoteBillingInfo		quoteBillingInfo,
			int					manufacturingStatus,
			int					workflowQueueStatus,
			CustomQuoteStatus			customQuoteStatus,
			string				sIncidentNumber,
			string				opportunityID,
			string				wbcProductCategory,
			string				integrationNotes,
			string				integrationSpecialConsiderations,
			string				siteMeasurementDate,
			string				followupDate,
			string				yearBuild,
			string				tabletQuoteType,
			ClientsStruct			clientInfo,
			int					childType)
		{
			// A sentinel of -1 for the integer criteria, and Guid.Empty or an empty string for the
			// others, means the filter is not set, and each later check is skipped for that value.
			bool bRetValue=true;
			int iStatus=-1;
			int iManufacturingStatus = -1;
			int iChildType = -1;
			// Set only when a status search for Ordered or None runs under the OrderStartWorkflow
			// security right. It switches on the extra workflow-queue test before the exact status
			// comparison.
			bool bFilterActiveQuotes = false;
			Guid guidClientID = Guid.Empty;
			string sClientID = string.Empty;
			Guid guidUserID = Guid.Empty;
			string sUserID = string.Empty;
			string sAdvPONumber = "";
			string sAdvDealerPONumber = "";
			string sAdvIntegrationID = "";
			string sAdvIntegrationID2 = "";
			CustomQuoteStatus eAdvCustomQuoteStatus = 0;
			string sAdvQuoteNumber = "";
			string sAdvProjectName = "";
			string sAdvQuoteName = "";
			string sAdvQuoteAddress = "";
			string sAdvContactName = "";
			Guid gAdvContactID = Guid.Empty;
			string sAdvClientIntegrationID = "";
			string sAdvClientIntegrationID2 = "";
			string sAdvLot = "";
			string sAdvBlock = "";
			string sAdvModel = "";
			string sAdvRepName = "";
			string sAdvCreationDate = "";
			string sAdvQuoteAddrName = "";
			string sAdvLastServerUpdate = "";
			string sAdvTeamMember = "";
			string sAdvVendorName = "";
			string sAdvDealerVendorQuoteNumber = "";
			string sAdvIncidentNumber = string.Empty;
			string sAdvOpportunityID = string.Empty;
			string sAdvIntegrationNotes = string.Empty;
			string sAdvIntegrationSpecialConsiderations = string.Empty;
			string sAdvSiteMeasurementDate = string.Empty;
			string sAdvFollowupDate = string.Empty;
			string sAdvYearBuild = string.Empty;
			string sAdvWbcProductCategoryID = string.Empty;
			string sAdvTabletQuoteType = string.Empty;
			// These three start out blank and collect the individual shipping, billing and job
			// filter values. Later they are compared field by field against the document's own
			// structures.
			ClientsStruct advClientInfo = new ClientsStruct();
			QuoteBillingInfo advBillingInfo = new QuoteBillingInfo();
			QuoteShippingInfo advShippingInfo = new QuoteShippingInfo();
			//
			// Apply the filtering implementation for each filtering field
			//
			foreach (FieldNameType eFieldName in Enum.GetValues(typeof(FieldNameType)))
			{
				// Every enum value is visited on every call, so a field that has no case in the
				// switch is simply ignored.
				string sFieldName = GetFilterValueForField(eFieldName);
				// An empty filter value leaves that criterion at its sentinel, so the field does
				// not constrain the search.
				if (sFieldName.Length > 0)
				{
					switch (eFieldName)
					{
						case FieldNameType.EarliestLRD :
						{
							DateTime.Parse(sFieldName, System.Globalization.CultureInfo.InvariantCulture);
							break;
						}
						case FieldNameType.CustomerContactID :
						{
							// The contact filter has to be Guid text. When it parses to
							// Guid.Empty, the contact check further down is skipped.
							gAdvContactID = new Guid(sFieldName);
							break;
						}
						case FieldNameType.Status :
						{
							//
							// Logic here is to differentiate between internal "phantom" statuses
							//  and the statuses a user sees. If we're searching for internal statuses,
							//  the status used will be the current status of the 
							//  quote/order, else if we're checking the displayed statuses,
							//  the check will filter down those quotes that have contain
							//  child orders that have the selected user status.
							//  Also the restricted check is applied for queued orders status
							//  search.
							//
							iStatus = int.Parse(sFieldName);
							// The two queue statuses are not stored as document statuses. Each
							// becomes a search for an Ordered document whose manufacturingStatus
							// equals OrderStatus.InQueue for Queued or OrderStatus.InProduction
							// for PlacedInQueue. Both of these are checked later.
							if(iStatus == (int)QuoteStatus.Queued ||
								iStatus == (int)QuoteStatus.PlacedInQueue)
							{
								//
								// convert the outside status to the proper
								// InQueue or Order type (3 or 6) with current status 4
								//
								iManufacturingStatus = 
									(iStatus == (int)QuoteStatus.Queued ? 
									(int)OrderStatus.InQueue:(int)OrderStatus.InProduction);
								// Overwriting iStatus after deriving iManufacturingStatus matters,
								// because the exact status check below then compares the document
								// against Ordered and not against the queue status.
								iStatus = (int)QuoteStatus.Ordered;
							}
							else
							{
								// With "OrderStartWorkflow" security, an Order or open quote (None) search
								// takes the workflow-queue restriction further down instead of the
								// aggregate-status handling. The break leaves iManufacturingStatus
								// at -1.
								if(iStatus == (int)QuoteStatus.Ordered || iStatus == (int)QuoteStatus.None)
								{
									// OrderStartWorkflow is checked against the security string
									// held in m_sUserSecurity for this search.
									if(User.UserSecurityParser.ValidateSecurity(m_sUserSecurity, "OrderStartWorkflow"))
									{
										bFilterActiveQuotes = true;
										break;
									}
								}
								//
								// Settings file is queried for the status handling,
								//  based on that we either check the actual status 
								//  of the document or we check the statuses of the
								//  child documents.
								//
								if(!m_oAppConfig.ShowAggregateQuoteStatuses)
								{
									break;
								}
								// When aggregate statuses are enabled, every other status search
								// also requires the document's manufacturingStatus to be 0,
								// through the check that follows the status test.
								iManufacturingStatus = 0;
							}
							break;
						}
						case FieldNameType.UpdatingProjectTree :
						{
							break;
						}
						case FieldNameType.RepName :
						{
							sAdvRepName = sFieldName;
							break;
						}
						case FieldNameType.ClientID :
						{
							sClientID = sFieldName;
							break;
						}
						case FieldNameType.UserID :
						{
							// a user can be either a text name or a guid
							sUserID = sFieldName;
							break;
						}
						case FieldNameType.PONumber :
						{
							sAdvPONumber = sFieldName;
							break;
						}
						case FieldNameType.DealerPONumber :
						{
							sAdvDealerPONumber = sFieldName;
							break;
						}
						case FieldNameType.IntegrationID :
						{
							sAdvIntegrationID = sFieldName;
							break;
						}
						case FieldNameType.IntegrationID2 :
						{
							sAdvIntegrationID2 = sFieldName;
							break;
						}
						case FieldNameType.CustomQuoteStatus :
						{
							// Enum.IsDefined with a string matches a constant's name only, so
							// numeric text or an unknown name leaves the criterion at 0. A value
							// of 0 disables the custom-status check below.
							if(!string.IsNullOrEmpty(sFieldName) && Enum.IsDefined(typeof(CustomQuoteStatus), sFieldName))
								eAdvCustomQuoteStatus = (CustomQuoteStatus)Enum.Parse(typeof(CustomQuoteStatus), sFieldName);
							else
								eAdvCustomQuoteStatus = 0;
							break;
						}
						case FieldNameType.QuoteNumber :
						{
							sAdvQuoteNumber = sFieldName;
							break;
						}
						case FieldNameType.ProjectName :
						{
							sAdvProjectName = sFieldName;
							break;
						}
						case FieldNameType.QuoteName :
						{
							sAdvQuoteName = sFieldName;
							break;
						}
						case FieldNameType.QuoteAddress :
						{
							sAdvQuoteAddress = sFieldName;
							break;
						}
						case FieldNameType.ClientIntegrationID :
						{
							sAdvClientIntegrationID = sFieldName;
							break;
						}
						case FieldNameType.ClientIntegrationID2 :
						{
							sAdvClientIntegrationID2 = sFieldName;
							break;
						}
						case FieldNameType.Lot :
						{
							sAdvLot = sFieldName;
							break;
						}
						case FieldNameType.Block :
						{
							sAdvBlock = sFieldName;
							break;
						}
						case FieldNameType.Model :
						{
							sAdvModel = sFieldName;
							break;
						}
						case FieldNameType.CreationDate :
						{
							sAdvCreationDate = sFieldName;
							break;
						}
						case FieldNameType.ContactName :
						{
							sAdvContactName = sFieldName;
							break;
						}
						case FieldNameType.QuoteAddrName :
						{
							sAdvQuoteAddrName = sFieldName;
							break;
						}
						case FieldNameType.LastServerUpdate :
						{
							sAdvLastServerUpdate = sFieldName;
							break;
						}
						case FieldNameType.TeamMember :
						{
							sAdvTeamMember = sFieldName;
							break;
						}
						case FieldNameType.VendorName:
						{
							sAdvVendorName = sFieldName;
							break;
						}
						case FieldNameType.VendorQuoteNumber:
						{
							sAdvDealerVendorQuoteNumber = sFieldName;
							break;
						}
						case FieldNameType.QSAName :
						{
							advShippingInfo.Name = sFieldName;
							break;
						}
						case FieldNameType.QSAAddress :
						{
							advShippingInfo.Address1 = sFieldName;
							break;
						}
						case FieldNameType.QSAAddress2 :
						{
							advShippingInfo.Address2 = sFieldName;
							break;
						}
						case FieldNameType.QSAAddress3 :
						{
							advShippingInfo.Address3 = sFieldName;
							break;
						}
						case FieldNameType.QSACity :
						{
							advShippingInfo.City = sFieldName;
							break;
						}
						case FieldNameType.QSACounty :
						{
							advShippingInfo.County = sFieldName;
							break;
						}
						case FieldNameType.QSAPostalCode :
						{
							advShippingInfo.PostalCode = sFieldName;
							break;
						}
						case FieldNameType.QSAState :
						{
							advShippingInfo.State = sFieldName;
							break;
						}
						case FieldNameType.QSACountry :
						{
							advShippingInfo.Country = sFieldName;
							break;
						}
						case FieldNameType.QSAFax :
						{
							advShippingInfo.Fax = sFieldName;
							break;
						}
						case FieldNameType.QSAPhone :
						{
							advShippingInfo.Phone = sFieldName;
							break;
						}
						case FieldNameType.QSAMobile :
						{
							advShippingInfo.MobilePhone = sFieldName;
							break;
						}
						case FieldNameType.QSAEmail :
						{
							advShippingInfo.Email = sFieldName;
							break;
						}
						case FieldNameType.QSALot :
						{
							advShippingInfo.Lot = sFieldName;
							break;
						}
						case FieldNameType.QSACustomField1 :
						{
							advShippingInfo.CustomField1 = sFieldName;
							break;
						}
						case FieldNameType.QSACustomField2 :
						{
							advShippingInfo.CustomField2 = sFieldName;
							break;
						}
						case FieldNameType.QSACustomField3 :
						{
							advShippingInfo.CustomField3 = sFieldName;
							break;
						}
						case FieldNameType.QBAName :
						{
							advBillingInfo.Name = sFieldName;
							break;
						}
						case FieldNameType.QBAAddress1 :
						{
							advBillingInfo.Address1 = sFieldName;
							break;
						}
						case FieldNameType.QBAAddress2 :
						{
							advBillingInfo.Address2 = sFieldName;
							break;
						}
						case FieldNameType.QBAAddress3 :
						{
							advBillingInfo.Address3 = sFieldName;
							break;
						}
						case FieldNameType.QBACity :
						{
							advBillingInfo.City = sFieldName;
							break;
						}
						case FieldNameType.QBACounty :
						{
							advBillingInfo.County = sFieldName;
							break;
						}
						case FieldNameType.QBAPostalCode :
						{
							advBillingInfo.PostalCode = sFieldName;
							break;
						}
						case FieldNameType.QBAState :
						{
							advBillingInfo.State = sFieldName;
							break;
						}
						case FieldNameType.QBACountry :
						{
							advBillingInfo.Country = sFieldName;
							break;
						}
						case FieldNameType.QBAFax :
						{
							advBillingInfo.Fax = sFieldName;
							break;
						}
						case FieldNameType.QBAPhone :
						{
							advBillingInfo.Phone = sFieldName;
							break;
						}
						case FieldNameType.QBAMobile :
						{
							advBillingInfo.MobilePhone = sFieldName;
							break;
						}
						case FieldNameType.QBAEmail :
						{
							advBillingInfo.Email = sFieldName;
							break;
						}
						case FieldNameType.QBACustomField1 :
						{
							advBillingInfo.CustomField1 = sFieldName;
							break;
						}
						case FieldNameType.QBACustomField2 :
						{
							advBillingInfo.CustomField2 = sFieldName;
							break;
						}
						case FieldNameType.QBACustomField3 :
						{
							advBillingInfo.CustomField3 = sFieldName;
							break;
						}
						case FieldNameType.IncidentNumber :
						{
							sAdvIncidentNumber = sFieldName;
							break;
						}
						case FieldNameType.Opportunity :
						{
							sAdvOpportunityID = sFieldName;
							break;
						}
						case FieldNameType.TabletQuoteType :
						{
							sAdvTabletQuoteType = sFieldName;
							break;
						}
						case FieldNameType.ProductCategory :
						{
							sAdvWbcProductCategoryID = sFieldName;
							break;
						}
						case FieldNameType.IntegrationNotes :
						{
							sAdvIntegrationNotes = sFieldName;
							break;
						}
						case FieldNameType.IntegrationSpecialConsiderations :
						{
							sAdvIntegrationSpecialConsiderations = sFieldName;
							break;
						}
						case FieldNameType.SiteMeasurementDate :
						{
							sAdvSiteMeasurementDate = sFieldName;
							break;
						}
						case FieldNameType.FollowupDate :
						{
							sAdvFollowupDate = sFieldName;
							break;
						}
						case FieldNameType.YearBuilt :
						{
							sAdvYearBuild = sFieldName;
							break;
						}
						case FieldNameType.JobName :
						{
							advClientInfo.JobName = sFieldName;
							break;
						}
						case FieldNameType.JobName2 :
						{
							advClientInfo.JobName2 = sFieldName;
							break;
						}
						case FieldNameType.JobAddress :
						{
							advClientInfo.JobAddress = sFieldName;
							break;
						}
						case FieldNameType.JobAddress2 :
						{
							advClientInfo.JobAddress2 = sFieldName;
							break;
						}
						case FieldNameType.JobCity :
						{
							advClientInfo.JobCity = sFieldName;
							break;
						}
						case FieldNameType.JobState :
						{
							advClientInfo.JobState = sFieldName;
							break;
						}
						case FieldNameType.JobZip :
						{
							advClientInfo.JobZip = sFieldName;
							break;
						}
						case FieldNameType.JobPhone :
						{
							advClientInfo.JobPhone = sFieldName;
							break;
						}
						case FieldNameType.JobBusinessPhone :
						{
							advClientInfo.JobBusinessPhone = sFieldName;
							break;
						}
						case FieldNameType.JobBusinessPhone2 :
						{
							advClientInfo.JobBusinessPhone2 = sFieldName;
							break;
						}
						case FieldNameType.JobMobilePhone :
						{
							advClientInfo.JobMobilePhone = sFieldName;
							break;
						}
						case FieldNameType.JobMobilePhone2 :
						{
							advClientInfo.JobMobilePhone2 = sFieldName;
							break;
						}
						case FieldNameType.JobFax :
						{
							advClientInfo.JobFax = sFieldName;
							break;
						}
						case FieldNameType.JobEmail :
						{
							advClientInfo.JobEmail = sFieldName;
							break;
						}
						case FieldNameType.ChildType :
						{
							// A child-type filter has to be numeric. The parsed value is compared
							// exactly against the childType parameter.
							iChildType = int.Parse(sFieldName);
							break;
						}
					}
				}
			}
			//
			// if status was specified, check it and return out if we don't have a match
			//
			if(iStatus > -1)
			{
				// With the workflow right, an Order search rejects documents that are not
				// themselves orders and have no workflow queue status. An open quote search rejects
				// anything that has a workflow queue status. Both cases still need the exact
				// status check that follows.
				if(bFilterActiveQuotes)
				{
					//
					// Another restriction is applied - only pending workflow
					//  queue orders are filtered from the filtered search.
					//
					if(iStatus == (int)QuoteStatus.Ordered && status != (int)QuoteStatus.Ordered &&
						workflowQueueStatus == (int)QueuedOrderStatus.None)
					{
						return false;
					}
					else if(iStatus == (int)QuoteStatus.None && workflowQueueStatus > (int)QueuedOrderStatus.None)
					{
						return false;
					}
				}
				// Even after the workflow-queue tests pass, the document's status must equal the
				// searched status. For example, a Queued search has already been rewritten to
				// Ordered at this point.
				if(iStatus != status)
				{
					return false;
				}
			}
			// Applied on its own, independently of the status filter.
			if(iChildType > -1 && iChildType != childType)
			{
				return false;
			}

			// Set only by the status translation above. It is -1 when no status was searched, and
			// also when the workflow or non-aggregate paths were taken.
			if(iManufacturingStatus > -1 && iManufacturingStatus != manufacturingStatus)
			{
				return false;
			}
			//
			// check the client id, which allows for a guid, a client name;
			//
			if(sClientID != string.Empty)
			{
				// The client filter may be a client Guid or a client name. A Guid that parses to
				// Guid.Empty matches every client.
				if(CheckIfGuid(sClientID))
				{
					guidClientID = new Guid(sClientID);
					//
					// check the Guid asserting that it equals the one in the doc
					//
					if(guidClientID != Guid.Empty && guidClientID != clientID)
					{
						return false;
					}
				}
				else
				{
					// The client ID list is fetched through GetClientIDsByClientName only while
					// m_lstSearchClients is null or empty. After that, later calls reuse the
					// stored list rather than querying again, and an empty result gets queried
					// again on the next call.
					if(m_lstSearchClients == null || m_lstSearchClients.Count == 0)
					{
						m_lstSearchClients = m_oDataAccess.GetClientIDsByClientName(sClientID);
					}
					bool bFound = false;
					// The document passes when its clientID appears anywhere in the matched list.
					// An empty list always rejects it.
					foreach (Guid matchedClientID in m_lstSearchClients)
					{
						if(matchedClientID == clientID)
						{
							bFound = true;
							break;
						}
					}

					if(!bFound)
					{
						return false;
					}
				}
			}

			// Filter and document values are both trimmed before the wildcard comparison, and the
			// same pattern repeats for every text criterion that follows.
			if( sAdvDealerPONumber.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(sAdvDealerPONumber.Trim(), DealerPONumber.Trim(), true))
					return false;
			}

			// The rep filter fetches all sales people on every call. It passes when the pattern
			// matches the trimmed name of at least one of them, skipping reps whose name is null
			// or blank.
			string sRepName = sAdvRepName.Trim();
			if(sRepName.Length > 0)
			{
				bool repFound = false;
				foreach (SalesRep salesRep in m_oDataAccess.GetSalesPeople(null))
				{
					string sReplaceRepName = (salesRep.RepName ?? string.Empty).Trim();
					if(!string.IsNullOrEmpty(sReplaceRepName))
					{
						if(wildCardCompareStrings(sRepName, sReplaceRepName, true) )
						{
							repFound = true;
							break;
						}
					}
				}
				if(!repFound)
				{
					return false;
				}
			}
			// Integration IDs, PO and quote numbers, contact name, client integration IDs, lot,
			// block, model and address fields all use the same rule. A filter set to a non-blank
			// value must wildcard-match the trimmed document value.
			if(sAdvIntegrationID.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(sAdvIntegrationID.Trim(), IntegrationID.Trim(), true))
				{
					return false;
				}
			}
			if(sAdvIntegrationID2.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(sAdvIntegrationID2.Trim(), integrationID2.Trim(), true))
				{
					return false;
				}
			}
			// The custom status needs an exact enum match, with no wildcard.
			if(eAdvCustomQuoteStatus > 0)
			{
				if(eAdvCustomQuoteStatus != customQuoteStatus)
				{
					return false;
				}
			}
			if(sAdvPONumber.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(sAdvPONumber.Trim(), PONumber.Trim(), true))
				{
					return false;
				}
			}
			if(sAdvQuoteNumber.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(sAdvQuoteNumber.Trim(), quoteNumber.Trim(), true))
				{
					return false;
				}
			}
			if(sAdvContactName.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(sAdvContactName.Trim(), sContactName.Trim(), true))
				{
					return false;
				}
			}
			// The contact Guid needs an exact match with gContactID.
			if(gAdvContactID != Guid.Empty)
			{
				if(gAdvContactID != gContactID)
				{
					return false;
				}
			}
			if(sAdvClientIntegrationID.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(sAdvClientIntegrationID.Trim(), sClientIntegrationID.Trim(), true))
				{
					return false;
				}
			}
			if(sAdvClientIntegrationID2.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(sAdvClientIntegrationID2.Trim(), sClientIntegrationID2.Trim(), true))
				{
					return false;
				}
			}
			if(sAdvLot.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(sAdvLot.Trim(), sLot.Trim(), true))
				{
					return false;
				}
			}
			if(sAdvBlock.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(sAdvBlock.Trim(), sBlock.Trim(), true))
				{
					return false;
				}
			}
			if(sAdvModel.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(sAdvModel.Trim(), sModel.Trim(), true))
				{
					return false;
				}
			}
			if(sAdvQuoteAddress.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(sAdvQuoteAddress.Trim(), sQuoteAddress.Trim(), true))
				{
					return false;
				}
			}
			if(sAdvQuoteAddrName.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(sAdvQuoteAddrName.Trim(), sQuoteAddrName.Trim(), true))
				{
					return false;
				}
			}
			if(sAdvTeamMember.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(sAdvTeamMember.Trim(), sTeamMember.Trim(), true))
				{
					return false;
				}
			}
			// This range check runs only when both the filter and the document's creation date are
			// non-blank. Otherwise the creation date does not constrain the search.
			if(sAdvCreationDate.Trim().Length > 0 && sCreationDate.Trim().Length > 0)
			{
				// The filter is split on single spaces and must yield at least three tokens. The
				// first and third are read as dates and the middle token is ignored. For
				// "2020-01-01 - 2020-12-31" the tokens are "2020-01-01", "-" and "2020-12-31". A
				// filter with fewer tokens disables the check.
				string[] arrayOfDates = sAdvCreationDate.Trim().Split(' ');
				// Keeps only the date part before the first space. A creation date with no space
				// is kept whole.
				string sServerDate = sCreationDate.Trim().Split(' ')[0];
				// Because arrayOfDates[0] feeds sTimeUpperLimit and arrayOfDates[2] feeds
				// sTimeBottomLimit, the first token works as the earliest allowed date and the
				// third as the latest. Both bounds are parsed with the current culture.
				if(arrayOfDates.Length > 2)
				{
					//For now don't allow date wild cards, "YYYY-MM-DD >= 1961-04-10"
					DateTime sTimeUpperLimit = DateTime.Parse(arrayOfDates[0]);
					DateTime sTimeBottomLimit = DateTime.Parse(arrayOfDates[2]);
					DateTime sCreationTime = DateTime.MinValue;
					if(sServerDate.Length>0)
					{
						try
						{
							// The document date is read as yyyy-MM-dd first, and other formats
							// fall back to an invariant-culture DateTime.Parse. If that also
							// fails, its exception leaves DoFilter.
							sCreationTime = DateTime.ParseExact(sServerDate, "yyyy-MM-dd", CultureInfo.InvariantCulture);
						}
						catch
						{
							sCreationTime = DateTime.Parse(sServerDate, CultureInfo.InvariantCulture);
						}
					}
					// The document date is rejected if it falls before the first token or after
					// the third, and both bounds count as inclusive. With 2020-01-01 and
					// 2020-12-31, a date of 2021-02-01 fails and 2020-12-31 passes.
					if((DateTime.Compare(sTimeUpperLimit, sCreationTime) > 0) ||
						(DateTime.Compare(sTimeBottomLimit, sCreationTime) < 0))
					{
						return false;
					}
				}
			}
			// Unlike the creation-date check, this runs whenever the document has a last-updated
			// value, even if no filter was given. The split then yields one token and the range is
			// skipped.
			if(sLastUpdated.Trim().Length > 0)
			{
				string[] arrayOfDates = sAdvLastServerUpdate.Trim().Split(' ');
				string sServerDate = sLastUpdated.Trim().Split(' ')[0];
				if(arrayOfDates.Length > 2)
				{
					DateTime sTimeUpperLimit = DateTime.Parse(arrayOfDates[0]);
					DateTime sTimeBottomLimit = DateTime.Parse(arrayOfDates[2]);
					DateTime sLastServerEditDt = DateTime.MinValue; 
					if(sServerDate.Length>0)
					{
						try
						{
							sLastServerEditDt = DateTime.ParseExact(sServerDate, "yyyy-MM-dd", CultureInfo.InvariantCulture);
						}
						catch
						{
							sLastServerEditDt = DateTime.Parse(sServerDate, CultureInfo.InvariantCulture);
						}
					}
					// This uses the same inclusive window as the creation date. The first token is
					// the earliest allowed date and the third is the latest.
					if(DateTime.Compare(sTimeUpperLimit, sLastServerEditDt) > 0 ||
						DateTime.Compare(sTimeBottomLimit, sLastServerEditDt) < 0)
					{
						return false;
					}
				}
			}
			// Project name and quote name are wildcard-matched after trimming, like the other text
			// criteria.
			if(sAdvProjectName.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(sAdvProjectName.Trim(), sProjectName.Trim(), true))
				{
					return false;
				}
			}
			if(sAdvQuoteName.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(sAdvQuoteName.Trim(), sQuoteName.Trim(), true))
				{
					return false;
				}
			}
			//
			// check if the userID is specified in the search
			//
			if(sUserID.Trim().Length > 0)
			{
				// A user filter in Guid form must equal gUserID, unless it parses to Guid.Empty.
				// Any other text is wildcard-matched against the user name looked up for gUserID.
				if(CheckIfGuid(sUserID))
				{
					guidUserID = new Guid(sUserID);
					//
					// check the Guid asserting that it equals the one in the doc
					//
					if(guidUserID != Guid.Empty && guidUserID != gUserID)
					{
						return false;
					}
				}
				else
				{
					//
					// check the userName
					//
					string sUserName = m_oDataAccess.GetUserName(gUserID);
					// Here the user name is loaded from data access for each document that reaches
					// this check, and the result is trimmed before matching.
					if(!wildCardCompareStrings(sUserID.Trim(), sUserName.Trim(), true))
					{
						return false;
					}
				}
			}
			if(sAdvVendorName.Trim().Length > 0)
			{
				 int iVendorID;
 				// A vendor filter that parses as an integer is taken as a vendor ID and checked
 				// with HasVendor on the document's vendor quotes. Any other text is matched
 				// against vendor names.
 				bool bCurrentIsInt = int.TryParse(sAdvVendorName, out iVendorID);
				if(bCurrentIsInt)
				{
					bool bFound = alVendorQuotes.HasVendor(iVendorID);
					if(!bFound)
					{
						return false;
					}
				}
				else
				{
					bool bFound = false;
					// Each vendor quote's name is fetched from data access in turn, and the loop
					// stops at the first match. A document with no vendor quotes fails the name
					// filter.
					foreach(DealerVendorQuote quote in alVendorQuotes)
					{
						string sName = m_oDataAccess.GetDealerVendorName(quote.VendorID);
						if(wildCardCompareStrings(sAdvVendorName.Trim(), sName, true))
						{
							bFound = true;
							break;
						}
					}
					if(!bFound)
					{
						return false;
					}
				}
			}

			// Passes when any one of the document's vendor quotes has a quote number that matches
			// the pattern. With no vendor quotes, the document fails this filter.
			if(sAdvDealerVendorQuoteNumber.Trim().Length > 0)
			{
				bool bFound = false;
				foreach(DealerVendorQuote quote in alVendorQuotes)
				{
					if(wildCardCompareStrings(sAdvDealerVendorQuoteNumber.Trim(), quote.QuoteNumber.Trim(), true))
					{
						bFound = true;
						break;
					}
				}
				if(!bFound)
				{
					return false;
				}
			}
			//
			// check the shippping fields
			//
			if(advShippingInfo.HasShippingFields())
			{
				// Inside this block, each shipping field that was set is checked on its own
				// against the matching field of quoteShippingInfo, and a blank field imposes
				// nothing. HasShippingFields governs whether the block is entered at all.
				if(advShippingInfo.Name.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advShippingInfo.Name.Trim(), quoteShippingInfo.Name.Trim(), true))
					{
						return false;
					}
				}
				if(advShippingInfo.Address1.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advShippingInfo.Address1.Trim(), quoteShippingInfo.Address1.Trim(), true))
					{
						return false;
					}
				}
				if(advShippingInfo.Address2.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advShippingInfo.Address2.Trim(), quoteShippingInfo.Address2.Trim(), true))
					{
						return false;
					}
				}
				if(advShippingInfo.Address3.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advShippingInfo.Address3.Trim(), quoteShippingInfo.Address3.Trim(), true))
					{
						return false;
					}
				}
				if(advShippingInfo.City.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advShippingInfo.City.Trim(), quoteShippingInfo.City.Trim(), true))
					{
						return false;
					}
				}
				if(advShippingInfo.County.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advShippingInfo.County.Trim(), quoteShippingInfo.County.Trim(), true))
					{
						return false;
					}
				}
				if(advShippingInfo.State.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advShippingInfo.State.Trim(), quoteShippingInfo.State.Trim(), true))
					{
						return false;
					}
				}
				if(advShippingInfo.PostalCode.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advShippingInfo.PostalCode.Trim(), quoteShippingInfo.PostalCode.Trim(), true))
					{
						return false;
					}
				}
				if(advShippingInfo.Country.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advShippingInfo.Country.Trim(), quoteShippingInfo.Country.Trim(), true))
					{
						return false;
					}
				}
				if(advShippingInfo.Fax.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advShippingInfo.Fax.Trim(), quoteShippingInfo.Fax.Trim(), true))
					{
						return false;
					}
				}
				if(advShippingInfo.Phone.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advShippingInfo.Phone.Trim(), quoteShippingInfo.Phone.Trim(), true))
					{
						return false;
					}
				}
				if(advShippingInfo.MobilePhone.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advShippingInfo.MobilePhone.Trim(), quoteShippingInfo.MobilePhone.Trim(), true))
					{
						return false;
					}
				}
				if(advShippingInfo.Email.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advShippingInfo.Email.Trim(), quoteShippingInfo.Email.Trim(), true))
					{
						return false;
					}
				}
				if(advShippingInfo.CustomField1.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advShippingInfo.CustomField1.Trim(), quoteShippingInfo.CustomField1.Trim(), true))
					{
						return false;
					}
				}
				if(advShippingInfo.CustomField2.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advShippingInfo.CustomField2.Trim(), quoteShippingInfo.CustomField2.Trim(), true))
					{
						return false;
					}
				}
				if(advShippingInfo.CustomField3.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advShippingInfo.CustomField3.Trim(), quoteShippingInfo.CustomField3.Trim(), true))
					{
						return false;
					}
				}
			}
			//
			// check the billing fields
			//
			if(advBillingInfo.HasBillingInfo)
			{
				// The billing fields follow the same rule against quoteBillingInfo, gated by
				// HasBillingInfo.
				if(advBillingInfo.Name.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advBillingInfo.Name.Trim(), quoteBillingInfo.Name.Trim(), true))
					{
						return false;
					}
				}
				if(advBillingInfo.Address1.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advBillingInfo.Address1.Trim(), quoteBillingInfo.Address1.Trim(), true))
					{
						return false;
					}
				}
				if(advBillingInfo.Address2.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advBillingInfo.Address2.Trim(), quoteBillingInfo.Address2.Trim(), true))
					{
						return false;
					}
				}
				if(advBillingInfo.Address3.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advBillingInfo.Address3.Trim(), quoteBillingInfo.Address3.Trim(), true))
					{
						return false;
					}
				}
				if(advBillingInfo.City.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advBillingInfo.City.Trim(), quoteBillingInfo.City.Trim(), true))
					{
						return false;
					}
				}
				if(advBillingInfo.County.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advBillingInfo.County.Trim(), quoteBillingInfo.County.Trim(), true))
					{
						return false;
					}
				}
				if(advBillingInfo.State.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advBillingInfo.State.Trim(), quoteBillingInfo.State.Trim(), true))
					{
						return false;
					}
				}
				if(advBillingInfo.PostalCode.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advBillingInfo.PostalCode.Trim(), quoteBillingInfo.PostalCode.Trim(), true))
					{
						return false;
					}
				}
				if(advBillingInfo.Country.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advBillingInfo.Country.Trim(), quoteBillingInfo.Country.Trim(), true))
					{
						return false;
					}
				}
				if(advBillingInfo.Fax.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advBillingInfo.Fax.Trim(), quoteBillingInfo.Fax.Trim(), true))
					{
						return false;
					}
				}
				if(advBillingInfo.Phone.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advBillingInfo.Phone.Trim(), quoteBillingInfo.Phone.Trim(), true))
					{
						return false;
					}
				}
				if(advBillingInfo.MobilePhone.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advBillingInfo.MobilePhone.Trim(), quoteBillingInfo.MobilePhone.Trim(), true))
					{
						return false;
					}
				}
				if(advBillingInfo.Email.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advBillingInfo.Email.Trim(), quoteBillingInfo.Email.Trim(), true))
					{
						return false;
					}
				}
				if(advBillingInfo.CustomField1.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advBillingInfo.CustomField1.Trim(), quoteBillingInfo.CustomField1.Trim(), true))
					{
						return false;
					}
				}
				if(advBillingInfo.CustomField2.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advBillingInfo.CustomField2.Trim(), quoteBillingInfo.CustomField2.Trim(), true))
					{
						return false;
					}
				}
				if(advBillingInfo.CustomField3.Trim().Length > 0)
				{
					if(!wildCardCompareStrings(advBillingInfo.CustomField3.Trim(), quoteBillingInfo.CustomField3.Trim(), true))
					{
						return false;
					}
				}
			}
			//
			// Incident Number
			//
			if(sAdvIncidentNumber.Trim().Length > 0)
			{
				// Incident number and opportunity use the same trimmed wildcard match as the other
				// text criteria.
				if(!wildCardCompareStrings(sAdvIncidentNumber.Trim(), sIncidentNumber.Trim(), true))
				{
					return false;
				}
			}
			//
			// Opportunity
			//
			if(sAdvOpportunityID.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(sAdvOpportunityID.Trim(), opportunityID.Trim(), true))
				{
					return false;
				}
			}

			// Unlike the other text checks, this comparison passes both strings without trimming
			// them.
			if(sAdvTabletQuoteType.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(sAdvTabletQuoteType, tabletQuoteType, true))
				{
					return false;
				}
			}
			if(sAdvWbcProductCategoryID.Trim().Length > 0)
			{
				// A product category match passes only if the tablet quote type pattern also
				// matches. Any failure of either one rejects the document through the else branch.
				// The notes and special-considerations checks follow the same rule.
				if(wildCardCompareStrings(sAdvWbcProductCategoryID.Trim(), wbcProductCategory.Trim(), true) && wildCardCompareStrings(sAdvTabletQuoteType, tabletQuoteType, true))
				{
	
				}
				else
				{
					return false;
				}
			}
			if(sAdvIntegrationNotes.Trim().Length > 0)
			{
				if(wildCardCompareStrings(sAdvIntegrationNotes.Trim(), integrationNotes.Trim(), true) && wildCardCompareStrings(sAdvTabletQuoteType, tabletQuoteType, true))
				{

				}
				else
				{
					return false;
				}
			}
			if(sAdvIntegrationSpecialConsiderations.Trim().Length > 0)
			{
				if(wildCardCompareStrings(sAdvIntegrationSpecialConsiderations.Trim(), integrationSpecialConsiderations.Trim(), true) && wildCardCompareStrings(sAdvTabletQuoteType, tabletQuoteType, true))
				{

				}
				else
				{
					return false;
				}
			}
			// The null-coalescing guard means a null document date skips this check rather than
			// throwing. The range rules match the creation-date check, and the follow-up and
			// year-built checks repeat them.
			if(sAdvSiteMeasurementDate.Trim().Length > 0 && (siteMeasurementDate ?? string.Empty).Trim().Length > 0)
			{
				string[] arrayOfDates = sAdvSiteMeasurementDate.Trim().Split(' ');
				string sServerDate = siteMeasurementDate.Trim().Split(' ')[0];
				if(arrayOfDates.Length > 2)
				{
					//For now don't allow date wild cards, "YYYY-MM-DD >= 1961-04-10"
					DateTime sTimeUpperLimit = DateTime.Parse(arrayOfDates[0]);
					DateTime sTimeBottomLimit = DateTime.Parse(arrayOfDates[2]);
					DateTime sCreationTime = DateTime.MinValue;
					if(sServerDate.Length>0)
					{
						try
						{
							sCreationTime = DateTime.ParseExact(sServerDate, "yyyy-MM-dd", CultureInfo.InvariantCulture);
						}
						catch
						{
							sCreationTime = DateTime.Parse(sServerDate, CultureInfo.InvariantCulture);
						}
					}
					// On top of the inclusive date window, this range also requires the tablet
					// quote type pattern to match, and the same combined test appears in the
					// follow-up and year-built checks.
					if((DateTime.Compare(sTimeUpperLimit, sCreationTime) > 0) ||
						(DateTime.Compare(sTimeBottomLimit, sCreationTime) < 0) || !wildCardCompareStrings(sAdvTabletQuoteType, tabletQuoteType, true))
					{
						return false;
					}
				}
			}
			if(sAdvFollowupDate.Trim().Length > 0 && (followupDate ?? string.Empty).Trim().Length > 0)
			{
				string[] arrayOfDates = sAdvFollowupDate.Trim().Split(' ');
				string sServerDate = followupDate.Trim().Split(' ')[0];
				if(arrayOfDates.Length > 2)
				{
					//For now don't allow date wild cards, "YYYY-MM-DD >= 1961-04-10"
					DateTime sTimeUpperLimit = DateTime.Parse(arrayOfDates[0]);
					DateTime sTimeBottomLimit = DateTime.Parse(arrayOfDates[2]);
					DateTime sCreationTime = DateTime.MinValue;
					if(sServerDate.Length>0)
					{
						try
						{
							sCreationTime = DateTime.ParseExact(sServerDate, "yyyy-MM-dd", CultureInfo.InvariantCulture);
						}
						catch
						{
							sCreationTime = DateTime.Parse(sServerDate, CultureInfo.InvariantCulture);
						}
					}
					if((DateTime.Compare(sTimeUpperLimit, sCreationTime) > 0) ||
						(DateTime.Compare(sTimeBottomLimit, sCreationTime) < 0) || !wildCardCompareStrings(sAdvTabletQuoteType, tabletQuoteType, true))
					{
						return false;
					}
				}
			}
			// Year built is handled as a date range, so both bounds and the document value must be
			// parseable as dates once the filter has three or more tokens.
			if(sAdvYearBuild.Trim().Length > 0 && (yearBuild ?? string.Empty).Trim().Length > 0)
			{
				string[] arrayOfDates = sAdvYearBuild.Trim().Split(' ');
				string sServerDate = yearBuild.Trim().Split(' ')[0];
				if(arrayOfDates.Length > 2)
				{
					//For now don't allow date wild cards, "YYYY-MM-DD >= 1961-04-10"
					DateTime sTimeUpperLimit = DateTime.Parse(arrayOfDates[0]);
					DateTime sTimeBottomLimit = DateTime.Parse(arrayOfDates[2]);
					DateTime sCreationTime = DateTime.MinValue;
					if(sServerDate.Length>0)
					{
						try
						{
							sCreationTime = DateTime.ParseExact(sServerDate, "yyyy-MM-dd", CultureInfo.InvariantCulture);
						}
						catch
						{
							sCreationTime = DateTime.Parse(sServerDate, CultureInfo.InvariantCulture);
						}
					}
					if((DateTime.Compare(sTimeUpperLimit, sCreationTime) > 0) ||
						(DateTime.Compare(sTimeBottomLimit, sCreationTime) < 0) || !wildCardCompareStrings(sAdvTabletQuoteType, tabletQuoteType, true))
					{
						return false;
					}
				}
			}
			//
			// Job information
			//
			if(advClientInfo.JobName.Trim().Length > 0)
			{
				// Each job field that was set must match the same field of clientInfo, and the
				// tablet quote type pattern must match too. Either failure rejects the document.
				if(!wildCardCompareStrings(advClientInfo.JobName.Trim(), clientInfo.JobName.Trim(), true)  || !wildCardCompareStrings(sAdvTabletQuoteType, tabletQuoteType, true))
				{
					return false;
				}
			}
			if(advClientInfo.JobName2.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(advClientInfo.JobName2.Trim(), clientInfo.JobName2.Trim(), true)  || !wildCardCompareStrings(sAdvTabletQuoteType, tabletQuoteType, true))
				{
					return false;
				}
			}
			if(advClientInfo.JobAddress.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(advClientInfo.JobAddress.Trim(), clientInfo.JobAddress.Trim(), true) || !wildCardCompareStrings(sAdvTabletQuoteType, tabletQuoteType, true))
				{
					return false;
				}
			}
			if(advClientInfo.JobAddress2.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(advClientInfo.JobAddress2.Trim(), clientInfo.JobAddress2.Trim(), true) || !wildCardCompareStrings(sAdvTabletQuoteType, tabletQuoteType, true))
				{
					return false;
				}
			}
			if(advClientInfo.JobCity.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(advClientInfo.JobCity.Trim(), clientInfo.JobCity.Trim(), true) || !wildCardCompareStrings(sAdvTabletQuoteType, tabletQuoteType, true))
				{
					return false;
				}
			}
			if(advClientInfo.JobState.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(advClientInfo.JobState.Trim(), clientInfo.JobState.Trim(), true) || !wildCardCompareStrings(sAdvTabletQuoteType, tabletQuoteType, true))
				{
					return false;
				}
			}
			if(advClientInfo.JobZip.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(advClientInfo.JobZip.Trim(), clientInfo.JobZip.Trim(), true) || !wildCardCompareStrings(sAdvTabletQuoteType, tabletQuoteType, true))
				{
					return false;
				}
			}
			if(advClientInfo.JobPhone.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(advClientInfo.JobPhone.Trim(), clientInfo.JobPhone.Trim(), true) || !wildCardCompareStrings(sAdvTabletQuoteType, tabletQuoteType, true))
				{
					return false;
				}
			}
			if(advClientInfo.JobBusinessPhone.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(advClientInfo.JobBusinessPhone.Trim(), clientInfo.JobBusinessPhone.Trim(), true) || !wildCardCompareStrings(sAdvTabletQuoteType, tabletQuoteType, true))
				{
					return false;
				}
			}
			if(advClientInfo.JobBusinessPhone2.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(advClientInfo.JobBusinessPhone2.Trim(), clientInfo.JobBusinessPhone2.Trim(), true) || !wildCardCompareStrings(sAdvTabletQuoteType, tabletQuoteType, true))
				{
					return false;
				}
			}
			if(advClientInfo.JobMobilePhone.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(advClientInfo.JobMobilePhone.Trim(), clientInfo.JobMobilePhone.Trim(), true) || !wildCardCompareStrings(sAdvTabletQuoteType, tabletQuoteType, true))
				{
					return false;
				}
			}
			if(advClientInfo.JobMobilePhone2.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(advClientInfo.JobMobilePhone2.Trim(), clientInfo.JobMobilePhone2.Trim(), true) || !wildCardCompareStrings(sAdvTabletQuoteType, tabletQuoteType, true))
				{
					return false;
				}
			}
			if(advClientInfo.JobFax.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(advClientInfo.JobFax.Trim(), clientInfo.JobFax.Trim(), true) || !wildCardCompareStrings(sAdvTabletQuoteType, tabletQuoteType, true))
				{
					return false;
				}
			}
			if(advClientInfo.JobEmail.Trim().Length > 0)
			{
				if(!wildCardCompareStrings(advClientInfo.JobEmail.Trim(), clientInfo.JobEmail.Trim(), true) || !wildCardCompareStrings(sAdvTabletQuoteType, tabletQuoteType, true))
				{
					return false;
				}
			}
			// Reaching this point means that every criterion that was set matched.
			return bRetValue;
		}
	}
}
