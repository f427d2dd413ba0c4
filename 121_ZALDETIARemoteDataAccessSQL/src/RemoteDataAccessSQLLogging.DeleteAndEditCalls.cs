using System;
using System.Collections.Generic;
using System.Data;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// This is the SQL Logging class
    /// </summary>
    internal partial class RemoteDataAccessSQLLogging : ARemoteDataAccessSQL
    {
        #region Public Methods

        /// <summary>
        /// Saves a QuoteVerificationHold record for the passed in quote.
        /// </summary>
        /// <param name="QuoteID">ID of the quote to save</param>
        /// <param name="userID">user ID of the selected user</param>
        /// <param name="PendAction">What action should occur once the quote is released from the verification hold</param>
        public override void CreateQuoteVerificationHold(Guid QuoteID, Guid userID, ZALDETIA.CommonLibrary.Quotation.QuoteVerificationPendingActions PendAction)
        {
            // Each method follows the same shape: a LogMethod is opened with the wrapped object's
            // MachineID, UserID and ConnectionString plus the method's own name, and the call is
            // made inside the using block so the LogMethod is disposed when the call returns or
            // throws.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "CreateQuoteVerificationHold"))
            {
                // PendAction is forwarded unchanged to the wrapped call together with the quote ID
                // and the user ID.
                m_oRemoteDataAccessSQL.CreateQuoteVerificationHold(QuoteID, userID, PendAction);
            }
        }
        /// <summary>
        /// Returns whether the dealer passed in has not been asked the “Was 
        /// I on callback with the dealer?” question and therefore a message should be presented.
        /// </summary>
        /// <param name="DealerCallBackQuestionFrequency">Number 
        /// of days before it is appropriate to ask the question again.</param>
        public override bool DealerCallBackNeedsQuestion(int DealerVendorID, int DealerCallBackQuestionFrequency)
        {
            // DealerCallBackQuestionFrequency is a number of days and is passed through without
            // any range check in this method.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DealerCallBackNeedsQuestion"))
            {
                // The result is returned from inside the using block, so the value is computed
                // first and the LogMethod is disposed before control reaches the caller.
                return m_oRemoteDataAccessSQL.DealerCallBackNeedsQuestion(DealerVendorID, DealerCallBackQuestionFrequency);
            }
        }
        /// <summary>
        /// Saves the user’s response to “Were you on callback with the dealer?” 
        /// to the supplied question.
        /// </summary>
        public override void DealerCallBackSaveResponse(int DealerVendorID, bool Response)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DealerCallBackSaveResponse"))
            {
                m_oRemoteDataAccessSQL.DealerCallBackSaveResponse(DealerVendorID, Response);
            }
        }
        /// <summary>
        /// Marks all active messages of the day for the current connection as read and deactivated
        /// </summary>
        /// <returns>true, indicating that the messages have been deleted</returns>
        public override bool DeleteAllMessages()
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteAllMessages"))
            {
                // The returned flag is passed back unchanged from the wrapped call.
                return m_oRemoteDataAccessSQL.DeleteAllMessages();
            }
        }
        /// <summary>
        /// Deletes the passed in Appointment.
        /// </summary>
        public override void DeleteAppointment(string AppointmentID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteAppointment"))
            {
                // The string ID is forwarded as given; a null or empty value is not checked in
                // this method.
                m_oRemoteDataAccessSQL.DeleteAppointment(AppointmentID);
            }
        }
        /// <summary>
        /// Deletes the Attribute Sign Off Disclaimer Record
        /// </summary>
        public override void DeleteAttributeSignOffDisclaimer()
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteAttributeSignOffDisclaimer"))
            {
                m_oRemoteDataAccessSQL.DeleteAttributeSignOffDisclaimer();
            }
        }
        /// <summary>
        /// Deletes the passed in Rule record
        /// </summary>
        /// <param name="RuleID">Rule identified</param>
        /// <param name="UserNam">User name</param>
        public override void DeleteBrandVersionFilterRule(int RuleID, string UserNam)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteBrandVersionFilterRule"))
            {
                // The user name is forwarded unchanged with the rule ID.
                m_oRemoteDataAccessSQL.DeleteBrandVersionFilterRule(RuleID, UserNam);
            }
        }
        /// <summary>
        /// Deletes a Business Segment by businessSegmentID
        /// </summary>
        public override void DeleteBusinessSegment(int businessSegmentID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteBusinessSegment"))
            {
                m_oRemoteDataAccessSQL.DeleteBusinessSegment(businessSegmentID);
            }
        }
        /// <summary>
        /// removes the centerpoint view based on iD passed.
        /// </summary>
        public override void DeleteCenterpointview(int id)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteCenterpointview"))
            {
                m_oRemoteDataAccessSQL.DeleteCenterpointview(id);
            }
        }
        /// <summary>
        /// Deletes the Centralized Product Filter rule
        /// </summary>
        /// <param name="RuleID">Rule identifier</param>
        public override void DeleteCentralizedProductFilterRule(int RuleID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteCentralizedProductFilterRule"))
            {
                m_oRemoteDataAccessSQL.DeleteCentralizedProductFilterRule(RuleID);
            }
        }
        /// <summary>
        /// Deletes the Client Disclaimer
        /// </summary>
        public override void DeleteClientDisclaimer(int id)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteClientDisclaimer"))
            {
                m_oRemoteDataAccessSQL.DeleteClientDisclaimer(id);
            }
        }
        /// <summary>
        /// Delete an existing ClientDiscount record
        /// </summary>
        /// <param name="ClientID">ID of the selected Client</param>
        /// <param name="DiscountID">ID of the ClientDiscount record to delete</param>
        public override void DeleteClientDiscount(Guid ClientID, Guid DiscountID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteClientDiscount"))
            {
                // ClientID and DiscountID are forwarded in the order declared here.
                m_oRemoteDataAccessSQL.DeleteClientDiscount(ClientID, DiscountID);
            }
        }
        /// <summary>
        /// Delete an existing discount codes record
        /// </summary>
        /// <param name="ClientID">ID of the selected client</param>
        /// <param name="eDiscountType">Context</param>
        public override void DeleteClientDiscountCodes(Guid ClientID, DiscountCodesContext eDiscountType)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteClientDiscountCodes"))
            {
                // The DiscountCodesContext value is forwarded unchanged.
                m_oRemoteDataAccessSQL.DeleteClientDiscountCodes(ClientID, eDiscountType);
            }
        }
        /// <summary>
        /// Deletes the client grouping from a custom group
        /// </summary>
        public override void DeleteClientGroupingToCustomGroup(Guid ParentID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteClientGroupingToCustomGroup"))
            {
                m_oRemoteDataAccessSQL.DeleteClientGroupingToCustomGroup(ParentID);
            }
        }
        /// <summary>
        /// Deletes a client note
        /// </summary>
        public override void DeleteClientNote(Guid ID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteClientNote"))
            {
                m_oRemoteDataAccessSQL.DeleteClientNote(ID);
            }
        }
        /// <summary>
        /// Delete an existing client notes record
        /// </summary>
        /// <param name="ClientID">ID of the selected client</param>
        public override void DeleteClientNotes(Guid ClientID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteClientNotes"))
            {
                m_oRemoteDataAccessSQL.DeleteClientNotes(ClientID);
            }
        }
        /// <summary>
        /// Deletes the client preferences
        /// </summary>
        public override void DeleteClientPreferences(Guid ClientID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteClientPreferences"))
            {
                m_oRemoteDataAccessSQL.DeleteClientPreferences(ClientID);
            }
        }
        /// <summary>
        /// Delete an existing ClientShipAddrDiscount record
        /// </summary>
        /// <param name="DiscountID">ID of the ClientShipAddrDiscount to delete</param>
        /// <param name="ShipID">ID of the corresponding client shipping address</param>
        public override void DeleteClientShipAddrDiscount(Guid ShipID, Guid DiscountID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteClientShipAddrDiscount"))
            {
                // The arguments are forwarded in the same order as declared here, ShipID first and
                // DiscountID second.
                m_oRemoteDataAccessSQL.DeleteClientShipAddrDiscount(ShipID, DiscountID);
            }
        }
        /// <summary>
        /// Delete existing ClientShipAddrDiscount records for a specific shipping address
        /// </summary>
        /// <param name="ShipID">ID of the corresponding client shipping address</param>
        public override void DeleteClientShipAddrDiscounts(Guid ShipID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteClientShipAddrDiscounts"))
            {
                m_oRemoteDataAccessSQL.DeleteClientShipAddrDiscounts(ShipID);
            }
        }
        /// <summary>
        /// Deletes the Client shipping address
        /// </summary>
        public override void DeleteClientShipping(Guid ID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteClientShipping"))
            {
                m_oRemoteDataAccessSQL.DeleteClientShipping(ID);
            }
        }
        /// <summary>
        /// Delete an existing ClientTaxCode record
        /// </summary>
        /// <param name="ID">ClientTaxCodeID</param>
        public override void DeleteClientTaxCode(int ID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteClientTaxCode"))
            {
                m_oRemoteDataAccessSQL.DeleteClientTaxCode(ID);
            }
        }
        /// <summary>
        /// Deletes the Client from a Custom Group
        /// </summary>
        public override void DeleteClientToCustomGroup(Guid GroupID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteClientToCustomGroup"))
            {
                m_oRemoteDataAccessSQL.DeleteClientToCustomGroup(GroupID);
            }
        }
        /// <summary>
        /// Deletes a contact
        /// </summary>
        public override void DeleteContact(Guid contactID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteContact"))
            {
                m_oRemoteDataAccessSQL.DeleteContact(contactID);
            }
        }
        /// <summary>
        /// Delete a Credit Memo from a quote.
        /// </summary>
        /// <param name="ID">ID of the Credit Memo to delete</param>
        public override void DeleteCreditMemo(Guid ID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteCreditMemo"))
            {
                m_oRemoteDataAccessSQL.DeleteCreditMemo(ID);
            }
        }
        /// <summary>
        /// Deletes a CreditMemoType, can only delete if not in use.
        /// </summary>
        /// <param name="CreditMemoTypeID">ID of the CreditMemoType to delete</param>
        /// <returns>True if the CreditMemoType is not in use, false otherwise</returns>
        public override bool DeleteCreditMemoType(Guid CreditMemoTypeID)
        {
            // The wrapped call returns false when the CreditMemoType is still in use; that result
            // is passed back unchanged.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteCreditMemoType"))
            {
                return m_oRemoteDataAccessSQL.DeleteCreditMemoType(CreditMemoTypeID);
            }
        }
        /// <summary>
        /// Deletes a Custom Client Group
        /// </summary>
        public override void DeleteCustomClientGroup(Guid GroupID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteCustomClientGroup"))
            {
                m_oRemoteDataAccessSQL.DeleteCustomClientGroup(GroupID);
            }
        }
        /// <summary>
        /// Delete an existing customer record
        /// </summary>
        /// <param name="itemToDelete">customer ID</param>
        public override void DeleteCustomerPriceItem(int itemToDelete)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteCustomerPriceItem"))
            {
                m_oRemoteDataAccessSQL.DeleteCustomerPriceItem(itemToDelete);
            }
        }
        /// <summary>
        /// Deletes the discount code
        /// </summary>
        /// <param name="ID">The id.</param>
        public override void DeleteDiscountCode(Guid ID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteDiscountCode"))
            {
                m_oRemoteDataAccessSQL.DeleteDiscountCode(ID);
            }
        }
        /// <summary>
        /// Deletes records in a table identified by rows 
        /// that has an empty string in any of the translation columns.
        /// </summary>
        public override void DeleteEmptyRows(string Table, List<string> TranslationColumns)
        {
            // Table and TranslationColumns are passed through as given; an empty or null column
            // list is not checked in this method.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteEmptyRows"))
            {
                m_oRemoteDataAccessSQL.DeleteEmptyRows(Table, TranslationColumns);
            }
        }
        /// <summary>
        /// Deletes the Exclusion Date
        /// </summary>
        public override void DeleteExclusionDate(int ID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteExclusionDate"))
            {
                m_oRemoteDataAccessSQL.DeleteExclusionDate(ID);
            }
        }
        /// <summary>
        /// Deletes the passed in Favorite
        /// </summary>
        /// <param name="favoriteID">Favorited identified</param>
        /// <param name="userID">User identified</param>
        /// <returns>returns bool</returns>
        public override bool DeleteFavorite(int favoriteID, Guid userID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteFavorite"))
            {
                // The user ID is passed along with the favorite ID, and the wrapped call's result
                // is returned as given.
                return m_oRemoteDataAccessSQL.DeleteFavorite(favoriteID, userID);
            }
        }
        /// <summary>
        /// Deletes from WorkflowGroupToWorkflowStatus
        /// </summary>
        /// <param name="StatusID">The StatusID</param>
        public override void DeleteFromWorkflowGroupToWorkflowStatuses(int StatusID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteFromWorkflowGroupToWorkflowStatuses"))
            {
                m_oRemoteDataAccessSQL.DeleteFromWorkflowGroupToWorkflowStatuses(StatusID);
            }
        }
        /// <summary>
        /// Deletes a client grouping
        /// </summary>
        public override void DeleteGroup(Guid groupID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteGroup"))
            {
                m_oRemoteDataAccessSQL.DeleteGroup(groupID);
            }
        }
        /// <summary>
        /// Delete an existing InstallationCharge record
        /// </summary>
        /// <param name="deletedCharges">List containing the IDs of the InstallationCharges to be deleted</param>
        public override void DeleteInstallationCharges(InstallationChargeList deletedCharges)
        {
            // The whole InstallationChargeList is handed to the wrapped object in one call, so the
            // log shows a single entry however many charges are in the list.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteInstallationCharges"))
            {
                m_oRemoteDataAccessSQL.DeleteInstallationCharges(deletedCharges);
            }
        }
        /// <summary>
        /// Deletes an Installer.
        /// </summary>
        public override void DeleteInstaller(Guid InstallerID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteInstaller"))
            {
                m_oRemoteDataAccessSQL.DeleteInstaller(InstallerID);
            }
        }
        /// <summary>
        /// Deletes the LineItemMaster.
        /// </summary>
        /// <param name="oIMid">The line item ID.</param>
        public override bool DeleteLineItemMaster(Guid oIMid, Guid QuoteID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteLineItemMaster"))
            {
                // QuoteID is passed along with the line item ID, and the wrapped call's result is
                // returned as given.
                return m_oRemoteDataAccessSQL.DeleteLineItemMaster(oIMid, QuoteID);
            }
        }
        /// <summary>
        /// Deletes a list of LineItemMasters record from the database.
        /// </summary>
        /// <param name="LineItemMasterIDs">LineItemMasters ID</param>
        public override void DeleteLineItemMasters(List<Guid> LineItemMasterIDs)
        {
            // The whole list of IDs is handed over in one call and logged once; an empty list is
            // not checked in this method.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteLineItemMasters"))
            {
                m_oRemoteDataAccessSQL.DeleteLineItemMasters(LineItemMasterIDs);
            }
        }
        /// <summary>
        /// Marks the passed in message is read and deactivated
        /// </summary>
        /// <param name="MessageID">Message ID</param>
        /// <returns>true, indicating the message was deleted</returns>
        public override bool DeleteMessage(Guid MessageID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteMessage"))
            {
                // The returned flag is passed back unchanged from the wrapped call.
                return m_oRemoteDataAccessSQL.DeleteMessage(MessageID);
            }
        }
        /// <summary>
        /// Marks the specified message of the day to read and deactivated
        /// </summary>
        /// <param name="MessageID">ID of the message</param>
        public override void DeleteMessageOfTheDay(Guid MessageID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteMessageOfTheDay"))
            {
                m_oRemoteDataAccessSQL.DeleteMessageOfTheDay(MessageID);
            }
        }
        /// <summary>
        /// Deletes the passed in OrderType.
        /// </summary>
        public override void DeleteOrderType(int orderTypeID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteOrderType"))
            {
                m_oRemoteDataAccessSQL.DeleteOrderType(orderTypeID);
            }
        }
        /// <summary>
        /// Deletes a PayTerm record
        /// </summary>
        /// <param name="ID">The payterm identifier.</param>
        public override void DeletePayTerm(Guid ID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeletePayTerm"))
            {
                m_oRemoteDataAccessSQL.DeletePayTerm(ID);
            }
        }
        /// <summary>
        /// Deletes the passed in PKTest (Item presents for times)
        /// </summary>
        /// <param name="ID">Test ID</param>
        public override void DeletePKTest(int ID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeletePKTest"))
            {
                m_oRemoteDataAccessSQL.DeletePKTest(ID);
            }
        }
        /// <summary>
        /// Deletes the passed in PKTestGroup (Presents group)
        /// </summary>
        /// <param name="ID">TestGroup ID</param>
        public override void DeletePKTestGroup(int ID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeletePKTestGroup"))
            {
                m_oRemoteDataAccessSQL.DeletePKTestGroup(ID);
            }
        }
        /// <summary>
        /// Deletes a PKTestTemplate from the Templates table.
        /// </summary>
        /// <param name="template">Template to delete.</param>
        public override void DeletePKTestTemplate(PKTestTemplate template)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeletePKTestTemplate"))
            {
                // The template object is forwarded as given; a null is not checked in this method.
                m_oRemoteDataAccessSQL.DeletePKTestTemplate(template);
            }
        }
        /// <summary>
        /// Deletes a Pricing profile, can only delete if not in use.
        /// </summary>
        /// <param name="ProfileID">ID of the Pricing profile to delete</param>
        /// <returns>True if the Pricing profile is not in use, false otherwise</returns>
        public override bool DeletePricingProfile(int ProfileID)
        {
            // The wrapped call returns false when the pricing profile is still in use; that result
            // is passed back unchanged.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeletePricingProfile"))
            {
                return m_oRemoteDataAccessSQL.DeletePricingProfile(ProfileID);
            }
        }
        /// <summary>
        /// Deletes the passed in ProductType
        /// </summary>
        public override void DeleteProductType(int ProductTypeID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteProductType"))
            {
                m_oRemoteDataAccessSQL.DeleteProductType(ProductTypeID);
            }
        }
        /// <summary>
        /// Returns wether the Promotion passed in was deleted (or not)
        /// </summary>        
        /// <param name="PromotionID">The PromotionID to delete</param>
        /// <returns>Status of delete</returns>
        public override bool DeletePromotion(int PromotionID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeletePromotion"))
            {
                // The wrapped call's result is returned as the status of the delete.
                return m_oRemoteDataAccessSQL.DeletePromotion(PromotionID);
            }
        }
        /// <summary>
        /// Deletes a quote
        /// </summary>
        /// <param name="QuoteID">QuoteID</param>
        public override bool DeleteQuote(Guid QuoteID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteQuote"))
            {
                // The wrapped call's result is returned unchanged.
                return m_oRemoteDataAccessSQL.DeleteQuote(QuoteID);
            }
        }
        /// <summary>
        /// Deletes the quote header expandable field.
        /// </summary>
        /// <param name="ID">The ID.</param>
        public override void DeleteQuoteHeaderExpandableField(int ID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteQuoteHeaderExpandableField"))
            {
                m_oRemoteDataAccessSQL.DeleteQuoteHeaderExpandableField(ID);
            }
        }
        /// <summary>
        /// Deletes the QuoteVerificationHold record for the passed in quote
        /// </summary>
        /// <param name="QuoteID">ID of the quote to delete the hold for</param>
        public override void DeleteQuoteVerificationHold(Guid QuoteID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteQuoteVerificationHold"))
            {
                m_oRemoteDataAccessSQL.DeleteQuoteVerificationHold(QuoteID);
            }
        }
        /// <summary>
        /// Deletes a quotewarranty line item
        /// </summary>
        public override void DeleteQuoteWarrantyInfoLineItem(int ID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteQuoteWarrantyInfoLineItem"))
            {
                m_oRemoteDataAccessSQL.DeleteQuoteWarrantyInfoLineItem(ID);
            }
        }
        /// <summary>
        /// Deletes a QuoteWF data
        /// </summary>
        /// <param name="quoteID">QuoteID</param>
        /// <returns>true, indicating that the workflow has been deleted</returns>
        public override bool DeleteQuoteWFInfo(Guid quoteID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteQuoteWFInfo"))
            {
                // The returned flag is passed back unchanged from the wrapped call.
                return m_oRemoteDataAccessSQL.DeleteQuoteWFInfo(quoteID);
            }
        }
        /// <summary>
        /// Deletes a resourcegroup record
        /// </summary>
        /// <param name="oGroup">The group</param>
        public override void DeleteResourceGroup(ResourceSchedulingClassLibrary.ResourceGroup oGroup)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteResourceGroup"))
            {
                // The ResourceGroup object is forwarded as given; a null is not checked in this
                // method.
                m_oRemoteDataAccessSQL.DeleteResourceGroup(oGroup);
            }
        }
        /// <summary>
        /// Deletes a Salesperson
        /// </summary>
        public override void DeleteSalesPerson(Guid ID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteSalesPerson"))
            {
                m_oRemoteDataAccessSQL.DeleteSalesPerson(ID);
            }
        }
        /// <summary>
        /// Deletes the sales territory
        /// </summary>
        /// <param name="salesTerritoryID">The sales territory ID.</param>
        public override void DeleteSalesTerritory(int salesTerritoryID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteSalesTerritory"))
            {
                m_oRemoteDataAccessSQL.DeleteSalesTerritory(salesTerritoryID);
            }
        }
        /// <summary>
        /// Delete the passed in Security setting
        /// </summary>
        /// <param name="settingsToDelete">settings name to delete</param>
        public override void DeleteSecuritySettings(string settingsToDelete)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteSecuritySettings"))
            {
                // The setting name is forwarded as given; a null or empty name is not checked in
                // this method.
                m_oRemoteDataAccessSQL.DeleteSecuritySettings(settingsToDelete);
            }
        }
        /// <summary>
        /// Update an existing Security Setting record
        /// </summary>
        /// <param name="settingName">name of the setting to update</param>
        public override void UpdateSecuritySettings(string settingName, string newName = null, string newShortDescription = null, string newLongDescription = null)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "UpdateSecuritySettings"))
            {
                // A null newName is passed on as settingName, so the wrapped call always receives
                // a name and a null here keeps the existing one; the two description arguments are
                // passed through as given, null included.
                m_oRemoteDataAccessSQL.UpdateSecuritySettings(settingName, newName ?? settingName, newShortDescription, newLongDescription);
            }
        }
        /// <summary>
        /// Deletes as shipping branch.
        /// </summary>
        public override void DeleteShippingBranch(Guid ID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteShippingBranch"))
            {
                m_oRemoteDataAccessSQL.DeleteShippingBranch(ID);
            }
        }
        /// <summary>
        /// Deletes the ShippingMethod.
        /// </summary>
        public override void DeleteShippingMethod(Guid ID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteShippingMethod"))
            {
                m_oRemoteDataAccessSQL.DeleteShippingMethod(ID);
            }
        }
        /// <summary>
        /// Deletes the shipping zone with the given ID through the wrapped object, under a log
        /// entry named "DeleteShippingZone".
        /// </summary>
        public override void DeleteShippingZone(Guid ID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteShippingZone"))
            {
                m_oRemoteDataAccessSQL.DeleteShippingZone(ID);
            }
        }
        /// <summary>
        /// Marks the task as deleted
        /// </summary>
        /// <param name="taskID">ID of the task to be marked deleted</param>
        public override bool DeleteTask(int taskID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteTask"))
            {
                // The wrapped call's result is returned unchanged.
                return m_oRemoteDataAccessSQL.DeleteTask(taskID);
            }
        }
        /// <summary>
        /// Deletes the TouchTime
        /// </summary>
        public override void DeleteTouchTime(TouchTimesContext eContext, int ID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteTouchTime"))
            {
                // The context value and the ID are forwarded in the order declared here.
                m_oRemoteDataAccessSQL.DeleteTouchTime(eContext, ID);
            }
        }
        /// <summary>
        /// Delete an existing TouchTimePrice record
        /// </summary>
        /// <param name="CrewSize">The number for crew*(1 x 2)</param>
        /// <param name="RateType">1-6</param>
        public override void DeleteTouchTimePricing(int? CrewSize, int? RateType, int licenseID)
        {
            // CrewSize and RateType are nullable and are passed through as given, nulls included;
            // licenseID is always required.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteTouchTimePricing"))
            {
                m_oRemoteDataAccessSQL.DeleteTouchTimePricing(CrewSize, RateType, licenseID);
            }
        }
        /// <summary>
        /// Delete existing records in the TouchTimeRelationships table
        /// </summary>
        public override void DeleteTouchTimeRelationships(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteTouchTimeRelationships"))
            {
                // The four IDs are forwarded in the order declared here.
                m_oRemoteDataAccessSQL.DeleteTouchTimeRelationships(ComponentID, ServiceID, ProblemID, TouchTimeID);
            }
        }
        /// <summary>
        /// Deletes the passed in warranty (for a product)
        /// </summary>
        public override void DeleteWarranty(int WarrantyID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteWarranty"))
            {
                m_oRemoteDataAccessSQL.DeleteWarranty(WarrantyID);
            }
        }
        /// <summary>
        /// Deletes the passed in warranty length (months)
        /// </summary>
        public override void DeleteWarrantyLength(int WarrantyLengthID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteWarrantyLength"))
            {
                m_oRemoteDataAccessSQL.DeleteWarrantyLength(WarrantyLengthID);
            }
        }
        /// <summary>
        /// Deletes the workflow.
        /// </summary>
        /// <param name="iWorkflowID">I the workflow ID.</param>
        public override bool DeleteWorkflow(int iWorkflowID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteWorkflow"))
            {
                // The wrapped call's result is returned unchanged.
                return m_oRemoteDataAccessSQL.DeleteWorkflow(iWorkflowID);
            }
        }
        /// <summary>
        /// Deletes the workflow group.
        /// </summary>
        public override bool DeleteWorkflowGroup(int groupID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DeleteWorkflowGroup"))
            {
                // The wrapped call's result is returned unchanged.
                return m_oRemoteDataAccessSQL.DeleteWorkflowGroup(groupID);
            }
        }
        /// <summary>
        /// Destroys or otherwise disposes of the instance.
        /// </summary>
        public override void Dispose()
        {
            // The LogMethod is built from properties of m_oRemoteDataAccessSQL before that object
            // is disposed, and the log scope closes only after the Dispose call inside it has
            // returned.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "Dispose"))
            {
                // Dispose is forwarded inside the using block, so the LogMethod is disposed after
                // the wrapped object has been disposed.
                m_oRemoteDataAccessSQL.Dispose();
            }
        }
        /// <summary>
        /// Returns boolean to determine whether the group exists
        /// </summary>
        public override bool DoesClientGroupingNameExist(string ClientName, string GroupType, Guid EditedGroupID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DoesClientGroupingNameExist"))
            {
                // EditedGroupID is passed through with the name and group type, and the wrapped
                // call's result is returned unchanged.
                return m_oRemoteDataAccessSQL.DoesClientGroupingNameExist(ClientName, GroupType, EditedGroupID);
            }
        }
        /// <summary>
        /// Determines whether [does client require retention] [the specified g client ID].
        /// </summary>
        /// <param name="gClientID">The g client ID.</param>
        public override bool DoesClientRequireRetention(Guid gClientID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DoesClientRequireRetention"))
            {
                return m_oRemoteDataAccessSQL.DoesClientRequireRetention(gClientID);
            }
        }
        /// <summary>
        /// Determines whether [does order type require retention] [the specified i order type ID].
        /// </summary>
        /// <param name="iOrderTypeID">I order type ID.</param>
        public override bool DoesOrderTypeRequireRetention(int iOrderTypeID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DoesOrderTypeRequireRetention"))
            {
                return m_oRemoteDataAccessSQL.DoesOrderTypeRequireRetention(iOrderTypeID);
            }
        }
        /// <summary>
        /// Returns true if the user's Territory matches the Client's Territory.
        /// </summary>
        /// <param name="QuoteID">The current quote</param>
        /// <param name="UserName">The logged in user</param>
        /// <param name="ColumnNameInClientsTable">Columnname of the Territory in the Clients table</param>
        /// <param name="ColumnNameInUsersTable">Columnname of the Territory in the Users table</param>
        /// <returns>true/false</returns>
        public override bool DoesUserTerritoryMatchQuoteTerritory(Guid QuoteID, string UserName, string ColumnNameInClientsTable, string ColumnNameInUsersTable)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DoesUserTerritoryMatchQuoteTerritory"))
            {
                // The two column names are passed through as given, and whatever is done with them
                // happens in the wrapped call.
                return m_oRemoteDataAccessSQL.DoesUserTerritoryMatchQuoteTerritory(QuoteID, UserName, ColumnNameInClientsTable, ColumnNameInUsersTable);
            }
        }
        /// <summary>
        /// Passes the group ID, integration ID and out list straight through, returning the wrapped
        /// object's result under a log entry named "DuplicateGroupIntegrationID".
        /// </summary>
        public override bool DuplicateGroupIntegrationID(Guid groupID, string integrationID, out List<string> duplicateGroupNames)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DuplicateGroupIntegrationID"))
            {
                // The out list is assigned by the wrapped call; when that call throws, the using
                // block still disposes the LogMethod before the exception leaves this method.
                return m_oRemoteDataAccessSQL.DuplicateGroupIntegrationID(groupID, integrationID, out duplicateGroupNames);
            }
        }
        /// <summary>
        /// Updates the Quote
        /// </summary>
        /// <param name="oQD">REQUIRED: QuoteID, ClientID, QuotationStatusCode</param>
        /// <returns>True/False</returns>
        public override bool EditQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD)
        {
            // All four EditQuote overloads log under the same name "EditQuote", so the log entry
            // does not show which overload was called.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "EditQuote"))
            {
                return m_oRemoteDataAccessSQL.EditQuote(oQD);
            }
        }
        /// <summary>
        /// Updates the quote header 
        /// </summary>
        /// <param name="oQD">The quoteheader being edited</param>
        /// <param name="DeleteMissingLines">Indicates whether to delete any lines in the DB that aren't in the passed in quote</param>
        public override bool EditQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, bool DeleteMissingLines)
        {
            // DeleteMissingLines is passed through unchanged; when it is true, lines stored for
            // the quote but absent from oQD are to be removed by the wrapped call.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "EditQuote"))
            {
                return m_oRemoteDataAccessSQL.EditQuote(oQD, DeleteMissingLines);
            }
        }
        /// <summary>
        /// Updates the Quote
        /// </summary>
        /// <param name="oQD">REQUIRED: QuoteID, ClientID, QuotationStatusCode</param>
        /// <param name="quoteHistoryID">Guid.EMPTY if not quote does not have QuoteHistory</param>
        /// <returns>True/False</returns>
        public override bool EditQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, out Guid quoteHistoryID)
        {
            // quoteHistoryID is assigned by the wrapped call and returned to the caller as given;
            // Guid.Empty stands for a quote with no QuoteHistory.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "EditQuote"))
            {
                return m_oRemoteDataAccessSQL.EditQuote(oQD, out quoteHistoryID);
            }
        }
        /// <summary>
        /// Updates the quote header 
        /// </summary>
        /// <param name="oQD">The quoteheader being edited</param>
        /// <param name="DeleteMissingLines">Indicates whether to delete any lines in the DB that aren't in the passed in quote</param>
        /// <param name="quoteHistoryID">Guid.EMPTY if not quote does not have QuoteHistory</param>
        public override bool EditQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, bool DeleteMissingLines, out Guid quoteHistoryID)
        {
            // Combines both options: missing lines may be deleted and the quote history ID is
            // returned through the out parameter.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "EditQuote"))
            {
                return m_oRemoteDataAccessSQL.EditQuote(oQD, DeleteMissingLines, out quoteHistoryID);
            }
        }
        /// <summary>
        /// Determine whether a fax has been previously sent for the QuoteID.
        /// </summary>
        /// <param name="QuoteID">The QuoteID of the quote for which to check faxes previously sent.</param>
        /// <returns>True if the quote specified by QuoteID has had one or more faxes sent for it.
        /// Otherwise, return false.</returns>
        public override bool FaxSentForQuote(Guid QuoteID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "FaxSentForQuote"))
            {
                // Returns the wrapped call's answer on whether one or more faxes were sent for the
                // quote.
                return m_oRemoteDataAccessSQL.FaxSentForQuote(QuoteID);
            }
        }
        #endregion
    }
}
