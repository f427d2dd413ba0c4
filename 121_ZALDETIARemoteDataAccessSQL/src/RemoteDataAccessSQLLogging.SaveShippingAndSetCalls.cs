using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Net.Http;
using System.Threading.Tasks;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using ZALDETIA.CommonLibrary.DealerVendor;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.IDataAccess;
using ResourceSchedulingClassLibrary;
using Newtonsoft.Json;


namespace ZALDETIA.RemoteDataAccessSQL
{
	/// <summary>
	/// A decorator class that logs calls to the Remote Data Access layer and forwards them to the ARemoteDataAccessSQL implementation object.
	/// </summary>
	/// <remarks>Create instances using the DataAccessFactory class.</remarks>
	internal partial class RemoteDataAccessSQLLogging : ARemoteDataAccessSQL
	{
        /// <summary>
        /// Saves the provided history to database.
        /// </summary>
        /// <param name="he">The HistoryEntry instance.</param>
        /// <param name="quoteId">The id of the quote related to history instance.</param>
        public override void SaveResourceSchedulingQuoteNotesHistory(HistoryEntry he, Guid quoteId)
        {
            // The logging scope wraps the forwarded call, so disposal at the end of the using
            // block runs after the inner call returns or throws. The method name is a string
            // literal, so renaming this method does not update the name recorded in the log.
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveResourceSchedulingQuoteNotesHistory"))
            {
                // The arguments are forwarded unchanged. This wrapper does not check for null or
                // empty input, so that behaviour belongs to the inner object.
                m_oRemoteDataAccessSQL.SaveResourceSchedulingQuoteNotesHistory(he, quoteId);
            }
        }
		/// <summary>
		/// This writes one row to a named table. The key and translation column lists and the
		/// culture pass straight through, and any check on them happens in the inner object.
		/// </summary>
		public override void SaveRowToDatabase(string Table, List<string> KeyColumns, List<string> TranslationColumns, DataRow row, CultureInfo culture)
		{
			// MachineID, UserID and ConnectionString are read from the inner object on every call,
			// so the log reflects its current values at the time of the call.
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveRowToDatabase"))
			{
				m_oRemoteDataAccessSQL.SaveRowToDatabase(Table, KeyColumns, TranslationColumns, row, culture);
			}
		}

		public override void SaveSalesPerson(SalesRep salesRep)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveSalesPerson"))
			{
				m_oRemoteDataAccessSQL.SaveSalesPerson(salesRep);
			}
		}

		public override void SaveSalesTerritory(SalesTerritory salesTerritory)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveSalesTerritory"))
			{
				m_oRemoteDataAccessSQL.SaveSalesTerritory(salesTerritory);
			}
		}

		public override void SaveShippingBranch(ShippingBranch sb)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveShippingBranch"))
			{
				m_oRemoteDataAccessSQL.SaveShippingBranch(sb);
			}
		}

		public override bool SaveShippingCalendar(ShippingCalendar shippingCalendar)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveShippingCalendar"))
			{
				// Returning from inside the using block still disposes the logging scope before
				// control reaches the caller, so the log entry closes after the result is
				// produced.
				return m_oRemoteDataAccessSQL.SaveShippingCalendar(shippingCalendar);
			}
		}

		public override bool SaveShippingCalendarAssociation(List<ClientShippingCalendarAssociation> shippingCalendarAssociations)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveShippingCalendarAssociation"))
			{
				return m_oRemoteDataAccessSQL.SaveShippingCalendarAssociation(shippingCalendarAssociations);
			}
		}

		public override void SaveShippingMethod(ShippingMethod sm)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveShippingMethod"))
			{
				m_oRemoteDataAccessSQL.SaveShippingMethod(sm);
			}
		}

		public override void SaveShippingZone(ShippingZone sz)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveShippingZone"))
			{
				m_oRemoteDataAccessSQL.SaveShippingZone(sz);
			}
		}

		/// <summary>
		/// The four margin values are passed through as given. This wrapper does not check whether
		/// the minimum is less than the maximum.
		/// </summary>
		public override bool SaveSystemMarginSettings(double dMinPct, double dMaxPct, double dMinAmt, double dMaxAmt)
		{
			// The bool result comes only from the inner call and is returned as is.
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveSystemMarginSettings"))
			{
				return m_oRemoteDataAccessSQL.SaveSystemMarginSettings(dMinPct, dMaxPct, dMinAmt, dMaxAmt);
			}
		}

		/// <summary>
		/// The int returned by the inner SaveTask is passed back untouched.
		/// </summary>
		public override int SaveTask(ZALDETIA.CommonLibrary.Task oTask)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveTask"))
			{
				return m_oRemoteDataAccessSQL.SaveTask(oTask);
			}
		}

		public override bool SaveTemplate(clsTemplate template)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveTemplate"))
			{
				return m_oRemoteDataAccessSQL.SaveTemplate(template);
			}
		}
		//*****************************************************************************************
		//
		//  Sub:    SaveTouchQuoteProductCategories
		//
		//  Parameters:
		//	Name					Type						Description
		//  ---------------------------------------------------------------------------------------
        //  quoteID                  Guid                        ID of the quote to save the information to
        //  categories              TouchQuoteProductCategories     The information to save to the quote
		//
		//*****************************************************************************************
		public override void SaveTouchQuoteProductCategories(Guid quoteID, TouchQuoteProductCategories categories)
		{
			// Both arguments go straight to the inner object. An empty quote ID is not handled
			// here.
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveTouchQuoteProductCategories"))
			{
				m_oRemoteDataAccessSQL.SaveTouchQuoteProductCategories(quoteID, categories);
			}
		}

		/// <summary>
		/// Save the Touch line Times information in a quote
		/// </summary>
		/// <param name="LineItemTouchTimes">The touch times of the line items to save.</param>
		public override void SaveTouchTimeInfoForQuote(DataTable LineItemTouchTimes )
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveTouchTimeInfoForQuote"))
			{
				m_oRemoteDataAccessSQL.SaveTouchTimeInfoForQuote(LineItemTouchTimes);
			}
		}

		/// <summary>
		/// The parameter named CultureInfo shadows the type name inside this method. It is only
		/// forwarded.
		/// </summary>
		public override bool SaveTranslationData(string Table, DataTable data, List<string> KeyColumns, List<string> TranslationColumns, CultureInfo CultureInfo)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveTranslationData"))
			{
				// The success flag is the inner object's result. A failure surfaces either as
				// false or as an exception that passes through the using block.
				return m_oRemoteDataAccessSQL.SaveTranslationData(Table, data, KeyColumns, TranslationColumns, CultureInfo);
			}
		}

		public override void SaveUnavailableDatesForResourceGroup(int resourceGroupID, List<DateTime> modifiedDateTimes)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveUnavailableDatesForResourceGroup"))
			{
				m_oRemoteDataAccessSQL.SaveUnavailableDatesForResourceGroup(resourceGroupID, modifiedDateTimes);
			}
		}

		/// <summary>
		/// Save the dates when a ResourceSchedulingCalendar need to mark unavailable
		/// </summary>
		/// <param name="userID">The user GUID which the unavailable dates belong to</param>
		/// <param name="modifiedDateTimes">a list of dates that are unavailable. Each date includes the time hh:mm:ss:SplitSeconds:ms</param>
		public override void SaveUnavailableDatesForUser(Guid userID, List<DateTime> modifiedDateTimes)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveUnavailableDatesForUser"))
			{
				m_oRemoteDataAccessSQL.SaveUnavailableDatesForUser(userID, modifiedDateTimes);
			}
		}

		public override void SaveUserContactType(Guid userID, ContactType type)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveUserContactType"))
			{
				m_oRemoteDataAccessSQL.SaveUserContactType(userID, type);
			}
		}

		public override void SaveUserDiscountCodes(DiscountCodeList discountCodes, DiscountCodesContext discountCodesContext)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveUserDiscountCodes"))
			{
				m_oRemoteDataAccessSQL.SaveUserDiscountCodes(discountCodes, discountCodesContext);
			}
		}

		public override void SaveUsers(DataTable dtUsers)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveUsers"))
			{
				m_oRemoteDataAccessSQL.SaveUsers(dtUsers);
			}
		}

		public override void SaveUsersToApps(Guid userID, bool CenterPoint, bool CalnoVio, bool PKTools, bool CreateNewPK, bool EMU, bool CacheManager)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveUsersToApps"))
			{
				m_oRemoteDataAccessSQL.SaveUsersToApps(userID, CenterPoint, CalnoVio, PKTools, CreateNewPK, EMU, CacheManager);
			}
		}

		/// <summary>
		/// Saves the user vendor information in the user setting db record
		/// </summary>
		/// <param name="dealerVendor">Object with the information to save</param>
		public override void SaveUserVendorSettings(DealerVendorDefinition dealerVendor)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveUserVendorSettings"))
			{
				m_oRemoteDataAccessSQL.SaveUserVendorSettings(dealerVendor);
			}
		}

        /// <summary>
        /// SaveWorkflow and SaveWorkflowGroup return the inner object's int result unchanged.
        /// </summary>
        public override int SaveWorkflow(Workflow oWorkflow)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveWorkflow"))
            {
                return m_oRemoteDataAccessSQL.SaveWorkflow(oWorkflow);
            }
        }

        /// <summary>
        /// This overload and the WorkflowGrpList overload below both log as "SaveWorkflowGroup".
        /// The log alone cannot tell which one ran.
        /// </summary>
        public override int SaveWorkflowGroup(WorkflowGroup oGroup)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveWorkflowGroup"))
            {
                return m_oRemoteDataAccessSQL.SaveWorkflowGroup(oGroup);
            }
        }

        /// <summary>
        /// This overload shares its log name with the single-group overload above.
        /// </summary>
        public override void SaveWorkflowGroup(WorkflowGrpList wgl)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveWorkflowGroup"))
            {
                m_oRemoteDataAccessSQL.SaveWorkflowGroup(wgl);
            }
        }

        public override void SaveWorkflowStatus(WorkflowStatusList wsl)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveWorkflowStatus"))
            {
                m_oRemoteDataAccessSQL.SaveWorkflowStatus(wsl);
            }
        }

		/// <summary>
		/// The date list and the licence ID are forwarded unchanged. An empty or duplicate list is
		/// handled, if at all, by the inner object.
		/// </summary>
		public override bool SaveWorkflowUnavailableDates(List<DateTime> alDates, int licenseID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveWorkflowUnavailableDates"))
			{
				return m_oRemoteDataAccessSQL.SaveWorkflowUnavailableDates(alDates, licenseID);
			}
		}

		/// <summary>
		/// This will scan the ManufacturingStatus field as Complete (based on the machine employee that is logged on)
		/// </summary>
		public override void ScanQuoteAsComplete(Guid quoteID, Guid machineID, Guid userID, ScheduledStatus manufacturingStatus)
		{
			// The machine and user passed as arguments may differ from the inner object's
			// MachineID and UserID, which are the values recorded in the log.
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "ScanQuoteAsComplete"))
			{
				m_oRemoteDataAccessSQL.ScanQuoteAsComplete(quoteID, machineID, userID, manufacturingStatus);
			}
		}

		public override QuoteSearchResultList SearchForQuote(SqlSearchParameters SearchParams)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SearchForQuote"))
			{
				return m_oRemoteDataAccessSQL.SearchForQuote( SearchParams);
			}
		}



		/// <summary>
		/// This overload and the quote-based overload below both log as "SendEmailMessage".
		/// </summary>
		public override bool SendEmailMessage(string emailTo, string emailFrom, string emailSubject, string emailMessage)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SendEmailMessage"))
			{
				return m_oRemoteDataAccessSQL.SendEmailMessage(emailTo, emailFrom, emailSubject, emailMessage);
			}
		}

		/// <summary>
		/// This overload shares the "SendEmailMessage" log name with the address-only overload
		/// above.
		/// </summary>
		public override bool SendEmailMessage(Guid quoteID, string subject, string emailAddress, string fromEmail, string emailMessage)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SendEmailMessage"))
			{
				return m_oRemoteDataAccessSQL.SendEmailMessage(quoteID, subject, emailAddress, fromEmail, emailMessage);
			}
		}

		public override bool SendNonQuoteReportEmail(string messageTo, string messageFrom, string subject, string message, EmailPriority priority, string reportName, string reportOptionsXML, EmailQueueNonQuoteReportTypes reportType, string dataSourceXML)
		{
			// All nine arguments pass through in the same order. Reordering the parameters here
			// without matching the inner signature would silently swap values of the same type,
			// such as the string arguments.
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SendNonQuoteReportEmail"))
			{
				return m_oRemoteDataAccessSQL.SendNonQuoteReportEmail(messageTo, messageFrom, subject, message, priority, reportName, reportOptionsXML, reportType, dataSourceXML);
			}
		}

		/// <summary>
		/// submittedByUserID is forwarded as given. It is separate from the UserID recorded by the
		/// logging scope.
		/// </summary>
		public override bool SendReportEmail(clsQuotation currentQuote, string subject, string emailAddress, string fromEmail, string emailMessage, string reportName, string reportOptionXML, Guid submittedByUserID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SendReportEmail"))
			{
				return m_oRemoteDataAccessSQL.SendReportEmail(currentQuote, subject, emailAddress, fromEmail, emailMessage, reportName, reportOptionXML, submittedByUserID);
			}
		}

#region Methods - SendUploadQuoteLoggingInfo
		/// <summary>
		/// Sends the logging information to the cloud for upload quote errors.
		/// </summary>
		/// <param name="info">The information to save.</param>
		public override void SendUploadQuoteLoggingInfo(UploadQuoteErrorLoggingInfo info)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SendUploadQuoteLoggingInfo"))
			{
				m_oRemoteDataAccessSQL.SendUploadQuoteLoggingInfo(info);
			}
		}
#endregion
		/// <summary>
		/// 'Forces a session to save the contents of a baseline by  
		/// extracting the result set into the actual table.
		/// </summary>
		/// <param name="iSessionID">ID of the current session</param>
		/// <param name="sIDs">Array of product ID to limit baseline by.  
		/// If empty array, all products will be baselined to the session.</param>
		/// <remarks></remarks>
		public override void SetBaseLineSessionInfo(int iSessionID, string[] sIDs)
		{
			// An empty sIDs array is forwarded as is. The summary above describes an empty array
			// as meaning all products.
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SetBaseLineSessionInfo"))
			{
				m_oRemoteDataAccessSQL.SetBaseLineSessionInfo(	 iSessionID, sIDs);
			}
		}

		public override bool SetCatalogVersionFilteringRulesEnabled(bool Enabled)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SetCatalogVersionFilteringRulesEnabled"))
			{
				return m_oRemoteDataAccessSQL.SetCatalogVersionFilteringRulesEnabled(Enabled);
			}
		}

		public override void SetCenterpointviewDefaultFlag(int id, CenterpointViewTypes type, bool isDefault)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SetCenterpointviewDefaultFlag"))
			{
				m_oRemoteDataAccessSQL.SetCenterpointviewDefaultFlag(id, type, isDefault);
			}
		}

		public override void SetClientDisclaimerAsDefault(int ID, int value)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SetClientDisclaimerAsDefault"))
			{
				m_oRemoteDataAccessSQL.SetClientDisclaimerAsDefault(ID, value);
			}
		}

		public override void SetClientShippingDefault(Guid ID, bool flag)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SetClientShippingDefault"))
			{
				m_oRemoteDataAccessSQL.SetClientShippingDefault(ID, flag);
			}
		}

		/// <summary>
		/// Sets the number to determine for the fax if the quote was sent out or not in the send quote to fax agent screens.
		/// </summary>
		/// <param name="QuoteID">ID of the quote affected.</param>
		/// <param name="Value">The value to be saved. Should only be a 0 or a 1</param>
		/// <returns>Success</returns>
		/// <remarks></remarks>
		public override bool SetFaxSentFlagForQuote(Guid QuoteID, int Value)
		{
			// Value is forwarded without any range check. The summary above expects only 0 or 1.
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SetFaxSentFlagForQuote"))
			{
				return m_oRemoteDataAccessSQL.SetFaxSentFlagForQuote(QuoteID, Value);
			}
		}

		/// <summary>
		/// The column name, the value and its type are all forwarded untouched. This wrapper does
		/// no validation of the column name.
		/// </summary>
		public override bool SetFieldForQuote(Guid QuoteID, string columnName, object data, Type type)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SetFieldForQuote"))
			{
				return m_oRemoteDataAccessSQL.SetFieldForQuote(QuoteID, columnName, data, type);
			}
		}

		/// <summary>
		/// The table and column names arrive as strings and pass straight through. Any validation
		/// of them is left to the inner object.
		/// </summary>
		public override void SetFieldForTable(string TableName, string SelectCriteriaColumn, string SelectCriteriaValue, string ColumnNameToUpdate, object data, Type type)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SetFieldForTable"))
			{
				m_oRemoteDataAccessSQL.SetFieldForTable(TableName, SelectCriteriaColumn, SelectCriteriaValue, ColumnNameToUpdate, data, type);
			}
		}

		/// <summary>
		/// The source argument is always passed explicitly. As a result, the inner object's own
		/// default value for it is never used from this call, and this override's default is the
		/// one that applies.
		/// </summary>
		public override bool SetLastUpdateTime(Guid QuoteID, DateTime LastServerUpdate, string source = "Source not set")
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SetLastUpdateTime"))
			{
				return m_oRemoteDataAccessSQL.SetLastUpdateTime(QuoteID, LastServerUpdate, source);
			}
		}

		/// <summary>
		/// This overload shares the "SetLastUpdateTime" log name with the overload above. The Log
		/// flag is forwarded to the inner object, and the logging scope here runs regardless of its
		/// value.
		/// </summary>
		public override bool SetLastUpdateTime(Guid QuoteID, DateTime LastServerUpdate, bool Log, string source = "Source not set")
		{
			// The logging scope is created whether Log is true or false.
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SetLastUpdateTime"))
			{
				return m_oRemoteDataAccessSQL.SetLastUpdateTime(QuoteID, LastServerUpdate, Log, source);
			}
		}

		/// <summary>
		/// Sets the Line Item Master quotations status fields in the quote record.
		/// </summary>
		/// <param name="LineItemMasterID">ID of the line item master in which you need to save status information</param>
		/// <param name="Status">The status to show.</param>
		/// <param name="VerificationStatusModifiedUserID">The id of the user to mark as who changed the status.</param>
		/// <param name="VerificationCompletedUserID">The id of the user to mark as who completed the verification status.</param>
		public override void SetLineItemMasterVerificationStatusFields(Guid LineItemMasterID, QuoteVerificationStatuses Status, Guid VerificationStatusModifiedUserID, Guid VerificationCompletedUserID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SetLineItemMasterVerificationStatusFields"))
			{
				m_oRemoteDataAccessSQL.SetLineItemMasterVerificationStatusFields(LineItemMasterID, Status, VerificationStatusModifiedUserID, VerificationCompletedUserID);
			}
		}



		public override void SetQuoteChangedFlag(Guid QuoteID, bool Changed)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SetQuoteChangedFlag"))
			{
				m_oRemoteDataAccessSQL.SetQuoteChangedFlag(QuoteID, Changed);
			}
		}

		public override void SetQuoteFlag(Guid QuoteID, QuoteFlags Flag, string FlagMessage)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SetQuoteFlag"))
			{
				m_oRemoteDataAccessSQL.SetQuoteFlag(QuoteID, Flag, FlagMessage);
			}
		}

		public override void SetQuoteStatus(Guid QuoteID, QuoteStatus status)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SetQuoteStatus"))
			{
				m_oRemoteDataAccessSQL.SetQuoteStatus(QuoteID, status);
			}
		}

		/// <summary>
		/// Sets the quotation status fields in the quote record.
		/// </summary>
		/// <param name="QuoteID">ID of the quote in which you need to save status information</param>
		/// <param name="Status">The status to show.</param>
		/// <param name="VerificationStatusModifiedUserID">The id of the user to mark as who changed the status.</param>
		/// <param name="VerificationCompletedUserID">The id of the user to mark as who completed the verification status.</param>
		public override void SetQuoteVerificationStatusFields(Guid QuoteID, QuoteVerificationStatuses Status, Guid VerificationStatusModifiedUserID, Guid VerificationCompletedUserID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SetQuoteVerificationStatusFields"))
			{
				m_oRemoteDataAccessSQL.SetQuoteVerificationStatusFields(QuoteID, Status, VerificationStatusModifiedUserID, VerificationCompletedUserID);
			}
		}

		public override void SetReportInfoComp(Guid QuoteID, string ReportInfoXML)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SetReportInfoComp"))
			{
				m_oRemoteDataAccessSQL.SetReportInfoComp(QuoteID, ReportInfoXML);
			}
		}

		/// <summary>
		/// This overload and the one taking OwnerUserID below both log as
		/// "SetSpecialOrderAssignment".
		/// </summary>
		public override bool SetSpecialOrderAssignment(Guid QuoteID, Guid AssignedToUserID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SetSpecialOrderAssignment"))
			{
				return m_oRemoteDataAccessSQL.SetSpecialOrderAssignment(QuoteID, AssignedToUserID);
			}
		}

		/// <summary>
		/// This overload shares the "SetSpecialOrderAssignment" log name with the overload above.
		/// </summary>
		public override bool SetSpecialOrderAssignment(Guid QuoteID, Guid AssignedToUserID, Guid OwnerUserID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SetSpecialOrderAssignment"))
			{
				return m_oRemoteDataAccessSQL.SetSpecialOrderAssignment(QuoteID, AssignedToUserID, OwnerUserID);
			}
		}

		/// <summary>
		/// Status is a plain int and is forwarded without any range check.
		/// </summary>
		public override void SetSpecialOrderStatusAssignment(Guid QuoteID, int Status, Guid userID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SetSpecialOrderStatusAssignment"))
			{
				m_oRemoteDataAccessSQL.SetSpecialOrderStatusAssignment(QuoteID, Status, userID);
			}
		}

		/// <summary>
		/// This will return pricing information regarding all the child quotes (linked quotes and parent and child lineitems.  The LineItemType needs to be set properly, and passed in
		/// (an overload exists to pass in multiple types to generate subtotals in one call).
		/// The data will be divided up into sections.  The first section will have a resultant dataset with two tables.  The first will contain the details of the sum, and can be identified via the 
		/// named table of "Totals_ItemDetail".  To get the subtotals, look at the second table.  There will be a row for each type of line item master found, which can be identified via the column "LineItemType"
		/// </summary>
		/// <param name="oQuoteID">Quote ID to check</param>
		/// <param name="eType">line item type to check.</param>
		/// <returns>Returns a dataset with two sections.  The first will contain the details of the sum, and can be identified via the 
		/// named table of "Totals_ItemDetail".  To get the subtotals, look at the second table.  There will be a row for each type of line item master found, which can be identified via the column "LineItemType"</returns>
		/// <remarks></remarks>
		public override System.Data.DataSet SumOfLineItems(Guid oQuoteID, ZALDETIA.CommonLibrary.Quotation.ChildQuoteTypes eType)
		{
			// Both SumOfLineItems overloads log under the same name, so the log does not show
			// whether one type or a list of types was requested.
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SumOfLineItems"))
			{
				return m_oRemoteDataAccessSQL.SumOfLineItems(oQuoteID, eType);
			}
		}

		/// <summary>
		/// This will return pricing information regarding all the child quotes (linked quotes and parent and child lineitems and components and etc.) The LineItemTypes needs to be set properly, and passed in
		/// The data will be divided up into sections.  The first section will have a resultant dataset with two tables.  The first will contain the details of the sum, and can be identified via the 
		/// named table of "Totals_ItemDetail".  To get the subtotals, look at the second table.  There will be a row for each type of line item master found, which can be identified via the column "LineItemType"
		/// </summary>
		/// <param name="oQuoteID">Quote ID to check</param>
		/// <param name="TypesList">Line item types to check.</param>
		/// <returns>Returns a dataset with two sections.  The first will contain the details of the sum, and can be identified via the 
		/// named table of "Totals_ItemDetail".  To get the subtotals, look at the second table.  There will be a row for each type of line item master found, which can be identified via the column "LineItemType"</returns>
		/// <remarks></remarks>
		public override System.Data.DataSet SumOfLineItems(Guid oQuoteID, List<ChildQuoteTypes> TypesList)
		{
			// The DataSet built by the inner object is returned to the caller as is. An empty or
			// null TypesList is passed through.
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SumOfLineItems"))
			{
				return m_oRemoteDataAccessSQL.SumOfLineItems(oQuoteID, TypesList);
			}
		}

		/// <summary>
		/// Both lists are forwarded as they are, with no check that they are non-empty.
		/// </summary>
		public override void SyncBrandFilteringToUsers(List<Guid> clientIDs, List<int> brandIDs)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SyncBrandFilteringToUsers"))
			{
				m_oRemoteDataAccessSQL.SyncBrandFilteringToUsers(clientIDs, brandIDs);
			}
		}

		/// <summary>
		/// Tests to see if the session result has information.  If it does, then the user should probably be updating and not be creating a new one.
		/// </summary>
		/// <returns>True if the session results has data, false if it is a fresh session.</returns>
		public override bool TestSessionClientResultsHasData()
		{
			// There are no arguments here. The result depends only on the state held by the inner
			// object.
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "TestSessionClientResultsHasData"))
			{
				return m_oRemoteDataAccessSQL.TestSessionClientResultsHasData();
			}
		}

		public override bool TouchTimeDataInUse(int ComponentID, int ServiceID, int ProblemID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "TouchTimeDataInUse"))
			{
				return m_oRemoteDataAccessSQL.TouchTimeDataInUse(ComponentID, ServiceID, ProblemID);
			}
		}

		public override bool TouchTimeInUse(TouchTimesContext eContext, int ID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "TouchTimeInUse"))
			{
				return m_oRemoteDataAccessSQL.TouchTimeInUse(eContext, ID);
			}
		}

		/// <summary>
		/// This determines if the hashcode exists for a assembly and the unit attributes.
		/// </summary>
		/// <param name="hashCode">hashcode created from the client</param>
		/// <param name="checkDigit">Checkdigit created from the client.</param>
		/// <returns>True if the results were found, false if they were not.</returns>
		public override bool UnitDrawingHashExists(string hashCode, int checkDigit)
		{
			// The hash code and check digit are forwarded without checks. A null hashCode reaches
			// the inner object unchanged.
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "UnitDrawingHashExists"))
			{
				return m_oRemoteDataAccessSQL.UnitDrawingHashExists(hashCode, checkDigit);
			}
		}

		/// <summary>
		/// checkAttributeXML is passed through and has no effect on the logging.
		/// </summary>
		public override bool UnitHashExists(string hashCode, int checkDigit, bool checkAttributeXML)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "UnitHashExists"))
			{
				return m_oRemoteDataAccessSQL.UnitHashExists(hashCode, checkDigit, checkAttributeXML);
			}
		}

		public override bool UnlockProject(int projectID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "UnlockProject"))
			{
				return m_oRemoteDataAccessSQL.UnlockProject(projectID);
			}
		}

		/// <summary>
		/// Unlock the quote for the user (or all the user's locked quotes, if the quoteID is Guid.Emptty)
		/// </summary>
		/// <param name="quoteID">Guid.Empty means to unlock for all the user's locked quotes, otherwise can be specified to unlock just one</param>		
		/// <param name="userID">User's ID for which to unlock the quotes</param>
		/// <remarks></remarks>
		public override void UnlockQuote(Guid quoteID, Guid userID)
		{
			// An empty quoteID is forwarded unchanged. The summary above gives Guid.Empty the
			// meaning of unlocking all of the user's locked quotes.
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "UnlockQuote"))
			{
				m_oRemoteDataAccessSQL.UnlockQuote(quoteID, userID);
			}
		}

		/// <summary>
		/// LockKey is forwarded as given.
		/// </summary>
		public override void UnlockRestoreQuote(int LockKey)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "UnlockRestoreQuote"))
			{
				m_oRemoteDataAccessSQL.UnlockRestoreQuote(LockKey);
			}
		}

		/// <summary>
		/// userName is forwarded and is separate from the UserID recorded in the log.
		/// </summary>
		public override void UpdateBrandVersionRulesConditionDescription(DataTable ruleDataTable, string userName)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "UpdateBrandVersionRulesConditionDescription"))
			{
				m_oRemoteDataAccessSQL.UpdateBrandVersionRulesConditionDescription(ruleDataTable, userName);
			}
		}

		/// <summary>
		/// The rule order value is forwarded without a range check.
		/// </summary>
		public override void UpdateCentralizedProductFilterRuleOrder(int ruleID, int ruleOrder)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "UpdateCentralizedProductFilterRuleOrder"))
			{
				m_oRemoteDataAccessSQL.UpdateCentralizedProductFilterRuleOrder(ruleID, ruleOrder);
			}
		}

		public override void UpdateCentralizedProductFilterRulesConditionDescription(DataTable ruleDataTable)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "UpdateCentralizedProductFilterRulesConditionDescription"))
			{
				m_oRemoteDataAccessSQL.UpdateCentralizedProductFilterRulesConditionDescription(ruleDataTable);
			}
		}

		/// <summary>
		/// childQuotesCount is forwarded as given. A zero or negative count is handled, if at all,
		/// by the inner object.
		/// </summary>
		public override void UpdateChildQuoteFlag(Guid quotationID, int childQuotesCount)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "UpdateChildQuoteFlag"))
			{
				m_oRemoteDataAccessSQL.UpdateChildQuoteFlag(quotationID, childQuotesCount);
			}
		}
    }

}
