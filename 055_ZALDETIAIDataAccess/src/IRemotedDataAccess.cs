/*
 * Declares the contract for a data service that covers authentication, quotes and their line
 * items, clients and shipping, pricing and promotions, PK test automation, scheduling, workflow,
 * log viewers and translation tables. Records are keyed by Guid, int or string, and most records
 * and lists cross the contract as byte[] payloads whose layout the implementer decides. Results
 * with several parts come back through out or ref parameters. Most members carry
 * IRemotedDataAccessServerLoggingAttribute with a RemotedDataAccessServerLogTypes category, and
 * some carry none. Some members must be called in order: a lock call before its unlock, and
 * AddSmartQuote before AddSmartLineItemMaster, which takes the quoteHistoryID that AddSmartQuote
 * hands out.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.PKConformanceRules;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Scheduling;
using WeltaRia.WebCommon;

namespace ZALDETIA.IDataAccess
{
	/// <summary>
	/// Holds no state and no logic. Every behavior is left to the implementer, including the layout
	/// of each byte[] payload and the meaning of each int code such as a status, filter, context or
	/// type. Adding a member here forces every implementing class to add it. Overloads share a name
	/// and differ only in their parameter lists, so changing one overload does not change the
	/// others.
	/// </summary>
	public interface IRemotedDataAccess
	{
		#region Authentication
		/// <summary>
		/// Returns the token as a long and hands an EncryptionKey back through an out parameter.
		/// Every credential and machine value goes in as a raw byte[], so the caller turns each one
		/// into bytes before the call. The out parameter must be received even when the caller has
		/// no use for it.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Authentication)]
		long GetAuthenticationToken(byte[] userID, byte[] authenticationUserName, byte[] Password, byte[] machineID, byte[] identity, out byte[] EncryptionKey);
		/// <summary>
		/// Takes no arguments and returns nothing. The token to revoke is therefore not named in
		/// the call, and the caller gets no result that says whether a token was ended.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Authentication)]
		void RevokeAuthenticationToken();
		/// <summary>
		/// Same shape as the six-credential overload, plus Salt and HashedPassword placed between
		/// Password and machineID. Because all of these are byte[], passing them in the wrong
		/// position still compiles, so argument order has to be checked by hand.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Authentication)]
		long GetAuthenticationToken(byte[] userID, byte[] authenticationUserName, byte[] Password, byte[] Salt, byte[] HashedPassword, byte[] machineID, byte[] identity, out byte[] EncryptionKey);

		/// <summary>
		/// Sends the caller's key as text with a Guid and gets text back. A caller that uses named
		/// arguments must write the parameter name exactly as it is declared, Indentifier.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Authentication)]
		string ExchangePublicKeys(string clientPublicKey, Guid Indentifier);
		#endregion

		#region Remote Data Access
		/// <summary>
		/// Has no logging attribute, so unlike most members it carries no log category. It takes no
		/// input and answers with a bool only.
		/// </summary>
		bool IsAlive();
		#endregion

		#region Misc

		/// <summary>
		/// Takes four plain strings and reports the outcome as a bool. It has no priority, report
		/// or attachment inputs; SendNonQuoteReportEmail below covers those.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool SendEmailMessage(string emailTo, string emailFrom, string emailSubject, string emailMessage);

		/// <summary>
		/// Adds a priority, a report name, report options and a data source, with options and data
		/// source passed as XML strings, and an EmailQueueNonQuoteReportTypes value that selects
		/// the report kind. Of its nine parameters, seven are strings, so they must be passed in
		/// their declared order.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool SendNonQuoteReportEmail(string messageTo, string messageFrom, string subject, string message,
			EmailPriority priority, string reportName, string reportOptionsXML, EmailQueueNonQuoteReportTypes reportType, string dataSourceXML);

		/// <summary>
		/// Looks a template name up by its int ID. GetTemplateByQuoteID and GetTemplateInfo fetch
		/// template payloads instead of a name.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetTemplateNameByID(int ID);

		/// <summary>
		/// Answers per client, keyed by the client's Guid.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool IsQuoteVerificationRequiredForClient(Guid ClientID);

		/// <summary>
		/// Answers a yes-or-no question for a single credit memo type, keyed by Guid.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool IsUsedCreditMemoType(Guid CreditMemoTypeID);

		/// <summary>
		/// The flag is an int rather than a bool, so it can carry more than two values. The bool
		/// result reports the outcome of the update.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool UpdateQuoteDealerIntegrationFlag(Guid quoteID, int dealerIntegrationFlag);

		/// <summary>
		/// Writes the status code and its message in a single call. The method returns void, so a
		/// failed write is not reported through a return value.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void UpdateQuoteErrorStatusAndMessage(Guid quoteID, int errorStatus, string errorStatusMessage);

		/// <summary>
		/// Besides the timestamp, takes a Log switch and a source string, and returns a bool.
		/// GetLastUpdateTime below reads the same quote's value back as a long.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool SetLastUpdateTime(Guid QuoteID, DateTime LastServerUpdate, bool Log, string source);

        /// <summary>
        /// Counts the favorites of one user.
        /// </summary>
        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
        int GetUserFavoriteCount(Guid userID);

        /// <summary>
        /// Needs both the favorite's int id and the owner's Guid, so a favorite is always addressed
        /// within one user.
        /// </summary>
        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
        bool DeleteFavorite(int favoriteID, Guid userID);

        /// <summary>
        /// Checks uniqueness within the favorites of one userID, not across all users.
        /// </summary>
        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
        bool IsFavoriteNameUnique(Guid userID, String favoriteName);

		/// <summary>
		/// Needs a database location string as well as the POID, so the caller must know which
		/// database to query.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Guid GetVendorID(Guid POID, string schedulerDataBaseLocation);

		/// <summary>
		/// A hash code is always paired with an int check digit here, in LoadUnitConfigHash, and in
		/// UnitHashExists; none of these calls takes the hash string on its own.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool UnitDrawingHashExists(string hashCode, int checkDigit);

		/// <summary>
		/// Returns the service orders of one client as a single byte[] payload.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetServiceOrders(Guid gClientID);

		/// <summary>
		/// The lookup needs both Name and BrandID, so a name alone does not pick out a discount
		/// code in this call.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetDiscountCodeDescription(string Name, int BrandID);

		/// <summary>
		/// Returns every job site of a client as one payload. GetJobSite below fetches a single
		/// site by its own Guid.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetJobSitesForClient(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetJobSite(Guid JobSiteID);

		#endregion

		#region PK Automation

		/// <summary>
		/// Removes a PK test group by its int ID and returns nothing, so the caller gets no sign of
		/// whether the ID existed.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeletePKTestGroup(int ID);

		/// <summary>
		/// Removes one PK test by its int ID. Like DeletePKTestGroup, it gives no result back.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeletePKTest(int ID);

		/// <summary>
		/// Moves a test into another group. The test id comes first and the group id second; both
		/// are int, so swapping them still compiles.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void MovePKTest(int PKTestID, int GroupID);

		#endregion

		#region Tax Codes

		/// <summary>
		/// Tax codes are keyed by int here and in GetClientTaxCode and DeleteClientTaxCode, while
		/// most client records are keyed by Guid.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetTaxCodeBilling(int iTaxCodeID);

		#endregion

		/// <summary>
		/// Returns a client's email address as a string.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetClientEmail(Guid ClientID);

		/// <summary>
		/// The caller passes a connection string along with the product type, so the database to
		/// read from is chosen by the argument and not fixed by the contract.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetWBCProductTypes(string paradigmPlusUserConnectionString, int WBCProductType);

		/// <summary>
		/// Resolves a quote to its client. The overload further down resolves a client from an
		/// integration id string instead.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Guid GetClientID(Guid QuoteID);

		/// <summary>
		/// Resolves an invoice to the client it belongs to.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Guid GetClientIDForInvoice(Guid InvoiceID);

		/// <summary>
		/// Returns the client's invoice method as an int code. What each value means is not set by
		/// this contract.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int GetInvoiceMethod(Guid ClientID);

		/// <summary>
		/// Keyed by the preset's own Guid.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetPresetName(Guid PresetID);

		/// <summary>
		/// Despite the name, this call is keyed by a ClientID and not by a preset id, and it
		/// returns a float.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		float GetPresetPercent(Guid ClientID);

		/// <summary>
		/// Returns the email address of the user tied to the quote as its original user.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetUserEmailForOriginalUserOnQuote(Guid QuoteID);

		/// <summary>
		/// Looks the email address up by user name. The overload below looks it up by user Guid.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetUserEmail(string UserName);

		/// <summary>
		/// Looks the email address up by user Guid.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetUserEmail(Guid UserID);

		/// <summary>
		/// Resolves a quote to its user id. The overload below resolves a user id from a user name.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Guid GetUserID(Guid QuoteID);

		/// <summary>
		/// Resolves a user name to its user Guid.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Guid GetUserID(string UserName);

		/// <summary>
		/// Returns the manufacturer flag of one user. UserIsManufacturer has the same shape; this
		/// contract does not say how the two differ.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool GetUserManufacturerFlag(Guid UserID);

		/// <summary>
		/// Resolves a line item to the quote that holds it.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Guid GetQuoteID(Guid LineItemID);

		/// <summary>
		/// Resolves an integration id string to a quote Guid. GetQuoteID(string QuoteNumber)
		/// further down also takes a string, so which of the two is called depends only on the
		/// method name being the same and the parameter types; check which one is meant.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Guid GetQuoteIDByIntegrationID(string IntegrationID);

		/// <summary>
		/// The caller names the users-table column to read, so the column is chosen by the argument
		/// rather than fixed by the contract.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetUserTerritory(string UserName, string ColumnNameInUsersTable);

		/// <summary>
		/// Like GetVendorID, it needs a database location string along with the vendor id.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetVendorFaxNumber(Guid VendorID, string invDataBaseLocation);

		/// <summary>
		/// Returns the template of one quote as a payload.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetTemplateByQuoteID(Guid quoteID);

		/// <summary>
		/// Keyed by the note's own Guid. GetClientNotes takes a client id instead.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientNote(Guid ID);

		/// <summary>
		/// Records a quote against a user and returns a bool. The quote id comes first, then the
		/// user id, and both are Guids, so swapping them still compiles.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool UpdateUserRecentQuotesTable(Guid gQuoteID, Guid gUserID);

		#region Database Methods

		/// <summary>
		/// Covers both adding and editing a discount code in one call keyed by ID. Name,
		/// Description and BrandID travel with it.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void AddEditDiscountCode(Guid ID, string Name, string Description, int BrandID);

		/// <summary>
		/// Records a hash code and its XML for one line item master. The overload below also takes
		/// a Note.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void AddHashCodeAuditRecord(Guid LineItemMasterID, string HashCode, string XML);

		/// <summary>
		/// Same as the three-argument overload, with a free-text Note added.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void AddHashCodeAuditRecord(Guid LineItemMasterID, string HashCode, string XML, string Note);

		/// <summary>
		/// One of three hold calls on a quote. This one takes only the quote id,
		/// DeleteQuoteVerificationHold also takes only the quote id, and
		/// RemoveQuoteVerificationHold also takes the acting user.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void CancelQuoteVerificationHold(Guid QuoteID);

		/// <summary>
		/// Removes one discount from one client. Both keys are Guids, so argument order must be
		/// checked by hand.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteClientDiscount(Guid ClientID, Guid DiscountID);

		/// <summary>
		/// Deletes one note by its own id. DeleteClientNotes below deletes by client instead.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteClientNote(Guid ID);

		/// <summary>
		/// Deletes notes by client id rather than by note id.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteClientNotes(Guid ClientID);

		/// <summary>
		/// Removes one discount from one ship address. DeleteClientShipAddrDiscounts below removes
		/// them all.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteClientShipAddrDiscount(Guid ShipID, Guid DiscountID);

		/// <summary>
		/// Removes every discount tied to a ship address in one call.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteClientShipAddrDiscounts(Guid ShipID);

		/// <summary>
		/// Deletes a client shipping record by its Guid.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteClientShipping(Guid ID);

		/// <summary>
		/// Takes an int id, unlike the Guid-keyed client deletes around it.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteClientTaxCode(int ID);

		/// <summary>
		/// Deletes a credit memo by Guid and returns nothing.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteCreditMemo(Guid ID);

		/// <summary>
		/// Deletes a discount code by the same Guid that AddEditDiscountCode takes as ID.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteDiscountCode(Guid ID);

		/// <summary>
		/// Exclusion dates are keyed by int; GetAllExcludedDates returns them as one payload.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteExclusionDate(int ID);

		/// <summary>
		/// Deletes an installer by Guid.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteInstaller(Guid InstallerID);

		/// <summary>
		/// Deletes a pay term by Guid; GetPayTerm fetches one by the same kind of key.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeletePayTerm(Guid ID);

		/// <summary>
		/// Expandable header fields are keyed by int.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteQuoteHeaderExpandableField(int ID);

		/// <summary>
		/// Takes only the quote id; compare CancelQuoteVerificationHold and
		/// RemoveQuoteVerificationHold.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteQuoteVerificationHold(Guid QuoteID);

		/// <summary>
		/// Deletes a sales person by Guid.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteSalesPerson(Guid ID);

		/// <summary>
		/// Deletes a shipping branch by Guid; GetShippingBranch fetches one by the same key type.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteShippingBranch(Guid ID);

		/// <summary>
		/// Deletes a shipping method by Guid.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteShippingMethod(Guid ID);

		/// <summary>
		/// Deletes a shipping zone by Guid.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteShippingZone(Guid ID);

		/// <summary>
		/// Keyed only by a status id, so the call is not limited to one workflow group.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteFromWorkflowGroupToWorkflowStatuses(int StatusID);
		/// <summary>
		/// Stores a yes-or-no answer against a dealer vendor int id.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DealerCallBackSaveResponse(int DealerVendorID, bool Response);

		/// <summary>
		/// Filed under the SaveQuote category rather than Data, like AddQuoteToUserAndMachine and
		/// UpdateChildQuoteFlag.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.SaveQuote)]
		void UpdateQuoteLastModified(Guid quoteID, DateTime quoteLastModified);

		/// <summary>
		/// Takes both the quote id and its number, so the caller must already know both.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void PostDeleteQuoteMessage(Guid QuoteID, string QuoteNumber);

		/// <summary>
		/// Sales territories are keyed by int.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteSalesTerritory(int salesTerritoryID);

		/// <summary>
		/// Carries both the current DiscountID and a NewDiscountID, along with a PresetID and a
		/// float Discount. Four Guids sit in a row, so argument order must be checked by hand.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveClientShipAddrDiscount(Guid ShipID, Guid DiscountID, Guid PresetID, float Discount, Guid NewDiscountID);

		/// <summary>
		/// Unlike the other two hold calls, this one also records the acting UserID.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void RemoveQuoteVerificationHold(Guid QuoteID, Guid UserID);

		/// <summary>
		/// Works per client; no ship address id is passed in.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void ResetClientShippingDefault(Guid ClientID);

		/// <summary>
		/// Takes only an int and no key, so the flag is not tied to any record the caller names.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveAutoProcessFlag(int ProcessFlag);

		/// <summary>
		/// The report information travels as an XML string rather than a byte[] payload.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SetReportInfoComp(Guid QuoteID, string ReportInfoXML);

		/// <summary>
		/// Pairs with GetSpecialOrderStatusAssignment, which returns the Guid stored for a quote
		/// and status.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SetSpecialOrderStatusAssignment(Guid QuoteID, int Status, Guid UserID);

		/// <summary>
		/// Takes only the quote id, so the change time it records is not passed in by the caller.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void UpdateLastQuoteHeaderChange(Guid QuoteID);

		#endregion

		#region GetProcs

		/// <summary>
		/// Three string filters narrow the lookup: a type, a field, and a search string.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetColorCodes(string ColorCodeType, string Field, string SearchString);

		/// <summary>
		/// Has no logging attribute, unlike the calls around it.
		/// </summary>
		byte[] GetResponsibilityCodes();

		/// <summary>
		/// Returns every note of a client. The overload below filters by an int NoteType.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientNotes(Guid ClientID);

		/// <summary>
		/// Same as the one-argument overload, narrowed by an int NoteType. ClientNoteCount mirrors
		/// these two overloads.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientNotes(Guid ClientID, int NoteType);

		/// <summary>
		/// Filters groups by client, business segment id and market segment. The market segment is
		/// a string, unlike the int business segment.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllPKTestGroups(Guid clientID, int busSegID, string marketSegID);

		/// <summary>
		/// Adds a userID to the same three filters.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllPKTestGroups(Guid clientID, int busSegID, string marketSegID, Guid userID);

		/// <summary>
		/// Fetches one PK test group by its int ID.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetPKTestGroup(int ID);

		/// <summary>
		/// Checks existence by int id. The overload below checks by name within a client.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool PKGroupExists(int PKTestGroupID);

		/// <summary>
		/// Checks whether the name is taken within one client, so the same name may be checked
		/// separately for other clients.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool PKGroupExists(string Name, Guid clientID);

		/// <summary>
		/// Checks existence by int id.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool PKTestExists(int PKTestID);

		/// <summary>
		/// Resolves a PK test group to its owning client.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Guid GetClientIDFromPKGroup(int PKTestGroupID);

		/// <summary>
		/// Tagged DealerVendor, while its int-keyed overload and the group-existence checks are
		/// tagged Data.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.DealerVendor)]
		bool PKTestExists(string Name, Guid clientID);

		/// <summary>
		/// Takes the whole group as one payload and returns an int.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int AddPKTestGroup(byte[] Group);

		/// <summary>
		/// Returns a reduced view of a group's tests; includePriceMods decides whether price
		/// modifications are included.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllPKTestsLimitedInfo(int PKTestGroupID, bool includePriceMods);

		/// <summary>
		/// Returns the full tests for an int ID, unlike the limited-info call above.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllPKTests(int ID);

		/// <summary>
		/// Looks a test up by name within a group; the overload below looks it up by test id.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetPKTest(string Name, int GroupID);

		/// <summary>
		/// Fetches one PK test by its int ID.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetPKTest(int ID);

		/// <summary>
		/// Returns all integration log entries. The overload below narrows them with a search
		/// payload.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllIntegrationLogEntries();

		/// <summary>
		/// The search criteria travel as a byte[] payload.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllIntegrationLogEntries(byte[] Search);

		/// <summary>
		/// Keyed by a ParentID. GetAllServerProcessingAuditMessages below takes the same kind of
		/// key.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllServerProcessingAuditDetailEntries(Guid ParentID);

		/// <summary>
		/// Returns all server processing audit entries; the overload below filters them with a
		/// search payload.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllServerProcessingAuditEntries();

		/// <summary>
		/// Filters audit entries by a search payload.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllServerProcessingAuditEntries(byte[] search);

		/// <summary>
		/// Returns the messages tied to one audit entry, keyed by ParentID like the detail call.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllServerProcessingAuditMessages(Guid ParentID);

		/// <summary>
		/// Returns the hash codes of one quote. GetHashCodesForLineItemMasters further down also
		/// takes a quote id.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetHashCodesForQuote(Guid QuoteID);

		/// <summary>
		/// Returns the list of integration log sources.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetIntegrationLogSources();

		/// <summary>
		/// Takes no input, so the transaction id it returns is not derived from anything the caller
		/// passes.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int GetIntegrationLogTransactionID();

		/// <summary>
		/// Resolves a source name to its int id.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int GetIntegrationSourceID(string sourceName);

		/// <summary>
		/// Returns the hash codes of one line item master.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetLineItemMasterHashCodes(Guid LineItemMasterID);

		/// <summary>
		/// Same shape as GetUserManufacturerFlag.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool UserIsManufacturer(Guid UserID);

		#endregion

		#region Save Procs

		/// <summary>
		/// Has no logging attribute, unlike AddPKTestGroup, and also returns an int from a payload.
		/// </summary>
		int AddPKTest(byte[] Test);

		/// <summary>
		/// Writes a group's attributes; GetPKTestGroupAttributesComp below reads them back by the
		/// same groupID.
		/// </summary>
		void AddEditPKTestGroupAttributesComp(int groupID, byte[] attributes);

		/// <summary>
		/// Reads back what AddEditPKTestGroupAttributesComp writes for the same groupID.
		/// </summary>
		byte[] GetPKTestGroupAttributesComp(int groupID);

		/// <summary>
		/// Takes an int?[], so single entries in the array may be null.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SavePKTestSessionTestCases(int PKTestSessionID, int?[] PKTestCaseID);

		/// <summary>
		/// Packs the same request into one payload instead of a session id and an array.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SavePKTestSessionTestCases(byte[] inputParam);

		/// <summary>
		/// Takes a session payload and returns an int.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int SavePKTestSessionInformation(byte[] session);

		/// <summary>
		/// Saves test results from one payload and returns nothing.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SavePKTestResultInformation(byte[] results);

		/// <summary>
		/// Fetches one template by its int id.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetPKTestTemplate(int templateID);

		/// <summary>
		/// Saves a template payload. Unlike DeletePKTestTemplate, it is given the whole template
		/// rather than an id.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SavePKTestTemplate(byte[] template);

		/// <summary>
		/// Filters templates by PKAutomationTemplateTypeEnum; limitedInfo asks for a reduced
		/// payload.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllPKTestTemplates(PKAutomationTemplateTypeEnum type, bool limitedInfo);

		/// <summary>
		/// Maps each template int id to its new active state, so several templates change in one
		/// call and each id appears at most once, as keys do in a Dictionary.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SavePKTestTemplateActiveStatus(Dictionary<int, bool> templatesToUpdate);

		/// <summary>
		/// Takes the template's own id with the name and type.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool PKTestTemplateNameUnique(string name, int id, PKAutomationTemplateTypeEnum type);

		/// <summary>
		/// Deletes by whole template payload, not by id.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeletePKTestTemplate(byte[] template);

		/// <summary>
		/// Filters users by a security string.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetLimitedUserInfoBySecurity(string security);

		/// <summary>
		/// Saves client results for a session from one payload.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SavePKTestSessionClientResults(byte[] results);

		/// <summary>
		/// Has no logging attribute. clientID and brandID are nullable, so either filter may be
		/// left out by passing null.
		/// </summary>
		byte[] LoadCentralizedProductFilterSets(Guid? clientID, byte[] clientGroupings, int? brandID);

		/// <summary>
		/// Tagged DealerVendor; takes no filter.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.DealerVendor)]
		byte[] GetVendorList();

		/// <summary>
		/// Uses the same OnlyUsingClientDB switch as GetActivePKVendors.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool ActivePKVendorsExist(bool OnlyUsingClientDB);

		/// <summary>
		/// Returns the vendor-side client data mapped to one client.
		/// SaveClientToPKVendorClientDataList below writes such data back as a list.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientToPKVendorClientData(Guid ClientID);

		/// <summary>
		/// Writes a list payload and returns nothing.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveClientToPKVendorClientDataList(byte[] list);

		/// <summary>
		/// Returns the active vendors; the check above returns only whether any exist.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetActivePKVendors(bool OnlyUsingClientDB);

		/// <summary>
		/// Hands back two arrays through out parameters instead of a payload, so the caller must
		/// declare both.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void GetPKVendorClientIDs(Guid clientID, out int[] vendorIDs, out Guid[] mappedIDs);

		/// <summary>
		/// Same shape as GetPKVendorClientIDs, keyed by a client ship id instead of a client id.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void GetPKVendorClientShipIDs(Guid clientShipID, out int[] vendorIDs, out Guid[] mappedIDs);

		/// <summary>
		/// Six bool switches in a row. Positional calls compile with any order, so named arguments
		/// keep them straight.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetReasonCodes(bool OnlyActive, bool OnCreditMemo, bool OnReturns, bool OnOrderEntry, bool OnService, bool AllowDeleted);

		/// <summary>
		/// Saves reason codes from a single payload.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveReasonCodes(byte[] s);

		/// <summary>
		/// Takes no input and returns an int.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int GetNextReasonCode();

		/// <summary>
		/// GeneratePOs switches behavior, and list carries extra input as a payload.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.DealerVendor)]
		byte[] GetDealerVendorPOData(bool GeneratePOs, Guid QuoteID, byte[] list);

		/// <summary>
		/// Tagged DealerVendor while the workflow calls further down are tagged Workflow.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.DealerVendor)]
		byte[] LoadWorkflowStatus();

		/// <summary>
		/// Tagged DealerVendor, like LoadWorkflowStatus.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.DealerVendor)]
		byte[] LoadWorkflowGroup();

		/// <summary>
		/// Filters by licenseID, with useLicenseFiltering deciding whether that id applies.
		/// clientID may be null, and a charge name can narrow the list further.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetInstallationChargesAll(int licenseID, bool useLicenseFiltering, Guid? clientID, string chargeName);

		/// <summary>
		/// Same filters as GetInstallationChargesAll plus loadCharges, which decides whether
		/// charges come with the categories.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetInstallationCategories(bool loadCharges, int licenseID, bool useLicenseFiltering, Guid? clientID, string categoryName);

		/// <summary>
		/// Deletes from a payload of categories rather than from ids.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void InstallationCategoriesDelete(byte[] deletedCategories);

		/// <summary>
		/// Saves a category list from one payload.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveInstallationCategoryList(byte[] installCategories);

		/// <summary>
		/// Deletes charges from a payload, like InstallationCategoriesDelete.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteInstallationCharges(byte[] deletedCharges);

		/// <summary>
		/// Saves charges from one payload.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveInstallationCharges(byte[] installCharges);

		/// <summary>
		/// Passes the price as a double and answers with a bool.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool WorkOrderPricingAdjusted(Guid LineItemID, double Price);

		/// <summary>
		/// Takes no input and returns a Guid.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Guid LoadEnvironmentInfo();

		/// <summary>
		/// Takes a payload and returns a payload, so the caller uses the returned bytes rather than
		/// the ones it passed in.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] FillQuoteAttachmentData(byte[] AttachmentData);

		/// <summary>
		/// Returns the PO line-item status codes.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetPOLineItemStatusCodes();

		/// <summary>
		/// Sets a QuoteVerificationStatuses value and two user ids in one call. The two user Guids
		/// sit side by side, so their order must be checked by hand.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SetLineItemMasterVerificationStatusFields(Guid LineItemMasterID, QuoteVerificationStatuses Status, Guid VerificationStatusModifiedUserID, Guid VerificationCompletedUserID);

		/// <summary>
		/// ActiveBrandsOnly narrows the list.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllBrands(bool ActiveBrandsOnly);

		/// <summary>
		/// Three ints pick the brand name, so swapping arguments still compiles.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetBrandName(int ConfiguratorType, int PKVersion, int BrandID);

		/// <summary>
		/// Returns the PO header status codes, the header-level partner of
		/// GetPOLineItemStatusCodes.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetPOHeaderStatusCodes();

		/// <summary>
		/// Looks the group name up by user. GetGroupName below looks it up by group Guid.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetGroupNameForUser(Guid UserID);

		/// <summary>
		/// Looks a group name up by its Guid.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetGroupName(Guid GroupID);

		#region Integration

		/// <summary>
		/// Dealer vendors are keyed by int here and in DealerCallBackSaveResponse.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.DealerVendor)]
		string GetDealerVendorName(int VendorID);

		/// <summary>
		/// Saves a dealer vendor settings payload.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.DealerVendor)]
		void SaveUserVendorSettings(byte[] dealerVendor);

		#endregion

		/// <summary>
		/// Returns a bool per client.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool GetWhetherClientAssociatedWithInstaller(Guid gClientID);

		/// <summary>
		/// Returns the installer charges of one client as a payload.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetInstallerClientCharges(Guid gClientID);

		/// <summary>
		/// Returns an int per client.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int GetClientInstallation(Guid gClientID);

		/// <summary>
		/// ClientShippingID may be null; OnlyVisibleToConsumer narrows the list.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetShippingMethods(Guid? ClientShippingID, bool OnlyVisibleToConsumer);

		/// <summary>
		/// Returns the default method for one shipping id.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Guid GetDefaultShippingMethod(Guid ShippingID);

		/// <summary>
		/// Takes no input and returns one payload.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetDeferredConversionData();

		/// <summary>
		/// Returns all shipping branches. GetShippingBranch below fetches one.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetShippingBranches();

		/// <summary>
		/// Has no logging attribute, unlike GetShippingBranches.
		/// </summary>
		byte[] GetShippingBranch(Guid ShippingBranchID);

		/// <summary>
		/// ClientID may be null.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetSalesPeople(Guid? ClientID);

		/// <summary>
		/// Returns all sales territories, which DeleteSalesTerritory keys by int.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetSalesTerritories();

		/// <summary>
		/// Returns a list of zones. GetShippingZones further down also returns zones with no input.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetShippingZoneList();

		/// <summary>
		/// Has no logging attribute, unlike GetPayTerms.
		/// </summary>
		byte[] GetPayTerm(Guid PayTermID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetPayTerms(Guid? ClientID);

		/// <summary>
		/// Keyed by a ship address rather than a client.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetPayTermsForClientShipAddress(Guid ClientShipAddressID);

		/// <summary>
		/// Looks a pay term up by its code string.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetPayTermByCode(string payTermsCode);

		/// <summary>
		/// Two switches, InternalUser and EditMode, shape the result.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetQuoteHeaderExpandableFields(bool InternalUser, bool EditMode);

		/// <summary>
		/// Gathers the header choices for one client and ship address. discountDate and
		/// QuotePromotionID steer the pricing inputs, and HaveQuote says whether a quote already
		/// exists.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetBaseQuoteHeaderAvailableData(Guid ClientID, Guid ClientShippingAddressID, bool IsManufacturer, bool HaveQuote, DateTime discountDate, int QuotePromotionID);

		/// <summary>
		/// Promotions are keyed by int across this contract.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetPromotionName(int PromotionID);

		/// <summary>
		/// Returns a list for one promotion, like GetPromotionClients.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetPromotionClientList(int PromotionID);

		/// <summary>
		/// Counts clients for a user, with Manufacturer as a switch.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int GetClientsForUserCount(Guid UserID, bool Manufacturer);

		/// <summary>
		/// Returns five values through out parameters, so every one must be received.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void GetClientInformationForUserInfoFile(Guid UserID, bool IsInternalUser, bool LoadClientsOnDemand, out int ClientCount, out string ClientName, out string BillCity, out string BillState, out string BillPhone);

		/// <summary>
		/// UserIDs is a single string rather than an array, and AllUsers is a bool switch.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetUsers(bool AllUsers, string UserIDs);

		/// <summary>
		/// Returns a client's name.
		/// </summary>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetClientName(Guid ClientID);

		/// <summary>
		/// This block of client-grouping calls, up to UpdateUserLastUpdatedForClientGrouping, has
		/// no logging attribute.
		/// </summary>
		byte[] GetAllClientGroupingHierarchies();

		/// <summary>
		/// Three bool switches and a hierarchy id shape the result. The bools sit in a row, so
		/// named arguments keep them straight.
		/// </summary>
		byte[] GetAllClientGroupings(bool forVendorExport, bool loadChildGroupIDs, bool loadClientIDs, int hierarchyID);

		/// <summary>
		/// Takes an array of group ids and returns one payload.
		/// </summary>
		byte[] GetClientGroupingsForExport(Guid[] groupIDs);

		/// <summary>
		/// Fetches one grouping with the same two load switches as GetAllClientGroupings.
		/// </summary>
		byte[] GetClientGrouping(Guid groupID, bool loadChildGroupIDs, bool loadClientIDs);

		/// <summary>
		/// Takes a backend name, an int Version and an isImportFromFTP switch, and returns an int.
		/// </summary>
		int ImportClientDistributor(string backendName, int Version, bool isImportFromFTP);

		/// <summary>
		/// Reads the version for a backend name, the same kind of string ImportClientDistributor
		/// takes.
		/// </summary>
		int GetClientDistributorVersion(string backendName);

		/// <summary>
		/// Returns a HashSet, so the email strings it holds hold no duplicates.
		/// </summary>
		HashSet<string> GetEmailFromPKVendorTable();

		/// <summary>
		/// searchOnly is a switch. The result is an int array.
		/// </summary>
		int[] ImportClientGroupingHierarchies(byte[] recordsToImport, int distributorID, bool searchOnly);

		/// <summary>
		/// Same inputs as ImportClientGroupingHierarchies, but returns Guid ids.
		/// </summary>
		Guid[] ImportClients(byte[] recordsToImport, int distributorID, bool searchOnly);

		/// <summary>
		/// Takes updateTimestamps and a second payload with user details for the change.
		/// </summary>
		Guid[] ImportClientGroupings(byte[] recordsToImport, int distributorID, bool updateTimestamps, byte[] oClientGroupingChangeUserDetails);

		/// <summary>
		/// Updates a batch of clients named by Guid.
		/// </summary>
		void UpdateUserLastUpdatedForClients(Guid[] clientIDs);

		/// <summary>
		/// Takes no input and returns a bool.
		/// </summary>
		bool HasActiveClientGroupings();

		/// <summary>
		/// Removes a custom group by id. DeleteClientToCustomGroup and
		/// DeleteClientGroupingToCustomGroup clear its links.
		/// </summary>
		void DeleteCustomClientGroup(Guid groupID);

		/// <summary>
		/// Takes the same values, in the same order, as AddCustomGroupToClientGroupings, but
		/// returns void rather than bool.
		/// </summary>
		void UpdateClientGroupValues(Guid groupID, string groupBackendName, string groupType, bool excludeFromVendorExport, int groupHierarchyID, string IntegrationID, string IntegrationID2);

		/// <summary>
		/// Clears the client links of one group. AddClientToCustomGroup below adds links back.
		/// </summary>
		void DeleteClientToCustomGroup(Guid groupID);

		/// <summary>
		/// Clears the child grouping links of one parent. AddClientGroupingToCustomGroup below adds
		/// them back.
		/// </summary>
		void DeleteClientGroupingToCustomGroup(Guid parentID);

		/// <summary>
		/// Same parameters as UpdateClientGroupValues, with a bool result.
		/// </summary>
		bool AddCustomGroupToClientGroupings(Guid groupID, string groupBackendName, string groupType, bool excludeFromVendorExport, int groupHierarchyID, string integrationID, string integrationID2);

		/// <summary>
		/// Takes a List of client ids and one group id.
		/// </summary>
		void AddClientToCustomGroup(List<Guid> clientIDs, Guid groupID);

		/// <summary>
		/// Takes a List of child ids and one parent id.
		/// </summary>
		void AddClientGroupingToCustomGroup(List<Guid> childIDs, Guid parentID);

		/// <summary>
		/// Maps each Guid key to a List of Guids.
		/// </summary>
		Dictionary<Guid, List<Guid>> GetClientsToClientGroupings();

		/// <summary>
		/// Same shape as GetClientsToClientGroupings.
		/// </summary>
		Dictionary<Guid, List<Guid>> GetClientGroupingsToClientGroupings();

		/// <summary>
		/// Maps each custom group Guid to a string.
		/// </summary>
		Dictionary<Guid, string> GetCustomClientGroups();

		/// <summary>
		/// Keyed by one grouping id.
		/// </summary>
		void UpdateUserLastUpdatedForClientGrouping(Guid clientGroupingID);

        /// <summary>
        /// The caller passes DefaultValue, so the fallback is chosen by the caller. Both it and the
        /// result are int?, so null can travel either way.
        /// </summary>
        int? GetLockPricesForXDaysFromQuoteCreation(Guid ClientID, int? DefaultValue);

        /// <summary>
        /// The caller supplies the fallback DateTime.
        /// </summary>
        DateTime GetPriceLockClearDate(Guid ClientID, DateTime DefaultValue);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetBusinessSegmentsForUser(Guid UserID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetDealerCustomerPaymentTerms(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetBusinessSegments(string code);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetOrderTypes();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetSecuritySettings();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetNewClientIntegrationID();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetClientIntegrationID(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetClientIntegrationID2(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetClientIntegrationID3(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetCompanyList(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int ClientNoteCount(Guid ClientID, int NoteType);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int ClientNoteCount(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.QuoteHistory)]
		byte[] LoadQuoteHistory(Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetMachineName(Guid MachineID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.QuoteHistory)]
		byte[] LoadLineItemHistory(Guid QuoteID, int majorNumber, int minorNumber);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.QuoteHistory)]
		byte[] LoadLineItemMasterHistory(Guid QuoteID, int majorNumber);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.QuoteHistory)]
		byte[] GetLineItemHistoryLineNumbers(Guid quoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetDiscountsForClient(Guid ClientID, DateTime EffectiveDate);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllDiscounts();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetQuoteNumber(Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.FaxQueue)]
		byte[] GetFaxQueueForDisplay(Guid ParentID, int status);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientsForUser(Guid UserID, bool Manufacturer, bool DisplayIntegrationID, int filter);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Guid GetClientForUser(Guid UserID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientTaxCode(int ID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientTaxCodes();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllInstallers();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Templates)]
		byte[] GetAllTemplatesForClientID(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int GetClientMarkupType(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int GetClientStatus(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetUserClientSecurity(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.QuoteLocking)]
		int QuoteLocked(Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientShippingDefault(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllClients(bool IsManufacturer, int filter, Guid ParentClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllClients(bool IsManufacturer, int filter, Guid ParentClientID, bool ExcludeParent);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientShipping(string IntegrationID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientShipping(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientShipping(Guid ClientID, string IntegrationID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientShipping2(Guid ID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientAddressList(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientBilling2(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientShippingForUser(Guid UserID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientShippingForUser(Guid UserID, string SortField);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int GetSalesRepWindowStore(Guid SalesRepID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetConfiguratorClientInfo(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientInformationPassedToConfigurator(Guid ClientID, Guid ClientShippingID, bool GetClientShippingInfo, DateTime EffectiveDate, bool LoadWarranties, byte[] forcedPromotions);

		/// <summary>
		/// Returns a min and max through out parameters and has no logging attribute.
		/// </summary>
		void GetMarginAmtRange(Guid ClientID, Guid twoStepCompanyID, out double dMinAmt, out double dMaxAmt);

		/// <summary>
		/// Same shape as GetMarginAmtRange, for percentages.
		/// </summary>
		void GetMarginPctRange(Guid ClientID, Guid twoStepCompanyID, out double dMinPct, out double dMaxPct);

		/// <summary>
		/// Hands out the four values in the order min pct, max pct, min amt, max amt, the same
		/// order SaveSystemMarginSettings takes.
		/// </summary>
		void GetSystemMarginSettings(out double dMinPct, out double dMaxPct, out double dMinAmt, out double dMaxAmt);

		/// <summary>
		/// All four doubles sit in a row, so a swapped argument still compiles.
		/// </summary>
		bool SaveSystemMarginSettings(double dMinPct, double dMaxPct, double dMinAmt, double dMaxAmt);

		#region Configurators

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Guid GetConfiguratorID(int type);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int GetPKType(int PKVersion, Guid ConfiguratorID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int GetPKType(Guid VersionID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllExcludedDates();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool UpdateProjectName(int projectID, string projectName);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] LoadProjectQuestionsConfig();

		#endregion

		#region Projects

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.SaveProject)]
		bool AddOrSaveProject(byte[] project, out int projectID, long lastUpdated);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.LoadProject)]
		byte[] LoadProject(int projectID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool GetProjectLastServerUpdateAndHashcode(int projectID, out long lastUpdated, out int hashCode);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int GetProjectID(string projectName, string opportunityID, bool UseOpportunityIDForProjects);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetProjectName(int projectID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.ProjectLocking)]
		bool UnlockProject(int projectID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.ProjectLocking)]
		int GetProjectLock(int projectID, Guid userID, bool stealLock, out int prevLock);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		long GetServerTime();

		#endregion

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.SaveQuote)]
		void AddQuoteToUserAndMachine(Guid quoteID, DateTime quoteLastModified, Guid machineID, Guid userID);

		#region Smart quote

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.SaveQuote)]
		void AddSmartQuote(byte[] oQD, int? overrideHistoryAction, out Guid quoteHistoryID, out bool wasLikelyFirstSave, out DateTime quoteLastModified, out byte[] saveReturnData, out DateTime existingQuoteLastModified);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void PostDownloadQuoteMessage(Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SetQuoteChangedFlag(Guid QuoteID, bool Changed);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.BuildQuoteTree)]
		byte[] BuildQuoteTree(Guid QuoteID, bool loadChildren);

		#region quote locking methods

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.QuoteLocking)]
		bool LockQuoteOrContinueLock(Guid quoteID, Guid userID, out bool newLock);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.QuoteLocking)]
		bool LockQuoteExclusive(Guid quoteID, Guid userID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.QuoteLocking)]
		void ForceUnlockQuote(Guid quoteID, bool evenRemoveServerLocks);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.QuoteLocking)]
		void UnlockQuote(Guid quoteID, Guid userID);

		#endregion
		#endregion Smart quote

		#region Quote Header calls

		[IRemotedDataAccessServerLoggingAttribute	(	RemotedDataAccessServerLogTypes.LoadQuote)]
		bool LoadQuote(out byte[] oQD, Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.LoadQuote)]
		bool LoadQuote(out byte[] oQD, int Version, Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.LoadQuote)]
		bool LoadQuote(out byte[] oQD, string QuoteNumber);

		#endregion Quote Header calls

		#region LIM Calls

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.LoadQuote)]
		void LoadLineItemMaster(out byte[] oIM, Guid LineItemMasterID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.LoadQuote)]
		byte[] GetAllLineItemMasterIDs(Guid QuoteID);
		#endregion LIM Calls

		#region Saving methods

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.SaveQuote)]
		bool AddSmartLineItemMaster(Guid QuoteID, byte[] oIM, Guid quoteHistoryID, bool forceSaveAllLines, DateTime? quoteLastModified, HistoryAction? overrideHistoryAction, QuoteHashCodeTypeVersion? quoteHashCodeTypeVersion);

		#endregion

		#region Log Viewers

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.LogViewers)]
		byte[] GetLimitedUserList();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.LogViewers)]
		byte[] GetLimitedMachineList();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.LogViewers)]
		byte[] GetRemotingMessageLogForDisplay(byte[] search);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.LogViewers)]
		byte[] GetAuditRemotingMessageLogForDisplay(byte[] search);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.LogViewers)]
		byte[] GetRemotingMessageLogDetailForDisplay(int ID);

		#endregion

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetClientFieldAsString(Guid ClientID, string Field);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] CheckLineItemMasterUnitHashCodes(byte[] hashCodes);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetUsersCorrespondingTo(Guid userID, bool isManufacturer);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetUsersCorrespondingTo(Guid userID, bool isManufacturer, Guid? filterByUserId);

		/// <summary>
		/// Has no logging attribute.
		/// </summary>
		bool DoesUserCorrespondTo(Guid userID, bool isManufacturer, Guid lookupUserId);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetUserSecurity();

		#region Quote Searching

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.QuoteSearch)]
		byte[] SearchForQuote(byte[] SearchParams);

		#endregion

		#region Messaging

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Messaging)]
		Int32 GetUnreadMessageCount();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Messaging)]
		byte[] GetNextMessage();


		#endregion

		#region Reporting
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetDataSetFromQuery(string SqlQuery);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetDataSetFromLicensedProcedure(string procedure, int iLicenseID);

		#endregion

		#region OrderPad
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void QuoteHasNoManufacturerLines(Guid gQuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void GetLineItemInfo(Guid gLineItemID, ref string sLineItemNumber, ref string sLineItemDesc, ref bool isLineItemChildLine);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetUserCompanyInfo(Guid UserID);
		#endregion

		#region Account Management
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetUsersForClient(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetUsersForClientLimitedInfo(Guid ClientID);
		#endregion

		#region Sales Tools

		#region Project Management
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetQuoteLimitedInfo(string projectName, int maxNum, byte[] quoteIDsToSkip);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetQuoteLimitedInfo(Guid QuoteID, bool AddQuoteChildren);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllQuote(byte[] QuoteID);
		#endregion

		#region Customer Pricing
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllClients();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllClients(int filer);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool SaveCustomerPriceItem(byte[] item);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllCustomerPriceItems();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetCustomerPriceItem(int itemID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteCustomerPriceItem(int itemToDelete);
		#endregion

		#endregion

		#region Training Links
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllClients(int filer, byte[] searchFields);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllClients(int Filter, bool CheckForSubAccounts);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllClients(int filter, byte[] searchFields, Guid ParentClientID, bool ExcludeParent);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllClients(int Filter, byte[] searchFields, bool CheckForSubAccounts);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllClients(int Filter, byte[] searchFields, bool CheckForSubAccounts, bool SearchShipAddresses);

		#endregion

		#region Service Orders
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool DeleteQuote(Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool DeleteLineItemMaster(Guid oIMid, Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] LoadChildQuotes(Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] LoadChildQuote(Guid ParentQuoteID, Guid ChildQuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] LoadParentQuotes(Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool LineItemMasterExists(Guid lineItemMasterID);

		#region obsolete methods. Use the smart methods instead.

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool AddQuote(byte[] oQD, out Guid quoteHistoryID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void LoadLineItemMaster(Guid LineItemMasterID, out byte[] oIM);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool EditQuote(byte[] oQD, out Guid quoteHistoryID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool EditQuote(byte[] oQD, bool DeleteMissingLines, out Guid quoteHistoryID);
		#endregion

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetQuoteErrorMessage(Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SetQuoteFlag(Guid QuoteID, int Flag, string FlagMessage);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void ViewQuoteFlag(Guid QuoteID, out int Flag, out string FlagMessage);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void ClearQuoteFlag(Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllClientsForUser(Guid UserID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetVersionInfo(Guid VersionID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetNewestVersion(Guid ConfiguratorID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetNewestVersion(Guid ConfiguratorID, int? LCID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool LinesNeedEngineering(Guid QuoteID, Guid LineItemID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveTouchQuoteProductCategories(Guid quoteID, byte[] categories);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetLockUserName(Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		long GetLockTime(Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		long GetLastUpdateTime(Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetUserPreferencesAll();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void UpdateQuoteStatus(Guid QuoteID, int qs);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Guid GetQuoteID(string QuoteNumber);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool QuoteExists(string QuoteNumber);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool QuoteExists(Guid quoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetIntegrationID(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Guid GetClientID(string IntegrationID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientInitials(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetPostalCodes(string PostalCode);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetUserIDsForSalesPeople(byte[] SalesRepIDs);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetUsersToSalesRepIDs();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetUsersToSalesRepIDsAndNames();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetUsersToSalesRepCodes();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetClientExtraField(Guid ClientID, int Field);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetChildClients();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetParentClients();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetChildClientIDs(Guid ParentClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientBilling(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientsIntegrationIDForUser(Guid UserID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetShippingZones();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllConfigurators(bool IncludeTestPK, int? LCID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllConfigurators(int? LCID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllConfigurators(bool IncludeTestPK);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllConfigurators();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool CheckForPKVersion(Guid VersionID);

		#region Messages Of the Day
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllMessageOfTheDay();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void GetMessageOfTheDayToApplications(byte[] MOTDList);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int MessageOfTheDayCount(Guid userID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void AddEditMessageOfTheDay(byte[] MOTD);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteMessageOfTheDay(Guid MessageID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void UpdateLastMsgOfTheDayUpdated();

		#endregion
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		long GetShipDate(Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		long GetDateRequested(Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		long GetOrderDate(Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetConfiguratorClientShippingInfo(Guid ShippingID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetUserName(Guid UserID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetCompany(Guid CompanyID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetHashCodesForLineItemMasters(Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int GetShipDay(Guid ShippingID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool HasShippingDay(Guid ShippingID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void LoadLineItem(out byte[] oLI, int quoteRowSchemaVersion, Guid LineItemID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void LoadLineItemMaster(out byte[] lim, byte[] loadingOptions, Guid LineItemMasterID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] LoadUnitConfigHash(string hashCode, int checkDigit);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.FaxQueue)]
		bool FaxSentForQuote(Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.FaxQueue)]
		string GetClientFaxNumber(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.FaxQueue)]
		byte[] GetClientFaxNumbers(Guid ClientID, Guid gClientShipAddressID, int DefaultFaxNumberOption);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.FaxQueue)]
		int GetFaxDataType();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.FaxQueue)]
		byte[] GetFaxQueueData(Guid ID, bool IncludeFaxData);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.FaxQueue)]
		bool SaveFaxDataToDatabase();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.FaxQueue)]
		void SaveFaxQueueData(byte[] data);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.FaxQueue)]
		bool SetFaxSentFlagForQuote(Guid QuoteID, int Value);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.LogViewers)]
		byte[] GetExceptionRemotingMessageLogForDisplay(byte[] search);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.LogViewers)]
		byte[] GetTokenRemotingMessageLogForDisplay(byte[] search);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.BuildQuoteTree)]
		byte[] BuildQuoteTree(byte[] quoteids, bool loadChildren);
		#endregion

		#region New Order Entry
		#region Custom Setup Charges
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetCustomSetupCharges(bool bIncludeDeleted);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetCustomSetupCharges(bool bIncludeDeleted, bool bIncludeInactive, byte[] listCustomSetupChargeTypes);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetCustomSetupCharge(int CustomSetupChargeID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int SaveCustomSetupCharge(byte[] customSetupCharge);
		#endregion
		#endregion

		#region Messaging
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Messaging)]
		byte[] GetDisplayMessages();
		#endregion

		#region SPECIAL ORDERS
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void UpdateReadOnlyFlag(Guid QuoteID, bool ReadOnly);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.SpecialOrder)]
		byte[] GetSpecialOrderLines(int SpecialUnitStatus, string SearchCriteria, DateTime[] DateParameters);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.SpecialOrder)]
		byte[] GetSpecialOrderLinesDynamic(int SpecialUnitStatus, string QuoteNumber, string SearchCriteria, DateTime[] DateParameters);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.SpecialOrder)]
		byte[] GetSpecialOrderLinesDynamic(int SpecialUnitStatus, string QuoteNumber, string SearchCriteria, bool IncludeClientsTable, string ColumnsFromClientsTable, DateTime[] DateParameters);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.SpecialOrder)]
		byte[] GetSpecialOrderQuotesDynamic(int SpecialUnitStatus, string QuoteNumber);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.SpecialOrder)]
		Guid GetSpecialOrderStatusAssignment(Guid QuoteID, int Status);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.SpecialOrder)]
		byte[] GetSpecialOrderStatuses();
		#endregion

		#region PriceBooks

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveClientToPriceBooks(Guid ClientID, Dictionary<int, int> PriceBooks);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetPriceBooks(bool ShowAll, Guid ClientID, DateTime effectiveDate);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void GetClientPriceBooks(Guid ClientID, out byte[] ClientAssociatedPriceBooks, out byte[] RestrictedByClientPriceBooks, out byte[] AllClientPriceBooks);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetPriceBookObject(int ID);

		#endregion #region PriceBooks

		#region Special Orders

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.SpecialOrder)]
		void UpdateSpecialOrderEmail(Guid LineItemID, DateTime timestamp);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.SpecialOrder)]
		void UpdateSpecialOrderOpened(Guid LineItemID, bool status);

		#endregion

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetUsersToBrands(Guid UserID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientsToBrands(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetBrandsAllowed(int BrandFilter, Guid UserID, Guid? ClientID, bool ActiveBrandsOnly);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetUserAllowedApplications();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetUsersToApps(Guid UserID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetGroupsToApps(Guid GroupID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveUsersToApps(Guid UserID, bool CenterPoint, bool CalnoVio, bool PKTools, bool CreateNewPK, bool EMU, bool CacheManager);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveGroupsToApps(Guid GroupID, bool CenterPoint, bool CalnoVio, bool PKTools, bool CreateNewPK, bool EMU, bool CacheManager);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool UseCustomerListPriceCodesForUser(Guid UserID, bool Manufacturer);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllPromotions();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetPromotion(int PromotionID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetPromotionDiscounts(int PromotionID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetPromotionClients(int PromotionID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetPromotionDiscountOverrides(int PromotionID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool DeletePromotion(int PromotionID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool SavePromotion(ref byte[] Promotion, int CopyPromotionID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool SavePromotionDiscounts(int PromotionID, byte[] PromotionDiscounts);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool SavePromotionClients(int PromotionID, byte[] PromotionClients);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool SavePromotionOverrideDiscounts(int PromotionID, byte[] PromotionClientDiscountOverrides);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientsNamesAndIntegrationIDs(string WhereClause);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void UpdateClientLastPricingUpdate(int PromotionID, byte[] SpecifiedClients);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool PromotionsOutOfDate(Guid ClientID, DateTime LastCheckedDate, DateTime CurrentDate);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetQuotesWithReleasableScreens(int Option);

		/// <summary>
		/// Has no logging attribute.
		/// </summary>
		bool ReleaseDelayedReleaseScreenLinesForQuotes(byte[] QuoteIDs, bool MarkAsReadyForRelease, DateTime ShipDate, Guid UserID, string ShippingInstructions);

		#region ClientPreference
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteClientPreferences(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteClientDiscountCodes(Guid ClientID, int DiscountType);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveClientPreferences(Guid ClientID, byte[] Preferences);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveClientDiscountCodes(Guid ClientID, byte[] DiscountCodes, int DiscountType);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientPreferences(Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientDiscountCodes(Guid ClientID, int DiscountType);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetCPBrands(bool ActiveBrandsOnly);

		#endregion

		#region Email Queue

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void AddToEmailQueue(Guid lineItemID, string fromAddress, string toAddresses, string body, string subject, string calendarText);

		#endregion

		#region Resource Schedulers

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool CheckUserAccessToResourceSchedules(Guid UserID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] CheckUserAvailability(Guid userID, byte[] dateTimes);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteAppointment(string AppointmentID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteResourceGroup(byte[] oGroup);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void FillHistoricalServiceTable(Guid QuoteID, ref byte[] HistoricalInfo);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllUsers(int resourceGroupID, bool allowExternalUsers, int licenseID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAppointmentCancellationReasons(int licenseID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAvailableSchedulePercentages(DateTime dtStart, DateTime dtEnd, int iResourceGroupID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientInformation(Guid UserID, bool manufacturer, int userContext);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetContactsForResourceGroup(int iResourceGroupID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetHistoricalServiceTable(Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetLineItemsForQuote(Guid QuoteID, int UserContext);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetScheduleInfoForGroupByDate(DateTime dtDate, int iResourceGroupID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetSchedulableUsers(int licenseID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetServiceInfoForAppointment(byte[] Appointment, int userContext);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetServiceInfoForQuote(Guid QuoteID, int userContext);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetServiceQuoteSearchResults(byte[] SearchParameters);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetTouchTimeInfoForQuote(byte[] Quote);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetTouchTimeData(int licenseID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetUnavailableDatesForResourceGroup(int resourceGroupID, bool recentlyOnly);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetUnavailableDatesForUser(Guid userID, bool recentlyOnly);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] LoadAppointmentsForContacts(byte[] alUsers, DateTime dtStartDate, DateTime dtEndDate, int userContext);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] LoadResourceGroups(Guid UserID, int licenseID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveAppointmentCancellationReasons(byte[] reasons);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string SaveAppointment(byte[] oAppointment, int UserContext);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveResourceGroup(byte[] oGroup, int licenseID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveTouchTimeInfoForQuote(byte[] LineItemTouchTimes);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveUnavailableDatesForResourceGroup(int resourceGroupID, byte[] modifiedDateTimes);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveUnavailableDatesForUser(Guid userID, byte[] modifiedDateTimes);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveUsers(byte[] dtUsers);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveUserContactType(Guid userID, int type);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void UpdateLineItemDescriptions(byte[] LineItems);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void UpdatePlannedShipDates(Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void UpdatePlannedShipDates(Guid QuoteID, DateTime Date);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void UpdateQuoteToScheduledStatus(byte[] QuoteInformation);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveQuoteNotes(Guid quoteID, string quoteNotes);


		#region Scheduling Administration - Touch Time Codes

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetTouchTime(int ID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllTouchTimes(int licenseID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int UpdateTouchTime(int ID, int Time, int licenseID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteTouchTime(int Context, int ID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetTouchTimeData(int ID, int Context);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllTouchTimeData(int Context, int licenseID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int UpdateTouchTimeData(int Context, int ID, string Code, string Name, string Description, int licenseID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool TouchTimeInUse(int Context, int ID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool TouchTimeDataInUse(int ComponentID, int ServiceID, int ProblemID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetTouchTimeRelationships(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetTouchTimeServiceRelationships(int problemID, int componentID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetTouchTimeProblemRelationships(int serviceID, int componentID);


		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetTouchTimeComponentRelationships(int serviceID, int problemID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void UpdateTouchTimeRelationship(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteTouchTimeRelationships(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID);

		#endregion

		#region Touch Time Pricing

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetTouchTimePricing(int? CrewSize, int? RateType, int licenseID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void UpdateTouchTimePricing(byte[] TTPricing, int licenseID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteTouchTimePricing(int? CrewSize, int? RateType, int licenseID);

		#endregion

		#region Warranties

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetWarranty(int WarrantyID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllWarranties();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetWarrantyLength(int WarrantyLengthID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetWarrantyLength(int WarrantyID, DateTime WarrantyDate);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllWarrantyLengths();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetWarrantyLengthsForWarranty(int WarrantyID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int UpdateWarranty(byte[] warranty);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int UpdateWarrantyLength(byte[] warrantyLength);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteWarranty(int WarrantyID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteWarrantyLength(int WarrantyLengthID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientsToWarranties(Guid ClientID);

		#endregion

		#region Product Types

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetProductTypes();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteProductType(int ProductTypeID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveProductType(byte[] ProductType);

		#endregion

		#endregion

		#region Client Credit Limit

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool WillQuoteExceedClientCreditLimit(Guid ClientID, Guid QuoteID, double QuotePrice, decimal CashDeposits, bool CalculateQuoteInfoOnServer, bool CheckOutstandingQuotes, bool DeductCashDeposits, bool DeductCreditMemos, bool PackingChargeInHandling, bool PackingChargeUseQuantity);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool IsClientOnCreditHold(Guid clientID);

		#endregion

		#region Archived Application Errors
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.LogViewers)]
		byte[] GetArchiveApplicationErrors(byte[] search, int source);
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.LogViewers)]
		byte[] GetArchiveDMOAutomationErrors(byte[] search, int source);
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.LogViewers)]
		byte[] GetArchiveUsers(int source);
		#endregion

		#region Restore Archive Quote

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool QuoteExistsInArchive(Guid quoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		DateTime GetQuoteArchiveDate(Guid quoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool RestoreQuoteFromArchive(string QuoteNumber);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetArchiveQuoteNumber(Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool LockRestoreQuote(string QuoteNumber, int serverProcessingID, out int LockKey);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetRestoreQuoteUser();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void UnlockRestoreQuote(int LockKey);

		#endregion

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetPKVersionComment(Guid VersionID);

		#region Workflow

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		byte[] GetAllWorkflows(bool bCustomProcess);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		int SaveWorkflow(byte[] data);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		bool DeleteWorkflow(int iWorkflowID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		byte[] GetAllTasks(bool customProcess);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		int SaveTask(byte[] data);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		byte[] GetAllWorkflowGroups();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		byte[] GetWorkflowGroup(int groupID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		int SaveWorkflowGroup(byte[] data);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		int GetCountTasksWithWorkflowGroup(int groupID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		int GetCountTasksWithTaskID(int taskID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		bool DeleteWorkflowGroup(int groupID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		bool DeleteTask(int taskID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		byte[] FindWorkflow(byte[] data);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		byte[] GetWorkflow(int workflowID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		bool SaveQuoteWFInfo(ref byte[] data);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		bool DeleteQuoteWFInfo(Guid quoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		byte[] GetAllQuoteWFInfos();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		byte[] GetQuoteWFInfosForUser(Guid userID, bool manufacturer, int iStartIndex, int iPageLength, QuoteWFInfoSortOptions eOption);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		byte[] GetQuoteTasksForUser(Guid userID, bool manufacturer, byte[] groupIDs, bool bShowInactive, bool bShowFinished, int iStartIndex, int iPageLength, QuoteTaskSortOptions eOption);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		byte[] GetCustomProcessQuoteTasksForUser(Guid userID, bool manufacturer, byte[] groupIDs, byte[] brandIDs, byte[] salesTerritories);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		byte[] GetCustomProcessTasksForUser(Guid userID, bool manufacturer, byte[] groupIDs);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		byte[] GetNotificationsForUser(Guid userID, bool manufacturer);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		int GetNotificationsCountForUser(Guid userID, bool manufacturer);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		byte[] GetQuoteWFInfo(Guid quoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		bool SaveWorkflowUnavailableDates(byte[] dates, int licenseID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Workflow)]
		byte[] GetWorkflowUnavailableDates(int licenseID);

		#endregion

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetLicenseIDsForUser(Guid userID, string applicationName);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int GetLicenseIDForClient(Guid clientID, string applicationName);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetClientSecurityXML(Guid ParentClientID, Guid ClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void AddLineItemMasterBomUpdateHistory(Guid QuoteID, Guid LineItemID, Guid UserID, int MasterNumber, int MinorNumber, int pkVersion);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetLineItemInstallationChargesForQuote(Guid QuoteID, int userContext);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Templates)]
		byte[] GetTemplateInfo(int templateID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.SaveQuote)]
		void UpdateChildQuoteFlag(Guid quotationID, int childQuotesCount);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.BuildQuoteTree)]
		byte[] GetQuoteChildren(Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute	(RemotedDataAccessServerLogTypes.Data)]
		string GetTwoStepCompanyName(Guid companyID);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
        int GetTwoStepCompanyMarkupPriceType(Guid companyID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int GetTwoStepCompanyMarkupType(Guid companyID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetTwoStepCompanyDiscounts(Guid twoStepCompanyID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool ClientHasUserWithTwoStepSecurity(Guid clientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetPKConformanceRules(bool activeOnly, PKConformanceRules.AvailableRuleContexts context);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetShippingMethodName(Guid shippingMethodID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetShippingZoneName(Guid shippingZoneID);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
        byte[] GetHashCodeEntryForLineItemMaster(Guid lineItemMasterID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetClientDisclaimer(int id);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetDisclaimersForClientLimitedInfo(Guid clientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int GetDefaultDisclaimerForClient(Guid clientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetDisclaimersForClient(Guid clientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteClientDisclaimer(int id);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveClientDisclaimer(byte[] disclaimer);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SetClientDisclaimerAsDefault(int ID, int value);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool ValidClientDisclaimerForClient(int id, Guid clientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllClientIDsNamesIIDs(string IntegrationIDSearchString, string NameSearchString, bool OnlyParentClients, Guid RestrictByParentClient);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientSearchResults(byte[] oCSO);
		
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool AreParentChildClientRelationshipsUsed();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool ClientRelationshipExists(Guid clientID, bool checkForParent, bool checkForChildren);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientShippingExtraFields(Guid shippingID);

		#region Payments
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int SaveQuotePayment(Guid gQuoteID, byte[] data);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetQuotePaymentsToRefundForClient(Guid clientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetQBMSAccounts();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveQBMSAccount(byte[] data);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetQBMSConnectionTicketForClient(Guid gClientID);
		#endregion

		#region Held Items
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetHeldItemTypes();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool SaveHeldItemTypes(byte[] data);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetSchedulableHeldItemsForQuote(Guid gQuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void UpdateSchedulableHeldItemsForQuote(byte[] data);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void CompleteAppointment(byte[] data, int UserContext);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void CancelAppointment(byte[] data, int UserContext);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void GetClientRetentionDefaults(Guid gClientID, out int iRetentionBillDateTimespan, out HeldItemDeliveryMethods eDeliveryMethod);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		float GetDefaultRetentionPct(Guid gClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool DoesClientRequireRetention(Guid gClientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool DoesOrderTypeRequireRetention(int iOrderTypeID);
		#endregion
        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Guid GetIDForDefaultShippingAddress(Guid clientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool UnitHashExists(string hashCode, int checkDigit, bool checkAttributeXML);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool SaveLineLevelInstallationCharges(Guid LineItemID, byte[] InstallationCharges, bool UpdateLIMHashCode, Guid LineItemMasterID, string HashCode, Guid QuoteID);
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetLocalizations();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool QuoteTaskHasAppointments(int taskID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetLimitedClientInfo(Guid clientID);

        #region Contact Search

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.ContactSearch)]
        byte[] PerformContactSearch(byte[] search);
        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.ContactSearch)]
        byte[] PerformContactSearch(byte[] search, int currentPage, int contactsPerPage, string orderBy, bool ascending, ref int maxPage);

        #endregion

        #region Contact

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Contact)]
        byte[] GetContact(Guid contactID);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Contact)]
        void AddContact(byte[] oCD, Guid userID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Contact)]
		DateTime GetContactLastUpdated(Guid contactID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Contact)]
		void DeleteContact(Guid contactID);

		#endregion

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Guid GetLineItemMasterID(Guid lineItemID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Guid GetSalesRepID(string SalesRepCode);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetResourceSchedulingSearchResultInfoForQuote(Guid quoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Dictionary<Guid, string> GetQuoteNotesForQuotes(List<Guid> quoteIDs);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetNextChildQuoteNumber(Guid gQuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientOrderIntegrationData(Guid clientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool FindQuoteForWarrantyInfo(string poNumber, out Guid quoteID, out string originalWarrantyInfoOrderNumber);
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllLinesForWarrantyInfo(Guid quoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetUsersInGroup(Guid groupID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteGroup(Guid groupID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
        void DeleteSecuritySettings(String settingsToDelete);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
        void UpdateTerminalServerLoginFlag(Guid userID, bool terminalLogin);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void ScanQuoteAsComplete(Guid quoteID, Guid machineID, Guid userID, Scheduling.ScheduledStatus manufacturingStatus);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.BuildQuoteGrid)]
        byte[] LoadQuoteDisplayInfo(byte[] metaData, int numberOfQuotesLimit, byte[] QuoteIDs, bool loadRelatedQuotes);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.CenterpointView)]
        byte[] GetDefaultCenterpointView(int type, int userDefaultView);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.BuildQuoteGrid)]
        byte[] GetProjectGridDisplayQuoteInfo(byte[] metaData, Guid quoteID);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.CenterpointView)]
        byte[] GetAllCenterpointViews(bool includeDefinitionXML);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.CenterpointView)]
        byte[] GetCenterpointView(int id);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.CenterpointView)]
        int SaveCenterpointView(byte[] view);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.CenterpointView)]
        void SetCenterpointviewDefaultFlag(int id, int type, bool isDefault);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.CenterpointView)]
        void DeleteCenterpointview(int id);

       [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
        byte[] GetTrainingDataCombined();

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
        byte[] GetTrainingAreas();

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
        byte[] GetTrainingGroups(int AreaID, int CustomAreaID);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
        byte[] GetTrainingLinks(int GroupID, int CustomGroupID);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
        int UpdateCustomTrainingArea(byte[] Area);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
        int UpdateCustomTrainingGroup(int AreaID, int CustomAreaID, byte[] Group);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
        int UpdateCustomTrainingLink(int GroupID, int CustomGroupID, byte[] Link);

		/// <summary>
		/// Has no logging attribute.
		/// </summary>
		byte[] CheckForDuplicateClients(string client);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetAttributeSignOffDisclaimer();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveAttributeSignOffDisclaimer(string signOffDisclaimer);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteAttributeSignOffDisclaimer();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetLineItemMasterHashCode(int type, Guid LineItemMasterID);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
        void UpdateLineItemMasterSentToBackendSystem(Guid lineItemMasterID, bool sentToBackendSystem);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
        void UpdateLineItemMasterSentToBackendSystemForQuote(Guid quoteID, bool sentToBackendSystem);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void UpdateLineItemMasterIntegrationHashCodeToNullForQuote(Guid quoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool DuplicateGroupIntegrationID(Guid groupID, string integrationID, out byte[] duplicateGroupNames);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetSalesTerritoriesForUser(Guid userID, bool isManufacturer);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void GetClientInstallWarrantyInfo(Guid clientID, out int fulfillmentType, out bool isEligibleForWarranty);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Dictionary<Guid, byte[]> GetUpdatePKResultsForQuote(Guid QuoteID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveLineItemMasterUpdatePKResult(Guid lineItemMasterID, byte[] updateResult, DateTime? generationTime = null);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void MarkLineItemMasterUpdatePKResultAsViewed(Guid LineItemMasterID, bool Viewed);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string GetExternalQuoteData(Guid QuoteID);

		/// <summary>
		/// Has no logging attribute.
		/// </summary>
		byte[] GetAllOtherReorderLinesForLineItemMaster(byte[] lineItemMasterIDs);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteBusinessSegment(int businessSegmentID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteOrderType(int orderTypeID);

		#region Installation TestCases
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetBaseLineSessionInfo();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Dictionary<string, int> GetTestCaseCount(params string[] sGroupIDs);


		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SetBaseLineSessionInfo(int iSessionID, string[] lTestCaseIDs);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool TestSessionClientResultsHasData();

		#endregion Installation TestCases

		#region Client Groupings

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool UserHasNewRecordsToView(Guid gUserID, out int iLastChngRecordViewed, out int iTotalNumberOfChanges, out int LatestChange);
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientGroupingHistoryData(int iFromRow, int iToRow);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void UpdateGroupChangedLogViewed(int GrpChangeNumber, Guid gUserID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool SaveClientGroupingChangeLog(byte[] oChangeLog, ChangeActionBy oChangeActionBy);

		#endregion

		#region Brand Version Filter
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool SetCatalogVersionFilteringRulesEnabled(bool Enabled);


		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetVersionsByBrand(int BrandID, VersionType RuleType, bool IncludeArchivedAndPurged);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetBrandIDsHasPKDLLListFile();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool AllBandsHasPKDLLListFile();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool PKBrandHasDLLListFile(Guid ConfiguratorID, int PKVersion, int BrandID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteBrandVersionFilterRule(int RuleID, string UserName);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetBrandVersionFilterRuleClients(int RuleID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetBrandVersionFilterRuleClientGroupings(int RuleID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string LoadBrandVersionRuleDetails(int RuleID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetBrandVersionFilteringRules(System.Guid ClientID, VersionType RuleType);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] LoadBrandVersionFilterRulesForBrand(int BrandID, VersionType RuleType);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] LoadBrandVersionFilterRule(int RuleID, bool AllClients);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int SaveBrandVersionFilterRule(byte[] rule, byte[] ruleAdmin, int BrandID, string UserName);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] LoadBrandVersionFilterRulesForClient(int eType, Guid? ClientID, bool bIncludeInactiveRule);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientByClientIntegrationID(string IntegrationID);
		#endregion

		#region Update PK Automation

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] LoadBrandVersionRuleHistory(int RuleID, bool IncludeInactiveRules, VersionType RuleType);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAvailableBrandVersionsByClient(Guid clientID, int brandID, int PKVersion);
		#endregion

		#region QuotePrint

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetQuotePrintHeaders(Guid UserID, bool IncludeAssignedHeader);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetDefaultQuotePrintHeaderForUser(Guid userID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveQuotePrintHeaders(byte[] QuotePrintHeaders);
		#endregion

		#region EDI
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		string LoadEDIString(Guid lineItemID);
		#endregion

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool IsQuotePrintHeaderExist(string HeaderName);
		#region Product Tree

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		int GetPublishVersion(int brandID, int pkVersion);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Dictionary<int, string> GetProductTreeImageLocation(List<int> brandIDs);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Dictionary<int, int> GetBrandByHighestPKVersion(List<int> brandIDs, int numberOfBrands);

		#endregion

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetDiscountCodes(int brandID, NameValue.DiscountCode.AutoGeneratedTypes autoGeneratedType);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveUserPricingPreferences(float marginAmt, float marginPct, double tax1, double tax2, float freightPct, float freightAmt, float laborAmt, float laborPct, bool freightTaxable, bool laborTaxable, float cpcMarginAmt, float cpcMarginPct, MarkupTypes pricingType, string disclaimer);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void AddClientsToBrands(System.Guid ClientID, byte[] lBrands);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void AddUsersToBrands(Guid userId, byte[] brandIds);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
        void UpdateSecuritySettings(String settingName, String newName, String newShortDescription, String newLongDescription);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] CopyBrandVersionRulesForClient(Guid clientID, byte[] destinationClientIDs, VersionType RuleType, bool includeInactiveRules);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void UpdateBrandVersionRulesConditionDescription(byte[] ruleDataTable, string userName);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] CopyCentralizedProductFilterRulesForClient(Guid clientID, byte[] destinationClientIDs);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void UpdateCentralizedProductFilterRulesConditionDescription(byte[] ruleDataTable);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetPublishVersionsForBrand(int brandID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool GetPublishInfoForBrandAndVersion(int brandID, int versionNumber, out DateTime downloadedDate, out DateTime publishDate, out int pkVersion);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientsForPKVersionAndBrand(int pkVersion, int brandID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientsForBrand(int brandID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetClientsForClientGrouping(Guid clientGroupingID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetBrandsAndVersionsForClient(Guid clientID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void GetMachinePKDownloadInformationFromClient(Guid clientID, out Guid[] mappedIDs, out byte[][] data);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetPKArchiveInfoForBrand(int BrandID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetGlobalSettings();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] LoadTranslationData(string Table, byte[] KeyColumns, byte[] TranslationColumns, int LCID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool SaveTranslationData(string Table, byte[] data, byte[] KeyColumns, byte[] TranslationColumns, int LCID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool IsTableNeedExport(string Table);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetDataTableFromSQL(string Table, byte[] KeyColumns, byte[] TranslationColumns, int LCID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void SaveRowToDatabase(string Table, byte[] KeyColumns, byte[] TranslationColumns, byte[] data, int LCID);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void DeleteEmptyRows(string Table, byte[] TranslationColumns);
		
        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
        Boolean DeletePricingProfile(Int32 pricingProfileId);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
        Boolean UpdatePricingProfile(Byte[] pricingProfileByte);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
        Int32 AddPricingProfile(Byte[] pricingProfileByte);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
        Byte[] GetPricingProfile(Int32 pricingProfileId);

        [IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
        Byte[] GetUserPricingProfile(Guid userID, Boolean activeOnly);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetProductTreeOverlayImageRules();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetProductTreeOverlayImages();

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool IsCalnovioEnvironment();

		// Discounts

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetAllABTests();
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[][] GetClientDiscountEffectiveDates(Guid clientId, out string[] mappedDiscountCodes);
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[][] GetClientDiscountEffectiveDates(Guid clientID, List<Guid> discountIDs, out Guid[] mappedDiscountCodes);
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetEffectiveDatesForPresetDiscount(Guid presetID);

		/// <summary>
		/// Gets the last time a user entry in the server database has been modified.
		/// </summary>
		/// <param name="userId">The id of the user to check.</param>
		/// <returns>
		/// The number of ticks in <see cref="System.DateTime"/> format that the user was last updated.
		/// </returns>
		long GetUserLastUpdated(Guid userId);

		/// <summary>
		/// Gets the timestamp of the last modification time for a table that is being synchronized.
		/// </summary>
		/// <param name="tableType">The table type.</param>
		/// <returns>The timestamp for the last time the table has been modified.</returns>
		long GetSynchronizationTableLastModified(int tableType);

		/// <summary>
		/// Gets the type of hash code that was used for the quote when it was created.
		/// </summary>
		/// <param name="quoteID">The id of the quote to check.</param>
		/// <returns>The quote hash code type version.</returns>
		int GetQuoteHashCodeTypeVersion(Guid quoteID);

		/// <summary>
		/// Gets the two step companies associated with the specified user.
		/// </summary>
		/// <param name="userId">The user to get two step companies for.</param>
		/// <param name="clientList">The client ids that should filter the companies.</param>
		/// <returns>Serialized TwoStepCompanyRecordset.</returns>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetUsersToTwoStepCompanies(Guid userId, byte[] clientList);

		/// <summary>
		/// Get the two step companies associated to a specified user.
		/// </summary>
		/// <param name="userId">The UserID of the user whos two step company associations should be returned.</param>
		/// <param name="clientId">Optional, specifies that only two step companies associated with the specified client should be returned for the specified user.</param>
		/// <returns>Serialized TwoStepCompanyRecordset.</returns>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		byte[] GetTwoStepCompaniesForUser(Guid userId, Guid? clientId = null);

		/// <summary>
		/// Get the DeaultTwoStepCompanyID that a specified user account should be set to.
		/// </summary>
		/// <param name="userId">The UserID of the specifiec user account.</param>
		/// <param name="forceDefault">Optional, specifies that if the userId has both a default and a default by client as currently set that one is preferred as the one returned.</param>
		/// <param name="clientId">Optional, specifies that the two step company that should be set as the default is one which is associated with the specified client.</param>
		/// <returns>TwoStepCompanyID GUID.</returns>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		Guid GetDefaultTwoStepCompanyID(Guid userId, bool forceDefault, Guid clientId);

		/// <summary>
		/// Save a two step company association to a user account.
		/// </summary>
		/// <param name="userId">The UserId of the user account the two step company should be associated with.</param>
		/// <param name="twoStepCompanyId">The TwoStepCompanyID to be associated with the specified user account.</param>
		/// <param name="setDefault">True if the two step company is the default company for the specified user account, overrides default by client.</param>
		/// <returns>True if both the save and cleanup operations were successful.</returns>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool SaveUserTwoStepCompany(Guid userId, Guid twoStepCompanyId, bool setDefault);

		/// <summary>
		/// Checks that the user integration id is unique.
		/// </summary>
		/// <param name="userId">The id of the user to check the integration id for.</param>
		/// <param name="userIntegrationId">The potential new integration id.</param>
		/// <returns>False if the integration id is not unique otherwise true.</returns>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool UserIntegrationIdIsUnique(Guid userId, string userIntegrationId);
		/// <summary>
		/// Checks to make sure that the provided email address is unique.
		/// </summary>
		/// <param name="userId">The id of the user to check the email address for.</param>
		/// <param name="userEmail">The potential email address.</param>
		/// <returns>False if the email address is not unqiue.</returns>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool UserEmailAddressIsUnique(Guid userId, string userEmail);
		/// <summary>
		/// Remove a two step companys assoication to a specified user account.
		/// </summary>
		/// <param name="userId">The UserId of the user account.</param>
		/// <param name="twoStepCompanyId">The TwoStepCompanyID of the two step company association to be removed from the user account.</param>
		/// <returns>True if both the delete and cleanup operations are successful.</returns>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool RemoveTwoStepCompanyForUser(Guid userId, Guid twoStepCompanyId);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		bool RemoveTwoStepCompanyAssociationsForCompany(Guid twoStepCompanyId);

		/// <summary>
		/// Updates the HasLinesThatHaveNotBeenOrdered flag for the quote and its parents if required.
		/// </summary>
		/// <param name="quoteId">The id of the quote to update.</param>
		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void UpdateHasLinesThatHaveNotBeenOrdered(Guid quoteId);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void ClearOrderHoldForOrder(Guid QuoteID, Guid UserID, bool UseOrderHoldQueue);

		[IRemotedDataAccessServerLoggingAttribute(RemotedDataAccessServerLogTypes.Data)]
		void ClearUpdatePKFlag(Guid quoteId);

		#endregion #region Late Update of PK Automation

		/// <summary>
		/// Transitions a user exclusive quote lock to a server processing lock.
		/// 
		/// Removes the QuoteLock entry for the user with a populated ServerProcessingID.
		/// </summary>
		/// <param name="quoteId">The id of the quote to transition the lock for.</param>
		void TransitionUserQuoteLockToServerProcessingLock(Guid quoteId);

		/// <summary>
		/// Locks a client for editing by obtaining a exclusive lock for the client.
		/// </summary>
		/// <param name="clientID">The id of the client to lock exclusively.</param>
		/// <param name="userID">The id of the user obtaining the lock.</param>
		/// <param name="lockedByUserName">The user name of the user currently locking the record, only valid when returning false.</param>
		/// <param name="lockedTime">The time that the lock was started by the other user.</param>
		/// <returns>True if an exclusive lock is successfully obtained, otherwise false.</returns>
		bool GetClientLockExclusive(Guid clientID, Guid userID, out string lockedByUserName, out DateTime lockedTime);

		/// <summary>
		/// Locks a client for editing allowing others to lock the client before this user releases their lock.
		/// </summary>
		/// <param name="clientID">The id of the client to lock.</param>
		/// <param name="userID">The id of the user obtaining the lock.</param>
		/// <param name="lockedByUserName">The user name of the user currently locking the record, only valid when returning false.</param>
		/// <param name="lockedTime">The time that the lock was started by the other user.</param>
		/// <returns>True if an exclusive lock is successfully obtained, otherwise false.</returns>
		bool GetClientLock(Guid clientID, Guid userID, out string lockedByUserName, out DateTime lockedTime);

		/// <summary>
		/// Releases a client lock for a specified user.
		/// </summary>
		/// <param name="ClientID">The id of the client to release the lock for.</param>
		/// <param name="UserID">The id of the user releasing their lock.</param>
		/// <returns>True if the lock was released, otherwise false.</returns>
		bool ReleaseClientLock(Guid ClientID, Guid UserID);

		/// <summary>
		/// Checks if a client is locked for a different user.
		/// </summary>
		/// <param name="ClientID">The id of the client to check.</param>
		/// <param name="UserID">The id of the user to check lock.</param>
		/// <returns>True if the client is locked for the specifies user, otherwise false.</returns>
		bool CheckClientLock(Guid ClientID, Guid UserID);
		#region Test Harness

		void UpdateGroupSecurityAndSecurityPermissions(byte[] group, byte[] newSettings, byte[] checkedSettings);

		#endregion
	}
}
