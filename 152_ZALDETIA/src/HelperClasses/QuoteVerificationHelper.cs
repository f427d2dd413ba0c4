using System;
using System.Collections.Generic;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using ZALDETIA.User;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary;
using System.Linq;

namespace ZALDETIA.HelperClasses
{
    #region Classes

    public class QuoteVerificationHelper
    {
        #region Public Delegates

        public delegate bool VerificationQuoteDelegate(ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote);
        public delegate bool VerificationQuoteClose(bool ForceClose);

        #endregion

        #region Private Fields

        private VerificationQuoteDelegate m_delCertifyQuote;
        private VerificationQuoteDelegate m_delEngineerQuote;
        private VerificationQuoteDelegate m_delOrderQuote;
        private VerificationQuoteDelegate m_delImportQuote;
        private VerificationQuoteDelegate m_delLaunchQuote;
        private VerificationQuoteClose m_delCloseQuote;
        private VerificationQuoteDelegate m_delSaveQuote;
        private VerificationQuoteDelegate m_delIsQuoteOpen;

        private ARemoteDataAccessSQL m_oRDASql;                                         // For direct access to the remote database                            
        private clsApplicationConfiguration m_oAppConfig;
        private clsApplicationObject m_oAppObj;
        private QuoteVerificationMode m_eMode;
        private AProgrammingPoints m_oProgammingPoints;
        #endregion

        #region Client Constructor

        public QuoteVerificationHelper(VerificationQuoteDelegate OnCertifyQuoteDel, VerificationQuoteDelegate OnEngineerQuoteDel, VerificationQuoteDelegate OnOrderQuoteDel, ARemoteDataAccessSQL RDASQL, clsApplicationObject AppObj, AProgrammingPoints ProgPts, VerificationQuoteDelegate ImportQuote, VerificationQuoteDelegate LaunchQuote, VerificationQuoteClose CloseQuote, VerificationQuoteDelegate SaveQuote, VerificationQuoteDelegate IsQuoteOpen)
        {
            m_eMode = QuoteVerificationMode.ClientApplication;
            m_delCertifyQuote = OnCertifyQuoteDel;
            m_delEngineerQuote = OnEngineerQuoteDel;
            m_delOrderQuote = OnOrderQuoteDel;
            m_delImportQuote = ImportQuote;
            m_delLaunchQuote = LaunchQuote;
            m_delCloseQuote = CloseQuote;
            m_delSaveQuote = SaveQuote;
            m_delIsQuoteOpen = IsQuoteOpen;

            m_oRDASql = RDASQL;
            m_oAppObj = AppObj;
            m_oAppConfig = m_oAppObj.AppConfig;
            m_oProgammingPoints = ProgPts;
        }

        #endregion

        #region Server Constructor

        public QuoteVerificationHelper(string CenterpointDBConnection, clsApplicationConfiguration AppConfig)
        {
            m_eMode = QuoteVerificationMode.Server;
            m_oAppConfig = AppConfig;

            // Make the DataAccessClass that we will need for the server
            m_oRDASql = new RemoteDataAccessSQL.RemoteDataAccessSQL();
            m_oRDASql.Initialize(CenterpointDBConnection, AppConfig, null);
        }

        #endregion

        #region Public Methods

        public bool LaunchQuote(clsQuotation quote)
        {
            return m_delLaunchQuote(quote);
        }

        public bool ImportQuote(clsQuotation quote)
        {
            return m_delImportQuote(quote);
        }

        public bool CloseQuote(bool ForceClose)
        {
            return m_delCloseQuote(ForceClose);
        }

        public bool SaveQuote(clsQuotation quote)
        {
            return m_delSaveQuote(quote);
        }

        public bool IsQuoteOpen(clsQuotation quote)
        {
            return m_delIsQuoteOpen(quote);
        }

        public void ObtainWorkflowStatuses(ref WorkflowStatusList wslFilter, ref WorkflowStatusList wslGrid)
        {
            WorkflowGrpList WorkflowGrps = new WorkflowGrpList();
            WorkflowStatusList ListOfWfStatus = new WorkflowStatusList();
            // Holds every StatusID already placed in the filter list, so a status shared by two
            // groups is added only once, from the first group that is listed.
            List<int> alWfStatusIDs = new List<int>();          // Keeps track of workflow statusIDs in case 2 groups containe the same status
            int HighestWFGroupStatusOrder = 0;

            // Both lists are passed by ref and emptied first, so anything the caller put in them
            // beforehand is discarded.
            wslFilter.Clear();
            wslGrid.Clear();

            // Manufacturer users read groups and statuses through the SQL data access, and others
            // through the remote data access. This needs the client constructor, because m_oAppObj
            // is never set by the server constructor.
            if (m_oAppObj.User.Manufacturer)
            {
                WorkflowGrps = m_oAppObj.RemoteDataAccessSQL.LoadWorkflowGroup();
                ListOfWfStatus = m_oAppObj.RemoteDataAccessSQL.LoadWorkflowStatus(-1);
            }
            else
            {
                m_oAppObj.RemoteDataAccess.FillWorkflowGroups(ref WorkflowGrps);
                m_oAppObj.RemoteDataAccess.FillWorkflowStatuses(ref ListOfWfStatus);
            }

            foreach (WorkflowGrp item in WorkflowGrps)
            {
                // remove the statusIDs where a user is not part of the group
                if (!m_oAppObj.User.ValidateSecurity(item.GroupSecurity))
                    continue;

                // check if the workflow statuses is null then we don't
                // want to add or account for it
                if (item.GroupStatuses == null) 
                    continue;

                foreach (WorkflowStatus WFstatus in item.GroupStatuses)
                {
                    // only allow new entries
                    if (alWfStatusIDs.Contains(WFstatus.StatusID)) 
                        continue;

                    alWfStatusIDs.Add(WFstatus.StatusID);
                    // The filter list is built in group order here and only sorted by
                    // ReorderWorkflowStatuses at the end.
                    wslFilter.Add(WFstatus);

                    // everytime we add a new status, keep track of the highest order
                    if (WFstatus.StatusOrder > HighestWFGroupStatusOrder)
                        HighestWFGroupStatusOrder = WFstatus.StatusOrder; 
                }
            }

            // we want to check all statuses and allow only the highest order plus
            // any workflow statuses that have a status type that is not 2 in query 
            // in the grid
            foreach (WorkflowStatus status in ListOfWfStatus)
            {
                // only allow status'es that have a status order that is 1 more 
                // than their highest status order
                if (status.StatusOrder > HighestWFGroupStatusOrder + 1) 
                    continue;
                
                // allow statuses where the order is not one more than the highest
                // order or 
                // statuses where the FilterStatusType is not 'Workflow Status Order' 
                // (a.k.a does not follow a workflow group -- a.k.a NOT in a group)
                if (status.StatusOrder == HighestWFGroupStatusOrder + 1 && 
                    status.StatusType == (int)WorkflowStatusType.Workflow) 
                    continue;

                wslGrid.Add(status);
            }

            // ReorderWorkflowStatuses to be in order based on the status order.
            ReorderWorkflowStatuses(ref wslFilter);

        }

        /// <summary>
        /// Rebuilds the list by walking orders 1 to the highest order found. Statuses with order 0
        /// or below are dropped, and only the first status met for each order is kept. For example,
        /// orders [3,1,3,2] give the two statuses with orders 1 and 2, followed by the first of the
        /// two with order 3.
        /// </summary>
        private void ReorderWorkflowStatuses(ref WorkflowStatusList wsl)
        {
            WorkflowStatusList wslReordered = new WorkflowStatusList();

            int iLowest = 1;
            int iHighest = 0;
            foreach (WorkflowStatus status in wsl)
            {
                if (status.StatusOrder > iHighest)
                    iHighest = status.StatusOrder;
            }

            for (int i = iLowest; i <= iHighest; i++)
            {
                bool alreadyAdded = false; 
                foreach (WorkflowStatus item in wsl)
                {
                    // only add the first status that has the status order
                    if (item.StatusOrder == i && !alreadyAdded)
                    {
                        wslReordered.Add(item);
                        alreadyAdded = true;
                    } 
                }
            }
              
            // The caller's reference is replaced with a new list rather than the original list
            // being sorted in place.
            wsl = wslReordered;
        }

        public bool UpdateQuoteWorkflowStatus(Guid QuoteID, int Status, bool isUndo)
        {
            bool bRet = false;

            // On the manufacturer path the SQL call returns nothing, so success is always reported
            // there. On the other path the result comes from the remote update.
            if (m_oAppObj.User.Manufacturer)
            {
                //This asserts Workflow statuses are accurate
                m_oAppObj.RemoteDataAccessSQL.UpdateQuoteWorkflowStatus(QuoteID, Status, true, isUndo);
                bRet = true;
            }
            else
            {
                if (m_oAppObj.RemoteDataAccess.UpdateQuoteWorkflowStatus(QuoteID, Status, true, isUndo))
                    bRet = true;
            }

            return bRet;
        }

        /// <summary>
        /// Complete Verification -- overall description: this is a complex method because the "conditions" of the quote 
        /// determine which subsequnent methods need to be hit. This method checks the lines to determine if they can be
        /// completed and comepletes them then either checks if they all complete for what PendingAction will need to 
        /// happen after and accomadate that,
        /// or it will mark the quote as partial, then open a verification hold report if we can
        /// </summary>
        public CompleteVerificationStatus CompleteVerification(QuoteVerificationPendingActions PendAction, clsQuotation Quote, clsUser User, Func<clsApplicationObject, clsQuotation, List<clsLineItemMaster>, List<clsLineItemMaster>, bool, bool> DisplayVerificationReport, bool ReadOnly)
        {
            // This stays Failed on every path that does not set it. That covers ReadOnly runs
            // where all lines complete, server-mode runs where all lines complete, and a rejected
            // report.
            CompleteVerificationStatus Retval = CompleteVerificationStatus.Failed;

            // Save off the current values of the status and the modified user ID
            Guid OldQuoteVerificationStatusModifiedUserID = Quote.QuoteVerificationStatusModifiedUserID;
            QuoteVerificationStatuses OldQuoteVerificationStatus = Quote.QuoteVerificationStatus;

            // Save off a list of all the line items we complete
            List<clsLineItemMaster> alLimsCompleted = new List<clsLineItemMaster>();

            // Have a list of all the line items we don't complete with a reason why
            List<clsLineItemMaster> alLimsNotCompleted = new List<clsLineItemMaster>();

            // We're going to save off the original values of all the line items we complete incase we hit a snag
            // and have to roll everything back
            List<LineStatusWrapper> alLimsCompletedWrapper = new List<LineStatusWrapper>();

            // Did we complete all the line items?
            bool bLimsCompleted = true;

            // Get all brands allowable to complete
            List<int> alBrands = m_oAppObj.DataAccess.GetBrandsAllowed(m_oAppObj.AppConfig.BrandFilter, m_oAppObj.User.UserID, Quote.ClientID, true);

            // SetLineItemMasterComplete changes each eligible line in memory straight away.
            // Nothing reaches the database here, so the later branches decide whether to persist
            // the change or restore it.
            foreach (clsLineItemMaster lim in Quote)
            {
                // The old values must be captured before the call below overwrites them on the
                // line.
                Guid OldPriceLineStatusModifiedUserID = lim.QuoteVerificationStatusModifiedUserID;
                QuoteVerificationStatuses OldPriceLineStatus = lim.QuoteVerificationStatus;

                // If this price line needs to be completed, complete it or mark it as a non completed
                switch (SetLineItemMasterComplete(lim, alBrands))
                {
                    case LineCompletedStatus.Yes:
                        
                        // Save off the original values of all the line items we complete incase
                        // we hit a snag and have to roll everything back
                        alLimsCompletedWrapper.Add(new LineStatusWrapper(lim, OldPriceLineStatus, OldPriceLineStatusModifiedUserID));
                        alLimsCompleted.Add(lim);

                        break;
                    case LineCompletedStatus.Failed:
                        alLimsNotCompleted.Add(lim);
                        bLimsCompleted = false;
                        break;
                    case LineCompletedStatus.AlreadyCompleted:
                    // Lines that were already completed count toward bLimsCompleted, so a quote
                    // whose lines were all completed earlier takes the all-completed path.
                    default:
                        break;
                }

            }

            if (bLimsCompleted)
            {
                // First we check if the "status" changed, if it didn't, then open the verification hold report so the user 
                // can view the results and click done
                bool bActionCompleted = true;
                // When no report callback is given, the action is treated as accepted without
                // showing anything.
                if (DisplayVerificationReport != null && !DisplayVerificationReport(m_oAppObj, Quote, alLimsCompleted, alLimsNotCompleted, ReadOnly))
                    bActionCompleted = false;

                // if the status changed or we're not in readonly, mark it as complete for when it is completed
                if (bActionCompleted && !ReadOnly)
                {
                    // All the line items for this quote were successfully completed
                    Quote.QuoteVerificationStatus = QuoteVerificationStatuses.Complete;
                    Quote.QuoteVerificationCompletedUserID = User.UserID;
                    Quote.QuoteVerificationStatusModifiedUserID = User.UserID;

                    // In server mode the quote is only changed in memory here. No action delegate
                    // runs and nothing is written below.
                    if (m_eMode == QuoteVerificationMode.ClientApplication)
                    {
                        bool bSuccess = false;
                        // A PendAction other than Certify, Engineer or Ordered leaves bSuccess
                        // false, which takes the rollback path. The matching delegate must have
                        // been supplied to the client constructor, because it is called without a
                        // null check.
                        switch (PendAction)
                        {
                            case QuoteVerificationPendingActions.CertifyQuote:
                                bSuccess = m_delCertifyQuote(Quote);
                                break;
                            case QuoteVerificationPendingActions.EngineerQuote:
                                bSuccess = m_delEngineerQuote(Quote);
                                break;
                            case QuoteVerificationPendingActions.OrderQuote:
                                bSuccess = m_delOrderQuote(Quote);
                                break;
                        }

                        if (bSuccess)
                        {
                            Retval = CompleteVerificationStatus.AllLinesCompleted;

                            // if the quote was completed then we want to post the noficiation so the user gets sent an email to say it completed
                            foreach (LineStatusWrapper oLIM in alLimsCompletedWrapper)
                            {
                                // Assumes that every completed line item master has at least one
                                // line item, because element 0 is read without a check.
                                m_oRDASql.AddLineItemMasterVerificationHoldHistory(Quote.QuotationID, ((clsLineItem)oLIM.oLIM.LineItems[0]).LineItemID, m_oAppObj.User.UserID, oLIM.oLIM.NumberForDisplay, ((clsLineItem)oLIM.oLIM.LineItems[0]).Number);
                            }

                            // Updates the verification hold to completed, posts a noficiation and sends out the verification hold completed report
                            // if we're not pending an order if the user turned them on
                            m_oRDASql.CompleteQuoteVerificationHold(Quote.QuotationID, User.UserID);    
                            if (m_oAppConfig.NotifyUserOnVerificationHoldCompletion)
                            {
                                // Send out the completion message
                                m_oRDASql.PostQuoteVerificationCompleteMessage(Quote);
                            }

                            // No completion report is sent when the pending action is an order,
                            // even if the setting is on.
                            if (PendAction != QuoteVerificationPendingActions.OrderQuote && m_oAppConfig.SendReportOnVerificationHoldCompletion)
                            {
                                // Then send the email
                                QuoteVerificationReportInfo VerificationReportInfo = new QuoteVerificationReportInfo(m_oAppObj, Quote, m_oAppConfig.QuoteVerificationHoldCompletionReport);
                                m_oProgammingPoints.SendQuoteVerificationReport(VerificationReportInfo);
                            }

                        }
                        else
                        {
                            Retval = CompleteVerificationStatus.Failed;

                            // The database values of each changed line are restored from its
                            // wrapper, and the completed user is cleared to Guid.Empty. The
                            // in-memory line objects and the quote object keep their Completed
                            // values.
                            foreach (LineStatusWrapper oLIM in alLimsCompletedWrapper)
                            {
                                // Reset the status of the line items back to what they were before we set them to compoleted
                                m_oRDASql.SetLineItemMasterVerificationStatusFields(oLIM.oLIM.LineItemMasterID, oLIM.QuoteVerificationStatus, oLIM.QuoteVerificationStatusModifiedUserID, Guid.Empty);
                            }

                            // Reset the original status of the quote
                            m_oRDASql.SetQuoteVerificationStatusFields(Quote.QuotationID, OldQuoteVerificationStatus, OldQuoteVerificationStatusModifiedUserID, Guid.Empty);
                            // Posts the restored quote fields together with the latest server
                            // update time, so other clients pick up the reverted status.
                            m_oRDASql.PostUpdateQuoteVerificationFieldsMssage(Quote.QuotationID, Quote.QuoteNumber, OldQuoteVerificationStatusModifiedUserID, Guid.Empty, OldQuoteVerificationStatus, m_oRDASql.GetLastUpdateTime(Quote.QuotationID));
                        }
                    }
                }
            }
            else
            {
                // In the partial path the quote status itself is never set to Completed. Only the
                // lines that could be completed are saved.
                Retval = CompleteVerificationStatus.Partial;

                if (DisplayVerificationReport != null)
                {
                    // If the user cancels the report, nothing is written and the result becomes
                    // Failed. The lines still hold their completed values in memory.
                    if (DisplayVerificationReport(m_oAppObj, Quote, alLimsCompleted, alLimsNotCompleted, ReadOnly))
                    {
                        // Once the user clicks Done, then we can finally save off all the changes because they don't have a chance to
                        // cancel anymore. This will save off all the users who have changed the status of any price lines
                        if (!ReadOnly)
                        {
                            foreach (LineStatusWrapper oLIM in alLimsCompletedWrapper)
                            {
                                // This writes the new in-memory values of the line, not the saved
                                // originals. The partial path commits the completed lines instead
                                // of rolling them back.
                                m_oRDASql.SetLineItemMasterVerificationStatusFields(oLIM.oLIM.LineItemMasterID, oLIM.oLIM.QuoteVerificationStatus, oLIM.oLIM.QuoteVerificationStatusModifiedUserID, oLIM.oLIM.QuoteVerificationCompletedUserID);
                                m_oRDASql.AddLineItemMasterVerificationHoldHistory(Quote.QuotationID, ((clsLineItem)oLIM.oLIM.LineItems[0]).LineItemID, m_oAppObj.User.UserID, oLIM.oLIM.NumberForDisplay, ((clsLineItem)oLIM.oLIM.LineItems[0]).Number);
                            }
                        }
                    }
                    else
                    {
                        Retval = CompleteVerificationStatus.Failed;
                    }
                }
                else
                {
                    // With no report callback there is nothing to cancel, so the completed lines
                    // are saved straight away unless ReadOnly is set.
                    if (!ReadOnly)
                    {
                        // Once the user clicks Done, then we can finally save off all the changes because they don't have a chance to
                        // cancel anymore. This will save off all the users who have changed the status of any price lines
                        foreach (LineStatusWrapper oLIM in alLimsCompletedWrapper)
                        {
                            m_oRDASql.SetLineItemMasterVerificationStatusFields(oLIM.oLIM.LineItemMasterID, oLIM.oLIM.QuoteVerificationStatus, oLIM.oLIM.QuoteVerificationStatusModifiedUserID, oLIM.oLIM.QuoteVerificationCompletedUserID);
                            m_oRDASql.AddLineItemMasterVerificationHoldHistory(Quote.QuotationID, ((clsLineItem)oLIM.oLIM.LineItems[0]).LineItemID, m_oAppObj.User.UserID, oLIM.oLIM.NumberForDisplay, ((clsLineItem)oLIM.oLIM.LineItems[0]).Number);
                        }
                    }
                }

            }


            return Retval;
        }

        public bool OrderQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote)
        {
            // Short-circuit order matters: in server mode, or without an order delegate, this
            // returns false without invoking anything.
            return m_eMode == QuoteVerificationMode.ClientApplication && m_delOrderQuote != null && m_delOrderQuote(Quote);
        }

        // Assumes that the wnwl that this method is in has checks to see if the server is currently open,
        // if they're an internal or external user and if they're the creator of the validation hold so 
        // this method will not check any of those things
        public bool QuoteVerificationRequiredForInternalExternalUser(clsQuotation Quote, QuoteStatus PendingStatus, bool Internal)
        {
            // The order of these tests decides the result. A completed quote never needs
            // verification, and server mode always returns false. Otherwise the internal or
            // external setting must be on before the per-action setting is even read.
            if (Quote.QuoteVerificationStatus == QuoteVerificationStatuses.Complete || 
                m_eMode == QuoteVerificationMode.Server || 
                Internal && !m_oAppConfig.RequireQuoteVerificationForInternalUsers ||
                !Internal && !m_oAppConfig.RequireQuoteVerificationForExternalUsers)
            {
                return false;
            }

            switch (PendingStatus)
            {
                case QuoteStatus.Certified:
                    return m_oAppConfig.RequireQuoteVerificationForQuoteCertify;

                case QuoteStatus.Submitted:
                    return m_oAppConfig.RequireQuoteVerificationForQuoteEngineer;

                case QuoteStatus.Ordered:
                    return m_oAppConfig.RequireQuoteVerificationForQuoteOrder;

                // Statuses other than Certified, Submitted and Ordered never require verification.
                default:
                    return false;
            }

        }

        /// <summary>
        /// Decides verification from database flags for ActionUserID rather than from the signed-in
        /// user, so it can also be used by the server constructor, which has no application object.
        /// </summary>
        public bool QuoteVerificationRequired(clsQuotation Quote, Guid ActionUserID, QuoteStatus PendingStatus)
        {
            bool bQuoteVerificationRequired = false;
            bool bRequireQuoteVerificationForCurrentMode = false;

            // If the quote is completed for verification, then just return the quote as not needing to be verified
            // This way all the line intems don't have to switch states
            if (Quote.QuoteVerificationStatus == QuoteVerificationStatuses.Complete)
            {
                return false;
            }

            // Now check the application config to see if verification is required at all
            switch (PendingStatus)
            {
                case QuoteStatus.Certified:
                    bRequireQuoteVerificationForCurrentMode = m_oAppConfig.RequireQuoteVerificationForQuoteCertify;
                    break;

                case QuoteStatus.Submitted:
                    bRequireQuoteVerificationForCurrentMode = m_oAppConfig.RequireQuoteVerificationForQuoteEngineer;
                    break;

                case QuoteStatus.Ordered:
                    bRequireQuoteVerificationForCurrentMode = m_oAppConfig.RequireQuoteVerificationForQuoteOrder;
                    break;
            }

            if (bRequireQuoteVerificationForCurrentMode)
            {
                // The manufacturer flag of the acting user selects between the internal rules and
                // the external rules.
                if (m_oRDASql.GetUserManufacturerFlag(ActionUserID))
                {
                    // If the system requires this internal user to verify the quote, and
                    // this internal user either owns the quote, or the system allows
                    // internal users to create verification holds for external quotes
                    if (m_oAppConfig.RequireQuoteVerificationForInternalUsers && (m_oAppConfig.AllowVerificationCreationByInternalUsersForExternalQuotes || m_oRDASql.GetUserManufacturerFlag(Quote.PIT.gUserID)))
                    {
                        // But we now check to see if they're allowed to bypass the quote verification
                        if (Quote.ForceQuoteVerification)
                        {
                            bQuoteVerificationRequired = true;
                        }
                        else
                        {
                            // The shared data access object reads the security of its own UserID.
                            // It is switched to the acting user just for this call and then
                            // switched back, so later calls still run as the original user.
                            Guid gOldUserID = m_oRDASql.UserID;
                            m_oRDASql.UserID = ActionUserID;
                            string sUserSecurity = m_oRDASql.GetUserSecurity();
                            m_oRDASql.UserID = gOldUserID;

                            // In client mode this is always true, so the bypass right is honoured
                            // only on the server.
                            if (!UserSecurityParser.ValidateSecurity(sUserSecurity, "DoesNotNeedToVerifyQuotes") || m_eMode == QuoteVerificationMode.ClientApplication)
                            {
                                bQuoteVerificationRequired = true;
                            }
                        }
                    }
                }
                else
                {
                    // And if the system is set to verify external quotes
                    if (m_oAppConfig.RequireQuoteVerificationForExternalUsers)
                    {
                        // And we require all of them or if the client needs to verify quotes, and
                        //if the client's setting can't bypass the verification
                        if (m_oAppConfig.RequireQuoteVerificationForAllClients || m_oRDASql.IsQuoteVerificationRequiredForClient(Quote.ClientID))
                        {
                            // But we now check to see if they're allowed to bypass the quote verification
                            if (Quote.ForceQuoteVerification)
                            {
                                bQuoteVerificationRequired = true;
                            }
                            else
                            {
                                Guid gOldUserID = m_oRDASql.UserID;
                                m_oRDASql.UserID = ActionUserID;
                                string sUserSecurity = m_oRDASql.GetUserSecurity();
                                m_oRDASql.UserID = gOldUserID;

                                if (!UserSecurityParser.ValidateSecurity(sUserSecurity, "DoesNotNeedToVerifyQuotes") || m_eMode == QuoteVerificationMode.ClientApplication)
                                {
                                    bQuoteVerificationRequired = true;
                                }
                            }
                        }
                    }
                }
            }

            return bQuoteVerificationRequired;
        }

        public bool CreateQuoteVerificationHold(Guid QuoteID, QuoteStatus PendingStatus, Guid UserID)
        {
            QuoteVerificationPendingActions ePendingAction;

            // Only Certified, Submitted and Ordered map to a pending action. For any other status,
            // false is returned and no hold is created.
            switch (PendingStatus)
            {
                case QuoteStatus.Certified:
                    ePendingAction = QuoteVerificationPendingActions.CertifyQuote;
                    break;
                case QuoteStatus.Submitted:
                    ePendingAction = QuoteVerificationPendingActions.EngineerQuote;
                    break;
                case QuoteStatus.Ordered:
                    ePendingAction = QuoteVerificationPendingActions.OrderQuote;
                    break;
                default:
                    return false;
            }

            m_oRDASql.CreateQuoteVerificationHold(QuoteID, UserID, ePendingAction);

            return true;
        }

        public void PostPendingVerificationMessage(Guid QuoteID, string QuoteNumber, DateTime LastServerUpdate)
        {
            Guid gUserID;

            // The server has no signed-in user, so the message is posted with Guid.Empty as the
            // user.
            if (m_eMode == QuoteVerificationMode.Server)
            {
                gUserID = Guid.Empty;
            }
            else
            {
                gUserID = m_oAppObj.User.UserID;
            }

            m_oRDASql.PostQuotePendingVerificationMessage(QuoteID, QuoteNumber, LastServerUpdate, gUserID);
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Marks one line completed in memory, stamping the current user as both the completed user
        /// and the modifying user. A null brand list or a line with BrandID 0 is not
        /// brand-restricted. Otherwise the line's brand must be in the allowed list, or the result
        /// is Failed.
        /// </summary>
        private LineCompletedStatus SetLineItemMasterComplete(clsLineItemMaster oLIM, List<int> alBrands)
        {
            LineCompletedStatus Retval = LineCompletedStatus.Failed;
            if (oLIM.QuoteVerificationStatus != QuoteVerificationStatuses.Complete)
            {
                if (alBrands == null || oLIM.BrandID == 0 || alBrands.Contains(oLIM.BrandID))
                {
                    oLIM.QuoteVerificationStatus = QuoteVerificationStatuses.Complete;
                    oLIM.QuoteVerificationCompletedUserID = m_oAppObj.User.UserID;
                    oLIM.QuoteVerificationStatusModifiedUserID = m_oAppObj.User.UserID;
                    Retval = LineCompletedStatus.Yes;
                }
                else
                {
                    Retval = LineCompletedStatus.Failed;
                }
            }
            else
            {
                Retval = LineCompletedStatus.AlreadyCompleted;
            }

            return Retval;
        }

        #endregion

        #region Public Enums

        public enum CompleteVerificationStatus
        {
            AllLinesCompleted,
            Partial,
            Failed
        };

        #endregion

        #region Private Enums

        /// <summary>
        /// Client mode is set by the delegate constructor and server mode by the connection-string
        /// constructor. Several methods branch on it, because only client mode has m_oAppObj and
        /// the delegates.
        /// </summary>
        private enum QuoteVerificationMode
        {
            ClientApplication,
            Server
        }

        private enum LineCompletedStatus
        {
            Yes,
            AlreadyCompleted,
            Failed
        };

        #endregion

        #region Private Classes

        /// <summary>
        /// Holds a line together with its status and modifying user from before completion, so they
        /// can be written back if the pending action fails.
        /// </summary>
        private class LineStatusWrapper
        {
            #region Private Fields

            public clsLineItemMaster oLIM;
            public QuoteVerificationStatuses QuoteVerificationStatus;
            public Guid QuoteVerificationStatusModifiedUserID;

            #endregion

            #region Constructor

            public LineStatusWrapper(clsLineItemMaster l, QuoteVerificationStatuses s, Guid u)
            {
                oLIM = l;
                QuoteVerificationStatus = s;
                QuoteVerificationStatusModifiedUserID = u;
            }

            #endregion
        }


        #endregion
    }

    #endregion
}
