#if NoTextControl
#define TextBoxEx
#else
#if (AUTO || ORDER || PKL || CT2024)
#define TextBoxEx2
#else
#define TextBoxEx2
#define LargeTextControl
#endif
#endif
#define ViewLineInfoFromQuickView  
#define UsingProdLineItemView
#define Version11
#define UseICustomContact


using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Text;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.IO;
using ZALDETIA.Contacts;

using ZALDETIA.LocalDataAccess;
using ZALDETIA.RemoteDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.User;
using ZALDETIA.QuoteManagement;
using ZALDETIA.HelperClasses;

#if AUTO
using ZALDETIA.AdministrativeUI;
using ZALDETIA.AdministrativeUI.AdminPrefs;
#endif

using WeltaRia.ProgrammingPoints;
using ZALDETIA.CenterpointUI;

#if Version11
#endif

#if LargeTextControl
#if (AUTO || ORDER || PKL || CT2024)
using ZALDETIA.LargeTextControl;
#else
#endif
#endif

#if TextBoxEx
using ZALDETIA.TextBoxEx;
using ZALDETIA.WindowControlSample;
#endif
#if TextBoxEx2
#endif

#if !NoCallEx
#endif

#if Version9BlackMountain
using ZALDETIA.POSClient;
#endif

#if Version4
using ZALDETIA.ReportDesigner;
#endif



namespace WeltaRia.ClientApplication {
    public partial class Form1 : System.Windows.Forms.Form {

        private bool PerformUpdateLeadTimes(clsQuotation quote, UpdateLocations updateLocation) {
            bool exceededResources;
            return RunUpdatePK(quote, null, // Lead times call the projection, they don't set forexceedresources which is the cause of the null below
                         true, true, false, false, false,
                         false, false, false, false, CultureInfo.InvariantCulture.LCID, updateLocation,
                         LineItemsOutOfDateReason.LeadTimesOutOfDate, false, out exceededResources, false, false, false,
                         CultureInfo.CurrentCulture.LCID) == DialogResult.OK;
        }

        private bool LineItemsOutOfDate(bool checkMinVersionOnly, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, bool allowTestPK, UpdateLocations location, out bool useCurrentPKVersion, out LineItemsOutOfDateReason reason, out string skippedLinesMessage) {
            List<string> skippedLines;
            var returnValue = SubmitOrderHelper.LineItemsOutOfDate(AppObject, m_oProgrammingPoints, checkMinVersionOnly, quote, allowTestPK, location, out useCurrentPKVersion, out reason, out skippedLines);
            if (skippedLines.Count > 0) {
                StringBuilder message = new StringBuilder();
                message.AppendLine(CenterpointResources.Strings.TheFollowingLinesWereSkippedWhenUpdatingPKMessage);
                foreach (string skippedLine in skippedLines) {
                    message.AppendLine(skippedLine);
                }
                skippedLinesMessage = message.ToString();
            } else {
                skippedLinesMessage = CenterpointResources.Strings.AllLinesInThisQuoteAreUpToDateMessage;
            }
            return returnValue;
        }


        private DialogResult CheckForQuoteOutOfDatePK(clsQuotation quote, UpdateLocations location, out bool updatedPK) {
            updatedPK = false;

            bool useCurrentPKVersion;
            LineItemsOutOfDateReason reason;
            var results = SubmitOrderHelper.ShouldUpdateLinesBeforeOrder(AppObject, m_oProgrammingPoints, quote, location, true, out useCurrentPKVersion, out reason);
            switch (results) {
                case SubmitOrderHelper.CheckForUpdatesResults.ServerHasUpdates:
                CommonLibrary.ZALDETIABox.Show(
                                    CenterpointResources.Strings.NewProductKnowledgeHasBeenReleasedYouWillNeedToSaveYourQuoteLogOutOfTheApplicationAndLogIntoTheServerToGetTheLatestUpdatesBeforeSubmittingThisQuote,
                                    CenterpointResources.Strings.Error);
                return DialogResult.No;
                case SubmitOrderHelper.CheckForUpdatesResults.ShouldUpdate:
                CommonLibrary.ZALDETIABox.Show(
                                    CenterpointResources.Strings.ThisQuoteHasLineItemsThatHaveOldProductKnowledgeTheseLineItemsMustBeConvertedBeforeContinuing,
                                    CenterpointResources.Strings.PKConversion);
                bool modifyPrice;

                bool keepOverridePrices;
                bool canEditPrices = AppObject.User.ValidateSecurity("EditDlrPrice") || AppObject.User.ValidateSecurity("EditCustomPriceMods");
                DialogResult priceOverRideResult = ZALDETIA.ApplicationPrefs.FormPriceOverRide.DetermineIfKeepOverridePricesQuote(quote,
                                                         AppObject.User.ApplicationPreferences,
                                                         AppObject.AppConfig,
                                                         canEditPrices,
                                                         this,
                                                         false,
                                                         true,
                                                         out keepOverridePrices, out modifyPrice);

                DialogResult result = DialogResult.No;
                if (priceOverRideResult == DialogResult.OK && m_oProgrammingPoints.BeforeQuoteUpdatePK(new WeltaRia.ProgrammingPoints.BeforeAndAfterQuoteUpdatePKInfo(AppObject, quote, keepOverridePrices))) {
                    bool reorderPriceNotification = (location == UpdateLocations.Order) ? AppObject.AppConfig.DisableReorderPriceNotification : false;

                    bool useCurrentPkVersion;
                    result = PerformUpdatePKConversion(quote, keepOverridePrices,  useCurrentPKVersion, reorderPriceNotification, modifyPrice, location, true, false, reason, out useCurrentPkVersion);
                    if (result == DialogResult.OK || result == DialogResult.No) {
                        updatedPK = true;
                        m_oProgrammingPoints.AfterQuoteUpdatePK(new WeltaRia.ProgrammingPoints.BeforeAndAfterQuoteUpdatePKInfo(AppObject, quote, keepOverridePrices));
                    }

                }
                return result;
                default:
                // No need to perform any actions.
                return DialogResult.OK;
            }
        }

        private OrderSubmittalResult Current_OrderQuote2(clsQuotation Quote, bool AlwaysOrderInForeground) {

            var bQuoteIsCurrent = m_oCQ.ContainsKey(Quote.QuotationID);
            
            if (bQuoteIsCurrent && (m_oCQ[Quote.QuotationID].oCurrentOpenQuote != Quote)) {
                return OrderSubmittalResult.OrderUnsuccessful;
            }

            m_oQuoteBusinessLogic.OrderQuoteStatusValidation(Quote, oQuoteCopy);

            if (AppObject.User.ValidateSecurity("Developer")) {
                AppObject.LogUtility.PostMessage("Begin of OrderQuote");
            }

            OrderSubmittalResult rc = OrderSubmittalResult.OrderUnsuccessful;

            DialogResult lineUpdateResult;
            bool lineUpdateHappened;
            clsQuotation oOrderQuote = Quote;
            if (m_oQuoteBusinessLogic.ValidQuote(Quote, QuoteStatus.QuoteQueuedForOrder, this)) {
                if (!m_oQuoteBusinessLogic.UpdateLinesForPendingOrder(Quote, this, out lineUpdateResult, out lineUpdateHappened))
                    return OrderSubmittalResult.OrderUnsuccessful;

                var afterOrderQuoteValidationData = new AfterOrderQuoteValidationParams(AppObject, Quote) { PKUpdated = lineUpdateHappened };

                if (!m_oProgrammingPoints.AfterOrderQuoteValidation(afterOrderQuoteValidationData)) {
                    if (bQuoteIsCurrent) {
                        Form_UpdateTheWorld(Quote);
                    }
                    return OrderSubmittalResult.OrderUnsuccessful;
                } else {
                    if (afterOrderQuoteValidationData.UpdateLeadTimes) {
                        if (!String.IsNullOrWhiteSpace(afterOrderQuoteValidationData.UpdateLeadTimesPrompt)) {
                            ZALDETIABox.Show(afterOrderQuoteValidationData.UpdateLeadTimesPrompt,
                                                CenterpointResources.Strings.Lead_Time_Validation, MessageBoxButtons.OK, null, false, this);
                        }
                        if (!PerformUpdateLeadTimes(Quote, UpdateLocations.Order)) {
                            return OrderSubmittalResult.OrderUnsuccessful;
                        }
                    }
                }
                //Note that oQuoteCopy is a local copy of the quote, and we want to check the original quote passed in.
                if (!m_oQuoteBusinessLogic.ValidatePendingOrderAfterUpdateLines(Quote, this)) {

                    if (bQuoteIsCurrent) {
                        Form_UpdateTheWorld(Quote);
                    }
                    return OrderSubmittalResult.OrderUnsuccessful;
                } else if (lineUpdateResult == DialogResult.OK) {
                    //NOTE: Validation on current quote needs to happen before quote is closed as the validation checks the current form
                    bool bUpdateValUpdatedOnSubmit = false;
                    if (bQuoteIsCurrent) {
                        bUpdateValUpdatedOnSubmit = m_oQuoteControl.ValidateSubmit(Quote.QuotationID);
                    }
                    bool bValidateSubmitNotNecessary = !bQuoteIsCurrent;
                    if (bValidateSubmitNotNecessary || bUpdateValUpdatedOnSubmit) {
                        rc = DoOrder(Quote, false, AlwaysOrderInForeground, bUpdateValUpdatedOnSubmit, false);
                    } else {
                        DialogResult dlgRes = ShowOrderValidationError(Quote);
                        if (dlgRes == DialogResult.Yes) {
                            rc = DoOrder(Quote, false, AlwaysOrderInForeground, true, false);
                        } else //cancel quote
                        {
                            Form_UpdateTheWorld(Quote);
                        }
                    }
                } else {
                    if (bQuoteIsCurrent) {
                        Form_UpdateTheWorld(Quote);
                    }
                }
                
                
            }

            if (AppObject.User.ValidateSecurity("Developer")) {
                AppObject.LogUtility.PostMessage("End of OrderQuote");
            }

            if (rc == OrderSubmittalResult.OrderSuccessful) {
                var afterQuoteOrderData = new AfterQuoteOrderInfo(AppObject, oOrderQuote);
                if (!m_oProgrammingPoints.AfterQuoteOrder(afterQuoteOrderData)) {
                    rc = OrderSubmittalResult.OrderUnsuccessful;
                }

                if (afterQuoteOrderData.CloseApplication) {
                    this.Close();
                }
            }

            return rc;
        }

        private DialogResult ShowOrderValidationError(clsQuotation Quote) {

            HeaderErrors ordermsgs = new HeaderErrors(m_oQuoteControl.QuoteHeaderErrors(Quote.QuotationID), this.Icon, CenterpointResources.Strings.OrderValidation, CenterpointResources.Strings.SubmitOrder, this.AppObject);
            return ordermsgs.ShowDialog(this);
        }

        private OrderSubmittalResult Current_OrderQuote(Guid QuoteID, bool AlwaysOrderInForeground, bool saveQuoteWFInfo) {
            if (!m_oCQ.ContainsKey(QuoteID)) {
                Current_OpenQuote(QuoteID, true, AppObject.User.ApplicationPreferences.DefaultStartTab, true, true, false, false, true, string.Empty, false);
            }
            if ((toolBarButtonOrder.Enabled && toolBarButtonOrder.Visible) || (AppObject.User.ValidateSecurity("Order") && AppObject.User.ValidateSecurity("OrderStartWorkflow"))) {
                m_oCQ[QuoteID].oCurrentOpenQuote.QuoteWFInfo.SaveRequired = saveQuoteWFInfo;
                return Current_OrderQuote(m_oCQ[QuoteID].oCurrentOpenQuote, AlwaysOrderInForeground);
            } else {
                if (m_oVendorHost != null) {
                    m_oVendorHost.AddMessage("Unable to order quote - action has been disabled due to edit rules. Try editing the quote and performing the action manually.");
                    if (m_oCQ.ContainsKey(QuoteID)) {
                        Current_CloseQuote(true);
                    }
                }
            }
            return OrderSubmittalResult.OrderUnsuccessful;
        }

        private void OnCurrentOrderQuote(object sender, EventArgs e) {
            Current_OrderQuote(m_oQuoteControl.CurrentQuote, false);
        }
        private bool Current_OrderQuote_Foreground(clsQuotation Quote) {
            return Current_OrderQuote(Quote, true) == OrderSubmittalResult.OrderSuccessful;
        }
        private bool Current_OrderQuote_Foreground(Guid QuoteID) {
            return Current_OrderQuote(QuoteID, true, true) == OrderSubmittalResult.OrderSuccessful;
        }

        private OrderSubmittalResult Current_OrderQuote(clsQuotation Quote, bool AlwaysOrderInForeground) {

            var bIsCurrent = m_oCQ.ContainsKey(Quote.QuotationID);
            if (bIsCurrent && m_oCQ[Quote.QuotationID].oCurrentOpenQuote != Quote) {
                return OrderSubmittalResult.OrderUnsuccessful;
            }

            // Ensure the master point data is available and hot
            SeparationsHelper.MPStatusCheckResult mpStatus = SeparationsHelper.UpdateCalnoVioStatusInformationForQuote(Quote, AppObject, false);
            if (mpStatus.Success && mpStatus.DataOutOfSync) {
                MessageBox.Show(string.Format(CenterpointResources.Strings.ChangesHaveBeenMadeSinceTheLastTimeQuoteWasOpened + Environment.NewLine + Environment.NewLine + CenterpointResources.Strings.LinesOutOfSync + Environment.NewLine, AppObject.AppConfig.SystemNameRetailQuoteSingular) + string.Join(Environment.NewLine, mpStatus.OutOfSyncLines)
                    , CenterpointResources.Strings.Order, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return OrderSubmittalResult.OrderUnsuccessful;
            } if (!mpStatus.Success) {
                MessageBox.Show(CenterpointResources.Strings.TheCalnoVioServerCouldNotBeReached, CenterpointResources.Strings.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return OrderSubmittalResult.OrderUnsuccessful;
            }

            if (!AppObject.AppConfig.AllowOffLineOrder && !AppObject.RemoteDataAccess.HaveServerConnection(AppObject.AppConfig.SecureService)) {
                return OrderSubmittalResult.OrderUnsuccessful;
            }

            var beforeQuoteOrderParams = new BeforeQuoteOrderParameters(Quote, AppObject);

            AppObject.GetQuoteDirtyData(Quote);

            bool keepGoing = m_oProgrammingPoints.BeforeQuoteOrder(beforeQuoteOrderParams);
            if (keepGoing && beforeQuoteOrderParams.RunUpdateQuoteHeader) {
                m_oQuoteControl.UpdateQuoteHeaderForQuote(Quote.QuotationID);
            }

            if (AppObject.AppConfig.UpdateNotesTabAfterBeforeOrderPPRuns && bIsCurrent) {
                m_oQuoteControl.UpdateNotesControlFromQuoteObject(Quote.QuotationID);
            }

            if (!keepGoing) {
                if (bIsCurrent) {
                    m_oQuoteControl.RefreshLines(Quote);
                }
                if (beforeQuoteOrderParams.QuoteTab.HasValue) {
                    m_oQuoteControl.DisplayQuote(Quote.QuotationID, beforeQuoteOrderParams.QuoteTab.Value);
                }
                return OrderSubmittalResult.OrderUnsuccessful;
            }

            if (beforeQuoteOrderParams.RunPriceUpdate) {
                MasterControlQoute.LockUnlockPriceFieldsForUpdatePK(AppObject, Quote, true, false, true);
                if (!UpdatePKAndLockPricing(UpdateLocations.Price)) {
                    return OrderSubmittalResult.OrderUnsuccessful;
                }
                if (Quote.ContractDate == DateTime.MinValue) {
                    Quote.ContractDate = DateTime.Today;
                }
                if (Quote.BookDate == DateTime.MinValue) {
                    Quote.BookDate = DateTime.Today;
                    Quote.ExtraFields[8] = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
                }
                UpdateQuotePricing(Quote);
            }

            var rc = Current_OrderQuote2(Quote, AlwaysOrderInForeground);

            if (m_lOrderedQuotesWithSavedButUnOrderedChanges.Contains(Quote.QuotationID)) {
                m_lOrderedQuotesWithSavedButUnOrderedChanges.Remove(Quote.QuotationID);
            }

            m_oProgrammingPoints.AfterQuoteOrderAttempt(Quote, AppObject);
            return rc;
        }

        private QueueSaveType GetQueueSaveType(QueueSaveTypeContext Context, clsApplicationObject AppObject) {
            QueueSaveTypeContextFlags ContextFlag = (Context == QueueSaveTypeContext.Save) ? QueueSaveTypeContextFlags.Save : QueueSaveTypeContextFlags.Order;
            if (AppObject.VendorMode || (ContextFlag & AppObject.AppConfig.PromptUserToSaveQuoteInThread) != ContextFlag) {
                return QueueSaveType.AlwaysSaveToServer;
            }

            QueueSaveType Save = (Context == QueueSaveTypeContext.Order) ? AppObject.User.ApplicationPreferences.OrderInBackgroundOption : AppObject.User.ApplicationPreferences.SaveInBackgroundOption;
            if (Save == QueueSaveType.AskUserBeforeSaving) {
                Save = UserWantsToSaveToServer(Context) ? QueueSaveType.AlwaysSaveToServer : QueueSaveType.BackgroundSave;
            }
            return Save;
        }

        #region Order Workflow

        private bool BeforeDoOrder(clsQuotation Quote, bool QuoteIsBeingCanceled, bool SkipMasterControlValidationOnSave, ref bool bQuoteSaved, bool bQuoteIsCurrent, ref CurrentQuote oCQ) {
            if (bQuoteIsCurrent && (oCQ.oCurrentOpenQuote != Quote)) {
                return false;
            }

            if (bQuoteIsCurrent) {
                m_oQuoteControl.AcquireDirtyData(Quote.QuotationID);
            }

            if (SubmitOrderHelper.ShouldOrderStartWorkflowQueue(AppObject, Quote, m_oProgrammingPoints)) {
                if (RunConsistencyCheckIfNeededForOrder(Quote, QuoteIsBeingCanceled))
                    Current_StartWorkflow(Quote);
                return false;
            }

            VerifyWorkflowTasksForOrder(Quote);

            //Validation
            if (!m_oQuoteControl.ValidateSave(oCQ.oCurrentOpenQuote.QuotationID)) {
                HeaderErrors ordermsgs = new HeaderErrors(m_oQuoteControl.QuoteHeaderErrors(Quote.QuotationID), this.Icon, CenterpointResources.Strings.OrderValidation, CenterpointResources.Strings.SubmitOrder, this.AppObject);
                if (ordermsgs.ShowDialog(this) != DialogResult.Yes)
                    return false;
            }

            if (!RunConsistencyCheckIfNeededForOrder(Quote, QuoteIsBeingCanceled))
                return false;

            Quote.LastQuoteHeaderChange = DateTime.Now;

            DateTime HoldDate = Quote.OrderDate;
            Quote.OrderDate = DateTime.Today;

            if (Quote.ShipDate != DateTime.MinValue) {
                foreach (clsLineItemMaster oLI in Quote) {
                    var clientInfo = AppObject.DataAccess.GetConfiguratorClientInfo(Quote.ClientID);
                    bool autoReleaseScreens = clientInfo != null ? clientInfo.ReleaseScreensOption != ReleaseScreensOption.ImmediateRelease : false;
                    oLI.SetShipDateRecursive(Quote.ShipDate, autoReleaseScreens);
                }
            }

            #region Validate Warranties
            var updateWarrantiesParams = new UpdateLineItemWarrantiesData(AppObject, Quote, true);
            if (!m_oProgrammingPoints.UpdateAllLineItemWarranties(updateWarrantiesParams)) {
                Quote.OrderDate = HoldDate;
                ZALDETIABox.Show(CenterpointResources.Strings.TheWarrantiesOnTheQuoteCouldNotBeValidatedPleaseCheckTheWarrantiesAndTryAgain, CenterpointResources.Strings.ValidationFailure, MessageBoxButtons.OK, SystemIcons.Error);
                return false;
            }
            #endregion

            if (AppObject.AppConfig.SpecialOrderEngineerApprovalOnOrder && SpecialOrderHelper.QuoteHasEngineeringLines(Quote, false) && !Quote.SpecialOrderEngineerOnOrder) {
                MessageBox.Show(CenterpointResources.Strings.TheOrderHasBeenSentAndIsNowPendingEngineeringFinalApproval, this.Text);
                Quote.SpecialOrderEngineerOnOrder = true;
                Quote.Status = QuoteStatus.SpecialOrderEngineerFinalApproval;
                QuoteEngineeringResetApproval(Quote);
                Current_SaveQuote(Quote, bQuoteIsCurrent, true, false, false, true, false, false, false, false, false, false, QuoteSaveContext.AutoSave, false);
                if (bQuoteIsCurrent) {
                    Current_CloseQuote(false, false, Quote);
                }
                return false;
            }

            UpdateQuotePricing(Quote);

            Quote.PreServerProcessingStatus = Quote.Status;

            if (!QuoteIsBeingCanceled) {
                if (Quote.Status == QuoteStatus.QuoteInEdit) {
                    if (!DisplayOrderConfirmationDialog()) {
                        return false;
                    }

                    if (bQuoteIsCurrent && oCQ.eOpenedLockStatus == OpenedLockStatus.WorkingLocal && !(Quote.StartedAsPO && QuoteHelper.QuoteIsWarrantyOrder(Quote) && AppObject.AppConfig.AllowSaveOnShipDateChangeWhenWarrantied)) {
                        return false;
                    }


                    if (!AppObject.AppConfig.AllowOffLineOrder && !AppObject.RemoteDataAccess.HaveServerConnection(AppObject.AppConfig.SecureService)) {
                        MessageBox.Show(this, CenterpointResources.Strings.YouAreUnableToOrderWhileWorkingOffline);
                        return false;
                    }
                }

                bQuoteSaved = true;

                if (!Current_SaveQuote(Quote, false, true, false, false, true, SkipMasterControlValidationOnSave, false, false, false, false, false, QuoteSaveContext.AutoSave, false)) {
                    return false;
                }
            }

            return true;
        }

        private bool NowDoOrder(clsQuotation Quote, bool QuoteIsBeingCanceled, bool AlwaysOrderInForeground, bool customProcessOrder, ref bool bQuoteSaved, out OrderSubmittalResult rc, bool bQuoteIsCurrent, ref CurrentQuote oCQ) {

            bool rc2 = false;

            rc = OrderSubmittalResult.OrderUnsuccessful;

            if (!QuoteIsBeingCanceled) {

                if (Quote.Status != QuoteStatus.QuoteInEdit && !DisplayOrderConfirmationDialog()) {
                    return false;
                }

                if (bQuoteIsCurrent) {
                    ForceQuoteVerification(oCQ.oCurrentOpenQuote, QuoteStatus.Ordered, AppObject.User);
                }
            }

            if (bQuoteIsCurrent && oCQ.eOpenedLockStatus == OpenedLockStatus.WorkingLocal && !(Quote.StartedAsPO && QuoteHelper.QuoteIsWarrantyOrder(Quote) && AppObject.AppConfig.AllowSaveOnShipDateChangeWhenWarrantied)) {
                return false;
            }


            if (!AppObject.AppConfig.AllowOffLineOrder && !AppObject.RemoteDataAccess.HaveServerConnection(AppObject.AppConfig.SecureService)) {
                MessageBox.Show(this, CenterpointResources.Strings.YouAreUnableToOrderWhileWorkingOffline);
                rc = OrderSubmittalResult.OrderUnsuccessful;
                return false;
            }


            if (((AlwaysOrderInForeground || GetQueueSaveType(QueueSaveTypeContext.Order, AppObject) == QueueSaveType.AlwaysSaveToServer) && AppObject.NetworkIsAvailable) || fIsManufacturer) {
                rc2 = new ZALDETIA.QuoteManagement.QuoteOrder(AppObject).DoOrderWithUI(Quote);

                if (rc2) {
                    rc = OrderSubmittalResult.OrderSuccessful;

                    //if its get queued, the queue will take care of the order integration if enabled
                    if (AppObject.User.ApplicationPreferences.AutoRunOrderIntegration) {
                        RunOrderIntegration(Quote, OrderIntegrationDisplay.Automatic);
                    }
                }

                if (fIsManufacturer) {
                    if (bQuoteIsCurrent) {
                        oCQ.eIsDirty = DirtyStatus.None;
                    }
                    projectControl1.UpdateQuote(Quote.QuotationID);
                } else {
                    if (bQuoteIsCurrent) {
                        oCQ.eIsDirty = DirtyStatus.Heavy;
                        oCQ.eOpenedLockStatus = OpenedLockStatus.Read; //saving will place it in readonly so we are going to set this manually here
                    }

                    bool bDoClientUpdate = !QuoteIsBeingCanceled;


                    Current_SaveQuote(Quote, false, false, false, false, false, true, false, bDoClientUpdate, false, false, false, QuoteSaveContext.AutoSave, false);
                    bQuoteSaved = true;

                    AppObject.LocalDataAccess.ClearQuoteError(Quote.QuotationID);
                    AppObject.LocalDataAccess.UpdateQuoteDirtyBit(Quote.QuotationID, LocalQuoteDirtyBit.None);

                    if (bQuoteIsCurrent) {
                        oCQ.eIsDirty = DirtyStatus.None;

                    }

                }
            } else {
                rc2 = true;//order did succeed

                AppObject.LocalDataAccess.SetQuoteBackgroundProcess(Quote.QuotationID, QueueBackgroundProcess.Order, AppObject.User.UserID);

                if (bQuoteIsCurrent) {
                    oCQ.eIsDirty = DirtyStatus.None;
                }


                rc = OrderSubmittalResult.OrderQueued;
            }
            return rc2;
        }

        private void AfterDoOrder(clsQuotation Quote, bool QuoteIsBeingCanceled, bool AlwaysOrderInForeground, bool customProcessOrder,
                                  bool bOrderSucceeded, OrderSubmittalResult rc, bool bQuoteSaved, bool bQuoteIsCurrent, ref CurrentQuote oCQ) {
            if (bOrderSucceeded) {
                if (rc == OrderSubmittalResult.OrderSuccessful) {
                    if (!Quote.ForceQuoteVerification || Quote.QuoteVerificationStatus == QuoteVerificationStatuses.Verified) {
                        PrintAfterSaveOrSubmit(Quote, ReportPrintingContextFlags.Order);
                    }
                }

                Quote.ForceReorderFromVendor = false;

                if (bQuoteIsCurrent) {
                    m_oCQ[Quote.QuotationID] = oCQ;

                    if (rc ==
                        OrderSubmittalResult.OrderSuccessful && !customProcessOrder &&
                        !QuoteIsBeingCanceled && AppObject.AppConfig.StorePONumberONSave) {
                        m_oQuoteControl.POCheck(true, false, Quote.QuotationID);
                    }

                    Current_CloseQuote(false, false, oCQ.oCurrentOpenQuote);
                    projectControl1.UnSelectQuote();
                }
            }
        }

        private OrderSubmittalResult DoOrder(clsQuotation Quote, bool QuoteIsBeingCanceled, bool AlwaysOrderInForeground, bool SkipMasterControlValidationOnSave, bool customProcessOrder) {
            bool bQuoteSaved = false;
            bool bQuoteIsCurrent = m_oCQ.ContainsKey(Quote.QuotationID);
            var currentQuote = new CurrentQuote();

            if (bQuoteIsCurrent) {
                currentQuote = m_oCQ[Quote.QuotationID];
            } else {
                currentQuote.oCurrentOpenQuote = Quote;// CurrentQuote has to have a non-null quote value so that the workflow methods can access the quote index
            }

            if (!BeforeDoOrder(Quote, QuoteIsBeingCanceled, SkipMasterControlValidationOnSave, ref bQuoteSaved, bQuoteIsCurrent, ref currentQuote)) {
                return OrderSubmittalResult.OrderUnsuccessful;
            }

            OrderSubmittalResult rc2;
            bool fDidOrder = NowDoOrder(Quote, QuoteIsBeingCanceled, AlwaysOrderInForeground, customProcessOrder,
                                        ref bQuoteSaved, out rc2, bQuoteIsCurrent, ref currentQuote);

            AfterDoOrder(Quote, QuoteIsBeingCanceled, AlwaysOrderInForeground, customProcessOrder, fDidOrder,
                         rc2, bQuoteSaved, bQuoteIsCurrent, ref currentQuote);

            return rc2;
        }

        private bool DisplayOrderConfirmationDialog() {
            DialogResult Result = DialogResult.OK;
            if (fIsManufacturer) {
                if (AppObject.AppConfig.ShowOrderConfirmation) {
                    Result = ZALDETIABox.Show(CenterpointResources.Strings.TurnThisItemIntoAnOrder, CenterpointResources.Strings.Order, MessageBoxButtons.OKCancel);
                }
            } else {
                string terms_filename = sAppPath + "\\dealerterms.htm";
                if (File.Exists(terms_filename)) {
                    var dealerTermsDialog = new DealerTerms(terms_filename);
                    dealerTermsDialog.DialogResult = DialogResult.OK;
                    Result = dealerTermsDialog.ShowDialog(this);
                }
            }
            return Result == DialogResult.OK;
        }

        #endregion
    }
}
