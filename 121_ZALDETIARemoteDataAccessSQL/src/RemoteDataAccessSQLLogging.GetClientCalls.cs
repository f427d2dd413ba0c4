///
///  DataAccessSQLLogging
///
///  This class is a subclass of IDataAccess with the addition of logging code
///

using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;
using System.Data;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.RemoteDataAccessSQL
{
    partial class RemoteDataAccessSQLLogging : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Wraps each client-related read of the data-access layer in a LogMethod scope, and
        /// otherwise hands the call to the inner object m_oRemoteDataAccessSQL. Every override
        /// builds the LogMethod from the inner object's MachineID, UserID and ConnectionString plus
        /// a literal method name. It then forwards its arguments unchanged and returns the inner
        /// result, so return values, out values and exceptions come straight from the inner
        /// implementation. The using statement disposes the LogMethod when the inner call returns
        /// or throws, so each scope closes once per call. Overloads reuse one literal name, so
        /// their scopes carry the same name.
        /// </summary>
        public override FaxNumberForFaxFormList GetClientFaxNumbers(Guid gClientID, Guid gClientShipAddressID, EmailAddressOptions DefaultFaxNumberOption)
        {
            // The three identity values are read from the inner object at each call, so a change
            // to its MachineID, UserID or ConnectionString affects the next scope opened.
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientFaxNumbers"))
            {
                // All three arguments, including the fax option enum, are forwarded untouched; an
                // empty shipping-address Guid gets no special handling in this wrapper.
                return m_oRemoteDataAccessSQL.GetClientFaxNumbers(gClientID, gClientShipAddressID, DefaultFaxNumberOption);
            }
        }

        /// <summary>
        /// Field is passed exactly as given; this wrapper applies no check on its value, so an
        /// empty or unknown field name reaches the inner implementation unchanged.
        /// </summary>
        public override string GetClientFieldAsString(Guid ClientID, string Field)
        {
            // The arguments to LogMethod are evaluated left to right before its constructor runs;
            // if m_oRemoteDataAccessSQL were null, reading MachineID would throw before any scope
            // exists.
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientFieldAsString"))
            {
                return m_oRemoteDataAccessSQL.GetClientFieldAsString(ClientID, Field);
            }
        }

        /// <summary>
        /// The inner Guid is returned as is; if the inner call yields Guid.Empty, it is not turned
        /// into an exception or a null here.
        /// </summary>
        public override Guid GetClientForUser(Guid userID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientForUser"))
            {
                return m_oRemoteDataAccessSQL.GetClientForUser(userID);
            }
        }

        /// <summary>
        /// This three-argument overload and the five-argument one below both open a scope named
        /// GetClientGrouping, so the scope name alone does not tell them apart.
        /// </summary>
        public override ClientGroupingForAdmin GetClientGrouping(Guid groupID, bool loadChildGroupIDs, bool loadClientIDs)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientGrouping"))
            {
                return m_oRemoteDataAccessSQL.GetClientGrouping(groupID, loadChildGroupIDs, loadClientIDs);
            }
        }

        /// <summary>
        /// versionID is an int? and may be null; the null and the forceLoadUnversionedData flag
        /// pass through without interpretation here.
        /// </summary>
        public override ClientGroupingForAdmin GetClientGrouping(Guid groupID, bool loadChildGroupIDs, bool loadClientIDs, int? versionID, Boolean forceLoadUnversionedData)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientGrouping"))
            {
                return m_oRemoteDataAccessSQL.GetClientGrouping(groupID, loadChildGroupIDs, loadClientIDs, versionID, forceLoadUnversionedData);
            }
        }

        /// <summary>
        /// The row bounds are neither validated nor reordered here; a from-row larger than the
        /// to-row reaches the inner call as given.
        /// </summary>
        public override ClientGroupingChangeLogList GetClientGroupingHistoryData(int iFromRow, int iToRow)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientGroupingHistoryData"))
            {
                return m_oRemoteDataAccessSQL.GetClientGroupingHistoryData(iFromRow, iToRow);
            }
        }

        /// <summary>
        /// Arrays are reference types, so the inner call receives the caller's own array instance;
        /// a null or empty array is not intercepted.
        /// </summary>
        public override ClientGroupingForAdminList GetClientGroupingsForExport(Guid[] groupIDs)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientGroupingsForExport"))
            {
                return m_oRemoteDataAccessSQL.GetClientGroupingsForExport(groupIDs);
            }
        }

        /// <summary>
        /// With no arguments to forward, the LogMethod scope gets nothing call-specific beyond the
        /// literal name and the inner object's three identity values; no method in this class
        /// passes its own arguments to LogMethod.
        /// </summary>
        public override Dictionary<Guid, List<Guid>> GetClientGroupingsToClientGroupings()
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientGroupingsToClientGroupings"))
            {
                return m_oRemoteDataAccessSQL.GetClientGroupingsToClientGroupings();
            }
        }

        /// <summary>
        /// The bool is returned exactly as the inner call gives it; this wrapper adds no separate
        /// signal that tells a false result apart from a client that was not found.
        /// </summary>
        public override bool GetClientGroupsIntegration(Guid ClientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientGroupsIntegration"))
            {
                return m_oRemoteDataAccessSQL.GetClientGroupsIntegration(ClientID);
            }
        }

        /// <summary>
        /// Overloaded on parameter type: a Guid argument binds here and a string binds to the
        /// IntegrationID overload below, and both scopes are named GetClientID.
        /// </summary>
        public override Guid GetClientID(Guid QuoteID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientID"))
            {
                return m_oRemoteDataAccessSQL.GetClientID(QuoteID);
            }
        }

        /// <summary>
        /// A null literal can only bind to this overload, because Guid is a non-nullable struct;
        /// the null is then forwarded unchanged.
        /// </summary>
        public override Guid GetClientID(string IntegrationID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientID"))
            {
                return m_oRemoteDataAccessSQL.GetClientID(IntegrationID);
            }
        }

        /// <summary>
        /// Nothing is cached, so each repeated call for the same invoice reaches the inner object
        /// again and opens a new scope.
        /// </summary>
        public override Guid GetClientIDForInvoice(Guid InvoiceID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientIDForInvoice"))
            {
                return m_oRemoteDataAccessSQL.GetClientIDForInvoice(InvoiceID);
            }
        }

        /// <summary>
        /// The int is forwarded without range checks, so zero or negative values reach the inner
        /// call as given.
        /// </summary>
        public override Guid GetClientIDFromPKGroup(int PKTestGroupID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientIDFromPKGroup"))
            {
                return m_oRemoteDataAccessSQL.GetClientIDFromPKGroup(PKTestGroupID);
            }
        }

        /// <summary>
        /// This one-argument overload does not call the two-argument one; each forwards to its own
        /// inner counterpart, so any default for SubClients lies with the inner method.
        /// </summary>
        public override List<Guid> GetClientIDsByClientName(string ClientSearchText)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientIDsByClientName"))
            {
                return m_oRemoteDataAccessSQL.GetClientIDsByClientName(ClientSearchText);
            }
        }

        /// <summary>
        /// SubClients is passed as given, and this scope has the same name as the one-argument
        /// overload above.
        /// </summary>
        public override List<Guid> GetClientIDsByClientName(string ClientSearchText, bool SubClients)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientIDsByClientName"))
            {
                return m_oRemoteDataAccessSQL.GetClientIDsByClientName(ClientSearchText, SubClients);
            }
        }

        /// <summary>
        /// The List&lt;Guid&gt; returned is the instance the inner method produced, not a copy made
        /// in this wrapper.
        /// </summary>
        public override List<Guid> GetClientIDsByIntegrationID(string IntegrationID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientIDsByIntegrationID"))
            {
                return m_oRemoteDataAccessSQL.GetClientIDsByIntegrationID(IntegrationID);
            }
        }

        /// <summary>
        /// userContext is a plain int passed straight through, and the DataTable comes back as the
        /// inner call built it.
        /// </summary>
        public override DataTable GetClientInformation(Guid userID, bool manufacturer, int userContext)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientInformation"))
            {
                return m_oRemoteDataAccessSQL.GetClientInformation(userID, manufacturer, userContext);
            }
        }

        /// <summary>
        /// Each out parameter is handed directly to the matching out of the inner call, so C#
        /// guarantees all five are assigned when that call returns normally; if it throws, the
        /// exception leaves through the using and the caller never reads them.
        /// </summary>
        public override void GetClientInformationForUserInfoFile(Guid userID, bool IsInternalUser, bool LoadClientsOnDemand, out int ClientCount, out string ClientName, out string BillCity, out string BillState, out string BillPhone)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientInformationForUserInfoFile"))
            {
                m_oRemoteDataAccessSQL.GetClientInformationForUserInfoFile(userID, IsInternalUser, LoadClientsOnDemand, out ClientCount, out ClientName, out BillCity, out BillState, out BillPhone);
            }
        }

        /// <summary>
        /// forcedPromotions is passed as the caller's own list instance, and EffectiveDate is
        /// forwarded without any conversion.
        /// </summary>
        public override ClientInformationPassedToConfigurator GetClientInformationPassedToConfigurator(Guid ClientID, Guid ClientShippingID, bool GetClientShippingInfo, DateTime EffectiveDate, bool LoadWarranties, List<int> forcedPromotions)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientInformationPassedToConfigurator"))
            {
                return m_oRemoteDataAccessSQL.GetClientInformationPassedToConfigurator(ClientID, ClientShippingID, GetClientShippingInfo, EffectiveDate, LoadWarranties,forcedPromotions);
            }
        }

       
        /// <summary>
        /// The list of initials is returned unchanged; no sorting or de-duplication happens in this
        /// wrapper.
        /// </summary>
        public override List<string> GetClientInitials(Guid  ClientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientInitials"))
            {
                return m_oRemoteDataAccessSQL.GetClientInitials(ClientID);
            }
        }

        /// <summary>
        /// The int result is returned as received, with no mapping to any named value here.
        /// </summary>
        public override int GetClientInstallation(Guid gClientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientInstallation"))
            {
                return m_oRemoteDataAccessSQL.GetClientInstallation(gClientID);
            }
        }

        /// <summary>
        /// Both out values are assigned during the inner call; the LogMethod is disposed after that
        /// assignment and before control returns to the caller.
        /// </summary>
        public override void GetClientInstallWarrantyInfo(Guid clientID, out int fulfillmentType, out bool isEligibleForWarranty)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientInstallWarrantyInfo"))
            {
                m_oRemoteDataAccessSQL.GetClientInstallWarrantyInfo(clientID, out fulfillmentType, out isEligibleForWarranty);
            }
        }

        /// <summary>
        /// GetClientIntegrationID, GetClientIntegrationID2 and GetClientIntegrationID3 are separate
        /// overrides with their own scope names, and each forwards to the inner method with the
        /// same suffix.
        /// </summary>
        public override string GetClientIntegrationID(Guid ClientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientIntegrationID"))
            {
                return m_oRemoteDataAccessSQL.GetClientIntegrationID(ClientID);
            }
        }

        /// <summary>
        /// Only the suffix distinguishes this call from its neighbours, so editing the wrong suffix
        /// would still compile while calling a different inner method.
        /// </summary>
        public override string GetClientIntegrationID2(Guid ClientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientIntegrationID2"))
            {
                return m_oRemoteDataAccessSQL.GetClientIntegrationID2(ClientID);
            }
        }

        public override string GetClientIntegrationID3(Guid ClientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientIntegrationID3"))
            {
                return m_oRemoteDataAccessSQL.GetClientIntegrationID3(ClientID);
            }
        }

        /// <summary>
        /// ContactInfo is the only input and is forwarded without validation.
        /// </summary>
        public override ClientDataList GetClientListForContactInfo(ClientsStruct ContactInfo)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientListForContactInfo"))
            {
                return m_oRemoteDataAccessSQL.GetClientListForContactInfo(ContactInfo);
            }
        }
        
        /// <summary>
        /// Manufacturer is forwarded as a plain flag, and the returned UserClientDataList comes
        /// straight from the inner call.
        /// </summary>
        public override UserClientDataList GetClientListForUser(Guid userID, bool Manufacturer)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientListForUser"))
            {
                return m_oRemoteDataAccessSQL.GetClientListForUser(userID, Manufacturer);
            }
        }

        /// <summary>
        /// clientIDs is passed as the same list instance, and this wrapper does not filter it
        /// against userID.
        /// </summary>
        public override UserClientDataList GetClientListForUserFromClientIDs(Guid userID, bool Manufacturer, List<Guid> clientIDs)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientListForUserFromClientIDs"))
            {
                return m_oRemoteDataAccessSQL.GetClientListForUserFromClientIDs(userID, Manufacturer, clientIDs);
            }
        }

        /// <summary>
        /// The MarkupTypes value is returned as the inner call produced it, with no default
        /// substituted here.
        /// </summary>
        public override MarkupTypes GetClientMarkupType(Guid ClientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientMarkupType"))
            {
                return m_oRemoteDataAccessSQL.GetClientMarkupType(ClientID);
            }
        }

        /// <summary>
        /// A null or empty name from the inner call reaches the caller unchanged.
        /// </summary>
        public override string GetClientName(Guid ClientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientName"))
            {
                return m_oRemoteDataAccessSQL.GetClientName(ClientID);
            }
        }

        /// <summary>
        /// The single Guid is forwarded as is, and the ClientNote object is returned without a null
        /// check.
        /// </summary>
        public override ClientNote GetClientNote(Guid ID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientNote"))
            {
                return m_oRemoteDataAccessSQL.GetClientNote(ID);
            }
        }

        /// <summary>
        /// This overload and the NoteType overload below share the scope name GetClientNotes, and
        /// each forwards independently to its own inner counterpart.
        /// </summary>
        public override ClientNoteList GetClientNotes(Guid ClientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientNotes"))
            {
                return m_oRemoteDataAccessSQL.GetClientNotes(ClientID);
            }
        }

        /// <summary>
        /// NoteType is forwarded as the enum value given, including any value that has no named
        /// member.
        /// </summary>
        public override ClientNoteList GetClientNotes(Guid ClientID, ClientNoteTypes NoteType)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientNotes"))
            {
                return m_oRemoteDataAccessSQL.GetClientNotes(ClientID, NoteType);
            }
        }

        /// <summary>
        /// IncludeEnum is forwarded as a plain flag, without affecting the scope.
        /// </summary>
        public override ClientNoteTypeList GetClientNoteTypes(bool IncludeEnum)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientNoteTypes"))
            {
                return m_oRemoteDataAccessSQL.GetClientNoteTypes(IncludeEnum);
            }
        }

        /// <summary>
        /// The integration data object is returned directly, without a copy.
        /// </summary>
        public override ClientOrderIntegrationData GetClientOrderIntegrationData(Guid clientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientOrderIntegrationData"))
            {
                return m_oRemoteDataAccessSQL.GetClientOrderIntegrationData(clientID);
            }
        }

        /// <summary>
        /// The bool result is returned exactly as the inner call gives it.
        /// </summary>
        public override bool GetClientPORequired(Guid ClientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientPORequired"))
            {
                return m_oRemoteDataAccessSQL.GetClientPORequired(ClientID);
            }
        }

        /// <summary>
        /// The return type is written fully qualified because no using directive in this file
        /// covers ZALDETIA.CommonLibrary.Preferences.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Preferences.QuotingPreferences GetClientPreferences(Guid ClientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientPreferences"))
            {
                return m_oRemoteDataAccessSQL.GetClientPreferences(ClientID);
            }
        }

        /// <summary>
        /// The serialized string and the object from GetClientPreferences come from separate inner
        /// calls, each in its own scope, and nothing here keeps the two in step.
        /// </summary>
        public override string GetClientPreferencesSerialized(Guid ClientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientPreferencesSerialized"))
            {
                return m_oRemoteDataAccessSQL.GetClientPreferencesSerialized(ClientID);
            }
        }

        /// <summary>
        /// All three out price-book lists are assigned by a single inner call, so they come from
        /// one request to the inner object rather than three.
        /// </summary>
        public override void GetClientPriceBooks(Guid ClientID, out clsPriceBookList ClientAssociatedPriceBooks, out clsPriceBookList RestrictedByClientPriceBooks, out clsPriceBookList AllClientPriceBooks)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientPriceBooks"))
            {
                m_oRemoteDataAccessSQL.GetClientPriceBooks(ClientID, out ClientAssociatedPriceBooks, out RestrictedByClientPriceBooks, out AllClientPriceBooks);
            }
        }

        /// <summary>
        /// The OrderAcknowledgementTypes value is passed back unchanged.
        /// </summary>
        public override OrderAcknowledgementTypes GetClientReportType(Guid ClientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientReportType"))
            {
                return m_oRemoteDataAccessSQL.GetClientReportType(ClientID);
            }
        }

        /// <summary>
        /// Both out values, the int timespan and the delivery-method enum, must be assigned by the
        /// inner call before the using block disposes the scope.
        /// </summary>
        public override void GetClientRetentionDefaults(Guid gClientID, out int iRetentionBillDateTimespan, out HeldItemDeliveryMethods eDeliveryMethod)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientRetentionDefaults"))
            {
                m_oRemoteDataAccessSQL.GetClientRetentionDefaults(gClientID, out iRetentionBillDateTimespan, out eDeliveryMethod);
            }
        }

        /// <summary>
        /// oCSO carries all search criteria and is forwarded as given.
        /// </summary>
        public override ClientSearchInformationList GetClientSearchResults(ClientSearchOptions oCSO)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientSearchResults"))
            {
                return m_oRemoteDataAccessSQL.GetClientSearchResults(oCSO);
            }
        }



        /// <summary>
        /// ParentClientID comes first and ClientID second, matching the inner signature; because
        /// both are Guid, swapping them would still compile.
        /// </summary>
        public override string GetClientSecurityXML(Guid ParentClientID, Guid ClientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientSecurityXML"))
            {
                return m_oRemoteDataAccessSQL.GetClientSecurityXML(ParentClientID, ClientID);
            }
        }

        /// <summary>
        /// brandID is forwarded unchanged, and the List&lt;Clients&gt; returned is the inner call's
        /// instance.
        /// </summary>
        public override List<Clients> GetClientsForBrand(int brandID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientsForBrand"))
            {
                return m_oRemoteDataAccessSQL.GetClientsForBrand(brandID);
            }
        }

        /// <summary>
        /// The grouping Guid goes through unchanged, and the Guid list comes straight back.
        /// </summary>
        public override List<Guid> GetClientsForClientGrouping(Guid clientGroupingID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientsForClientGrouping"))
            {
                return m_oRemoteDataAccessSQL.GetClientsForClientGrouping(clientGroupingID);
            }
        }
        
        /// <summary>
        /// pkVersion and brandID are both int, so the compiler would not catch a swap; they are
        /// forwarded in this order.
        /// </summary>
        public override List<Clients> GetClientsForPKVersionAndBrand(int pkVersion, int brandID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientsForPKVersionAndBrand"))
            {
                return m_oRemoteDataAccessSQL.GetClientsForPKVersionAndBrand(pkVersion, brandID);
            }
        }

        /// <summary>
        /// The DataTable is returned as built; the using disposes only the LogMethod, never this
        /// table.
        /// </summary>
        public override DataTable GetClientsForScheduledQuoteTasks()
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientsForScheduledQuoteTasks"))
            {
                return m_oRemoteDataAccessSQL.GetClientsForScheduledQuoteTasks();
            }
        }

        /// <summary>
        /// The two GetClientsForUser overloads share one scope name; only the extra filter
        /// parameter distinguishes them at the call site.
        /// </summary>
        public override NameGUIDList GetClientsForUser(Guid userID, bool Manufacturer, bool DisplayIntegrationID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientsForUser"))
            {
                return m_oRemoteDataAccessSQL.GetClientsForUser(userID, Manufacturer, DisplayIntegrationID);
            }
        }

        /// <summary>
        /// filter is forwarded as given, together with the three flags.
        /// </summary>
        public override NameGUIDList GetClientsForUser(Guid userID, bool Manufacturer, bool DisplayIntegrationID, ClientFilter filter)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientsForUser"))
            {
                return m_oRemoteDataAccessSQL.GetClientsForUser(userID, Manufacturer, DisplayIntegrationID, filter);
            }
        }

        /// <summary>
        /// The count comes from its own inner call and is not derived from GetClientsForUser here,
        /// so the two may be called independently.
        /// </summary>
        public override int GetClientsForUserCount(Guid userID, bool Manufacturer)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientsForUserCount"))
            {
                return m_oRemoteDataAccessSQL.GetClientsForUserCount(userID, Manufacturer);
            }
        }

        /// <summary>
        /// clientShipAddrID precedes discountID; both are Guids, so the compiler does not check
        /// their order.
        /// </summary>
        public override ClientShipAddrDiscountEffectiveDateList GetClientShipAddrDiscountEffectiveDates(Guid clientShipAddrID, Guid discountID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientShipAddrDiscountEffectiveDates"))
            {
                return m_oRemoteDataAccessSQL.GetClientShipAddrDiscountEffectiveDates(clientShipAddrID, discountID);
            }
        }

        public override ClientShipCalenderData GetClientShipCalendarData(Guid ID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientShipCalendarData"))
            {
                return m_oRemoteDataAccessSQL.GetClientShipCalendarData(ID);
            }
        }

        /// <summary>
        /// The single Guid goes through, and the ClientShipData is returned as is.
        /// </summary>
        public override ClientShipData GetClientShipData(Guid ID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientShipData"))
            {
                return m_oRemoteDataAccessSQL.GetClientShipData(ID);
            }
        }

        /// <summary>
        /// This is the first of three GetClientShipping overloads: by Guid, by string, and by both.
        /// All share one scope name, and each binds to the inner overload with the same parameter
        /// list.
        /// </summary>
        public override DataSet GetClientShipping(Guid ClientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientShipping"))
            {
                return m_oRemoteDataAccessSQL.GetClientShipping(ClientID);
            }
        }

        /// <summary>
        /// A null literal binds to this string overload rather than the Guid one.
        /// </summary>
        public override DataSet GetClientShipping(string IntegrationID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientShipping"))
            {
                return m_oRemoteDataAccessSQL.GetClientShipping(IntegrationID);
            }
        }

        /// <summary>
        /// Both keys are forwarded together to the two-parameter inner overload.
        /// </summary>
        public override DataSet GetClientShipping(Guid ClientID, string IntegrationID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientShipping"))
            {
                return m_oRemoteDataAccessSQL.GetClientShipping(ClientID, IntegrationID);
            }
        }

        /// <summary>
        /// GetClientShipping2 is a separate method, not an overload, so its scope carries its own
        /// name.
        /// </summary>
        public override DataSet GetClientShipping2(Guid ID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientShipping2"))
            {
                return m_oRemoteDataAccessSQL.GetClientShipping2(ID);
            }
        }

        /// <summary>
        /// The DataSet is returned as the inner call built it; the using disposes only the
        /// LogMethod.
        /// </summary>
        public override DataSet GetClientShippingDefault(Guid ClientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientShippingDefault"))
            {
                return m_oRemoteDataAccessSQL.GetClientShippingDefault(ClientID);
            }
        }

        /// <summary>
        /// System.Collections.Generic.List&lt;string&gt; is the same type as List&lt;string&gt;,
        /// given the using directive at the top.
        /// </summary>
        public override System.Collections.Generic.List<string> GetClientShippingExtraFields(Guid shippingID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientShippingExtraFields"))
            {
                return m_oRemoteDataAccessSQL.GetClientShippingExtraFields(shippingID);
            }
        }

        /// <summary>
        /// This overload has no sort argument; it does not call the SortField overload, but
        /// forwards to its own inner counterpart.
        /// </summary>
        public override DataSet GetClientShippingForUser(Guid userID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientShippingForUser"))
            {
                return m_oRemoteDataAccessSQL.GetClientShippingForUser(userID);
            }
        }

        /// <summary>
        /// SortField is forwarded as a raw string without checks.
        /// </summary>
        public override DataSet GetClientShippingForUser(Guid userID, string SortField)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientShippingForUser"))
            {
                return m_oRemoteDataAccessSQL.GetClientShippingForUser(userID, SortField);
            }
        }

        /// <summary>
        /// bManufacturer is forwarded as the second argument, after userID.
        /// </summary>
        public override ZALDETIA.CommonLibrary.NameValue.NameGUIDList GetClientsIntegrationIDForUser(Guid userID, bool bManufacturer)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientsIntegrationIDForUser"))
            {
                return m_oRemoteDataAccessSQL.GetClientsIntegrationIDForUser(userID, bManufacturer);
            }
        }

        /// <summary>
        /// The lockup object for the given client Guid is returned directly.
        /// </summary>
        public override ClientsLockup GetClientsLockup(Guid gClientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientsLockup"))
            {
                return m_oRemoteDataAccessSQL.GetClientsLockup(gClientID);
            }
        }

        /// <summary>
        /// WhereClause is forwarded verbatim; nothing in this wrapper alters, trims or checks it.
        /// </summary>
        public override ClientDataLimitedList GetClientsNamesAndIntegrationIDs(string WhereClause)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientsNamesAndIntegrationIDs"))
            {
                return m_oRemoteDataAccessSQL.GetClientsNamesAndIntegrationIDs(WhereClause);
            }
        }

        /// <summary>
        /// brandID is forwarded, and the ClientsList comes back unchanged.
        /// </summary>
        public override ClientsList GetClientsNotInSyncWithUsers(int brandID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientsNotInSyncWithUsers"))
            {
                return m_oRemoteDataAccessSQL.GetClientsNotInSyncWithUsers(brandID);
            }
        }

        /// <summary>
        /// The StatusTypes value is returned without remapping.
        /// </summary>
        public override StatusTypes GetClientStatus(Guid ClientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientStatus"))
            {
                return m_oRemoteDataAccessSQL.GetClientStatus(ClientID);
            }
        }

        /// <summary>
        /// The list of brand ints is the inner call's instance.
        /// </summary>
        public override List<int> GetClientsToBrands(Guid ClientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientsToBrands"))
            {
                return m_oRemoteDataAccessSQL.GetClientsToBrands(ClientID);
            }
        }

        /// <summary>
        /// This method and GetClientGroupingsToClientGroupings both take no arguments and return
        /// Dictionary&lt;Guid, List&lt;Guid&gt;&gt;; they differ only in the inner method called
        /// and the scope name.
        /// </summary>
        public override Dictionary<Guid, List<Guid>> GetClientsToClientGroupings()
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientsToClientGroupings"))
            {
                return m_oRemoteDataAccessSQL.GetClientsToClientGroupings();
            }
        }

        /// <summary>
        /// The result is a single string, passed back exactly as the inner call formatted it.
        /// </summary>
        public override string GetClientsToReports(Guid ClientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientsToReports"))
            {
                return m_oRemoteDataAccessSQL.GetClientsToReports(ClientID);
            }
        }

        /// <summary>
        /// With no parameters, every call forwards an identical request.
        /// </summary>
        public override string GetClientsToReportsAssociationSetting()
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientsToReportsAssociationSetting"))
            {
                return m_oRemoteDataAccessSQL.GetClientsToReportsAssociationSetting();
            }
        }

        /// <summary>
        /// To add another client read to this partial class, use the same shape: build LogMethod
        /// from the inner object's three properties and a literal name, then return the inner
        /// result inside the using.
        /// </summary>
        public override List<int> GetClientsToWarranties(Guid ClientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientsToWarranties"))
            {
                return m_oRemoteDataAccessSQL.GetClientsToWarranties(ClientID);
            }
        }
    }
}
