/*
 * Serves client, credit memo, fax queue, integration log, quote version, brand version, pay term,
 * preset and project lookups, plus a few updates, for the remote data access class. Methods follow
 * one of two patterns. Some pass their arguments straight to m_oRemoteDataAccessSQL and return its
 * result. The others call SetContext, run a private method with the same name plus a P suffix, and
 * then ask InvalidToken. If it answers true, they call InitializeRemoteComponent(true), run the P
 * method once more, and throw the invalid-token exception if the check still fails. State shared
 * across calls includes the GlobalSettings member, which the catalog filtering toggle clears.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Collections.Generic;
using System.Linq;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.IntegrationLog;

namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemotedDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
    {
		#region IRemoteDataAccess Members

		/// <summary>
		/// Full trace of the retry pattern: SetContext runs first, then GetClientFaxNumbersP. If
		/// InvalidToken is false, that first result is returned. If it is true, the first result is
		/// dropped, InitializeRemoteComponent(true) runs, and GetClientFaxNumbersP runs again with
		/// the same three arguments. So the P method runs at most twice per call.
		/// </summary>
		public override CommonLibrary.FaxNumberForFaxFormList GetClientFaxNumbers(Guid gClientID, Guid gClientShipAddressID, CommonLibrary.EmailAddressOptions DefaultFaxNumberOption)
		{
			SetContext();
			CommonLibrary.FaxNumberForFaxFormList oReturnValue = GetClientFaxNumbersP(gClientID, gClientShipAddressID, DefaultFaxNumberOption);
			// The token is checked only after the P call, so the first attempt always runs, even
			// when the token was already bad beforehand.
			if (InvalidToken())
			{
				// The true argument is passed on the single reinitialisation. Nothing loops, so a
				// token that still fails after this leads to the throw below rather than a third
				// attempt.
				InitializeRemoteComponent(true);
				oReturnValue = GetClientFaxNumbersP(gClientID, gClientShipAddressID, DefaultFaxNumberOption);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			// Reached only when one of the two token checks passed. The value is whatever the last
			// P call returned.
			return oReturnValue;
		}


		/// <summary>
		/// Maps a quote ID to its client ID through GetClientIDP, using the same two-attempt token
		/// check as above.
		/// </summary>
		public override Guid GetClientID(Guid QuoteID)
		{
			SetContext();
			Guid oReturnValue = GetClientIDP(QuoteID);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetClientIDP(QuoteID);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}


		/// <summary>
		/// Same lookup as GetClientID but keyed by an invoice ID. Any Guid GetClientIDForInvoiceP
		/// returns for a missing invoice reaches the caller unchanged.
		/// </summary>
		public override Guid GetClientIDForInvoice(Guid InvoiceID)
		{
			SetContext();
			Guid oReturnValue = GetClientIDForInvoiceP(InvoiceID);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetClientIDForInvoiceP(InvoiceID);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}


        /// <summary>
        /// Unlike the retry-wrapped methods, this calls m_oRemoteDataAccessSQL directly with no
        /// SetContext and no token check. Its result or exception goes to the caller as is.
        /// </summary>
        public override WeltaRia.WebCommon.UserClientDataList GetClientListForUser(Guid UserID, bool Manufacturer)
        {
            return m_oRemoteDataAccessSQL.GetClientListForUser(UserID, Manufacturer);
        }

        /// <summary>
        /// Same direct delegation as GetClientListForUser. The clientIDs list object is handed on
        /// as is, without copying or filtering here.
        /// </summary>
        public override WeltaRia.WebCommon.UserClientDataList GetClientListForUserFromClientIDs(Guid UserID, bool Manufacturer, List<Guid> clientIDs)
        {
            return m_oRemoteDataAccessSQL.GetClientListForUserFromClientIDs(UserID, Manufacturer, clientIDs);
        }

		/// <summary>
		/// Fetches a single client note by ID through the two-attempt token pattern.
		/// </summary>
		public override ClientNote GetClientNote(Guid ID)
		{
			SetContext();
			ClientNote oReturnValue = GetClientNoteP(ID);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetClientNoteP(ID);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}


        public override ClientNoteTypeList GetClientNoteTypes(bool IncludeEnum)
        {
            return m_oRemoteDataAccessSQL.GetClientNoteTypes(IncludeEnum);
        }


		/// <summary>
		/// Direct delegation with no token check, like every method here that only forwards to
		/// m_oRemoteDataAccessSQL.
		/// </summary>
		public override ZALDETIA.CommonLibrary.Quotation.OrderAcknowledgementTypes GetClientReportType(Guid ClientID)
		{
		   return m_oRemoteDataAccessSQL.GetClientReportType(ClientID);
		}


        public override WeltaRia.WebCommon.ClientShipCalenderData GetClientShipCalendarData(Guid ID)
		{
		   return m_oRemoteDataAccessSQL.GetClientShipCalendarData(ID);
		}


        public override WeltaRia.WebCommon.ClientShipCalenderData GetClientDefaultShipCalendarData(Guid ClientID)
        {
            return m_oRemoteDataAccessSQL.GetClientDefaultShipCalendarData(ClientID);
        }


        public override WeltaRia.WebCommon.ClientShipData GetClientShipData(Guid ID)
        {
            return m_oRemoteDataAccessSQL.GetClientShipData(ID);
        }


        public override ClientsLockup GetClientsLockup(Guid gClientID)
        {
            return m_oRemoteDataAccessSQL.GetClientsLockup(gClientID);
        }

        public override ClientTaxCodeList GetClientTaxCodes(string County)
        {
            return m_oRemoteDataAccessSQL.GetClientTaxCodes(County);
        }


        public override ZALDETIA.CommonLibrary.ConfiguratorTypes GetConfiguratorType(Guid ConfiguratorID)
        {
           return m_oRemoteDataAccessSQL.GetConfiguratorType(ConfiguratorID);
        }


        #region Credit Memo Updates
        /// <summary>
        /// The credit memo methods in this region all forward directly. None of them calls
        /// SetContext or retries on an invalid token.
        /// </summary>
        public override CommonLibrary.CreditMemo GetCreditMemo(Guid ID)
        {
            return m_oRemoteDataAccessSQL.GetCreditMemo(ID);
        }

        public override DataSet GetCreditMemosForDisplay(Guid ClientID)
		{
		   return m_oRemoteDataAccessSQL.GetCreditMemosForDisplay(ClientID);
		}

        /// <summary>
        /// Overload with no ClientID argument. It calls the parameterless member method rather than
        /// passing an empty Guid to the other overload.
        /// </summary>
        public override DataSet GetCreditMemosForDisplay()
        {
            return m_oRemoteDataAccessSQL.GetCreditMemosForDisplay();
        }

        public override CommonLibrary.CreditMemoType GetCreditMemoType(Guid CreditMemoTypeID)
        {
            return m_oRemoteDataAccessSQL.GetCreditMemoType(CreditMemoTypeID);
        }
        #endregion

        #region Custom Setup Charges
        /// <summary>
        /// Setup charges are keyed by an int ID. The lookup still uses the SetContext, check,
        /// reinitialise and retry sequence.
        /// </summary>
        public override CommonLibrary.CustomSetupCharge GetCustomSetupCharge(int CustomSetupChargeID)
        {
            SetContext();
            var oReturnValue = GetCustomSetupChargeP(CustomSetupChargeID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oReturnValue = GetCustomSetupChargeP(CustomSetupChargeID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oReturnValue;
        }
        #endregion

        public override Guid GetDefaultPayTerms(Guid ClientID)
        {
            return m_oRemoteDataAccessSQL.GetDefaultPayTerms(ClientID);
        }

        public override Guid GetDefaultShippingMethods(Guid ClientID)
        {
            return m_oRemoteDataAccessSQL.GetDefaultShippingMethods(ClientID);
        }

        /// <summary>
        /// Fetches the list once per call without keeping it. HasDeferredConversionCompleted relies
        /// on this, so each of its checks reads a fresh list.
        /// </summary>
        public override DeferredConversionDataList GetDeferredConversionData()
        {
            DeferredConversionDataList DeferredConversionData = m_oRemoteDataAccessSQL.GetDeferredConversionData();

            return DeferredConversionData;
        }

        /// <summary>
        /// Casts the enum to int and looks for a row with that ID. It returns that row's Completed
        /// flag, and false when no row matches.
        /// </summary>
        public override bool HasDeferredConversionCompleted(DeferredConversion deferredConversion)
        {
            bool bReturnValue = false;

            // FirstOrDefault takes the first match in list order, so duplicate IDs resolve to the
            // earliest row. Example: deferredConversion cast to int is 4, and rows with IDs 2 and
            // 4 have Completed false and true, giving true. A null list from the member call would
            // make FirstOrDefault throw ArgumentNullException.
            DeferredConversionData deferredConversionData = GetDeferredConversionData().FirstOrDefault((DeferredConversionData item) =>
            {
                return item.ID == (int)deferredConversion;
            });

            // A missing row leaves bReturnValue at its initial false. Callers therefore cannot
            // tell "not completed" apart from "unknown conversion".
            if (deferredConversionData != null)
            {
                bReturnValue = deferredConversionData.Completed;
            }

            return bReturnValue;
        }

		public override DataSet GetDiscountInfoForClient(Guid ClientID)
		{
		   return m_oRemoteDataAccessSQL.GetDiscountInfoForClient(ClientID);
		}

		public override DataSet GetDiscountInfoForClientShipAddr(Guid ShipID)
		{
		   return m_oRemoteDataAccessSQL.GetDiscountInfoForClientShipAddr(ShipID);
		}


		/// <summary>
		/// Takes no arguments. The retry simply calls GetFaxDataTypeP a second time after
		/// reinitialising.
		/// </summary>
		public override CommonLibrary.FaxDataTypes GetFaxDataType()
		{
			SetContext();
			CommonLibrary.FaxDataTypes oReturnValue = GetFaxDataTypeP();
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetFaxDataTypeP();
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}


		/// <summary>
		/// IncludeFaxData is sent unchanged on both attempts, so the retry asks for the same
		/// content as the first call.
		/// </summary>
		public override CommonLibrary.FaxQueueData GetFaxQueueData(Guid ID, bool IncludeFaxData)
		{
			SetContext();
			CommonLibrary.FaxQueueData oReturnValue = GetFaxQueueDataP(ID, IncludeFaxData);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetFaxQueueDataP(ID, IncludeFaxData);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}


		/// <summary>
		/// Lists fax queue entries under ParentID filtered by status. Both values are repeated
		/// exactly on the retry.
		/// </summary>
		public override CommonLibrary.FaxQueueDataList GetFaxQueueForDisplay(Guid ParentID, CommonLibrary.FaxStatuses status)
		{
			SetContext();
			CommonLibrary.FaxQueueDataList oReturnValue = GetFaxQueueForDisplayP(ParentID, status);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetFaxQueueForDisplayP(ParentID, status);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}


		/// <summary>
		/// Returns whatever string GetGroupNameForUserP yields for the user. A null or empty result
		/// is passed through without checks.
		/// </summary>
		public override string GetGroupNameForUser(Guid UserID)
		{
			SetContext();
			string oReturnValue = GetGroupNameForUserP(UserID);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetGroupNameForUserP(UserID);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}


		public override GroupSecuritysList GetGroupSecuritys()
		{
			return m_oRemoteDataAccessSQL.GetGroupSecuritys();
		}

		#region Pricing Hash Codes
		/// <summary>
		/// Reads the pricing hash codes stored for a quote through the two-attempt token pattern.
		/// </summary>
		public override WeltaRia.WebCommon.LineItemMasterHashCodeList GetHashCodesForQuote(Guid QuoteID)
		{
			SetContext();
			WeltaRia.WebCommon.LineItemMasterHashCodeList oReturnValue = GetHashCodesForQuoteP(QuoteID);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetHashCodesForQuoteP(QuoteID);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}
        #endregion


        #region Centralized Product Filtering
        /// <summary>
        /// The nullable clientID and brandID are forwarded as given, null included. Any meaning of
        /// a missing client or brand is left to LoadCentralizedProductFilterSetsP.
        /// </summary>
        public override CentralizedProductFilterRuleSets LoadCentralizedProductFilterSets(Guid? clientID, ClientGroupingList clientGroupings, int? brandID)
        {
            SetContext();
            CentralizedProductFilterRuleSets oReturnValue = LoadCentralizedProductFilterSetsP(clientID, clientGroupings, brandID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oReturnValue = LoadCentralizedProductFilterSetsP(clientID, clientGroupings, brandID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oReturnValue;
        }
        #endregion


        /// <summary>
        /// Direct delegation. The DataSet comes back from the member call untouched.
        /// </summary>
        public override DataSet GetInstallerClientList(Guid InstallerID)
		{
		   return m_oRemoteDataAccessSQL.GetInstallerClientList(InstallerID);
		}

        public override IntegrationLog.IntegrationLog GetIntegrationLog(Int32 ID)
        {
            return m_oRemoteDataAccessSQL.GetIntegrationLog(ID);
        }

        /// <summary>
        /// Loads the list of integration log sources. It retries once after reinitialising if the
        /// token check fails.
        /// </summary>
        public override IntegrationLogSourceList GetIntegrationLogSources()
        {
            SetContext();
            IntegrationLogSourceList oReturnValue = GetIntegrationLogSourcesP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oReturnValue = GetIntegrationLogSourcesP();
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oReturnValue;
        }


        /// <summary>
        /// When the first token check fails, GetIntegrationLogTransactionIDP runs twice. Only the
        /// second result is returned, and the first value is discarded.
        /// </summary>
        public override Int32 GetIntegrationLogTransactionID()
        {
            SetContext();
            Int32 oReturnValue = GetIntegrationLogTransactionIDP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oReturnValue = GetIntegrationLogTransactionIDP();
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oReturnValue;
        }


        /// <summary>
        /// Resolves a source name to its int ID. The name string is passed unchanged to both
        /// attempts, with no trimming or null check here.
        /// </summary>
        public override Int32 GetIntegrationSourceID(string sourceName)
        {
            SetContext();
            Int32 oReturnValue = GetIntegrationSourceIDP(sourceName);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oReturnValue = GetIntegrationSourceIDP(sourceName);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oReturnValue;
        }


		/// <summary>
		/// Returns an int invoice method for the client. No mapping to an enum or range check
		/// happens here.
		/// </summary>
		public override int GetInvoiceMethod(Guid ClientID)
		{
			SetContext();
			int oReturnValue = GetInvoiceMethodP(ClientID);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetInvoiceMethodP(ClientID);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}


		public override CommonLibrary.Quotation.LineItemMasterLimitedList GetLimitedLineItemMasterInfo(string QuoteNumber)
		{
			return m_oRemoteDataAccessSQL.GetLimitedLineItemMasterInfo(QuoteNumber);
		}

		/// <summary>
		/// The ref list is passed straight through. Any reassignment or change made by the member
		/// method is visible in the caller's variable afterwards.
		/// </summary>
		public override ZALDETIA.CommonLibrary.Quotation.LineItemIDList GetLineItemIDListForUnitConfigConversion(System.Guid LIMasterID, ref List<Guid> LineItemIDList)
		{
			return m_oRemoteDataAccessSQL.GetLineItemIDListForUnitConfigConversion(LIMasterID, ref LineItemIDList);
		}


		public override List<Guid> GetLineItemIDsFromLineItemMasterID(Guid LineItemMasterID)
		{
		   return m_oRemoteDataAccessSQL.GetLineItemIDsFromLineItemMasterID(LineItemMasterID);
		}

		/// <summary>
		/// Overload that passes the caller's open SqlConnection and SqlTransaction along. The
		/// lookup can then run inside a transaction the caller controls. There is no token retry on
		/// this path either.
		/// </summary>
		public override List<Guid> GetLineItemIDsFromLineItemMasterID(Guid LineItemMasterID, SqlConnection conn, SqlTransaction trans)
		{
		   return m_oRemoteDataAccessSQL.GetLineItemIDsFromLineItemMasterID(LineItemMasterID, conn, trans);
		}


		#region  Quote Version Control
		/// <summary>
		/// Reads the hash code audit entries for one line item master, retrying once after
		/// InitializeRemoteComponent(true) if the token check fails.
		/// </summary>
		public override ZALDETIA.CommonLibrary.Quotation.LineItemMasterHashCodeAuditList GetLineItemMasterHashCodes(Guid LineItemMasterID)
		{
			SetContext();
			ZALDETIA.CommonLibrary.Quotation.LineItemMasterHashCodeAuditList oReturnValue = GetLineItemMasterHashCodesP(LineItemMasterID);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetLineItemMasterHashCodesP(LineItemMasterID);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}

		public override string GetLineItemMasterHashCodeXML(int ID)
		{
		   return m_oRemoteDataAccessSQL.GetLineItemMasterHashCodeXML(ID);
		}

		/// <summary>
		/// Has no return value, so only the token check decides the outcome. When the first check
		/// fails, AddLineItemMasterBomUpdateHistoryP is called a second time with the same six
		/// arguments. Success means the method returns without throwing.
		/// </summary>
		public override void AddLineItemMasterBomUpdateHistory(Guid QuoteID, Guid LineItemID, Guid UserID, int MasterNumber, int MinorNumber, int pkVersion)
		{
			SetContext();
			AddLineItemMasterBomUpdateHistoryP(QuoteID, LineItemID, UserID, MasterNumber, MinorNumber, pkVersion);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				AddLineItemMasterBomUpdateHistoryP(QuoteID, LineItemID, UserID, MasterNumber, MinorNumber, pkVersion);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
		}
		#endregion

		public override List<Guid> GetLineItemMasterIDs(Guid QuoteID)
		{
		   return m_oRemoteDataAccessSQL.GetLineItemMasterIDs(QuoteID);
		}


		/// <summary>
		/// Name lookup by machine ID using the same two-attempt token sequence.
		/// </summary>
		public override string GetMachineName(Guid MachineID)
		{
			SetContext();
			string oReturnValue = GetMachineNameP(MachineID);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetMachineNameP(MachineID);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}

		/// <summary>
		/// The two GetBrandIDs overloads both forward directly. This one narrows by configurator
		/// type and PK version.
		/// </summary>
		public override List<Int32> GetBrandIDs(Int32 ConfiguratorType, Int32 PKVersion)
		{
		   return m_oRemoteDataAccessSQL.GetBrandIDs(ConfiguratorType, PKVersion);
		}


		public override List<Int32> GetBrandIDs()
		{
		   return m_oRemoteDataAccessSQL.GetBrandIDs();
		}


		#region Multiple DLL
        /// <summary>
        /// Toggles catalog version filtering through the token-checked call. It then sets
        /// GlobalSettings to null.
        /// </summary>
        public override bool SetCatalogVersionFilteringRulesEnabled(bool Enabled)
        {
            SetContext();
            bool oReturnValue = SetCatalogVersionFilteringRulesEnabledP(Enabled);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oReturnValue = SetCatalogVersionFilteringRulesEnabledP(Enabled);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            // Runs only after a successful attempt, since the second failed check throws first.
            // Later readers of GlobalSettings then see null, not the value held before the flag
            // changed.
            GlobalSettings = null;
            return oReturnValue;
        }


		/// <summary>
		/// All three arguments, including IncludeArchivedAndPurged, are repeated unchanged on the
		/// retry.
		/// </summary>
		public override List<int> GetVersionsByBrand(Int32 BrandID, ZALDETIA.CommonLibrary.VersionType RuleType, bool IncludeArchivedAndPurged)
		{
			SetContext();
			List<int> oReturnValue = GetVersionsByBrandP(BrandID, RuleType, IncludeArchivedAndPurged);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetVersionsByBrandP(BrandID, RuleType, IncludeArchivedAndPurged);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}
		
		/// <summary>
		/// The shorter overload always passes true for IncludeArchivedAndPurged, so it goes through
		/// the token-checked three-argument version above. It does not call a P method itself.
		/// </summary>
		public override List<Int32> GetVersionsByBrand(Int32 BrandID, ZALDETIA.CommonLibrary.VersionType RuleType)
        {
			return GetVersionsByBrand(BrandID, RuleType, true);
		}


		/// <summary>
		/// Returns the brand IDs for which GetBrandIDsHasPKDLLListFileP reports a list file,
		/// retrying once on an invalid token.
		/// </summary>
		public override List<Int32> GetBrandIDsHasPKDLLListFile()
		{
			SetContext();
			List<Int32> oReturnValue = GetBrandIDsHasPKDLLListFileP();
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetBrandIDsHasPKDLLListFileP();
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}


		/// <summary>
		/// Single yes or no answer across brands, produced by AllBandsHasPKDLLListFileP, with the
		/// usual single retry.
		/// </summary>
		public override bool AllBandsHasPKDLLListFile()
		{
			SetContext();
			bool oReturnValue = AllBandsHasPKDLLListFileP();
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = AllBandsHasPKDLLListFileP();
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}

		/// <summary>
		/// Forwards directly, so the purge marking runs through the member object without
		/// SetContext or a token check.
		/// </summary>
		public override void MarkPKBrandVersionsForPurging()
		{
			m_oRemoteDataAccessSQL.MarkPKBrandVersionsForPurging();
		}

		public override PKBrandDependenciesList GetPKVersionsForPurge(List<int> versionsToCheck, bool brandSpecific)
		{
			return null;
		}


		/// <summary>
		/// All three keys (configurator, PK version, brand) go to PKBrandHasDLLListFileP on each
		/// attempt.
		/// </summary>
		public override bool PKBrandHasDLLListFile(Guid ConfiguratorID, Int32 PKVersion, Int32 BrandID)
		{
			SetContext();
			bool oReturnValue = PKBrandHasDLLListFileP(ConfiguratorID, PKVersion, BrandID);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = PKBrandHasDLLListFileP(ConfiguratorID, PKVersion, BrandID);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}


		/// <summary>
		/// Fetches version filter rules for one client and rule type through the two-attempt token
		/// pattern.
		/// </summary>
		public override VersionFilterRuleList GetBrandVersionFilteringRules(Guid ClientID, ZALDETIA.CommonLibrary.VersionType RuleType)
		{
			SetContext();
			VersionFilterRuleList oReturnValue = GetBrandVersionFilteringRulesP(ClientID, RuleType);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetBrandVersionFilteringRulesP(ClientID, RuleType);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}


		/// <summary>
		/// Returns rules grouped in a dictionary keyed by Guid. The IntegrationID string is
		/// forwarded as is on each attempt.
		/// </summary>
		public override Dictionary<Guid, List<VersionFilterRule>> GetBrandVersionFilteringRulesByClientIntegrationID(string IntegrationID, ZALDETIA.CommonLibrary.VersionType RuleType)
		{
			SetContext();
			Dictionary<Guid, List<VersionFilterRule>> oReturnValue = GetBrandVersionFilteringRulesByClientIntegrationIDP(IntegrationID, RuleType);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetBrandVersionFilteringRulesByClientIntegrationIDP(IntegrationID, RuleType);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}


		/// <summary>
		/// Returns a list rather than a single Guid, so one integration ID can yield several
		/// clients or none.
		/// </summary>
		public override List<Guid> GetClientByClientIntegrationID(string IntegrationID)
		{
			SetContext();
			List<Guid> oReturnValue = GetClientByClientIntegrationIDP(IntegrationID);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetClientByClientIntegrationIDP(IntegrationID);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}


		/// <summary>
		/// Combines client, brand and PK version in one lookup. A failed second token check throws
		/// instead of returning a partial list.
		/// </summary>
		public override VersionFilterRuleList GetAvailableBrandVersionsByClient(Guid clientID, int brandID, int PKVersion)
		{
			SetContext();
			VersionFilterRuleList oReturnValue = GetAvailableBrandVersionsByClientP(clientID, brandID, PKVersion);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetAvailableBrandVersionsByClientP(clientID, brandID, PKVersion);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}
		#endregion


		/// <summary>
		/// Looks up pay terms by their code string, where GetPayTerm below uses the Guid.
		/// </summary>
		public override PayTerms GetPayTermByCode(string payTermsCode)
		{
			SetContext();
			CommonLibrary.PayTerms oReturnValue = GetPayTermByCodeP(payTermsCode);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetPayTermByCodeP(payTermsCode);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}


		public override PayTerms GetPayTerm(Guid PayTermsID)
		{
			SetContext();
			CommonLibrary.PayTerms oReturnValue = GetPayTermP(PayTermsID);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetPayTermP(PayTermsID);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}


		/// <summary>
		/// The two GetPKType overloads resolve the type either from a PK version with a
		/// configurator ID or from a version Guid. Each is token-checked separately.
		/// </summary>
		public override CommonLibrary.PKTypes GetPKType(Int32 PKVersion, Guid ConfiguratorID)
		{
			SetContext();
			CommonLibrary.PKTypes oReturnValue = GetPKTypeP(PKVersion, ConfiguratorID);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetPKTypeP(PKVersion, ConfiguratorID);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}


		public override CommonLibrary.PKTypes GetPKType(Guid VersionID)
		{
			SetContext();
			CommonLibrary.PKTypes oReturnValue = GetPKTypeP(VersionID);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetPKTypeP(VersionID);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}


		/// <summary>
		/// Converts a version number and configurator to the version Guid. GetPKVersionNumber goes
		/// the other way, and both delegate directly.
		/// </summary>
		public override System.Guid GetPKVersionID(Int32 PKVersion, System.Guid ConfiguratorID)
		{
			return m_oRemoteDataAccessSQL.GetPKVersionID(PKVersion, ConfiguratorID);
		}

		public override int GetPKVersionNumber(System.Guid VersionID)
		{
			return m_oRemoteDataAccessSQL.GetPKVersionNumber(VersionID);
		}

		public override bool GetPrepayStatus(Guid ClientID)
		{
			return m_oRemoteDataAccessSQL.GetPrepayStatus(ClientID);
		}


		public override string GetPresetName(Guid PresetID)
		{
			SetContext();
			string oReturnValue = GetPresetNameP(PresetID);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetPresetNameP(PresetID);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}


		/// <summary>
		/// Returns the preset percentage as a float, as GetPresetPercentP supplies it. No scaling
		/// happens here.
		/// </summary>
		public override float GetPresetPercent(Guid PresetID)
		{
			SetContext();
			float oReturnValue = GetPresetPercentP(PresetID);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetPresetPercentP(PresetID);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}


		public override ClientsStruct GetQuoteClientInfo(Guid gQuoteID)
		{
		   return m_oRemoteDataAccessSQL.GetQuoteClientInfo(gQuoteID);
		}


		/// <summary>
		/// Finds the quote that owns a line item, using the same check, reinitialise and retry
		/// steps.
		/// </summary>
		public override Guid GetQuoteID(Guid LineItemID)
		{
			SetContext();
			Guid oReturnValue = GetQuoteIDP(LineItemID);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetQuoteIDP(LineItemID);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}

		/// <summary>
		/// Same as GetQuoteID but keyed by an integration ID string.
		/// </summary>
		public override Guid GetQuoteIDByIntegrationID(string IntegrationID)
		{
			SetContext();
			Guid oReturnValue = GetQuoteIDByIntegrationIDP(IntegrationID);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetQuoteIDByIntegrationIDP(IntegrationID);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}

		public override QuoteInfoList GetQuoteIDs()
		{
		   return m_oRemoteDataAccessSQL.GetQuoteIDs();
		}

		/// <summary>
		/// The rename runs again after reinitialising when the first token check fails. Only the
		/// bool from the last attempt is returned.
		/// </summary>
		public override bool UpdateProjectName(int projectID, string projectName)
		{
			SetContext();
			bool oReturnValue = UpdateProjectNameP(projectID, projectName);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = UpdateProjectNameP(projectID, projectName);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}

		public override ProjectConfigQuestionList LoadProjectQuestionsConfig()
		{
			SetContext();
			ProjectConfigQuestionList oReturnValue = LoadProjectQuestionsConfigP();
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = LoadProjectQuestionsConfigP();
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}

		/// <summary>
		/// projectID is set to -1 first. The out argument of each AddOrSaveProjectP call then
		/// overwrites it, because an out parameter is always assigned by the callee before it
		/// returns normally. lastServerUpdate is sent unchanged on the retry.
		/// </summary>
		public override bool AddOrSaveProject(ProjectData project, out int projectID, DateTime lastServerUpdate)
		{
			SetContext();
			projectID = -1;
			bool oReturnValue = AddOrSaveProjectP(project, out projectID, lastServerUpdate);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = AddOrSaveProjectP(project, out projectID, lastServerUpdate);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}

		/// <summary>
		/// Loads one project by its int ID through the two-attempt token pattern.
		/// </summary>
		public override ProjectData LoadProject(int projectID)
		{
			SetContext();
			ProjectData oReturnValue = LoadProjectP(projectID);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = LoadProjectP(projectID);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}

		/// <summary>
		/// lastUpdated and hashCode are first set to DateTime.MinValue and -1. Each P call
		/// overwrites both through its out arguments, so the values returned come from the last
		/// attempt made.
		/// </summary>
		public override bool GetProjectLastServerUpdateAndHashcode(int projectID, out DateTime lastUpdated, out int hashCode)
		{
			SetContext();
			lastUpdated = DateTime.MinValue;
			hashCode = -1;
			bool oReturnValue = GetProjectLastServerUpdateAndHashcodeP(projectID, out lastUpdated, out hashCode);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetProjectLastServerUpdateAndHashcodeP(projectID, out lastUpdated, out hashCode);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}

		/// <summary>
		/// UseOpportunityIDForProjects and both strings are forwarded together. How they choose the
		/// lookup is decided in GetProjectIDP.
		/// </summary>
		public override int GetProjectID(string projectName, string opportunityID, bool UseOpportunityIDForProjects)
		{
			SetContext();
			int oReturnValue = GetProjectIDP(projectName, opportunityID, UseOpportunityIDForProjects);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetProjectIDP(projectName, opportunityID, UseOpportunityIDForProjects);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}

		public override string GetProjectName(int projectID)
		{
			SetContext();
			string oReturnValue = GetProjectNameP(projectID);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetProjectNameP(projectID);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}

		/// <summary>
		/// Unlock runs through the same retry sequence. The result is whatever bool UnlockProjectP
		/// returned last.
		/// </summary>
		public override bool UnlockProject(int projectID)
		{
			SetContext();
			bool oReturnValue = UnlockProjectP(projectID);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = UnlockProjectP(projectID);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}

		/// <summary>
		/// stealLock and userID are sent again unchanged on the retry. prevLock starts as NotLocked
		/// and ends up holding the value from the last call made.
		/// </summary>
		public override LockReason GetProjectLock(int projectID, Guid userID, bool stealLock, out LockReason prevLock)
		{
			SetContext();
			prevLock = LockReason.NotLocked;
			LockReason oReturnValue = GetProjectLockP(projectID, userID, stealLock, out prevLock);
			if (InvalidToken())
			{
				InitializeRemoteComponent(true);
				oReturnValue = GetProjectLockP(projectID, userID, stealLock, out prevLock);
				if (InvalidToken())
					throw CommonFunctions.CreateInvalidTokenMessageException();
			}
			return oReturnValue;
		}

		/// <summary>
		/// Quote locks go straight to m_oRemoteDataAccessSQL without the token retry used by
		/// GetProjectLock.
		/// </summary>
		public override LockReason GetQuoteLock(Guid QuoteID, Guid UserID)
		{
			return m_oRemoteDataAccessSQL.GetQuoteLock(QuoteID, UserID);
		}


		/// <summary>
		/// The two schema version overloads look up by quote Guid or by quote number string, both
		/// by direct delegation.
		/// </summary>
		public override ZALDETIA.CommonLibrary.Quotation.QuoteRowSchemaVersions GetQuoteSchemaVersion(System.Guid QuoteID)
		{
		   return m_oRemoteDataAccessSQL.GetQuoteSchemaVersion(QuoteID);
		}

		public override ZALDETIA.CommonLibrary.Quotation.QuoteRowSchemaVersions GetQuoteSchemaVersion(string QuoteNumber)
		{
		   return m_oRemoteDataAccessSQL.GetQuoteSchemaVersion(QuoteNumber);
		}

		public override QuoteStatus GetQuoteStatus(Guid QuoteID)
		{
		   return m_oRemoteDataAccessSQL.GetQuoteStatus(QuoteID);
		}

		/// <summary>
		/// Direct delegation. Whatever pending action value the member call reports for the quote
		/// comes back unchanged.
		/// </summary>
		public override ZALDETIA.CommonLibrary.Quotation.QuoteVerificationPendingActions GetQuoteVerificationPendingActionForQuote(System.Guid QuoteID)
		{
		   return m_oRemoteDataAccessSQL.GetQuoteVerificationPendingActionForQuote(QuoteID);
		}
		#endregion
	}
}
