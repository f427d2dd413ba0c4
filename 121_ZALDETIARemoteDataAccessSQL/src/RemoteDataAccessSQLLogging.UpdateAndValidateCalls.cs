/*
 * Forwards a long run of update, validate and lookup calls to the inner object held in
 * m_oRemoteDataAccessSQL, wrapping each one in a LogMethod scope. Every method has the same shape.
 * It builds a LogMethod from the inner object's MachineID, UserID and ConnectionString plus a
 * method-name string, makes the matching inner call inside a using block, and hands back whatever
 * that call produced. Because the scope object is disposed when the block exits, its disposal
 * always follows the inner call, whether that call returns or throws. No exception is caught here,
 * so failures reach the caller unchanged. Within these methods the only state read is the inner
 * object, and no argument is altered on the way through.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;
using ResourceSchedulingClassLibrary;
using System;
using System.Collections.Generic;
using System.Data;
using System.Xml;


namespace ZALDETIA.RemoteDataAccessSQL
{
    internal partial class RemoteDataAccessSQLLogging : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Parameters reach the inner call in the order they are declared here. Adding, removing or
        /// reordering one means the inner argument list must change the same way. Several
        /// neighbours share a type (three strings, two ints), so a swap would still compile.
        /// </summary>
        public override void UpdateClientGroupValues(Guid GroupID, string GroupBackendName, string GroupType,
            bool ExcludeFromVendorExport, int GroupHierarchyID, string IntegrationID, string IntegrationID2)
        {
            // The three context values are read from the inner object when the LogMethod is
            // constructed, which is before the forwarded call starts.
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateClientGroupValues"))
            {
                // Nothing is returned, so the caller sees one of two outcomes. Either the call
                // completes, or an exception leaves the using block after the scope object has
                // already been disposed.
                m_oRemoteDataAccessSQL.UpdateClientGroupValues(GroupID, GroupBackendName, GroupType, ExcludeFromVendorExport,
                    GroupHierarchyID, IntegrationID, IntegrationID2);
            }
        }

        /// <summary>
        /// SpecifiedClients is handed on as the same list reference. The wrapper neither checks it
        /// for null or for zero items nor makes its own copy, so the inner call receives exactly
        /// what the caller passed.
        /// </summary>
        public override void UpdateClientLastPricingUpdate(int PromotionID, List<Guid> SpecifiedClients)
        {
            // The method-name string is typed by hand in each wrapper. It matches the overridden
            // member's name only because each literal was written to match, so renaming a method
            // means updating its literal too.
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateClientLastPricingUpdate"))
            {
                m_oRemoteDataAccessSQL.UpdateClientLastPricingUpdate(PromotionID, SpecifiedClients);
            }
        }

        /// <summary>
        /// The bool result is computed inside the using block. C# holds that value, disposes the
        /// LogMethod, and only then returns it, so the scope is closed before the caller sees true
        /// or false.
        /// </summary>
        public override bool UpdateClientsToMPShippingCompletionReport(Guid clientID, int shippingCompletionReportID, bool sendByFax)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateClientsToMPShippingCompletionReport"))
            {
                return m_oRemoteDataAccessSQL.UpdateClientsToMPShippingCompletionReport(clientID, shippingCompletionReportID, sendByFax);
            }
        }

        /// <summary>
        /// reportID is a string and is forwarded without any null or empty check at this layer.
        /// Whatever the inner call does with such values is what the caller gets.
        /// </summary>
        public override void UpdateClientToMPInvoiceReport(Guid clientID, string reportID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateClientToMPInvoiceReport"))
            {
                m_oRemoteDataAccessSQL.UpdateClientToMPInvoiceReport(clientID, reportID);
            }
        }

        /// <summary>
        /// appointmentIDs arrives as a single string, and no splitting or parsing happens here. How
        /// the identifiers inside it are separated is decided entirely by the inner call.
        /// </summary>
        public override void UpdateConfirmedByForAppointments(string appointmentIDs, Guid userID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateConfirmedByForAppointments"))
            {
                m_oRemoteDataAccessSQL.UpdateConfirmedByForAppointments(appointmentIDs, userID);
            }
        }

        /// <summary>
        /// Like the appointment variant, quoteIDs travels as one unparsed string together with the
        /// userID it is paired with.
        /// </summary>
        public override void UpdateConfirmedByForQuotes(string quoteIDs, Guid userID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateConfirmedByForQuotes"))
            {
                m_oRemoteDataAccessSQL.UpdateConfirmedByForQuotes(quoteIDs, userID);
            }
        }

        /// <summary>
        /// The int result comes straight from the inner call. This layer gives it no extra meaning
        /// and does not inspect it.
        /// </summary>
        public override int UpdateCustomTrainingArea(TrainingArea Area)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateCustomTrainingArea"))
            {
                return m_oRemoteDataAccessSQL.UpdateCustomTrainingArea(Area);
            }
        }

        /// <summary>
        /// AreaID and CustomAreaID are both ints and sit next to each other, so transposing them
        /// would compile silently. They must stay in the same order as the inner signature.
        /// </summary>
        public override int UpdateCustomTrainingGroup(int AreaID, int CustomAreaID, TrainingGroup Group)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateCustomTrainingGroup"))
            {
                return m_oRemoteDataAccessSQL.UpdateCustomTrainingGroup(AreaID, CustomAreaID, Group);
            }
        }

        /// <summary>
        /// As with the group variant, GroupID and CustomGroupID are adjacent ints whose order must
        /// match the inner call. Link is passed as the caller's object reference.
        /// </summary>
        public override int UpdateCustomTrainingLink(int GroupID, int CustomGroupID, TrainingLink Link)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateCustomTrainingLink"))
            {
                return m_oRemoteDataAccessSQL.UpdateCustomTrainingLink(GroupID, CustomGroupID, Link);
            }
        }

        /// <summary>
        /// Only the group identifier is forwarded; the wrapper reads nothing else from the caller.
        /// </summary>
        public override void UpdateEngineerFlagOnUsers(Guid GroupID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateEngineerFlagOnUsers"))
            {
                m_oRemoteDataAccessSQL.UpdateEngineerFlagOnUsers(GroupID);
            }
        }

        /// <summary>
        /// GrpChangeNumber and gUserID are forwarded unchanged, and nothing is returned.
        /// </summary>
        public override void UpdateGroupChangedLogViewed(int GrpChangeNumber, Guid gUserID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateGroupChangedLogViewed"))
            {
                m_oRemoteDataAccessSQL.UpdateGroupChangedLogViewed(GrpChangeNumber, gUserID);
            }
        }

        /// <summary>
        /// bCanUpdate is only passed along. This wrapper makes no decision based on it and performs
        /// no permission check of its own.
        /// </summary>
        public override void UpdateGroupSecuritys(GroupSecuritys oGroupSecuritys, bool bCanUpdate)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateGroupSecuritys"))
            {
                m_oRemoteDataAccessSQL.UpdateGroupSecuritys(oGroupSecuritys, bCanUpdate);
            }
        }

        /// <summary>
        /// There are no parameters, yet the scope is still built from the inner object's machine,
        /// user and connection values. A parameterless call therefore carries the same context as
        /// every other call.
        /// </summary>
        public override void UpdateLastMsgOfTheDayUpdated()
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                m_oRemoteDataAccessSQL.ConnectionString, "UpdateLastMsgOfTheDayUpdated"))
            {
                m_oRemoteDataAccessSQL.UpdateLastMsgOfTheDayUpdated();
            }
        }

        /// <summary>
        /// QuoteID is forwarded as is; an empty Guid is not filtered out here.
        /// </summary>
        public override void UpdateLastQuoteHeaderChange(Guid QuoteID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateLastQuoteHeaderChange"))
            {
                m_oRemoteDataAccessSQL.UpdateLastQuoteHeaderChange(QuoteID);
            }
        }

        /// <summary>
        /// LineItemMasters is a reference type, so the inner call works on the caller's own
        /// XmlNode. Any change it makes to that node is visible to the caller once this returns.
        /// </summary>
        public override bool UpdateLeadTime(Guid QuoteID, XmlNode LineItemMasters)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateLeadTime"))
            {
                return m_oRemoteDataAccessSQL.UpdateLeadTime(QuoteID, LineItemMasters);
            }
        }

        /// <summary>
        /// The list of line items is passed by reference without a null or empty check. Zero items
        /// reach the inner call as zero items.
        /// </summary>
        public override void UpdateLineItemDescriptions(List<LineItemInformation> LineItems)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateLineItemDescriptions"))
            {
                m_oRemoteDataAccessSQL.UpdateLineItemDescriptions(LineItems);
            }
        }

        /// <summary>
        /// Takes only the quote's Guid and returns nothing, so the caller learns of a failure only
        /// through an exception passing through the using block.
        /// </summary>
        public override void UpdateLineItemMasterIntegrationHashCodeToNullForQuote(Guid quoteID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateLineItemMasterIntegrationHashCodeToNullForQuote"))
            {
                m_oRemoteDataAccessSQL.UpdateLineItemMasterIntegrationHashCodeToNullForQuote(quoteID);
            }
        }

        /// <summary>
        /// This member and the next take the same flag. One is keyed by a single line item ID and
        /// the other by a quote ID, and each passes its own name string, so their scopes can be
        /// told apart.
        /// </summary>
        public override void UpdateLineItemMasterSentToBackendSystem(Guid lineItemMasterID, bool sentToBackendSystem)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateLineItemMasterSentToBackendSystem"))
            {
                m_oRemoteDataAccessSQL.UpdateLineItemMasterSentToBackendSystem(lineItemMasterID, sentToBackendSystem);
            }
        }

        /// <summary>
        /// The quote-wide counterpart of the per-line-item call above; quoteID and the flag go
        /// through unchanged.
        /// </summary>
        public override void UpdateLineItemMasterSentToBackendSystemForQuote(Guid quoteID, bool sentToBackendSystem)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateLineItemMasterSentToBackendSystemForQuote"))
            {
                m_oRemoteDataAccessSQL.UpdateLineItemMasterSentToBackendSystemForQuote(quoteID, sentToBackendSystem);
            }
        }

        /// <summary>
        /// The Message object reference and the inner call's bool result both pass straight
        /// through.
        /// </summary>
        public override bool UpdateMessage(Message m)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateMessage"))
            {
                return m_oRemoteDataAccessSQL.UpdateMessage(m);
            }
        }

        /// <summary>
        /// This overload and the dated one below pass the same "UpdatePlannedShipDates" string. The
        /// name alone therefore does not show which overload ran.
        /// </summary>
        public override void UpdatePlannedShipDates(Guid QuoteID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdatePlannedShipDates"))
            {
                m_oRemoteDataAccessSQL.UpdatePlannedShipDates(QuoteID);
            }
        }

        /// <summary>
        /// Differs from the one-argument overload only in forwarding Date. The DateTime, including
        /// its Kind, is handed over exactly as received.
        /// </summary>
        public override void UpdatePlannedShipDates(Guid QuoteID, DateTime Date)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdatePlannedShipDates"))
            {
                m_oRemoteDataAccessSQL.UpdatePlannedShipDates(QuoteID, Date);
            }
        }

        /// <summary>
        /// Returns the inner call's bool for the given pricing profile, with no change or check at
        /// this layer.
        /// </summary>
        public override bool UpdatePricingProfile(PricingProfile pricingProfile)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                m_oRemoteDataAccessSQL.ConnectionString, "UpdatePricingProfile"))
            {
                return m_oRemoteDataAccessSQL.UpdatePricingProfile(pricingProfile);
            }
        }

        /// <summary>
        /// projectName is forwarded without trimming or a length check, so any such rules rest with
        /// the inner call.
        /// </summary>
        public override bool UpdateProjectName(int projectID, string projectName)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateProjectName"))
            {
                return m_oRemoteDataAccessSQL.UpdateProjectName(projectID, projectName);
            }
        }

        /// <summary>
        /// dealerIntegrationFlag is a plain int, and no range check happens here. Whatever value
        /// the caller supplies is what the inner call sees.
        /// </summary>
        public override bool UpdateQuoteDealerIntegrationFlag(Guid quoteID, int dealerIntegrationFlag)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateQuoteDealerIntegrationFlag"))
            {
                return m_oRemoteDataAccessSQL.UpdateQuoteDealerIntegrationFlag(quoteID, dealerIntegrationFlag);
            }
        }

        /// <summary>
        /// LocalQuoteDirtyBit is an enum. C# lets any underlying integer be cast to an enum, so a
        /// value outside its declared members would also be forwarded unchecked.
        /// </summary>
        public override void UpdateQuoteDirtyBit(Guid QuoteID, LocalQuoteDirtyBit DirtyBit)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateQuoteDirtyBit"))
            {
                m_oRemoteDataAccessSQL.UpdateQuoteDirtyBit(QuoteID, DirtyBit);
            }
        }

        /// <summary>
        /// The enum status and its message string travel together in one call, so the inner call
        /// receives both or neither.
        /// </summary>
        public override void UpdateQuoteErrorStatusAndMessage(Guid quoteID, QuoteErrors errorStatus, string errorStatusMessage)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateQuoteErrorStatusAndMessage"))
            {
                m_oRemoteDataAccessSQL.UpdateQuoteErrorStatusAndMessage(quoteID, errorStatus, errorStatusMessage);
            }
        }

        /// <summary>
        /// format is passed along and no parsing takes place here. Any culture-dependent reading of
        /// numbers or dates in quoteNode is done by the inner call with this provider.
        /// </summary>
        public override bool UpdateQuoteFields(XmlNode quoteNode, Guid QuoteID, IFormatProvider format)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateQuoteFields"))
            {
                return m_oRemoteDataAccessSQL.UpdateQuoteFields(quoteNode, QuoteID, format);
            }
        }

        /// <summary>
        /// quoteLastModified is forwarded as given. No time-zone conversion or Kind adjustment
        /// happens in this wrapper.
        /// </summary>
        public override void UpdateQuoteLastModified(Guid quoteID, DateTime quoteLastModified)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateQuoteLastModified"))
            {
                m_oRemoteDataAccessSQL.UpdateQuoteLastModified(quoteID, quoteLastModified);
            }
        }
        /// <summary>
        /// The QuoteStatus enum value and QuoteID are forwarded in that order.
        /// </summary>
        public override void UpdateQuoteStatus(Guid QuoteID, QuoteStatus qs)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateQuoteStatus"))
            {
                m_oRemoteDataAccessSQL.UpdateQuoteStatus(QuoteID, qs);
            }
        }

        /// <summary>
        /// oQuote is passed as the caller's object reference, so any change the inner call makes to
        /// it is visible to the caller.
        /// </summary>
        public override void UpdateQuoteToScheduledStatus(QuoteInformation oQuote)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateQuoteToScheduledStatus"))
            {
                m_oRemoteDataAccessSQL.UpdateQuoteToScheduledStatus(oQuote);
            }
        }

        /// <summary>
        /// Four arguments of three types go through positionally. The two Guids, QuoteID and
        /// userID, could be swapped without a compile error, so their order matters.
        /// </summary>
        public override void UpdateQuoteVerificationStatus(Guid QuoteID, QuoteVerificationStatuses Status, Guid userID, bool AddHistoryEntry)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateQuoteVerificationStatus"))
            {
                m_oRemoteDataAccessSQL.UpdateQuoteVerificationStatus(QuoteID, Status, userID, AddHistoryEntry);
            }
        }

        /// <summary>
        /// AddHistory and isUndo are adjacent bools, so their order must track the inner signature
        /// exactly. The bool result is returned after the scope is disposed.
        /// </summary>
        public override bool UpdateQuoteWorkflowStatus(Guid QuoteID, int WorkflowStatus, bool AddHistory, bool isUndo)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateQuoteWorkflowStatus"))
            {
                return m_oRemoteDataAccessSQL.UpdateQuoteWorkflowStatus(QuoteID, WorkflowStatus, AddHistory, isUndo);
            }
        }

        /// <summary>
        /// Forwards the read-only flag for one quote.
        /// </summary>
        public override void UpdateReadOnlyFlag(Guid QuoteID, bool ReadOnly)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateReadOnlyFlag"))
            {
                m_oRemoteDataAccessSQL.UpdateReadOnlyFlag(QuoteID, ReadOnly);
            }
        }

        /// <summary>
        /// oData is the caller's DataTable reference. Rows the inner call adds, changes or accepts
        /// are reflected in the caller's table.
        /// </summary>
        public override void UpdateSchedulableHeldItemsForQuote(DataTable oData)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateSchedulableHeldItemsForQuote"))
            {
                m_oRemoteDataAccessSQL.UpdateSchedulableHeldItemsForQuote(oData);
            }
        }

        /// <summary>
        /// As with the group security call, bCanUpdate is passed through without being evaluated
        /// here.
        /// </summary>
        public override void UpdateSecuritySettings(SecuritySettings oSecuritySettings, bool bCanUpdate)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateSecuritySettings"))
            {
                m_oRemoteDataAccessSQL.UpdateSecuritySettings(oSecuritySettings, bCanUpdate);
            }
        }

        /// <summary>
        /// timestamp is forwarded exactly as received, together with the line item ID.
        /// </summary>
        public override void UpdateSpecialOrderEmail(Guid LineItemID, DateTime timestamp)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateSpecialOrderEmail"))
            {
                m_oRemoteDataAccessSQL.UpdateSpecialOrderEmail(LineItemID, timestamp);
            }
        }

        /// <summary>
        /// Same key as the email call above, with a bool status instead of a DateTime.
        /// </summary>
        public override void UpdateSpecialOrderOpened(Guid LineItemID, bool status)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateSpecialOrderOpened"))
            {
                m_oRemoteDataAccessSQL.UpdateSpecialOrderOpened(LineItemID, status);
            }
        }

        /// <summary>
        /// terminalLogin is handed over for the given user; nothing is returned.
        /// </summary>
        public override void UpdateTerminalServerLoginFlag(Guid userID, bool terminalLogin)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateTerminalServerLoginFlag"))
            {
                m_oRemoteDataAccessSQL.UpdateTerminalServerLoginFlag(userID, terminalLogin);
            }
        }

        /// <summary>
        /// ID, Time and licenseID are three ints in a row. A transposition compiles silently, so
        /// the order must match the inner call.
        /// </summary>
        public override int UpdateTouchTime(int ID, int Time, int licenseID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateTouchTime"))
            {
                return m_oRemoteDataAccessSQL.UpdateTouchTime(ID, Time, licenseID);
            }
        }

        /// <summary>
        /// eContext selects the touch-time context, and the remaining strings follow it
        /// positionally. Code, Name and Description are all strings, so their order is significant.
        /// </summary>
        public override int UpdateTouchTimeData(TouchTimesContext eContext, int ID, string Code, string Name, string Description, int licenseID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateTouchTimeData"))
            {
                return m_oRemoteDataAccessSQL.UpdateTouchTimeData(eContext, ID, Code, Name, Description, licenseID);
            }
        }

        /// <summary>
        /// The pricing object and the license ID go through together.
        /// </summary>
        public override void UpdateTouchTimePricing(TouchTimePricing TTPricing, int licenseID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateTouchTimePricing"))
            {
                m_oRemoteDataAccessSQL.UpdateTouchTimePricing(TTPricing, licenseID);
            }
        }

        /// <summary>
        /// Four int identifiers are forwarded in a fixed order. Because they share one type, only
        /// their position tells the inner call which is which.
        /// </summary>
        public override void UpdateTouchTimeRelationship(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateTouchTimeRelationship"))
            {
                m_oRemoteDataAccessSQL.UpdateTouchTimeRelationship(ComponentID, ServiceID, ProblemID, TouchTimeID);
            }
        }

        /// <summary>
        /// Single-grouping variant: one Guid is forwarded.
        /// </summary>
        public override void UpdateUserLastUpdatedForClientGrouping(Guid clientGroupingID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateUserLastUpdatedForClientGrouping"))
            {
                m_oRemoteDataAccessSQL.UpdateUserLastUpdatedForClientGrouping(clientGroupingID);
            }
        }

        /// <summary>
        /// The Guid array is the caller's own reference. A null or empty array reaches the inner
        /// call unchanged, with no filtering here.
        /// </summary>
        public override void UpdateUserLastUpdatedForClients(Guid[] clientIDs)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateUserLastUpdatedForClients"))
            {
                m_oRemoteDataAccessSQL.UpdateUserLastUpdatedForClients(clientIDs);
            }
        }

        /// <summary>
        /// Returns the inner call's bool for the quote and user pair.
        /// </summary>
        public override bool UpdateUserRecentQuotesTable(Guid gQuoteID, Guid gUserID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateUserRecentQuotesTable"))
            {
                return m_oRemoteDataAccessSQL.UpdateUserRecentQuotesTable(gQuoteID, gUserID);
            }
        }

        /// <summary>
        /// The int result is returned after the scope closes, and the Warranty object is the
        /// caller's reference.
        /// </summary>
        public override int UpdateWarranty(Warranty warranty)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateWarranty"))
            {
                return m_oRemoteDataAccessSQL.UpdateWarranty(warranty);
            }
        }

        /// <summary>
        /// Works the same way as UpdateWarranty, but for a WarrantyLength object.
        /// </summary>
        public override int UpdateWarrantyLength(WarrantyLength warrantyLength)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UpdateWarrantyLength"))
            {
                return m_oRemoteDataAccessSQL.UpdateWarrantyLength(warrantyLength);
            }
        }

        /// <summary>
        /// Manufacturer is forwarded alongside userID, and the answer comes entirely from the inner
        /// call.
        /// </summary>
        public override bool UseCustomerListPriceCodesForUser(Guid userID, bool Manufacturer)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UseCustomerListPriceCodesForUser"))
            {
                return m_oRemoteDataAccessSQL.UseCustomerListPriceCodesForUser(userID, Manufacturer);
            }
        }

        /// <summary>
        /// C# requires every out parameter to be assigned before a normal return. Passing all three
        /// as out arguments to the inner call satisfies that, so no default values are written
        /// here. If the inner call throws, the method ends with that exception and no result.
        /// </summary>
        public override bool UserHasNewRecordsToView(Guid gUserID, out int iLastChngRecordViewed, out int iTotalNumberOfChanges, out int LatestChange)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "UserHasNewRecordsToView"))
            {
                return m_oRemoteDataAccessSQL.UserHasNewRecordsToView(gUserID, out iLastChngRecordViewed, out iTotalNumberOfChanges, out LatestChange);
            }
        }

        /// <summary>
        /// Returns the inner call's answer for the given user.
        /// </summary>
        public override bool UserIsManufacturer(Guid userID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                m_oRemoteDataAccessSQL.ConnectionString, "UserIsManufacturer"))
            {
                return m_oRemoteDataAccessSQL.UserIsManufacturer(userID);
            }
        }

        /// <summary>
        /// sName is forwarded without trimming or case changes, so how names are compared is
        /// decided by the inner call.
        /// </summary>
        public override bool ValidateGroups(string sName)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                m_oRemoteDataAccessSQL.ConnectionString, "ValidateGroups"))
            {
                return m_oRemoteDataAccessSQL.ValidateGroups(sName);
            }
        }

        /// <summary>
        /// Works like ValidateGroups, with SecuritySettingID passed as the second argument.
        /// </summary>
        public override bool ValidateSecuritySettings(string sName, Guid SecuritySettingID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                m_oRemoteDataAccessSQL.ConnectionString, "ValidateSecuritySettings"))
            {
                return m_oRemoteDataAccessSQL.ValidateSecuritySettings(sName, SecuritySettingID);
            }
        }

        /// <summary>
        /// id and clientID differ in type, so their order cannot be confused at compile time.
        /// </summary>
        public override bool ValidClientDisclaimerForClient(int id, Guid clientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                m_oRemoteDataAccessSQL.ConnectionString, "ValidClientDisclaimerForClient"))
            {
                return m_oRemoteDataAccessSQL.ValidClientDisclaimerForClient(id, clientID);
            }
        }

        /// <summary>
        /// userID is passed by ref, so the inner call reads and writes the caller's own variable.
        /// Any ID it assigns is visible to the caller after return, and the bool result comes back
        /// alongside it.
        /// </summary>
        public override bool VerifyUserCredentials(string userName, string hashedPassword, ref Guid userID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                m_oRemoteDataAccessSQL.ConnectionString, "VerifyUserCredentials"))
            {
                return m_oRemoteDataAccessSQL.VerifyUserCredentials(userName, hashedPassword, ref userID);
            }
        }

        /// <summary>
        /// data is passed by ref, so whatever the inner call stores there, including a replacement
        /// object, lands in the caller's variable. type is forwarded alongside it for the inner
        /// call to use.
        /// </summary>
        public override bool ViewFieldForQuote(Guid QuoteID, string columnName, ref object data, Type type)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                m_oRemoteDataAccessSQL.ConnectionString, "ViewFieldForQuote"))
            {
                return m_oRemoteDataAccessSQL.ViewFieldForQuote(QuoteID, columnName, ref data, type);
            }
        }

        /// <summary>
        /// Both Flag and FlagMessage are ref parameters. The inner call can read the caller's
        /// current values and overwrite them in place, and that is the only way results come back
        /// because nothing is returned.
        /// </summary>
        public override void ViewQuoteFlag(Guid QuoteID, ref QuoteFlags Flag, ref string FlagMessage)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                m_oRemoteDataAccessSQL.ConnectionString, "ViewQuoteFlag"))
            {
                m_oRemoteDataAccessSQL.ViewQuoteFlag(QuoteID, ref Flag, ref FlagMessage);
            }
        }

        /// <summary>
        /// There are ten parameters, and the last six are bools in a row, so a swapped flag would
        /// compile without complaint. QuotePrice stays a double and CashDeposits a decimal because
        /// no conversion happens before forwarding.
        /// </summary>
        public override bool WillQuoteExceedClientCreditLimit(Guid ClientID, Guid QuoteID, double QuotePrice, decimal CashDeposits, bool CalculateQuoteInfoOnServer, bool CheckOutstandingQuotes, bool DeductCashDeposits, bool DeductCreditMemos, bool PackingChargeInHandling, bool PackingChargeUseQuantity)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                m_oRemoteDataAccessSQL.ConnectionString, "WillQuoteExceedClientCreditLimit"))
            {
                return m_oRemoteDataAccessSQL.WillQuoteExceedClientCreditLimit(ClientID, QuoteID, QuotePrice, CashDeposits, 
                    CalculateQuoteInfoOnServer, CheckOutstandingQuotes, DeductCashDeposits, DeductCreditMemos, 
                    PackingChargeInHandling, PackingChargeUseQuantity);
            }
        }

        /// <summary>
        /// price is forwarded as a double with no rounding at this layer.
        /// </summary>
        public override bool WorkOrderPricingAdjusted(Guid LineItemID, double price)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                m_oRemoteDataAccessSQL.ConnectionString, "WorkOrderPricingAdjusted"))
            {
                return m_oRemoteDataAccessSQL.WorkOrderPricingAdjusted(LineItemID, price);
            }
        }

        /// <summary>
        /// The QuoteHashCodeTypeVersion value comes from the inner call and is returned unchanged
        /// once the scope is disposed.
        /// </summary>
        public override QuoteHashCodeTypeVersion GetQuoteHashCodeTypeVersion(Guid quoteID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "GetQuoteHashCodeTypeVersion"))
            {
                return m_oRemoteDataAccessSQL.GetQuoteHashCodeTypeVersion(quoteID);
            }
        }

        /// <summary>
        /// clientList is the caller's ClientsList reference, and the result object comes straight
        /// from the inner call.
        /// </summary>
        public override UserToTwoStepCompanyList GetUsersToTwoStepCompanies(Guid userId, ClientsList clientList)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "GetUsersToTwoStepCompanies"))
            {
                return m_oRemoteDataAccessSQL.GetUsersToTwoStepCompanies(userId, clientList);
            }
        }

        /// <summary>
        /// In C#, the default for an optional parameter is taken from the compile-time type used at
        /// the call site. Callers going through the base type get its default, not the one declared
        /// here. clientId is then passed explicitly, so the inner method's own default never
        /// applies, and a null Guid? reaches it as null.
        /// </summary>
        public override UserToTwoStepCompanyList GetTwoStepCompaniesForUser(Guid userId, Guid? clientId = null)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "GetTwoStepCompaniesForUser"))
            {
                return m_oRemoteDataAccessSQL.GetTwoStepCompaniesForUser(userId, clientId);
            }
        }

        /// <summary>
        /// forceDefault and clientId are forwarded together with userId, and the Guid result is
        /// returned as the inner call produced it.
        /// </summary>
        public override Guid GetDefaultTwoStepCompanyID(Guid userId, bool forceDefault, Guid clientId)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "GetDefaultTwoStepCompanyID"))
            {
                return m_oRemoteDataAccessSQL.GetDefaultTwoStepCompanyID(userId, forceDefault, clientId);
            }
        }

        /// <summary>
        /// setDefault is a bool passed after the two Guids. Swapping userId and twoStepCompanyId
        /// would compile, so their order must stay aligned.
        /// </summary>
        public override bool SaveUserTwoStepCompany(Guid userId, Guid twoStepCompanyId, bool setDefault)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                     m_oRemoteDataAccessSQL.ConnectionString, "SaveUserTwoStepCompany"))
            {
                return m_oRemoteDataAccessSQL.SaveUserTwoStepCompany(userId, twoStepCompanyId, setDefault);
            }
        }

        /// <summary>
        /// Both arguments and the bool answer pass through unchanged; how uniqueness is determined
        /// is left to the inner call.
        /// </summary>
        public override bool UserIntegrationIdIsUnique(Guid userId, string userIntegrationId)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                m_oRemoteDataAccessSQL.ConnectionString, "UserIntegrationIdIsUnique"))
            {
                return m_oRemoteDataAccessSQL.UserIntegrationIdIsUnique(userId, userIntegrationId);
            }
        }

        /// <summary>
        /// Mirrors the integration-ID check, but for an email string. No case folding or trimming
        /// is applied before forwarding.
        /// </summary>
        public override bool UserEmailAddressIsUnique(Guid userId, string userEmail)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                m_oRemoteDataAccessSQL.ConnectionString, "UserEmailAddressIsUnique"))
            {
                return m_oRemoteDataAccessSQL.UserEmailAddressIsUnique(userId, userEmail);
            }
        }

        /// <summary>
        /// Like the other two-step company calls, this one takes userId first and the company ID
        /// second, and returns the inner call's bool.
        /// </summary>
        public override bool RemoveTwoStepCompanyForUser(Guid userId, Guid twoStepCompanyId)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID,
                m_oRemoteDataAccessSQL.ConnectionString, "RemoveTwoStepCompanyForUser"))
            {
                return m_oRemoteDataAccessSQL.RemoveTwoStepCompanyForUser(userId, twoStepCompanyId);
            }
        }
    }
}
