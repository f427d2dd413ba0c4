/*
 * Declares the data-access contract behind resource scheduling: resource groups and their users,
 * appointments, unavailable dates, service and installation quotes, touch-time data, cancellation
 * reasons and an email queue. Callers hold only this interface, so an implementation must supply
 * each member, including both UpdatePlannedShipDates overloads. Results come back either as
 * DataTable or DataSet objects, whose columns the signatures do not fix, or as typed objects from
 * ResourceSchedulingClassLibrary and CommonLibrary. Several members use MindFusion scheduling
 * types, which ties implementations to that library.
 */
namespace ZALDETIA.IDataAccess
{

	public interface IResourceSchedulingDataAccess
	{
    bool CheckUserAccessToResourceSchedules(System.Guid UserID);
    System.Collections.Generic.List<System.DateTime> CheckUserAvailability(System.Guid userID, System.Collections.Generic.List<System.DateTime> dateTimes);
    void DeleteAppointment(string AppointmentID);
    void DeleteResourceGroup(ResourceSchedulingClassLibrary.ResourceGroup oGroup);
    /// <summary>
    /// HistoricalInfo is passed by ref, so an implementation may replace the caller's table object
    /// and not just fill it. Callers must pass a variable and read it back afterwards.
    /// </summary>
    void FillHistoricalServiceTable(System.Guid QuoteID, ref System.Data.DataTable HistoricalInfo);
    System.Data.DataTable GetAllUsers(int resourceGroupID, bool allowExternalUsers, int licenseID);
    System.Data.DataTable GetAppointmentCancellationReasons(int licenseID);
    /// <summary>
    /// Returns MindFusion WinForms DateStyle values rather than plain data, so the data layer hands
    /// back objects already shaped for the calendar control for the dtStart to dtEnd range.
    /// </summary>
    System.Collections.Generic.List<MindFusion.Scheduling.WinForms.DateStyle> GetAvailableSchedulePercentages(System.DateTime dtStart, System.DateTime dtEnd, int iResourceGroupID);
    System.Data.DataTable GetClientInformation(System.Guid UserID, bool manufacturer, int userContext);
    System.Collections.Generic.List<ResourceSchedulingClassLibrary.ContactObject> GetContactsForResourceGroup(int iResourceGroupID);
    System.Data.DataTable GetHistoricalServiceTable(System.Guid QuoteID);
    System.Collections.Generic.List<ResourceSchedulingClassLibrary.LineItemInformation> GetLineItemsForQuote(System.Guid QuoteID, int UserContext);
    System.Data.DataTable GetScheduleInfoForGroupByDate(System.DateTime dtDate, int iResourceGroupID);
    System.Collections.Generic.List<ResourceSchedulingClassLibrary.ContactObject> GetSchedulableUsers(int licenseID);
    ResourceSchedulingClassLibrary.ServiceInformation GetServiceInfoForAppointment(ResourceSchedulingClassLibrary.AppointmentObject Appointment, int userContext);
    ResourceSchedulingClassLibrary.ServiceInformation GetServiceInfoForQuote(System.Guid QuoteID, int userContext);
    System.Data.DataTable GetServiceQuoteSearchResults(ResourceSchedulingClassLibrary.AppointmentSearchFilter SearchParameters);
    System.Data.DataTable GetTouchTimeInfoForQuote(ResourceSchedulingClassLibrary.QuoteInformation Quote);
    System.Data.DataSet GetTouchTimeData(int licenseID);
    System.Collections.Generic.List<System.DateTime> GetUnavailableDatesForResourceGroup(int resourceGroupID, bool recentOnly);
    System.Collections.Generic.List<System.DateTime> GetUnavailableDatesForUser(System.Guid userID, bool recentOnly);
    /// <summary>
    /// Takes MindFusion Contact objects rather than IDs, so callers pass the calendar control's own
    /// contacts with the date range.
    /// </summary>
    System.Collections.Generic.List<ResourceSchedulingClassLibrary.AppointmentObject> LoadAppointmentsForContacts(System.Collections.Generic.List<MindFusion.Scheduling.Contact> alUsers, System.DateTime dtStartDate, System.DateTime dtEndDate, int userContext);
    System.Collections.Generic.List<ResourceSchedulingClassLibrary.ResourceGroup> LoadResourceGroups(System.Guid UserID, int licenseID);
    void SaveAppointmentCancellationReasons(System.Data.DataTable reasons);
    /// <summary>
    /// Returns a string, the same type DeleteAppointment takes, while CompleteAppointment and
    /// CancelAppointment take the whole AppointmentObject.
    /// </summary>
    string SaveAppointment(ResourceSchedulingClassLibrary.AppointmentObject oAppointment, int UserContext);
    void SaveResourceGroup(ResourceSchedulingClassLibrary.ResourceGroup oGroup, int licenseID);
    void SaveTouchTimeInfoForQuote(System.Data.DataTable LineItemTouchTimes);
    void SaveUnavailableDatesForUser(System.Guid userID, System.Collections.Generic.List<System.DateTime> modifiedDateTimes);
    void SaveUnavailableDatesForResourceGroup(int resourceGroupID, System.Collections.Generic.List<System.DateTime> modifiedDateTimes);
    void SaveUsers(System.Data.DataTable dtUsers);
    void SaveUserContactType(System.Guid userID, ResourceSchedulingClassLibrary.ContactType type);
    void UpdateLineItemDescriptions(System.Collections.Generic.List<ResourceSchedulingClassLibrary.LineItemInformation> LineItems);
    /// <summary>
    /// This overload takes only the quote; the next one also passes an explicit Date.
    /// </summary>
    void UpdatePlannedShipDates(System.Guid QuoteID);
    void UpdatePlannedShipDates(System.Guid QuoteID, System.DateTime Date);
    void UpdateQuoteToScheduledStatus(ResourceSchedulingClassLibrary.QuoteInformation oQuote);
    /// <summary>
    /// userContext is the UserContexts enum here, while the other members take it as a plain int,
    /// so callers holding an int must cast.
    /// </summary>
    System.Data.DataTable GetLineItemInstallationChargesForQuote(System.Guid QuoteID, ZALDETIA.CommonLibrary.UserContexts userContext);
    /// <summary>
    /// The quote IDs arrive as one string rather than a list, so caller and implementation must
    /// agree on how they are joined. UpdateConfirmedByForAppointments has the same shape.
    /// </summary>
    void UpdateConfirmedByForQuotes(string quoteIDs, System.Guid userID);
    ZALDETIA.CommonLibrary.ReasonCodeList GetServiceReasonCodes();
    ZALDETIA.CommonLibrary.InstallerList GetAllInstallers();
    System.Data.DataTable GetLineItemAdditionalCharges(System.Guid gQuoteID);
    void SaveLineItemAdditionalCharges(System.Data.DataTable dtCharges);
    void SaveLineItemInstallLineModification(ZALDETIA.CommonLibrary.LineItemInstallLineModification oLineItemInstallLineModification);
    System.Collections.Generic.List<ResourceSchedulingClassLibrary.AppointmentObject> GetAppointmentsForQuote(System.Guid gQuoteID);
    System.Data.DataTable GetSchedulableHeldItemsForQuote(System.Guid gQuoteID);
    void UpdateSchedulableHeldItemsForQuote(System.Data.DataTable oData);
    void CompleteAppointment(ResourceSchedulingClassLibrary.AppointmentObject oAppointment, int UserContext);
    void CancelAppointment(ResourceSchedulingClassLibrary.AppointmentObject oAppointment, int UserContext);
    /// <summary>
    /// Each of the three touch-time relationship queries takes two of the service, problem and
    /// component IDs and returns a list of ints.
    /// </summary>
    System.Collections.Generic.List<int> GetTouchTimeServiceRelationships(int problemID, int componentID);
    System.Collections.Generic.List<int> GetTouchTimeProblemRelationships(int serviceID, int componentID);
    System.Collections.Generic.List<int> GetTouchTimeComponentRelationships(int serviceID, int problemID);
    void UpdateConfirmedByForAppointments(string appointmentIDs, System.Guid userID);
    //Service/Installation Quote Tasks
    System.Data.DataTable GetQuoteTaskSearchResults(ResourceSchedulingClassLibrary.AppointmentSearchFilter SearchParameters);
    System.Data.DataTable GetClientsForScheduledQuoteTasks();
    ResourceSchedulingClassLibrary.ServiceInformation GetScheduledTaskQuoteDetails(int quoteWFTaskID, int userContext);
    /// <summary>
    /// Like FillHistoricalServiceTable, this takes its table by ref, so the caller's variable may
    /// end up holding a different table object.
    /// </summary>
    void GetScheduledQuoteTaskHistory(int quoteTaskID, ref System.Data.DataTable historicalInfo);
    //Resource Scheduling Search Results Tab Items
    void SaveQuoteNotes(System.Guid quoteID, string quoteNotes);
    System.Data.DataTable GetResourceSchedulingSearchResultInfoForQuote(System.Guid quoteID);
    /// <summary>
    /// Takes many quote IDs and returns notes keyed by quote Guid, whereas SaveQuoteNotes writes a
    /// single quote's notes.
    /// </summary>
    System.Collections.Generic.Dictionary<System.Guid, string> GetQuoteNotesForQuotes(System.Collections.Generic.List<System.Guid> quoteIDs);
		/// <summary>
		/// All recipients travel in the single toAddresses string, and calendarText is passed
		/// alongside the body for one line item.
		/// </summary>
		void AddToEmailQueue
			(System.Guid lineItemID, string fromAddress, string toAddresses, string body, string subject, string calendarText);
	}
}
