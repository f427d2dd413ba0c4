/*
 * Forwards scheduling, quote, client-grouping, print-header, shipping-calendar and rule-publishing
 * requests to the data layer for this partial RemotedDataAccessSQL class. Most methods follow one
 * sequence: SetContext, call a private counterpart whose name ends in P, read InvalidToken, and if
 * it is set call InitializeRemoteComponent(true) and repeat the counterpart once. If the token is
 * still invalid after that, they throw the exception built by
 * CommonFunctions.CreateInvalidTokenMessageException. The other methods pass their arguments
 * straight to the m_oRemoteDataAccessSQL field with no context call and no retry. Two
 * client-history methods call the m_oDataAccess field inside the same retry sequence. The shared
 * state touched here is those two fields and the token status that InvalidToken reports.
 */
using System;

namespace ZALDETIA.RemoteDataAccessSQL
{
	/// <summary>Implements remote database access methods.</summary>
	public partial class RemotedDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL, ZALDETIA.UserManagement.IUserManagementDataAccess
	{
		#region " ResourceSchedulingService "

		// ================================================================================
		/// <summary>
		///  Gets touch time data, both committed and tentative, for a given period of days.
		/// </summary>
		/// <param name="licenseID">The license id.</param>
		public override System.Data.DataSet GetTouchTimeData(int licenseID)
		{
			// SetContext runs once, before the first attempt; the retry after
			// InitializeRemoteComponent goes ahead without calling it again.
			SetContext();

			// The first attempt's DataSet is kept only when the token is still valid afterwards;
			// otherwise the retry's result overwrites it.
			System.Data.DataSet oSet = GetTouchTimeDataP(licenseID);

			// The token is checked only after the attempt has run, not before, so an invalid token
			// costs one round trip whose result is thrown away.
			if (this.InvalidToken())
			{
				// Passing true makes InitializeRemoteComponent rebuild the remote component before
				// the single retry; there is no loop, so at most two attempts are made.
				this.InitializeRemoteComponent(true);
				oSet = GetTouchTimeDataP(licenseID);
				if (this.InvalidToken())
				{
					// A second invalid token ends the call with an exception instead of returning
					// data, so callers never get a result fetched under a token reported invalid.
					throw CommonFunctions.CreateInvalidTokenMessageException();
				}
			}

			// Example: valid token on the first try returns after one call; invalid then valid
			// returns the second DataSet after two calls; invalid twice throws.
			return oSet;
		}

		// ================================================================================
		/// <summary>
		///  Gets the touch time information for quote.
		/// </summary>
		/// <param name="Quote">The quote.</param>
		public override System.Data.DataTable GetTouchTimeInfoForQuote(ResourceSchedulingClassLibrary.QuoteInformation Quote)
		{
			SetContext();

			// Same two-attempt rule as GetTouchTimeData, here for one quote, whose
			// QuotationInformation object is handed unchanged to both attempts.
			System.Data.DataTable dt = GetTouchTimeInfoForQuoteP(Quote);

			if (this.InvalidToken())
			{
				// The table from the failed first attempt is dropped, not merged, once the
				// component is rebuilt.
				this.InitializeRemoteComponent(true);
				dt = GetTouchTimeInfoForQuoteP(Quote);
				if (this.InvalidToken())
				{
					throw CommonFunctions.CreateInvalidTokenMessageException();
				}
			}

			return dt;
		}

		// ================================================================================
		/// <summary>
		///  Gets the unavailable dates for resource group.
		/// </summary>
		/// <param name="resourceGroupID">The resource group ID.</param>
		public override System.Collections.Generic.List<DateTime> GetUnavailableDatesForResourceGroup(int resourceGroupID, bool recentOnly)
		{
			SetContext();

			// recentOnly is passed through unchanged on both attempts; how it narrows the dates is
			// decided inside GetUnavailableDatesForResourceGroupP.
			System.Collections.Generic.List<DateTime> oList = GetUnavailableDatesForResourceGroupP(resourceGroupID, recentOnly);

			if (this.InvalidToken())
			{
				this.InitializeRemoteComponent(true);
				oList = GetUnavailableDatesForResourceGroupP(resourceGroupID, recentOnly);
				if (this.InvalidToken())
				{
					throw CommonFunctions.CreateInvalidTokenMessageException();
				}
			}

			// The list returned is the one from the last attempt that ran, which under the checks
			// above is always an attempt with a valid token.
			return oList;
		}

		// ================================================================================
		/// <summary>
		///  Gets the unavailable dates for user.
		/// </summary>
        public override System.Collections.Generic.List<DateTime> GetUnavailableDatesForUser(System.Guid userID, bool recentOnly)
		{
			SetContext();

            // Keyed by the user's Guid rather than the integer resource group ID used by
            // GetUnavailableDatesForResourceGroup, with the same recentOnly pass-through and
            // retry.
            System.Collections.Generic.List<DateTime> oList = GetUnavailableDatesForUserP(userID, recentOnly);

			if (this.InvalidToken())
			{
				this.InitializeRemoteComponent(true);
                oList = GetUnavailableDatesForUserP(userID, recentOnly);
				if (this.InvalidToken())
				{
					throw CommonFunctions.CreateInvalidTokenMessageException();
				}
			}

			return oList;
		}

		// ================================================================================
		/// <summary>
		///  Loads the appointments for contacts.
		/// </summary>
		/// <param name="alUsers">The al users.</param>
		/// <param name="dtStartDate">The dt start date.</param>
		/// <param name="dtEndDate">The dt end date.</param>
		/// <param name="userContext">The user context.</param>
		public override System.Collections.Generic.List<ResourceSchedulingClassLibrary.AppointmentObject> LoadAppointmentsForContacts(System.Collections.Generic.List<MindFusion.Scheduling.Contact> alUsers, DateTime dtStartDate, DateTime dtEndDate, int userContext)
		{
			SetContext();

            // Both attempts receive the same alUsers list instance, the same start and end dates
            // and the same userContext integer.
            System.Collections.Generic.List<ResourceSchedulingClassLibrary.AppointmentObject> oList = LoadAppointmentsForContactsP(alUsers, dtStartDate, dtEndDate, userContext);

			if (this.InvalidToken())
			{
				this.InitializeRemoteComponent(true);
				// The retry loads the whole date range again for every contact; nothing from the
				// first attempt's list is reused.
				oList = LoadAppointmentsForContactsP(alUsers, dtStartDate, dtEndDate, userContext);
				if (this.InvalidToken())
				{
					throw CommonFunctions.CreateInvalidTokenMessageException();
				}
			}

			return oList;
		}

		// ================================================================================
		/// <summary>
		///  Loads the resource groups.
		/// </summary>
        public override System.Collections.Generic.List<ResourceSchedulingClassLibrary.ResourceGroup> LoadResourceGroups(System.Guid UserID, int licenseID)
		{
			SetContext();

            // UserID and licenseID go unchanged to LoadResourceGroupsP on both attempts.
            System.Collections.Generic.List<ResourceSchedulingClassLibrary.ResourceGroup> oList = LoadResourceGroupsP(UserID, licenseID);

			if (this.InvalidToken())
			{
				this.InitializeRemoteComponent(true);
				oList = LoadResourceGroupsP(UserID, licenseID);
				if (this.InvalidToken())
				{
					throw CommonFunctions.CreateInvalidTokenMessageException();
				}
			}

			return oList;
		}

		// ================================================================================
		/// <summary>
		///  Saves the appointment.
		/// </summary>
		/// <param name="oAppointment">The o appointment.</param>
		/// <param name="UserContext">The user context.</param>
		public override string SaveAppointment(ResourceSchedulingClassLibrary.AppointmentObject oAppointment, int UserContext)
		{

			SetContext();
			// bSaveSucceeded holds the string SaveAppointmentP returns, not a Boolean; the string
			// is passed back to the caller as is.
			string bSaveSucceeded = SaveAppointmentP(oAppointment, UserContext);
			if (this.InvalidToken())
			{
				this.InitializeRemoteComponent(true);
				// On retry the same appointment object is saved a second time with the same
				// UserContext.
				bSaveSucceeded = SaveAppointmentP(oAppointment, UserContext);
				if (this.InvalidToken())
				{
					throw CommonFunctions.CreateInvalidTokenMessageException();
				}
			}
			// Returns the string from the second save when a retry happened, otherwise from the
			// first.
			return bSaveSucceeded;
		}

		// ================================================================================
		/// <summary>
		///  Saves the appointment cancellation reasons.
		/// </summary>
		/// <param name="reasons">The reasons.</param>
		public override void SaveAppointmentCancellationReasons(System.Data.DataTable reasons)
		{
			SetContext();

			// With no return value, this method judges the outcome only by the token check; an
			// exception from SaveAppointmentCancellationReasonsP propagates before that check is
			// reached.
			SaveAppointmentCancellationReasonsP(reasons);

			if (this.InvalidToken())
			{
				this.InitializeRemoteComponent(true);
				// The whole reasons table is sent again on retry, not just rows that might have
				// changed.
				SaveAppointmentCancellationReasonsP(reasons);
				if (this.InvalidToken())
				{
					throw CommonFunctions.CreateInvalidTokenMessageException();
				}
			}
		}

		// ================================================================================
		/// <summary>
		///  Saves the resource group.
		/// </summary>
		/// <param name="oGroup">The o group.</param>
		public override void SaveResourceGroup(ResourceSchedulingClassLibrary.ResourceGroup oGroup, int licenseID)
		{
			SetContext();

			// licenseID travels with the group on both attempts; the group object itself is passed
			// by reference and not copied here.
			SaveResourceGroupP(oGroup, licenseID);

			if (this.InvalidToken())
			{
				this.InitializeRemoteComponent(true);
				SaveResourceGroupP(oGroup, licenseID);
				if (this.InvalidToken())
				{
					throw CommonFunctions.CreateInvalidTokenMessageException();
				}
			}
		}

		// ================================================================================
		/// <summary>
		///  Saves the touch time info for quote.
		/// </summary>
		/// <param name="LineItemTouchTimes">The line item touch times.</param>
		public override void SaveTouchTimeInfoForQuote(System.Data.DataTable LineItemTouchTimes)
		{
			SetContext();

			// The same LineItemTouchTimes table is written on both attempts when a retry is
			// needed.
			SaveTouchTimeInfoForQuoteP(LineItemTouchTimes);

			if (this.InvalidToken())
			{
				this.InitializeRemoteComponent(true);
				SaveTouchTimeInfoForQuoteP(LineItemTouchTimes);
				if (this.InvalidToken())
				{
					throw CommonFunctions.CreateInvalidTokenMessageException();
				}
			}
		}

		// ================================================================================
		/// <summary>
		///  Saves the unavailable dates for resource group.
		/// </summary>
		/// <param name="resourceGroupID">The resource group ID.</param>
		/// <param name="modifiedDateTimes">The modified date times.</param>
		public override void SaveUnavailableDatesForResourceGroup(int resourceGroupID, System.Collections.Generic.List<DateTime> modifiedDateTimes)
		{
			SetContext();

			// modifiedDateTimes is the same list instance on both attempts; this method does not
			// check it for null or empty.
			SaveUnavailableDatesForResourceGroupP(resourceGroupID, modifiedDateTimes);

			if (this.InvalidToken())
			{
				this.InitializeRemoteComponent(true);
				SaveUnavailableDatesForResourceGroupP(resourceGroupID, modifiedDateTimes);
				if (this.InvalidToken())
				{
					throw CommonFunctions.CreateInvalidTokenMessageException();
				}
			}
		}

		// ================================================================================
        public override void SaveUnavailableDatesForUser(System.Guid userID, System.Collections.Generic.List<DateTime> modifiedDateTimes)
		{
			// Saves through SaveUnavailableDatesForUserP under the same two-attempt rule, keyed by
			// user Guid rather than the integer ID used by SaveUnavailableDatesForResourceGroup.
			SetContext();

            SaveUnavailableDatesForUserP(userID, modifiedDateTimes);

			if (this.InvalidToken())
			{
				this.InitializeRemoteComponent(true);
                SaveUnavailableDatesForUserP(userID, modifiedDateTimes);
				if (this.InvalidToken())
				{
					throw CommonFunctions.CreateInvalidTokenMessageException();
				}
			}
		}

		// ================================================================================
		/// <summary>
		///  Saves the user type of contact.
		/// </summary>
		/// <param name="userID">The user ID.</param>
		/// <param name="type">The type.</param>
        public override void SaveUserContactType(System.Guid userID, ResourceSchedulingClassLibrary.ContactType type)
		{
			SetContext();

            // The ContactType value is passed unchanged to SaveUserContactTypeP on both attempts.
            SaveUserContactTypeP(userID, type);

			if (this.InvalidToken())
			{
				this.InitializeRemoteComponent(true);
                SaveUserContactTypeP(userID, type);
				if (this.InvalidToken())
				{
					throw CommonFunctions.CreateInvalidTokenMessageException();
				}
			}
		}

		// ================================================================================
		/// <summary>
		///  Saves the users.
		/// </summary>
		/// <param name="dtUsers">The dt users.</param>
		public override void SaveUsers(System.Data.DataTable dtUsers)
		{
			SetContext();

			// The whole dtUsers table goes to SaveUsersP; a retry sends it again unchanged.
			SaveUsersP(dtUsers);

			if (this.InvalidToken())
			{
				this.InitializeRemoteComponent(true);
				SaveUsersP(dtUsers);
				if (this.InvalidToken())
				{
					throw CommonFunctions.CreateInvalidTokenMessageException();
				}
			}
		}

		// ================================================================================
		/// <summary>
		///  Updates the line item descriptions.
		/// </summary>
		/// <param name="LineItems">The line items.</param>
        public override void UpdateLineItemDescriptions(System.Collections.Generic.List<ResourceSchedulingClassLibrary.LineItemInformation> LineItems)
		{
			SetContext();

			// The list of line items is forwarded as is on both attempts; any per-item handling
			// happens in UpdateLineItemDescriptionsP.
			UpdateLineItemDescriptionsP(LineItems);

			if (this.InvalidToken())
			{
				this.InitializeRemoteComponent(true);
				UpdateLineItemDescriptionsP(LineItems);
				if (this.InvalidToken())
				{
					throw CommonFunctions.CreateInvalidTokenMessageException();
				}
			}
		}

		// ================================================================================
		/// <summary>
		///  Updates the planned ship dates.
		/// </summary>
		/// <param name="QuoteID">The quote ID.</param>
        public override void UpdatePlannedShipDates(System.Guid QuoteID)
		{
			SetContext();

			// This overload takes only the quote ID and calls the one-argument
			// UpdatePlannedShipDatesP; the overload below adds a Date and calls the matching
			// two-argument counterpart.
			UpdatePlannedShipDatesP(QuoteID);

			if (this.InvalidToken())
			{
				this.InitializeRemoteComponent(true);
				UpdatePlannedShipDatesP(QuoteID);
				if (this.InvalidToken())
				{
					throw CommonFunctions.CreateInvalidTokenMessageException();
				}
			}
		}

		// ================================================================================
		/// <summary>
		///  Updates the planned ship dates.
		/// </summary>
		/// <param name="QuoteID">The quote ID.</param>
		/// <param name="Date">The date.</param>
        public override void UpdatePlannedShipDates(System.Guid QuoteID, DateTime Date)
		{
			SetContext();

			// The explicit Date is forwarded on both attempts, so a retry writes the same date
			// again.
			UpdatePlannedShipDatesP(QuoteID, Date);

			if (this.InvalidToken())
			{
				this.InitializeRemoteComponent(true);
				UpdatePlannedShipDatesP(QuoteID, Date);
				if (this.InvalidToken())
				{
					throw CommonFunctions.CreateInvalidTokenMessageException();
				}
			}
		}

		// ================================================================================
		/// <summary>
		///  Updates the quote to scheduled status.
		/// </summary>
		/// <param name="oQuote">The o quote.</param>
        public override void UpdateQuoteToScheduledStatus(ResourceSchedulingClassLibrary.QuoteInformation oQuote)
		{
			SetContext();

			// The quote object goes to UpdateQuoteToScheduledStatusP on both attempts; this method
			// itself changes no status field.
			UpdateQuoteToScheduledStatusP(oQuote);

			if (this.InvalidToken())
			{
				this.InitializeRemoteComponent(true);
				UpdateQuoteToScheduledStatusP(oQuote);
				if (this.InvalidToken())
				{
					throw CommonFunctions.CreateInvalidTokenMessageException();
				}
			}
		}


		#endregion

		#region "BranchTransfer"

		/// <summary>
		/// Gets the line item installation charges for quote.
		/// </summary>
		/// <param name="QuoteID">The quote ID.</param>
        public override System.Data.DataTable GetLineItemInstallationChargesForQuote(System.Guid QuoteID, ZALDETIA.CommonLibrary.UserContexts userContext)
		{
			SetContext();

            // userContext here is the UserContexts type from CommonLibrary, whereas the scheduling
            // methods above take a plain int.
            System.Data.DataTable oDataTable = GetLineItemInstallationChargesForQuoteP(QuoteID, userContext);

			if (this.InvalidToken())
			{
				this.InitializeRemoteComponent(true);
                oDataTable = GetLineItemInstallationChargesForQuoteP(QuoteID, userContext);
				if (this.InvalidToken())
				{
					throw CommonFunctions.CreateInvalidTokenMessageException();
				}
			}

            // Returns the table from the attempt that ran under a valid token.
            return oDataTable;
		}

		#endregion

		#region " ResourceSchedulingService "

        public override void UpdateConfirmedByForQuotes(string quoteIDs, Guid userID)
        {
            // Goes straight to m_oRemoteDataAccessSQL with no SetContext and no token retry;
            // quoteIDs arrives as one string and is forwarded without parsing.
            m_oRemoteDataAccessSQL.UpdateConfirmedByForQuotes(quoteIDs, userID);
        }

        public override ZALDETIA.CommonLibrary.ReasonCodeList GetServiceReasonCodes()
        {
             // Delegates to GetReasonCodes with six flags, the first four false and the last two
             // true; which reason-code kinds each flag selects is decided by GetReasonCodes.
             return GetReasonCodes(false, false, false, false, true, true);
        }

        public override System.Data.DataTable GetLineItemAdditionalCharges(System.Guid gQuoteID)
        {
            // Direct delegation like UpdateConfirmedByForQuotes: no context setup and no retry on
            // an invalid token.
            return m_oRemoteDataAccessSQL.GetLineItemAdditionalCharges(gQuoteID);
        }

        public override void SaveLineItemAdditionalCharges(System.Data.DataTable dtCharges)
        {
            // The charges table is passed straight through; no retry, so nothing is sent twice
            // from this method.
            m_oRemoteDataAccessSQL.SaveLineItemAdditionalCharges(dtCharges);
       }

        public override System.Collections.Generic.List<ResourceSchedulingClassLibrary.AppointmentObject> GetAppointmentsForQuote(Guid gQuoteID)
        {
            // Returns the inner call's appointment list as is, without SetContext or a token
            // check.
            return m_oRemoteDataAccessSQL.GetAppointmentsForQuote(gQuoteID);
        }

        public override void SaveLineItemInstallLineModification(ZALDETIA.CommonLibrary.LineItemInstallLineModification oLineItemInstallLineModification)
        {
            // A single modification object is forwarded unchanged to the inner data access object.
            m_oRemoteDataAccessSQL.SaveLineItemInstallLineModification(oLineItemInstallLineModification);
        }

        public override System.Collections.Generic.List<ZALDETIA.CommonLibrary.LineItemAdditionalCharge> GetLineItemAdditionalChargesByLineItemID(Guid gLineItemID)
        {
            // Looks up by line item ID rather than by quote ID as GetLineItemAdditionalCharges
            // does.
            return m_oRemoteDataAccessSQL.GetLineItemAdditionalChargesByLineItemID(gLineItemID);
        }

        public override System.Collections.Generic.List<ZALDETIA.CommonLibrary.LineItemInstallLineModification> GetLineItemInstallLineModification(Guid gLineItemID)
        {
            // Returns the inner list directly; this method adds no checks.
            return m_oRemoteDataAccessSQL.GetLineItemInstallLineModification(gLineItemID);
        }

        public override System.Data.DataTable GetSchedulableHeldItemsForQuote(System.Guid gQuoteID)
        {
            SetContext();

            System.Data.DataTable output;

            // The held-items table from this first attempt is returned only if the token check
            // below passes.
            output = GetSchedulableHeldItemsForQuoteP(gQuoteID);

            if (this.InvalidToken())
            {
                this.InitializeRemoteComponent(true);
                // The retry repeats the same lookup for the same gQuoteID after the component is
                // rebuilt.
                output = GetSchedulableHeldItemsForQuoteP(gQuoteID);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return output;
        }

        public override void UpdateSchedulableHeldItemsForQuote(System.Data.DataTable oData)
        {
            SetContext();

            // The caller's table is sent to UpdateSchedulableHeldItemsForQuoteP, and sent again
            // whole if the first attempt ran under an invalid token.
            UpdateSchedulableHeldItemsForQuoteP(oData);

            if (this.InvalidToken())
            {
                this.InitializeRemoteComponent(true);
                UpdateSchedulableHeldItemsForQuoteP(oData);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

		/// <summary>
		/// Completes the appointment.
		/// </summary>
		/// <param name="oAppointment">The appointment</param>
		/// <param name="UserContext">The user context.</param>
        public override void CompleteAppointment(ResourceSchedulingClassLibrary.AppointmentObject oAppointment, int UserContext)
		{

			SetContext();

            // A retry completes the same appointment object a second time with the same
            // UserContext.
            CompleteAppointmentP(oAppointment, UserContext);

			if (this.InvalidToken())
			{
				this.InitializeRemoteComponent(true);
                CompleteAppointmentP(oAppointment, UserContext);
				if (this.InvalidToken())
				{
					throw CommonFunctions.CreateInvalidTokenMessageException();
				}
			}

		}

		/// <summary>
		/// Cancels the appointment.
		/// </summary>
		/// <param name="oAppointment">The appointment</param>
		/// <param name="UserContext">The user context.</param>
        public override void CancelAppointment(ResourceSchedulingClassLibrary.AppointmentObject oAppointment, int UserContext)
		{
			SetContext();

            // Like CompleteAppointment, the cancellation is sent again in full when the first
            // attempt meets an invalid token.
            CancelAppointmentP(oAppointment, UserContext);

			if (this.InvalidToken())
			{
				this.InitializeRemoteComponent(true);
                CancelAppointmentP(oAppointment, UserContext);
				if (this.InvalidToken())
				{
					throw CommonFunctions.CreateInvalidTokenMessageException();
				}
			}

		}

        public override ZALDETIA.CommonLibrary.Quotation.ChargeList LoadLineLevelInstallationCharges(System.Guid lineItemId, System.Data.SqlClient.SqlConnection pplusConn)
        {
            // Passes the caller-supplied SqlConnection through untouched; this method neither
            // opens nor closes it.
            return m_oRemoteDataAccessSQL.LoadLineLevelInstallationCharges(lineItemId, pplusConn);
        }

        public override void SaveLineLevelInstallationCharges(System.Guid LineItemID, ZALDETIA.CommonLibrary.Quotation.ChargeList InstallationCharges, bool UpdateLIMHashCode, System.Guid LineItemMasterID, string HashCode, System.Guid QuoteID)
        {
            SetContext();

            // All six arguments, including UpdateLIMHashCode and HashCode, go unchanged to
            // SaveLineLevelInstallationChargesP on both attempts; how the hash flag is applied is
            // decided there.
            SaveLineLevelInstallationChargesP(LineItemID, InstallationCharges, UpdateLIMHashCode, LineItemMasterID, HashCode, QuoteID);

            if (this.InvalidToken())
            {
                this.InitializeRemoteComponent(true);
                SaveLineLevelInstallationChargesP(LineItemID, InstallationCharges, UpdateLIMHashCode, LineItemMasterID, HashCode, QuoteID);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        public override void UpdateConfirmedByForAppointments(string appointmentIDs, Guid userID)
        {
            // Like UpdateConfirmedByForQuotes, but for appointment IDs; the string is forwarded
            // whole and there is no retry.
            m_oRemoteDataAccessSQL.UpdateConfirmedByForAppointments(appointmentIDs, userID);
        }

        public override System.Data.DataTable GetQuoteTaskSearchResults(ResourceSchedulingClassLibrary.AppointmentSearchFilter SearchParameters)
        {
            // The search filter object is passed directly; the result table comes back from the
            // inner call without a token check.
            return m_oRemoteDataAccessSQL.GetQuoteTaskSearchResults(SearchParameters);
        }

        public override System.Data.DataTable GetClientsForScheduledQuoteTasks()
        {
            return m_oRemoteDataAccessSQL.GetClientsForScheduledQuoteTasks();
        }

        public override ResourceSchedulingClassLibrary.ServiceInformation GetScheduledTaskQuoteDetails(int quoteWFTaskID, int userContext)
        {
            // quoteWFTaskID and userContext are both plain ints forwarded without change.
            return m_oRemoteDataAccessSQL.GetScheduledTaskQuoteDetails(quoteWFTaskID, userContext);
        }

        public override void GetScheduledQuoteTaskHistory(int quoteTaskID, ref System.Data.DataTable historicalInfo)
        {
            // historicalInfo is passed by ref, so after the call the caller's variable holds
            // whatever table reference the inner call leaves in it, which may be a new table.
            m_oRemoteDataAccessSQL.GetScheduledQuoteTaskHistory(quoteTaskID, ref historicalInfo);
        }

        public override void SaveQuoteNotes(Guid quoteID, string quoteNotes)
        {
            SetContext();

            // quoteNotes is written in full on each attempt; a retry writes the same text again.
            SaveQuoteNotesP(quoteID, quoteNotes);

            if (this.InvalidToken())
            {
                this.InitializeRemoteComponent(true);
                SaveQuoteNotesP(quoteID, quoteNotes);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        public override System.Data.DataTable GetResourceSchedulingSearchResultInfoForQuote(Guid quoteID)
        {
            System.Data.DataTable output;

            // The first attempt's table is kept only when the token is valid afterwards.
            output = GetResourceSchedulingSearchResultInfoForQuoteP(quoteID);

            if (this.InvalidToken())
            {
                this.InitializeRemoteComponent(true);
                // The retry fetches the same quote's data again after the component is rebuilt.
                output = GetResourceSchedulingSearchResultInfoForQuoteP(quoteID);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return output;
        }

        public override System.Collections.Generic.Dictionary<Guid, string> GetQuoteNotesForQuotes(System.Collections.Generic.List<Guid> quoteIDs)
        {
            System.Collections.Generic.Dictionary<Guid,string> oOut;

            // The dictionary maps each quote Guid to its notes string, as returned by
            // GetQuoteNotesForQuotesP.
            oOut = GetQuoteNotesForQuotesP(quoteIDs);

            if (this.InvalidToken())
            {
                this.InitializeRemoteComponent(true);
                // On retry the whole quoteIDs list is queried again and the new dictionary
                // replaces the first one.
                oOut = GetQuoteNotesForQuotesP(quoteIDs);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return oOut;
        }

        #endregion

        #region " ClientGrouping "

        public override ZALDETIA.CommonLibrary.ClientGroupingVersionList GetAllClientVersions(Guid groupID)
        {
            // Every client-grouping method in this region delegates directly to
            // m_oRemoteDataAccessSQL with no SetContext and no token retry.
            return m_oRemoteDataAccessSQL.GetAllClientVersions(groupID);
        }

        public override ZALDETIA.CommonLibrary.ClientGroupingForAdmin GetClientGrouping(Guid groupID, bool loadChildGroupIDs, bool loadClientIDs, int? versionID, bool forceLoadUnversionedData)
        {
            // versionID is nullable and is passed as is, together with the two load flags and
            // forceLoadUnversionedData, for the inner implementation to act on.
            return m_oRemoteDataAccessSQL.GetClientGrouping(groupID, loadChildGroupIDs, loadClientIDs, versionID, forceLoadUnversionedData);
        }

        public override int AddNewClientGroupVersion(Guid GroupID)
        {
            // Returns the integer the inner call produces for the new version of GroupID.
            return m_oRemoteDataAccessSQL.AddNewClientGroupVersion(GroupID);
        }

        public override void AddClientToCustomGroup(System.Collections.Generic.List<Guid> ClientIDs, Guid GroupID, int VersionID)
        {
            // ClientIDs, GroupID and VersionID are forwarded together; this method does not check
            // the list for null or empty.
            m_oRemoteDataAccessSQL.AddClientToCustomGroup(ClientIDs, GroupID, VersionID);
        }

        public override void AddClientGroupingToCustomGroup(System.Collections.Generic.List<Guid> ChildIDs, Guid ParentID, int VersionID)
        {
            // Same shape as AddClientToCustomGroup, but the list holds child grouping IDs placed
            // under ParentID.
            m_oRemoteDataAccessSQL.AddClientGroupingToCustomGroup(ChildIDs, ParentID, VersionID);
        }

        public override ZALDETIA.CommonLibrary.ClientGroupingVersion GetCurrentClientVersion(Guid groupID)
        {
            return m_oRemoteDataAccessSQL.GetCurrentClientVersion(groupID);
        }

        public override ZALDETIA.CommonLibrary.ClientGroupingVersion GetClientVersion(int versionID)
        {
            return m_oRemoteDataAccessSQL.GetClientVersion(versionID);
        }

        public override int ImportClientGroupingVersion(Guid ClientGroupID, ZALDETIA.CommonLibrary.ClientGroupingVersion ClientGroupingVersion)
        {
            // Returns the integer from the inner import call for the given group and version
            // object.
            return m_oRemoteDataAccessSQL.ImportClientGroupingVersion(ClientGroupID, ClientGroupingVersion);
        }

        public override bool ClientGroupingVersionExists(ZALDETIA.CommonLibrary.ClientGroupingForAdmin ClientGroup)
        {
            // The Boolean answer comes straight from the inner call for the whole
            // ClientGroupingForAdmin object.
            return m_oRemoteDataAccessSQL.ClientGroupingVersionExists(ClientGroup);
        }

        public override void LoadDiscountsTranslations()
        {
            m_oRemoteDataAccessSQL.LoadDiscountsTranslations();
        }


        #endregion

        

        /// <summary>
        /// Basic information for a client.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Clients GetClientBasicInfo(Guid clientID)
        {
            // Direct delegation with no context setup or retry.
            return m_oRemoteDataAccessSQL.GetClientBasicInfo(clientID);
        }

        #region QuotePrintHeader

        public override ZALDETIA.CommonLibrary.QuotePrintHeader GetDefaultQuotePrintHeaderForUser(Guid userID)
        {
            // Runs the same SetContext, attempt, token check and single-retry sequence as the
            // scheduling methods.
            SetContext();

            ZALDETIA.CommonLibrary.QuotePrintHeader oHeader;

            oHeader = this.GetDefaultQuotePrintHeaderForUserP(this.UserID);

            if (this.InvalidToken())
            {
                this.InitializeRemoteComponent(true);
                oHeader = this.GetDefaultQuotePrintHeaderForUserP(this.UserID);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return oHeader;
        }

        public override ZALDETIA.CommonLibrary.QuotePrintHeaderList GetQuotePrintHeaders(Guid UserID, bool IncludeAssignedHeader)
        {
            SetContext();

            ZALDETIA.CommonLibrary.QuotePrintHeaderList oList;

            // UserID and IncludeAssignedHeader are passed unchanged to both attempts of
            // GetQuotePrintHeadersP.
            oList = this.GetQuotePrintHeadersP(UserID, IncludeAssignedHeader);

            if (this.InvalidToken())
            {
                this.InitializeRemoteComponent(true);
                oList = this.GetQuotePrintHeadersP(UserID, IncludeAssignedHeader);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return oList;
        }

        public override void SaveQuotePrintHeaders(ZALDETIA.CommonLibrary.QuotePrintHeaderList QuotePrintHeaders)
        {
            SetContext();

            // The whole header list is saved again on retry.
            this.SaveQuotePrintHeadersP(QuotePrintHeaders);

            if (this.InvalidToken())
            {
                this.InitializeRemoteComponent(true);
                this.SaveQuotePrintHeadersP(QuotePrintHeaders);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        #endregion

        #region "Configurator"

        /// <summary>
        /// Load the EDI string for an order
        /// </summary>
        public override string LoadEDIString(Guid lineItemID)
        {
            SetContext();

            // The local named String holds the EDI text from LoadEDIStringP; on an invalid token
            // it is replaced by the retry's text.
            string String = this.LoadEDIStringP(lineItemID);

            if (this.InvalidToken())
            {
                this.InitializeRemoteComponent(true);
                String = this.LoadEDIStringP(lineItemID);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return String;
        }
        #endregion

        #region " Clients History "

        /// <summary>
        /// Determines wheter a user has new records or changes to view.
        /// </summary>
        public override bool UserHasNewRecordsToView(Guid gUserID, out int LastChngRecordViewed, out int TotalNumberOfChanges, out int LatestChange)
        {
            SetContext();

            bool output;

            // Calls m_oDataAccess directly instead of a P counterpart; the three out values are
            // assigned by whichever call ran last, so after a retry they come from the second
            // call.
            output = m_oDataAccess.UserHasNewRecordsToView(gUserID, out LastChngRecordViewed, out TotalNumberOfChanges, out LatestChange);

            if (this.InvalidToken())
            {
                this.InitializeRemoteComponent(true);
                // The retry reassigns all three out parameters and the Boolean together.
                output = m_oDataAccess.UserHasNewRecordsToView(gUserID, out LastChngRecordViewed, out TotalNumberOfChanges, out LatestChange);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return output;

        }

        /// <summary>
        /// Return the related record changes for the user to view.
        /// </summary>
        /// <remarks>Will NOT update the user's view status.</remarks>
        public override ZALDETIA.CommonLibrary.ClientGroupingChangeLogList GetClientGroupingHistoryData(int iFromRow, int iToRow)
        {
            // No SetContext or retry here, unlike UserHasNewRecordsToView and
            // UpdateGroupChangedLogViewed around it; iFromRow and iToRow are forwarded unchanged.
            return m_oRemoteDataAccessSQL.GetClientGroupingHistoryData(iFromRow, iToRow);
        }

        /// <summary>
        /// Call back for that used had view the records
        /// </summary>
        public override void UpdateGroupChangedLogViewed(int iGrpChangeNumber, Guid gUserID)
        {
            SetContext();

            // Uses m_oDataAccess like UserHasNewRecordsToView; a retry marks the same change
            // number viewed a second time for the same user.
            m_oDataAccess.UpdateGroupChangedLogViewed(iGrpChangeNumber, gUserID);

            if (this.InvalidToken())
            {
                this.InitializeRemoteComponent(true);
                m_oDataAccess.UpdateGroupChangedLogViewed(iGrpChangeNumber, gUserID);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        #endregion

       
        public override bool IsQuotePrintHeaderExist(string HeaderName)
        {
            SetContext();

            bool bResult;

            // The existence check runs by header name; after a retry the second answer is the one
            // returned.
            bResult = this.IsQuotePrintHeaderExistP(HeaderName);

            if (this.InvalidToken())
            {
                this.InitializeRemoteComponent(true);
                bResult = this.IsQuotePrintHeaderExistP(HeaderName);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return bResult;
        }


        /// <summary>
        /// Saves client grouping changelog information to the backend. 
        /// </summary>
        public override bool SaveClientGroupingChangeLog(ZALDETIA.CommonLibrary.ClientGroupingChangeLog oChangeLog, ZALDETIA.CommonLibrary.ChangeActionBy oChangeActionBy)
        {
            // Returns the inner save's Boolean result; no context setup or retry at this level.
            return m_oRemoteDataAccessSQL.SaveClientGroupingChangeLog(oChangeLog, oChangeActionBy);
        }

        #region "Lite Pages"
        /// <summary>
        /// Gets the publish version for a given brandID and PK version
        /// </summary>
        /// <param name="brandID">T262 Bran ID</param>
        /// <param name="pkVersion">T931 PK Versions</param>
        public override int GetPublishVersion(int brandID, int pkVersion)
        {
            // brandID and pkVersion are forwarded directly and the integer from the inner call is
            // returned as is.
            return m_oRemoteDataAccessSQL.GetPublishVersion(brandID, pkVersion);
        }

        public override System.Collections.Generic.Dictionary<int, string> GetProductTreeImageLocation(System.Collections.Generic.List<int> brandIDs)
        {
            // Returns the inner dictionary keyed by brand ID; this method adds no checks or retry.
            return m_oRemoteDataAccessSQL.GetProductTreeImageLocation(brandIDs);
        }

        public override System.Collections.Generic.Dictionary<int, int> GetBrandByHighestPKVersion(System.Collections.Generic.List<int> brandIDs, int numberOfBrands)
        {
            // numberOfBrands is forwarded with the brand list; how many entries come back is
            // decided by the inner call.
            return m_oRemoteDataAccessSQL.GetBrandByHighestPKVersion(brandIDs, numberOfBrands);
        }
        #endregion
        #region "MPShippingCompletionReport"
        /// <summary>
        /// Gets all MPShippingCompletionReports
        /// </summary>
        /// <returns>A dictionary, keyed on MPShippingCompletionReportID and valued on the Name of the MPShippingCompletionReport</returns>
        public override System.Collections.Generic.Dictionary<int, string> GetAllMPShippingCompletionReports()
        {
            // Direct delegation returning the inner dictionary unchanged.
            return m_oRemoteDataAccessSQL.GetAllMPShippingCompletionReports();
        }

        /// <summary>
        /// Updates the given client to be associated with the given ShippingCompletionReportID
        /// </summary>
        /// <param name="clientID">ClntMst.Id</param>
        /// <param name="shippingCompletionReportID">ClntMst.MPShippingCompletionReportID</param>
        /// <returns>True if the execute completes without error</returns>
        public override bool UpdateClientsToMPShippingCompletionReport(Guid clientID, int shippingCompletionReportID, bool sendByFax)
        {
            // sendByFax is forwarded with the report ID; the Boolean result comes straight from
            // the inner call.
            return m_oRemoteDataAccessSQL.UpdateClientsToMPShippingCompletionReport(clientID, shippingCompletionReportID, sendByFax);
        }

        /// <summary>
        /// Gets the given client's ShippingCompletionReportID and FAX selection
        /// </summary>
        /// <param name="clientID">ClntMst.ID of teh client to retrieve for</param>
        /// <param name="sendByFax">ClntMst.SendByFax</param>
        /// <returns>ClntMst.MPShippingCompletionReportID</returns>
        public override int GetShippingCompletionReportForClient(Guid clientID, out bool sendByFax)
        {
            // sendByFax is an out parameter set by the inner call, returned alongside the integer
            // report ID.
            return m_oRemoteDataAccessSQL.GetShippingCompletionReportForClient(clientID, out sendByFax);
        }

        #endregion

        // Load all Manufacturing Branches
        public override System.Collections.Generic.Dictionary<int, string> LoadAllManufacturingBranches()
        {
            // Direct delegation; like the shipping-calendar methods that follow, it has no
            // SetContext or token retry.
            return m_oRemoteDataAccessSQL.LoadAllManufacturingBranches();
        }

        /// <summary>
        /// Loads all Shipping Calendars from the backing store.
        /// </summary>
        public override System.Collections.Generic.Dictionary<Guid, string> LoadAllShippingCalendars()
        {
            // The dictionary from the inner call is keyed by calendar Guid with a string value.
            return m_oRemoteDataAccessSQL.LoadAllShippingCalendars();
        }

        /// <summary>
        /// Loads a specific shipping calendar rows from the backing store.
        /// </summary>
        public override ZALDETIA.CommonLibrary.ShippingCalendar LoadShippingCalendarRowsByShippingCalendarID(Guid CalendarID)
        {
            // CalendarID is forwarded unchanged and the calendar object comes back as the inner
            // call built it.
            return m_oRemoteDataAccessSQL.LoadShippingCalendarRowsByShippingCalendarID(CalendarID);
        }

        /// <summary>
        /// SaveS a Shipping Calendar's data to the supplied domain object from the underlying database.
        /// </summary>
        /// <param name="shippingCalendar">the calendar and its current rows to save</param>
        /// <returns>true if save successful, false otherwise</returns>
        public override bool SaveShippingCalendar(ZALDETIA.CommonLibrary.ShippingCalendar shippingCalendar)
        {
            // The Boolean returned is the inner call's save result, unchanged.
            return m_oRemoteDataAccessSQL.SaveShippingCalendar(shippingCalendar);
        }

        /// <summary>
        /// Loads client ships' Shipping Calendar(s) association data. If not found returns an empty list.
        /// </summary>
        /// <param name="ClientShipAddressID">ID of the a client ship for which to get calendar association(s)</param>
        public override System.Collections.Generic.List<ZALDETIA.CommonLibrary.ClientShippingCalendarAssociation> LoadShippingCalendarAssociationByClientShipAddress(Guid ClientShipAddressID)
        {
            // ClientShipAddressID is forwarded directly; any empty-list handling lives in the
            // inner call.
            return m_oRemoteDataAccessSQL.LoadShippingCalendarAssociationByClientShipAddress(ClientShipAddressID);
        }

        /// <summary>
        /// Saves the client ship's Shipping Calendar association(s)' data to the underlying database
        /// </summary>
        /// <param name="shippingCalendarAssociations">client ship association(s) object(s)</param>
        /// <returns>true if save successful, false otherwise</returns>
        public override bool SaveShippingCalendarAssociation(System.Collections.Generic.List<ZALDETIA.CommonLibrary.ClientShippingCalendarAssociation> shippingCalendarAssociations)
        {
            // The whole association list is passed to the inner save in one call.
            return m_oRemoteDataAccessSQL.SaveShippingCalendarAssociation(shippingCalendarAssociations);
        }

        public override System.Collections.Generic.List<ZALDETIA.CommonLibrary.ShippingCalendarRow> GetDatesForLineItemsFromShippingCalendar(Guid ClientShipID, Guid ShippingBranchID, Guid ManufacturingBranchID)
        {
            // The three IDs are forwarded in the same order; the rows returned come straight from
            // the inner call.
            return m_oRemoteDataAccessSQL.GetDatesForLineItemsFromShippingCalendar(ClientShipID, ShippingBranchID, ManufacturingBranchID);
        }

        public override void SaveQuotePrefs(float marginAmt, float marginPct, double tax1, double tax2, float freightPct, float freightAmt, float laborAmt, float laborPct, bool freightTaxable, bool laborTaxable, float cpcMarginAmt, float cpcMarginPct, ZALDETIA.CommonLibrary.Quotation.MarkupTypes pricingType, string disclaimer)
        {
            SetContext();

            // The fourteen values go in the same order to SaveUserPricingPreferencesP on both
            // attempts; tax1 and tax2 are double while the eight other numeric values are float.
            SaveUserPricingPreferencesP(marginAmt, marginPct, tax1, tax2, freightPct, freightAmt, laborAmt, laborPct, freightTaxable, laborTaxable, cpcMarginAmt, cpcMarginPct, pricingType, disclaimer);
            if (this.InvalidToken())
            {
                this.InitializeRemoteComponent(true);
                // A retry saves the full set of preferences again, including pricingType and
                // disclaimer.
                SaveUserPricingPreferencesP(marginAmt, marginPct, tax1, tax2, freightPct, freightAmt, laborAmt, laborPct, freightTaxable, laborTaxable, cpcMarginAmt, cpcMarginPct, pricingType, disclaimer);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        public override ZALDETIA.CommonLibrary.Preferences.QuotingPreferences GetUserPreferences()
        {
            // Direct delegation with no parameters; the inner call decides whose preferences are
            // loaded.
            return m_oRemoteDataAccessSQL.GetUserPreferences();
        }


        public override void SaveUserDiscountCodes(ZALDETIA.CommonLibrary.NameValue.DiscountCodeList discountCodes, ZALDETIA.CommonLibrary.DiscountCodesContext discountCodesContext)
        {
            // The discount code list and its context object are forwarded together without a
            // retry.
            m_oRemoteDataAccessSQL.SaveUserDiscountCodes(discountCodes, discountCodesContext);
        }

        #region "Publish Rules"

        public override System.Data.DataTable CopyBrandVersionRulesForClient(Guid clientID, System.Collections.Generic.List<Guid> destinationClientIDs, ZALDETIA.CommonLibrary.VersionType RuleType, bool includeInactiveRules)
        {
            SetContext();

            System.Data.DataTable output;

            // clientID is the source and destinationClientIDs the targets; RuleType and
            // includeInactiveRules go unchanged to both attempts.
            output = CopyBrandVersionRulesForClientP(clientID, destinationClientIDs, RuleType, includeInactiveRules);

            if (this.InvalidToken())
            {
                this.InitializeRemoteComponent(true);
                output = CopyBrandVersionRulesForClientP(clientID, destinationClientIDs, RuleType, includeInactiveRules);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return output;
        }

        public override void UpdateBrandVersionRulesConditionDescription(System.Data.DataTable ruleDataTable, string userName)
        {
            SetContext();
            // userName travels with the rule table to both attempts of
            // UpdateBrandVersionRulesConditionDescriptionP.
            UpdateBrandVersionRulesConditionDescriptionP(ruleDataTable, userName);
            if (this.InvalidToken())
            {
                this.InitializeRemoteComponent(true);
                UpdateBrandVersionRulesConditionDescriptionP(ruleDataTable, userName);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }


        public override System.Data.DataTable CopyCentralizedProductFilterRulesForClient(Guid clientID, System.Collections.Generic.List<Guid> destinationClientIDs)
        {
            SetContext();

            System.Data.DataTable output;

            // Same shape as CopyBrandVersionRulesForClient but without a rule type or
            // inactive-rule flag.
            output = CopyCentralizedProductFilterRulesForClientP(clientID, destinationClientIDs);

            if (this.InvalidToken())
            {
                this.InitializeRemoteComponent(true);
                output = CopyCentralizedProductFilterRulesForClientP(clientID, destinationClientIDs);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return output;
        }

        public override void UpdateCentralizedProductFilterRulesConditionDescription(System.Data.DataTable ruleDataTable)
        {
            SetContext();
            // Unlike the brand-version update above, no user name is passed with the rule table.
            UpdateCentralizedProductFilterRulesConditionDescriptionP(ruleDataTable);
            if (this.InvalidToken())
            {
                this.InitializeRemoteComponent(true);
                UpdateCentralizedProductFilterRulesConditionDescriptionP(ruleDataTable);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        public override void AddClientsToBrands(Guid ClientID, System.Collections.Generic.List<int> lBrands)
        {
            SetContext();

            // The brand ID list is sent whole for one client on each attempt.
            AddClientsToBrandsP(ClientID, lBrands);

            if (this.InvalidToken())
            {
                this.InitializeRemoteComponent(true);
                AddClientsToBrandsP(ClientID, lBrands);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        public override void AddUsersToBrands(Guid UserID, System.Collections.Generic.List<int> lBrands)
        {
            SetContext();

            // Mirrors AddClientsToBrands for a user Guid, sending the same list again on retry.
            AddUsersToBrandsP(UserID, lBrands);

            if (this.InvalidToken())
            {
                this.InitializeRemoteComponent(true);
                AddUsersToBrandsP(UserID, lBrands);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }


        public override System.Collections.Generic.List<int> GetPublishVersionsForBrand(int brandID)
        {
            SetContext();

            System.Collections.Generic.List<int> output;

            // The list of publish versions for brandID is replaced by the retry's list when the
            // first attempt meets an invalid token.
            output = GetPublishVersionsForBrandP(brandID);

            if (this.InvalidToken())
            {
                this.InitializeRemoteComponent(true);
                output = GetPublishVersionsForBrandP(brandID);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return output;
        }

        #endregion
    }
}
