using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.RemoteDataAccessSQL;
using System.Windows.Forms;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.User;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;

namespace WeltaRia
{
    /// <summary>
    /// Class used to centralize the operations for verifying a quote
    /// Called assemblies to be used in the form to compile this assembly:
    /// ApplicationObject.dll
    /// RemoteDataAccessSQL.dll
    /// LocalDataAccess.dll
    /// ApplicationHelperClasses.dll
    /// UserInterface.dll
    /// Common.dll
    /// ApplicationConfiguration.dll
    /// </summary>
    public class QuoteVerificationHelper
    {
        private enum QuoteVerificationMode
        {
            ClientApplication,
            Server
        };

        public enum CompleteVerificationStatus
        {
            AllLinesCompleted,
            Partial,
            Failed
        };

        private enum LineCompletedStatus
        {
            Yes,
            AlreadyCompleted,
            Failed
        };

        public delegate bool VerificationQuoteDelegate(clsQuotation Quote);
        public delegate bool VerificationQuoteClose(bool ForceClose);

        private VerificationQuoteDelegate m_delCertifyQuote;
        private VerificationQuoteDelegate m_delEngineerQuote;
        private VerificationQuoteDelegate m_delOrderQuote;
        private VerificationQuoteDelegate m_delImportQuote;
        private VerificationQuoteDelegate m_delLaunchQuote;
        private VerificationQuoteClose m_delCloseQuote;
        private VerificationQuoteDelegate m_delUpdateProjectTree;
        private VerificationQuoteDelegate m_delSaveQuote;
        private VerificationQuoteDelegate m_delIsQuoteOpen;
        private ARemoteDataAccessSQL m_oRDASql;
        private clsApplicationConfiguration m_oAppConfig;
        private clsApplicationObject m_oAppObj;
        private QuoteVerificationMode m_eMode;
        private AProgrammingPoints m_oProgammingPoints;

        /// <summary>
        /// Constructor to be used by the client. This constructor uses all the delegates
        /// </summary>
        /// <param name="OnCertifyQuoteDel"></param>
        /// <param name="OnEngineerQuoteDel"></param>
        /// <param name="OnOrderQuoteDel"></param>
        /// <param name="RDASQL"></param>
        /// <param name="AppObj"></param>
        /// <param name="ProgPts"></param>
        /// <param name="ImportQuote"></param>
        /// <param name="LaunchQuote"></param>
        /// <param name="CloseQuote"></param>
        /// <param name="UpdateProjTree"></param>
        /// <param name="SaveQuote"></param>
        /// <param name="IsQuoteOpen"></param>
        public QuoteVerificationHelper(VerificationQuoteDelegate OnCertifyQuoteDel,
                                       VerificationQuoteDelegate OnEngineerQuoteDel,
                                       VerificationQuoteDelegate OnOrderQuoteDel,
									   ARemoteDataAccessSQL RDASQL,
									   clsApplicationObject AppObj,
									   AProgrammingPoints ProgPts,
                                       VerificationQuoteDelegate ImportQuote,
									   VerificationQuoteDelegate LaunchQuote,
                                       VerificationQuoteClose CloseQuote,
									   VerificationQuoteDelegate UpdateProjTree,
                                       VerificationQuoteDelegate SaveQuote,
                                       VerificationQuoteDelegate IsQuoteOpen)
        {
            m_eMode = QuoteVerificationMode.ClientApplication;

            m_delCertifyQuote = OnCertifyQuoteDel;
            m_delEngineerQuote = OnEngineerQuoteDel;
            m_delOrderQuote = OnOrderQuoteDel;
            m_delImportQuote = ImportQuote;
			m_delLaunchQuote = LaunchQuote;
            m_delCloseQuote = CloseQuote;
			m_delUpdateProjectTree = UpdateProjTree; 
            m_delSaveQuote = SaveQuote;
            m_delIsQuoteOpen = IsQuoteOpen;
            m_oRDASql = RDASQL;
            m_oAppObj = AppObj;
            // The configuration is taken from the application object, so AppObj must not be null
            // in client mode.
            m_oAppConfig = m_oAppObj.AppConfig;
            m_oProgammingPoints = ProgPts;
        }

        /// <summary>
        /// Constructor to be used by the server
        /// </summary>
        /// <param name="CenterpointDBConnection"></param>
        /// <param name="AppConfig"></param>
        public QuoteVerificationHelper(string CenterpointDBConnection, clsApplicationConfiguration AppConfig)
        {
            // Server mode leaves the delegates, the application object and the programming points
            // null, so only members that do not use them can be called.
            m_eMode = QuoteVerificationMode.Server;
            m_oAppConfig = AppConfig;
            m_oRDASql = new RemoteDataAccessSQL.RemoteDataAccessSQL();
            m_oRDASql.Initialize(CenterpointDBConnection, null);
        }

        public bool LaunchQuote(clsQuotation quote)
        {
            bool bResult = false;
            // The delegates are called without a null check, so these wrappers need the client
            // constructor with a delegate supplied.
            bResult = m_delLaunchQuote(quote);
            return bResult;
        }

        public bool ImportQuote(clsQuotation quote)
        {
            bool bResult = false;
            bResult = m_delImportQuote(quote);
            return bResult;
        }

        public bool CloseQuote(bool ForceClose)
        {
            bool bResult = false;
            bResult = m_delCloseQuote(ForceClose);
            return bResult;
        }

        public bool UpdateProjectTree(clsQuotation quote)
        {
            bool bResult = false;
            bResult = m_delUpdateProjectTree(quote);
            return bResult;
        }

        public bool SaveQuote(clsQuotation quote)
        {
            bool bResult = false;
            bResult = m_delSaveQuote(quote);
            return bResult;
        }

        public bool IsQuoteOpen(clsQuotation quote)
        {
            bool bResult = false;
            bResult = m_delIsQuoteOpen(quote);
            return bResult;
        }

        /// <summary>
        /// Call this method to refresh a list of statuses to put at a filter grid and a status combo box to update
        /// </summary>
        /// <param name="wslFilter"></param>
        /// <param name="wslGrid"></param>
        public void ObtainWorkflowStatuses(ref WorkflowStatusList wslFilter, ref WorkflowStatusList wslGrid)
        {
            WorkflowGrpList wlGList = new WorkflowGrpList();
            WorkflowStatusList wlList = new WorkflowStatusList();
            List<int> alStatusIDs = new List<int>();
            int iMaxOrder = 0;

            wslFilter.Clear();
            wslGrid.Clear();

            // if m_oAppObj is null it will throw exceptions. This method is only called in client side
            // so we can rely on m_oAppObj.User
            if (m_oAppObj.User.Manufacturer)
            {
                m_oAppObj.RemoteDataAccessSQL.LoadWorkflowGroup(wlGList);
                m_oAppObj.RemoteDataAccessSQL.LoadWorkflowStatus(wlList, -1);

            }
            else
            {
                m_oAppObj.RemoteDataAccess.FillWorkflowGroups(ref wlGList);
                m_oAppObj.RemoteDataAccess.FillWorkflowStatuses(ref wlList);
            }

            /// First of all, we will build the combo box Status That will include all the possible statuses for the grid
            foreach (WorkflowGrp WG in wlGList)
            {
                // Filter statuses come only from groups the user's security allows, each status ID
                // once; iMaxOrder is the highest order among them.
                if (m_oAppObj.User.ValidateSecurity(WG.GroupSecurity) && WG.GroupStatuses != null)
                {
                    foreach (WorkflowStatus WS in WG.GroupStatuses)
                    {
                        if (!alStatusIDs.Contains(WS.StatusID))
                        {
                            alStatusIDs.Add(WS.StatusID);
                            wslFilter.Add(WS);
                            if (WS.StatusOrder > iMaxOrder)
                            {
                                iMaxOrder = WS.StatusOrder;
                            }
                        }
                    }
                }
            }

            /// We will include the custom status that are in progress, which order are the ones that
            /// are less than iMaxOrder + 1
            foreach (WorkflowStatus WS in wlList)
            {
                // The grid gets every status up to iMaxOrder plus the next order after it, except
                // a cancelled status at that next order. Example: with iMaxOrder 3, orders 1 to 3
                // are all taken and order 4 only if not cancelled.
                if (WS.StatusOrder <= iMaxOrder + 1)
                {
                    if ((WS.StatusOrder == iMaxOrder + 1 && WS.StatusType != WorkflowStatus.ValidationForOrder.Canceled)
                         || (WS.StatusOrder <= iMaxOrder))
                    {
                        wslGrid.Add(WS);
                    }
                }
            }
            // Only the filter list is reordered; the grid list keeps the load order.
            ReorderWorkflowStatuses(ref wslFilter);
        }

        /// <summary>
        /// Call this method if you want to reorder a workflow status list by order
        /// </summary>
        /// <param name="wsl"></param>
        private void ReorderWorkflowStatuses(ref WorkflowStatusList wsl)
        {
            int iMinValue = 1;
            int iMaxValue = 0;
            WorkflowStatusList wlList = new WorkflowStatusList();

            // Rebuilds the list keeping the first status for each order from 1 to the highest
            // order; statuses with order 0 or below and later duplicates of an order are dropped.
            // Example: orders 2, 1, 2 give a list of two statuses, 1 then the first 2.
            foreach (WorkflowStatus WS in wsl)
            {
                if (WS.StatusOrder > iMaxValue)
                {
                    iMaxValue = WS.StatusOrder;
                }
            }

            for (int i = iMinValue; i <= iMaxValue; i++)
            {
                bool bFound = false;

                foreach (WorkflowStatus WS in wsl)
                {
                    if (WS.StatusOrder == i && bFound == false)
                    {
                        wlList.Add(WS);
                        bFound = true;
                    }
                }
            }
            // The ref parameter is pointed at the new list, so the caller's variable sees the
            // result while the old list object is left as it was.
            wsl = wlList;
        }

        /// <summary>
        /// Used to obtain the next status in Order of a given StatusID
        /// </summary>
        /// <param name="StatusID"></param>
        /// <returns></returns>
        public WorkflowStatus GetNextStatusInOrder(int StatusID)
        {

            WorkflowStatusList wlList = new WorkflowStatusList();
            bool bFoundID = false;

            if (m_oAppObj.User.Manufacturer)
            {
                m_oAppObj.RemoteDataAccessSQL.LoadWorkflowStatus(wlList, -1);
            }
            else
            {
                m_oAppObj.RemoteDataAccess.FillWorkflowStatuses(ref wlList);
            }

            // The next status is the one after the match in load order, not by StatusOrder; if the
            // ID is last or not found, null is returned.
            for (int j = 0; j < wlList.Count; j++)
            {
                var status = wlList[j];
                if (bFoundID)
                {
                    return status;
                }
                if (status.StatusID == StatusID)
                {
                    bFoundID = true;
                }
            }

            return null;
        }

        /// <summary>
        /// Call this method to update the quotes workflow status in the transaction log
        /// </summary>
        /// <param name="QuoteID">The quote ID to be updated</param>
        /// <param name="Status">The new status of the quote</param>
        /// <param name="isUndo">defines if for the update </param>
        /// <returns></returns>
        public bool UpdateQuoteWorkflowStatus(Guid QuoteID, int Status, bool isUndo)
        {
            bool bResult = false;
            if (m_oAppObj.User.Manufacturer)
            {
                // The manufacturer path reports success whenever the call returns without
                // throwing.
                m_oAppObj.RemoteDataAccessSQL.UpdateQuoteWorkflowStatus(QuoteID, Status, true, isUndo);
                bResult = true;
            }
            else
            {
                // if the update fails, the quote will close
                if (m_oAppObj.RemoteDataAccess.UpdateQuoteWorkflowStatus(QuoteID, Status, true, isUndo, false))
                {
                    bResult = true;
                }
            }
            return bResult;
        }

        /// <summary>
        /// This method completes the progress on verification
        /// </summary>
        /// <param name="PendAction">What the end user was processing</param>
        /// <param name="Quote">The associated quote</param>
        /// <param name="User">The user completing the verification</param>
        /// <param name="DisplayVerificationScreen">Displays the verification progress screen</param>
        /// <param name="ReadOnly">Is it a verification report run on demand</param>
        /// <returns>A CompleteVerificationStatus result representing the action success status</returns>
        public CompleteVerificationStatus CompleteVerification(QuoteVerificationPendingActions PendAction, clsQuotation Quote, clsUser User, bool DisplayVerificationScreen, bool ReadOnly)
        {
            CompleteVerificationStatus bResult = CompleteVerificationStatus.Failed;
            // The quote's and each line's prior status and modifier are captured before
            // SetLineItemMasterComplete mutates them, so a failed certify/engineer/order can write
            // the originals back to the database.
            Guid QuoteVerificationStatusModifiedUserID = Quote.QuoteVerificationStatusModifiedUserID;
            QuoteVerificationStatuses QuoteVerificationStatus = Quote.QuoteVerificationStatus;
            List<clsLineItemMaster> arrLinesWithoutVerification = new List<clsLineItemMaster>();
            List<clsLineItemMaster> arrLinesCompleted = new List<clsLineItemMaster>();

            List<LineStatusWrapper> kStatusWrapperList = new List<LineStatusWrapper>();

            bool bVerifiedAll = true;
            List<int> alBrands = m_oAppObj.DataAccess.GetBrandsAllowed(m_oAppObj.AppConfig.BrandFilter, m_oAppObj.User.UserID, Quote.ClientID, false);
            LineCompletedStatus eLineCompletedStatus;

            foreach (clsLineItemMaster LIM in Quote)
            {
                Guid LineItemQuoteVerificationStatusModifiedUserID = LIM.QuoteVerificationStatusModifiedUserID;
                QuoteVerificationStatuses LineItemQuoteVerificationStatus = LIM.QuoteVerificationStatus;

                // This call changes the line in memory; on Failed the line keeps its status, on
                // AlreadyCompleted it is neither counted as completed nor written again.
                eLineCompletedStatus = SetLineItemMasterComplete(LIM, alBrands);

                if (eLineCompletedStatus == LineCompletedStatus.Failed)
                {
                    arrLinesWithoutVerification.Add(LIM);
                    bVerifiedAll = false;
                }
                else if (eLineCompletedStatus == LineCompletedStatus.Yes)
                {
                    // Only lines newly completed in this pass get a wrapper, so history rows and
                    // rollbacks touch just those lines, never ones that were already completed.
                    kStatusWrapperList.Add(new LineStatusWrapper(LIM, LineItemQuoteVerificationStatus, LineItemQuoteVerificationStatusModifiedUserID));
                    arrLinesCompleted.Add(LIM);
                }
            }

            // An empty quote, or one whose lines were all already completed, still takes this
            // branch because bVerifiedAll starts true and nothing clears it.
            if (bVerifiedAll)
            {
                // We will only verify all
                bool bAllOk = true;
                if (DisplayVerificationScreen)
                {
                    if (DisplayVerificationReport(Quote, arrLinesCompleted, arrLinesWithoutVerification, ReadOnly) == false)
                    {
                        bAllOk = false;
                    }
                }
                // In read only mode the report may be shown but nothing in memory or in the
                // database changes beyond what SetLineItemMasterComplete did to the lines.
                if (bAllOk && ReadOnly == false)
                {
                    Quote.QuoteVerificationStatus = QuoteVerificationStatuses.Completed;
                    Quote.QuoteVerificationCompletedUserID = User.UserID;
                    Quote.QuoteVerificationStatusModifiedUserID = User.UserID;

                    // In server mode the quote and lines are marked completed in memory only;
                    // nothing here is written to the database and the result stays Failed.
                    if (m_eMode == QuoteVerificationMode.ClientApplication)
                    {
                        bool bCertifyQuotesOk = false;
                        // A pending action outside these three leaves bCertifyQuotesOk false, so
                        // it takes the rollback path below.
                        switch (PendAction)
                        {
                            case QuoteVerificationPendingActions.CertifyQuote:
                                bCertifyQuotesOk = m_delCertifyQuote(Quote);
                                break;
                            case QuoteVerificationPendingActions.EngineerQuote:
                                bCertifyQuotesOk = m_delEngineerQuote(Quote);
                                break;
                            case QuoteVerificationPendingActions.OrderQuote:
                                bCertifyQuotesOk = m_delOrderQuote(Quote);
                                break;
                        }

                        if (bCertifyQuotesOk)
                        {
                            bResult = CompleteVerificationStatus.AllLinesCompleted;

                            // History is written only after the pending action succeeded; each
                            // entry uses the first line item of the master, so a master with no
                            // line items would throw here.
                            foreach (LineStatusWrapper LSW in kStatusWrapperList)
                            {
                                m_oRDASql.AddLineItemMasterVerificationHoldHistory(Quote.QuotationID, LSW.oLIM.LineItems[0].LineItemID, m_oAppObj.User.UserID, LSW.oLIM.NumberForDisplay, LSW.oLIM.LineItems[0].Number);
                            }
                            // Complete the quote and get the lines trapped
                            m_oRDASql.CompleteQuoteVerificationHold(Quote.QuotationID, User.UserID);
                            if (m_oAppConfig.NotifyUserOnVerificationHoldCompletion)
                            {
                                m_oRDASql.PostQuoteVerificationCompleteMessage(Quote);
                            }
                            // No report is sent when the pending action was an order, even when
                            // the setting is on.
                            if (PendAction != QuoteVerificationPendingActions.OrderQuote && m_oAppConfig.SendReportOnVerificationHoldCompletion)
                            {
                                QuoteVerificationReportInfo kQuoteVerificationReportInfo = new QuoteVerificationReportInfo(m_oAppObj, Quote, m_oAppConfig.QuoteVerificationHoldCompletionReport);
                                m_oProgammingPoints.SendQuoteVerificationReport(kQuoteVerificationReportInfo);
                            }
                        }
                        else
                        {
                            bResult = CompleteVerificationStatus.Failed;
                            // Rollback restores the status captured before this call and clears
                            // the completed user with Guid.Empty, for each newly completed line
                            // and then for the quote.
                            foreach (LineStatusWrapper LSW in kStatusWrapperList)
                            {
                                m_oRDASql.SetLineItemMasterVerificationStatusFields(LSW.oLIM.LineItemMasterID, LSW.QuoteVerificationStatus, LSW.QuoteVerificationStatusModifiedUserID, Guid.Empty);
                            }

                            m_oRDASql.SetQuoteVerificationStatusFields(Quote.QuotationID, QuoteVerificationStatus, QuoteVerificationStatusModifiedUserID, Guid.Empty);

                            // Other users are told about the restored quote fields, stamped with
                            // the server's last update time for this quote.
                            m_oRDASql.PostUpdateQuoteVerificationFieldsMssage(Quote.QuotationID, Quote.QuoteNumber, QuoteVerificationStatusModifiedUserID, Guid.Empty, QuoteVerificationStatus, m_oRDASql.GetLastUpdateTime(Quote.QuotationID));
                        }
                    }
                }
            }
            else
            {
                // Partial is kept as the result even in read only mode; only a cancelled report
                // turns it into Failed.
                bResult = CompleteVerificationStatus.Partial;

                if (DisplayVerificationScreen)
                {
                    if (DisplayVerificationReport(Quote, arrLinesCompleted, arrLinesWithoutVerification, ReadOnly))
                    {
                        if (ReadOnly == false)
                        {
                            // Only the lines this user's brands allow are persisted as completed,
                            // using the values just set in memory; the quote itself stays on hold.
                            foreach (LineStatusWrapper LSW in kStatusWrapperList)
                            {
                                m_oRDASql.SetLineItemMasterVerificationStatusFields(LSW.oLIM.LineItemMasterID, LSW.oLIM.QuoteVerificationStatus, LSW.oLIM.QuoteVerificationStatusModifiedUserID, LSW.oLIM.QuoteVerificationCompletedUserID);
                                m_oRDASql.AddLineItemMasterVerificationHoldHistory(Quote.QuotationID, LSW.oLIM.LineItems[0].LineItemID, m_oAppObj.User.UserID, LSW.oLIM.NumberForDisplay, LSW.oLIM.LineItems[0].Number);
                            }
                        }
                    }
                    else
                    {
                        bResult = CompleteVerificationStatus.Failed;
                    }
                }
                else
                {
                    // Without the report the partial result is persisted straight away unless the
                    // call is read only.
                    if (ReadOnly == false)
                    {
                        foreach (LineStatusWrapper LSW in kStatusWrapperList)
                        {
                            m_oRDASql.SetLineItemMasterVerificationStatusFields(LSW.oLIM.LineItemMasterID, LSW.oLIM.QuoteVerificationStatus, LSW.oLIM.QuoteVerificationStatusModifiedUserID, LSW.oLIM.QuoteVerificationCompletedUserID);
                            m_oRDASql.AddLineItemMasterVerificationHoldHistory(Quote.QuotationID, LSW.oLIM.LineItems[0].LineItemID, m_oAppObj.User.UserID, LSW.oLIM.NumberForDisplay, LSW.oLIM.LineItems[0].Number);
                        }
                    }
                }
            }
            return bResult;
        }

        /// <summary>
        /// Called to build the verification report screen
        /// As this assembly is to be used in both client and server, the verification report screen must be displayed in the client
        /// </summary>
        /// <param name="Quote">The quote being verified</param>
        /// <param name="alLinesCompleted">The completed lines</param>
        /// <param name="alLinesNotCompleted">The not completed lines</param>
        /// <param name="ReadOnly">The screen runs in read only mode. For example show the quote verification report on demand</param>
        /// <returns>True if the modifications on the lines should be committed, false otherwise</returns>
        public bool DisplayVerificationReport(clsQuotation Quote, List<clsLineItemMaster> alLinesCompleted, List<clsLineItemMaster> alLinesNotCompleted, bool ReadOnly)
        {
            bool bResult = true;
            // With no brand filtering every line is always completable, so the report is skipped
            // and the result counts as accepted.
            if (m_oAppObj.AppConfig.BrandFilter != BrandFilterType.NoFiltering)
            {
                FormVerificationReport fv = new FormVerificationReport(m_oAppObj.AppConfig.ApplicationIconActual, m_oAppObj, Quote, alLinesCompleted, alLinesNotCompleted, ReadOnly);
                // Any result other than OK, including closing the dialog, means the changes must
                // not be committed.
                if (fv.ShowDialog() == DialogResult.OK)
                {
                    bResult = true;
                }
                else
                {
                    bResult = false;
                }
            }
            return bResult;
        }

        /// <summary>
        /// Called when the quote gets certified
        /// </summary>
        /// <param name="Quote">The quote to be certified</param>
        /// <returns>True if the quote is certified</returns>
        public bool CertifyQuote(clsQuotation Quote)
        {
            return (m_eMode == QuoteVerificationMode.ClientApplication && m_delCertifyQuote != null && m_delCertifyQuote(Quote));
        }

        /// <summary>
        /// Called when the quote gets engineered
        /// </summary>
        /// <param name="Quote">The quote to be engineered</param>
        /// <returns>True if the quote is engineered</returns>
        public bool EngineerQuote(clsQuotation Quote)
        {
            return (m_eMode == QuoteVerificationMode.ClientApplication && m_delEngineerQuote != null && m_delEngineerQuote(Quote));
        }

        /// <summary>
        /// Called when the quote gets ordered
        /// </summary>
        /// <param name="Quote">The quote to be ordered</param>
        /// <returns>True if the quote is ordered</returns>
        public bool OrderQuote(clsQuotation Quote)
        {
            return (m_eMode == QuoteVerificationMode.ClientApplication && m_delOrderQuote != null && m_delOrderQuote(Quote));
        }

        /// <summary>
        /// Called to know if the quote requires verification depending on user settings, pending status and if the quote is being
        /// modified by an internal or external user
        /// </summary>
        /// <param name="Quote">The quote</param>
        /// <param name="PendingStatus">The pending status of the quote</param>
        /// <param name="Internal">True if the actor of the action is an internal user (like a rep)</param>
        /// <returns></returns>
        public bool QuoteVerificationRequiredForInternalExternalUser(clsQuotation Quote, QuoteStatus PendingStatus, bool Internal)
        {
            // Server mode never requires a verification from this check, unlike
            // QuoteVerificationRequired, which also runs on the server.
            if (Quote.QuoteVerificationStatus == QuoteVerificationStatuses.Completed || m_eMode == QuoteVerificationMode.Server || 
                (Internal && !m_oAppConfig.RequireQuoteVerificationForInternalUsers) || (!Internal && !m_oAppConfig.RequireQuoteVerificationForExternalUsers))
            {
                return false;
            }
            // The cast to int compares the enum values numerically; any other pending status needs
            // no verification.
            switch ((int)PendingStatus)
            {
                case (int)QuoteStatus.Certify:
                    return m_oAppConfig.RequireQuoteVerificationForQuoteCertify;
                case (int)QuoteStatus.Engineer:
                    return m_oAppConfig.RequireQuoteVerificationForQuoteEngineer;
                case (int)QuoteStatus.Order:
                    return m_oAppConfig.RequireQuoteVerificationForQuoteOrder;
            }
            return false;
        }

        /// <summary>
        /// Called to know whether a quote needs verification or not
        /// </summary>
        /// <param name="QuoteXML"></param>
        /// <param name="ActionUserID"></param>
        /// <param name="PendingStatus"></param>
        /// <returns></returns>
        public bool QuoteVerificationRequired(string QuoteXML, Guid ActionUserID, QuoteStatus PendingStatus)
        {
            clsQuotation Quote = new clsQuotation();
            Quote.LoadSerialization(QuoteXML);
            return QuoteVerificationRequired(Quote, ActionUserID, PendingStatus);
        }

        /// <summary>
        /// Called to know whether a quote needs verification or not. To be used when the Quote Data is already created
        /// </summary>
        /// <param name="Quote">The clsQuotation data</param>
        /// <param name="ActionUserID">The user forcing the operation</param>
        /// <param name="PendingStatus">The new status to determine whether the quote requires verification</param>
        /// <returns></returns>
        public bool QuoteVerificationRequired(clsQuotation Quote, Guid ActionUserID, QuoteStatus PendingStatus)
        {
            bool bResult = false;
            bool bQuoteVerificationRequired = false;

            if (Quote.QuoteVerificationStatus == QuoteVerificationStatuses.Completed)
            {
                return false;
            }

            switch (PendingStatus)
            {
                case QuoteStatus.Certify:
                    bQuoteVerificationRequired = m_oAppConfig.RequireQuoteVerificationForQuoteCertify;
                    break;
                case QuoteStatus.Engineer:
                    bQuoteVerificationRequired = m_oAppConfig.RequireQuoteVerificationForQuoteEngineer;
                    break;
                case QuoteStatus.Order:
                    bQuoteVerificationRequired = m_oAppConfig.RequireQuoteVerificationForQuoteOrder;
                    break;
            }

            if (bQuoteVerificationRequired)
            {
                // Whether the acting user is internal is read from the database for ActionUserID,
                // not taken from the current application user.
                bool bUserNeedsVerification;
                if (m_oRDASql.GetUserManufacturerFlag(ActionUserID))
                {
                    // An internal user only triggers a hold on a quote whose owner is also
                    // internal, unless the setting lets internal users create holds for external
                    // quotes.
                    bUserNeedsVerification = m_oAppConfig.RequireQuoteVerificationForInternalUsers && (m_oAppConfig.AllowVerificationCreationByInternalUsersForExternalQuotes || m_oRDASql.GetUserManufacturerFlag(Quote.PIT.gUserID));
                }
                else
                {
                    // An external user only triggers a hold for a client that needs verification.
                    bUserNeedsVerification = m_oAppConfig.RequireQuoteVerificationForExternalUsers &&
                        (m_oAppConfig.RequireQuoteVerificationForAllClients || m_oRDASql.IsQuoteVerificationRequiredForClient(Quote.ClientID));
                }

                // For internal and external users alike, the forced flag or the acting user's
                // bypass right decides it.
                if (bUserNeedsVerification)
                {
                    if (Quote.ForceQuoteVerification)
                    {
                        bResult = true;
                    }
                    else
                    {
                        // The data access UserID is swapped to read the acting user's security
                        // and restored at once; if GetUserSecurity throws, the swapped ID
                        // stays in place.
                        Guid SaveUserID = m_oRDASql.UserID;

                        m_oRDASql.UserID = ActionUserID;
                        string UserSecurity = m_oRDASql.GetUserSecurity();
                        m_oRDASql.UserID = SaveUserID;

                        // In client mode this is always true, so the DoesNotNeedToVerifyQuotes
                        // right only exempts a user when the check runs on the server.
                        if (!UserSecurityParser.ValidateSecurity(UserSecurity, "DoesNotNeedToVerifyQuotes") || m_eMode == QuoteVerificationMode.ClientApplication)
                        {
                            bResult = true;
                        }
                    }
                }
            }
            return bResult;
        }

        /// <summary>
        /// Called to save the quote verification hold into the database
        /// </summary>
        /// <param name="QuoteID"></param>
        /// <param name="PendingStatus"></param>
        /// <param name="UserID"></param>
        public bool CreateQuoteVerificationHold(Guid QuoteID, QuoteStatus PendingStatus, Guid UserID)
        {
            QuoteVerificationPendingActions PendAction;
            // Only certify, engineer and order map to a hold action; other statuses create nothing
            // and report false.
            switch (PendingStatus)
            {
                case QuoteStatus.Certify:
                    PendAction = QuoteVerificationPendingActions.CertifyQuote;
                    break;
                case QuoteStatus.Engineer:
                    PendAction = QuoteVerificationPendingActions.EngineerQuote;
                    break;
                case QuoteStatus.Order:
                    PendAction = QuoteVerificationPendingActions.OrderQuote;
                    break;
                default:
                    return false;
            }
            m_oRDASql.CreateQuoteVerificationHold(QuoteID, UserID, PendAction);
            return true;
        }

        /// <summary>
        /// Called to send a message to the users that a quote with verification pending was opened
        /// </summary>
        public void PostPendingVerificationMessage(Guid QuoteID, string QuoteNumber, DateTime LastServerUpdate)
        {
            Guid UserID;
            // The server posts with an empty user ID because it has no signed in user; the client
            // sends the current user.
            if (m_eMode == QuoteVerificationMode.Server)
            {
                UserID = Guid.Empty;
            }
            else
            {
                UserID = m_oAppObj.User.UserID;
            }
            m_oRDASql.PostQuotePendingVerificationMessage(QuoteID, QuoteNumber, LastServerUpdate, UserID);
        }

        /// <summary>
        /// This methods complete the line item master given the brand filter and if the Line Item Master has already been marked as completed
        /// </summary>
        /// <param name="oLIM"></param>
        /// <param name="alBrands"></param>
        /// <returns></returns>
        private LineCompletedStatus SetLineItemMasterComplete(clsLineItemMaster oLIM, List<int> alBrands)
        {
            LineCompletedStatus bResult = LineCompletedStatus.Failed;
            if (oLIM.QuoteVerificationStatus != QuoteVerificationStatuses.Completed)
            {
                // A null brand list or a line with brand 0 is always allowed; otherwise the line's
                // brand must be in the allowed list.
                if (alBrands == null || oLIM.BrandID == 0 || alBrands.Contains(oLIM.BrandID))
                {
                    oLIM.QuoteVerificationStatus = QuoteVerificationStatuses.Completed;
                    oLIM.QuoteVerificationCompletedUserID = m_oAppObj.User.UserID;
                    oLIM.QuoteVerificationStatusModifiedUserID = m_oAppObj.User.UserID;
                    bResult = LineCompletedStatus.Yes;
                }
                else
                {
                    bResult = LineCompletedStatus.Failed;
                }
            }
            else
            {
                bResult = LineCompletedStatus.AlreadyCompleted;
            }
            return bResult;
        }

        /// <summary>
        /// Holds a newly completed line together with the status and modifier it had before this
        /// pass, for use in rollback.
        /// </summary>
        private class LineStatusWrapper
        {
            public clsLineItemMaster oLIM;
            public QuoteVerificationStatuses QuoteVerificationStatus;
            public Guid QuoteVerificationStatusModifiedUserID;
            public LineStatusWrapper(clsLineItemMaster LIM, QuoteVerificationStatuses Status, Guid UserID)
            {
                oLIM = LIM;
                QuoteVerificationStatus = Status;
                QuoteVerificationStatusModifiedUserID = UserID;
            }
        }
    }
}
