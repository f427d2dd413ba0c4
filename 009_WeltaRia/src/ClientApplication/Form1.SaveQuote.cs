using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Xml.Serialization;
using ZALDETIA.CenterpointQuoteControls;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.Contacts;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.GeneralUI;
using ZALDETIA.WorkflowProject;
using ZALDETIA.PrefsGlobalChanges;
using ZALDETIA.HelperClasses;

using static ZALDETIA.CommonLibrary.Workflow;
using ZALDETIA.CommonLibrary.WPF;

namespace WeltaRia.ClientApplication

{
    public partial class Form1 : System.Windows.Forms.Form 
    {
        #region members

        private bool Current_SaveQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote, bool Reopen, bool UpdateTimeStamp, bool SaveToServer, bool CheckReOrder, bool CheckCertifyStatus, bool SkipMasterControlValidation, bool AskUserAboutServerSave, bool secondaryPass, bool forceServerSave, bool SkipBeforeSaveQuoteProgrammingPoint, bool SkipConsistencyCheckOnSendToSVS, QuoteSaveContext saveContext, bool reloadTouchQuoteAssessment = false)
        {
            Guid gQuoteID = Quote.QuotationID;
            bool bCurrentQuoteOpen = m_oCQ.ContainsKey(gQuoteID);
            bool fStatus = false;  //Pass, save and stay open or not

            AppObject.QuoteSaveSecondPass = secondaryPass;
            AppObject.QuoteReOpen = Reopen;

            if (bCurrentQuoteOpen)
            {
                m_oQuoteControl.MasterControls[Quote.QuotationID].AppObject.QuoteSaveSecondPass = secondaryPass;
                m_oQuoteControl.MasterControls[Quote.QuotationID].AppObject.QuoteReOpen = Reopen;
            }

            CurrentQuote CQ = new CurrentQuote();
            if (bCurrentQuoteOpen)
            {
                CQ = m_oCQ[gQuoteID];
            }
            else
            {
                CQ.oCurrentOpenQuote = Quote;
            }
            if (bCurrentQuoteOpen)
            {
                AppObject.GetQuoteDirtyData(Quote);
            }

            //perform quote consistency check, but not on second pass or when suppressed explicitly
            //but also if attribute consisentcy check is specifically mentioned as checked, then dont do it here.
            if (!this.m_bAttributeConsistencyChecked)
            {
                // Runs only when the user holds the ConsistencyCheckSave right, this is not a
                // second pass, the send-to-SVS skip is off, and the quote is dirty or was opened
                // dirty. A failed check stops the save before any programming point or server call
                // runs.
                if (AppObject.User.ValidateSecurity("ConsistencyCheckSave") && !secondaryPass && !SkipConsistencyCheckOnSendToSVS && 
                    (CQ.eIsDirty != ZALDETIA.CommonLibrary.Quotation.DirtyStatus.None || CQ.QuoteOpenAsDirty) && !CheckConsistency(Quote, false))
                {
                    return false;
                }
            }
            else
            {
                //reset flag prior to each save attempt so subsequent saves actually check
                this.m_bAttributeConsistencyChecked = false;
            }


            // Restart the order process for held orders the user is allowed to edit, except in an
            // impersonated session, whose save is refused below
            if (Quote.Status == QuoteStatus.OrderHeld
                && AppObject.AppConfig.RestartOrderProcessOnHeldReorder
                && AppObject.User.ValidateSecurity("CanEditHeldOrders")
                && !AppObject.User.ImpersonatedSession)
            {
                // A held order being restarted is turned back into a new quote with its holds,
                // verification status, workflow queue status and workflow info cleared, so it
                // re-enters the order process from the start.
                Quote.Status = QuoteStatus.None;
                Quote.RemoveOrderHolds = true;
                Quote.QuoteVerificationStatus = QuoteVerificationStatuses.VVACTION_NONE;
                Quote.WorkflowQueueQuoteStatus = 0;
                (new WorkflowHelper(AppObject, Quote)).RemoveQuoteFromWorkflow(Quote.QuotationID);
                Quote.QuoteWFInfo = new ZALDETIA.CommonLibrary.QuoteWFInfo();
            }
            
            //FN:UP201309121.1 - Validate quote for admin impersonate session
            if (AppObject.User.ImpersonatedSession)
            {
                MessageBox.Show(CenterpointResources.Strings.ImpersonateSessionSaveMessage
                    , CenterpointResources.Strings.ImpersonateSessionInvalidOperationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return false;
            }


            //This is a programming point to allow for additional security routines.
            //The programming point routine MUST perform any and all routines needed in it's own process.
            //Any problems need to be resolved in the programming point.
            //Secondary routines of these functions should use a global variable to determine whether these routines have ran or not to avoid a 2nd pass.
            bool fResult = true;
            
            //Changed for GUID conversion
            BeforeQuoteSaveParameter beforeSaveQuoteParameter = new BeforeQuoteSaveParameter(Quote, AppObject);
            beforeSaveQuoteParameter.QuoteSaveContext = saveContext;
            if (!SkipBeforeSaveQuoteProgrammingPoint)
            { 
              fResult = m_oProgrammingPoints.BeforeQuoteSave(beforeSaveQuoteParameter);
            }

            var result = HelperClasses.SeparationsHelper.UpdateCalnoVioStatusInformationForQuote(Quote, AppObject, false);
            if (result.Success && result.DataOutOfSync)
            {
                System.Windows.Forms.MessageBox.Show(string.Format(CenterpointResources.Strings.ChangesHaveBeenMadeSinceTheLastTimeQuoteWasOpened + Environment.NewLine + Environment.NewLine + CenterpointResources.Strings.LinesOutOfSync + Environment.NewLine
                    , AppObject.AppConfig.SystemNameRetailQuoteSingular) + string.Join(Environment.NewLine, result.OutOfSyncLines)
                    , CenterpointResources.Strings.Save, MessageBoxButtons.OK, MessageBoxIcon.Warning);

                fResult = false;
            }
            else if (!result.Success)
            {
                System.Windows.Forms.MessageBox.Show(CenterpointResources.Strings.TheCalnoVioServerCouldNotBeReached
                    , CenterpointResources.Strings.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                fResult = false;
            }

            //keep cache name in sync with actual quote so when its not saved to server that name doesnt revert to weird default
            if(AppObject.LocalDataAccess.QuoteCacheOptions.SaveAndOpenQuoteFromCache)
            {
                AppObject.LocalDataAccess.QuoteCacheOptions.QuotationName = Quote.QuotationName;
            }

            //prevent saving if problem encountered!!!
            if (fResult != true)
            {
                AppObject.QuoteReOpen = false;
                if (AppObject.AppConfig.RunInRetailMode)
                {
                    var quoteTab = CommonLibrary.QuoteTabs.LineItems;
                    if(String.IsNullOrEmpty(Quote.TeamMember) || (Quote.clientinfo == null || string.IsNullOrEmpty(Quote.clientinfo.ShipName)))
                    {
                        quoteTab = CommonLibrary.QuoteTabs.NavigationBar;
                    }

                    m_oQuoteControl.DisplayQuote(Quote.QuotationID, quoteTab);
                }
                if (beforeSaveQuoteParameter.QuoteTab.HasValue)
                {
                    m_oQuoteControl.DisplayQuote(Quote.QuotationID, beforeSaveQuoteParameter.QuoteTab.Value);
                }

                return false;
            }


            //Just reload curr_quote after possible reassignment made in "before save quote" pp.
            if (bCurrentQuoteOpen)
            {
                CQ = m_oCQ[gQuoteID];
            }

            //ascii validation
            if (m_oQuoteBusinessLogic.ValidQuote(Quote, QuoteStatus.QuoteTemplate, this))
            {
                //verify certified status and lockout if needed:
                bool cknc = !fIsManufacturer && !AppObject.AppConfig.AllowExternalCanEditQuoteWithoutRecertifying || !AppObject.User.ValidateSecurity("CanEditQuoteWithoutRecertifying");
                // When the quote is not open in a tab there is no lock state to check, so fResult
                // is true. Otherwise the certify check is applied only when CheckCertifyStatus is
                // set and the user may not edit without recertifying.
                fResult = !bCurrentQuoteOpen || DoSomeLockChecking(true, CheckCertifyStatus && cknc, Quote);
                if (fResult)
                {
                    // This starts true, so a quote that is not open, or whose master control
                    // validation is skipped, goes on with no header error dialog. Only a failed
                    // ValidateSave brings up HeaderErrors, and the user must answer Yes to
                    // continue.
                    bool skipValidation = true;
                    if(!bCurrentQuoteOpen)
                    {
                        skipValidation = true;
                    }
                    else if (!SkipMasterControlValidation)
                    {
                        skipValidation = m_oQuoteControl.ValidateSave(Quote.QuotationID);
                    }

                    if (!skipValidation)
                    {
                        HeaderErrors headerErrors = new HeaderErrors(m_oQuoteControl.QuoteHeaderErrors(Quote.QuotationID), this.Icon,
                            CenterpointResources.Strings.SaveValidation, CenterpointResources.Strings.SubmitQuote, AppObject);
                        skipValidation = (headerErrors.ShowDialog(this) == DialogResult.Yes);
                    }

                    if (skipValidation)
                    {
                        System.Windows.Forms.DialogResult answer = DialogResult.Yes;

                        //if a quote created before they ship it cloned then reordered by the same salesrep
                        //in combination with some other admin settings clients could have two outstanding copies
                        //of the same order.  This block of settings prevents the problem.
                        if ((AppObject.AppConfig.DisableResaveOrderedQuote || Quote.ForceReorderFromVendor) & CheckReOrder &Quote.Status == ZALDETIA.CommonLibrary.Quotation.QuoteStatus.Ordered && //has to be order anyways.. 
                            AppObject.User.ValidateSecurity("ReOrderQuote"))
                        {
                            CommonLibrary.ZALDETIABox.Show
                                        (string.Format(CenterpointResources.Strings.CannotBeSavedBecauseItIsAlreadyOrderedToSaveChangesPleaseReorderQuote,
                                                       AppObject.AppConfig.SystemNameRetailQuoteSingularCaps, Quote.QuoteNumber), CenterpointResources.Strings.Error);
                            answer = DialogResult.No;
                        }
                        else if (AppObject.AppConfig.DisableReSaveOrderHeldQuote & CheckReOrder && Quote.Status == QuoteStatus.OrderHeld)
                        {
                            CommonLibrary.ZALDETIABox.Show
                                        (string.Format(CenterpointResources.Strings.CannotBeSavedItHasBeenHeldAndMustBeReordered,
                                                       AppObject.AppConfig.SystemNameRetailQuoteSingularCaps, Quote.QuoteNumber), CenterpointResources.Strings.Error);
                            answer = DialogResult.No;
                        }
                        else if (CheckReOrder && Quote.Status == ZALDETIA.CommonLibrary.Quotation.QuoteStatus.Ordered && AppObject.User.ValidateSecurity("ReOrderQuote"))
                        {
                            answer = CommonLibrary.ZALDETIABox.Show(CenterpointResources.Strings.AreYouSureYouWantToSaveThisOrderForQuote + Quote.QuoteNumber + CenterpointResources.Strings.ChangesWillNotTakeEffectUnlessTheOrderIsExplicitlyReordered, CenterpointResources.Strings.Warning, MessageBoxButtons.YesNo, System.Drawing.SystemIcons.Warning);
                        }
                        else if(Quote.ClientID == Guid.Empty)
                        {
                            CommonLibrary.ZALDETIABox.Show(string.Format(CenterpointResources.Strings.CannotBeSavedUntilA, AppObject.AppConfig.SystemNameRetailQuoteSingularCaps, Quote.QuoteNumber) + AppObject.AppConfig.SystemNameClientSingular + CenterpointResources.Strings.HasBeenAssigned,CenterpointResources.Strings.InvalidData);
                            answer = DialogResult.No;
                        }

                        // Any branch above that answers No skips the save, and the method falls
                        // through to return fStatus, which is still false here.
                        if (answer == DialogResult.Yes)
                        {

                            //set it back to quote from format
                            if (Quote.Status == QuoteStatus.Engineering && ! SpecialOrderHelper.QuoteHasEngineering(Quote))
                            {
                                Quote.Status = QuoteStatus.None;
                            }

                            //Save the current quote and ensure that the dirty status is updated if successful
                            if (bCurrentQuoteOpen)
                            {
                                // The tab's dirty data is pulled into the quote before the
                                // optional contact creation and the actual save, so the edits made
                                // in the tab are the ones written.
                                m_oQuoteControl.AcquireDirtyData(CQ.oCurrentOpenQuote.QuotationID);

                                //ONLY CREATE CONTACT IF NOT CANCELLED OUT OF SAVE
                                if (m_oQuoteControl.GetCreateContactChecked(Quote.QuotationID))
                                {
                                    ClientsStruct udtContact = Quote.clientinfo;
                                    // The contact is saved only after all the save guards have
                                    // passed, so cancelling the save never creates a contact. The
                                    // contact is passed by ref so a new ClientID can be shown in
                                    // the combobox below.
                                    ContactsObject.Save(ref udtContact, false, false);
                                    if (contactUserControl1 != null)
                                    {
                                        contactUserControl1.DisplayContacts();
                                    }
                                    m_oQuoteControl.SetCreateContactCheckVisible(Quote.QuotationID, false);
                                    m_oQuoteControl.SetCreateContactChecked(Quote.QuotationID, false);
                                    //=============
                                    //Make sure we refresh the contact combobox because the save may have created a new contact that
                                    //  we need to show in the combobox.
                                    //=============
                                    m_oQuoteControl.RebuildContactCombobox(CQ.oCurrentOpenQuote.QuotationID);
                                    m_oQuoteControl.SetContact(udtContact, CQ.oCurrentOpenQuote.QuotationID);
                                    m_oQuoteControl.SetComboboxContact(udtContact.ClientID, CQ.oCurrentOpenQuote.QuotationID);
                                }

                            }


                            //Update the TimeStamp on the Quote
                            if (UpdateTimeStamp && fIsManufacturer && AppObject.RemoteDataAccessSQL != null)
                            {
                                // Only manufacturers with a remote SQL connection stamp
                                // LastServerUpdate, and it uses server time rather than local
                                // time.
                                Quote.LastServerUpdate = AppObject.RemoteDataAccessSQL.GetServerTime();
                            }

                            //SAVE THE VENDOR QUOTES
                            SaveVendorQuotes(Quote);

                            DateTime mydate = DateTime.Now;
                            if (bCurrentQuoteOpen)
                            {
                                // For an open quote, the argument is true only when the quote was
                                // added or its data changed. Any other dirty state saves without
                                // it. A quote that is not open always passes true.
                                fStatus = Form_SaveQuote(Quote, CQ.eIsDirty == DirtyStatus.ADDED || CQ.eIsDirty == DirtyStatus.DATACHANGE);
                            }
                            else
                            {
                                fStatus = Form_SaveQuote(Quote, true);
                            }
                            //PERFORMANCE TRACKING:
                            //=================
                            //INSERT THE START/STOP TIMES INTO THE DATABASE
                            //=================
                            AppObject.InsertPerformanceRecordTimed(mydate, DateTime.Now, ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.QuoteSaveProcessing, (AppObject.User.Manufacturer == false), ConfiguratorTypes.NoConfigurator);

                            // The server step is for external users only. A failed server save
                            // returns false after the local save has already happened, so the
                            // in-memory dirty state is left unsynchronized.
                            if (fIsManufacturer == false & SaveToServer == true)
                            {
                                bool success = true;

                                //Store data on server...
                                if (AppObject.AppConfig.ExternalUserAlwaysSaveQuotesLocalOnly == false || Quote.Status == CommonLibrary.Quotation.QuoteStatus.AutoQuote)
                                {
                                    // AutoQuote, or a programming point that asks for an automatic
                                    // server save, forces an immediate save. Otherwise the queue
                                    // setting decides, and a queued save only marks the local
                                    // dirty bit as DB_UNCLEANED.
                                    var qst = QueueSaveType.SaveToServerImmediate;
                                    //Automatic quotes should always be attempted via immediate saving and not via queueing.
                                    if (Quote.Status != CommonLibrary.Quotation.QuoteStatus.AutoQuote && !beforeSaveQuoteParameter.SaveToServerAutomatically)
                                    {
                                        qst = GetQueueSaveType(QueueSaveTypeContext.AfterSave, AppObject);
                                    }

                                    //If immediate or the quote has already been submitted for workflow run the normal workflow.
                                    if (qst == QueueSaveType.SaveToServerImmediate || (Quote.QuoteWFInfo != null && Quote.QuoteWFInfo.QuoteID != Guid.Empty))
                                    {
                                        success = Current_SaveQuoteToServer(Quote);
                                    }
                                    else
                                    {
                                        AppObject.LocalDataAccess.UpdateQuoteDirtyBit(Quote.QuotationID, LocalQuoteDirtyBit.DB_UNCLEANED);
                                    }

                                    //failed user probably cancelled out??  well, we didnt save to server so we cant proceed.
                                    //we still saved the quote locally, but the in application state will need to be synchronized
                                    if (success == false)
                                    {
                                        return false;
                                    }
                                }
                            }

                            //*******************************************
                            //IMPORTANT:  need to do this BEFORE saving so new name is stored during the save
                            if (bCurrentQuoteOpen && (CQ.oCurrentOpenQuote.Status == QuoteStatus.AutoQuote && CQ.oCurrentOpenQuote.ChildType != ChildQuoteTypes.LinearProduct))
                            {
                                // Template info has to be captured here, because the name it
                                // stores must be in place for the updates that follow.
                                m_oQuoteControl.SaveTemplateInfo(CQ.oCurrentOpenQuote.QuotationID);
                            }
                            //******************************************

                            //update currentquote structure with current info (if open)
                            if (bCurrentQuoteOpen && m_oCQ.ContainsKey(Quote.QuotationID))
                            {
                                //*****************
                                // ONLY LOCKED IN THE QUOTE DIRTY STATUS Q IN MASTER CONTROL> CALLING CLOSEQUOTE MAKES IT SAVE TWO TIMES.. TO COUNTER THIS WE CALL RELATED CODE HERE
                                if (AppObject.AppConfig.StorePONumberONSave)
                                {
                                    // PO handling is called here directly so that closing the
                                    // quote does not trigger a second save.
                                    m_oQuoteControl.POCheck(true, false, CQ.oCurrentOpenQuote.QuotationID);
                                }
                                //****************

                                Form_UpdateTheUniverse(false, false);
                                Current_UpdateToolbarButtons(CQ.oCurrentOpenQuote);

                                //update the dirty status of the according to if needed.
                                if (fStatus)
                                {
                                    // The quote is marked clean only when Form_SaveQuote
                                    // succeeded. The struct copy is written back to m_oCQ because
                                    // CQ is a local value.
                                    CQ.eIsDirty = DirtyStatus.None;
                                    CQ.QuoteOpenAsDirty = false;
                                }
                                m_oCQ[Quote.QuotationID] = CQ;
                            }

                            //This membered function will cover all of the Applicable save operations.  All of the Server save changes needed to be moved to the Current_SaveQuote() so we dont keep reimplementing the save routines differently all over the place.

                            if (fIsManufacturer)
                            {
                                //Update the time stamp on the machine/user
                                if (UpdateTimeStamp && fIsManufacturer && AppObject.RemoteDataAccessSQL != null)
                                {
                                    
                                    // DateTime.MinValue is passed as the timestamp when the quote
                                    // is recorded against this machine and user.
                                    AppObject.RemoteDataAccessSQL.AddQuoteToUserAndMachine(Quote.QuotationID, DateTime.MinValue, AppObject.User.MachineID, AppObject.User.UserID);
                                    AppObject.RemoteDataAccessSQL.PostDownloadQuoteMessage(Quote);
                                }

                                //Update data displayed in Project Control
                                ArrayList oAL = new ArrayList();
                                oAL.Add(Quote.QuotationID);
                                this.projectControl1.AddRecentQuotes(oAL);
                                projectControl1.UpdateQuote(Quote.QuotationID);
                                if (bCurrentQuoteOpen && Reopen && fStatus)
                                {//was just saved so just lightly reopen it
                                    // Current_OpenQuote rebuilds the m_oCQ entry, so ParentQuote
                                    // is captured first and written back into the new entry
                                    // afterwards.
                                    clsQuotation otqParent = CQ.ParentQuote;
                                    Current_OpenQuote(CQ.oCurrentOpenQuote.QuotationID, false, AppObject.User.ApplicationPreferences.DefaultStartTab, true, true, false, false, false, string.Empty, false);
                                    CQ.ParentQuote = otqParent;
                                    if (m_oCQ.ContainsKey(CQ.oCurrentOpenQuote.QuotationID))
                                    {
                                        CurrentQuote local = m_oCQ[CQ.oCurrentOpenQuote.QuotationID];
                                        local.ParentQuote = otqParent;
                                        m_oCQ[CQ.oCurrentOpenQuote.QuotationID] = local;

                                        if (reloadTouchQuoteAssessment)
                                        {
                                            m_oQuoteControl.DisplayQuote(Quote.QuotationID, CommonLibrary.QuoteTabs.LineItems);
                                            m_oQuoteControl.OpenAssessmentForm(Quote.QuotationID);
                                        }
                                    }
                                    projectControl1.SelectQuote(Quote.QuotationID, false);
                                    projectControl1.UpdateMe();
                                }
                            }
                            else if (bCurrentQuoteOpen && fStatus)
                            {
                                //this is a key function because it loads all remappable attributes on external quote open, updating the attributes loaded to the current datasources.
                                Quote.LoadedLineItemMasterIDs = AppObject.LocalDataAccess.GetLineItemMasterIDS(Quote.QuotationID); //update because this is where the loaddataguid is set so we can compare dirty line items later
                                Quote.SetLoadedLineItemMasters(true); //set against quote cache
                                m_oQuoteControl.UpdateQuoteTabName(Quote.QuotationID);
                                projectControl1.SelectQuote(Quote.QuotationID, false);
                                //FINAL UPDATE OF DISPLAY_-----
                                projectControl1.UpdateQuote(Quote.QuotationID);

                                // fResult is always true at this point, so only the programming
                                // point flag decides whether the quote is reopened.
                                if (beforeSaveQuoteParameter.ReOpenQuoteAfterSaveForExternalUser && fResult)
                                {
                                    //ASSUME Reopen + FStatus
                                    Current_OpenQuote(CQ.oCurrentOpenQuote.QuotationID, false, AppObject.User.ApplicationPreferences.DefaultStartTab, 
                                                      beforeSaveQuoteParameter.PromptForLoadFromServerDuringReOpenQuoteAfterSaveForExternalUser, true, 
                                                      false, false, false, string.Empty, false);

                                    if (bCurrentQuoteOpen && reloadTouchQuoteAssessment)
                                    {
                                        m_oQuoteControl.DisplayQuote(Quote.QuotationID, CommonLibrary.QuoteTabs.LineItems);
                                        m_oQuoteControl.OpenAssessmentForm(Quote.QuotationID);
                                    }
                                }
                                else if (reloadTouchQuoteAssessment)
                                {
                                    m_oQuoteControl.OpenAssessmentForm(Quote.QuotationID);
                                }
                            }

                            //Update any tab header info changed during Protection or other programming points.
                            m_oQuoteControl.AfterQuoteSave();

                            //continue with protection on save functionality - return false and suppress dirty bit reset if prompt during quote open not checked (save and stay open)
                            fResult = m_oProgrammingPoints.AfterQuoteSave(Quote, AppObject);

                            // Printing after save happens only for a standard save that succeeded
                            // on an open quote.
                            if (fResult && fStatus && bCurrentQuoteOpen && saveContext == QuoteSaveContext.StandardSave) //PP-3045
                            {
                                PrintAfterSaveOrSubmit(Quote, ReportPrintingContextFlags.AfterSave);
                            }

                            if (fResult != true)
                            {
                                AppObject.QuoteReOpen = false;
                            }

                            //close quote and open from server for external users after further splitting the quote
                            //for manufacturer, this is done in correspondece to submission to ccs.
                            if (Quote.Status == QuoteStatus.Engineering && !AppObject.User.Manufacturer)
                            {
                                // External users close an engineering-pending quote after saving.
                                // For manufacturers this is done on submission instead.
                                Current_CloseQuote(true, false, Quote);
                            }

                            // A quote that passed every guard returns the programming point
                            // result, not fStatus.
                            return fResult;
                        }
                    }
                }
            }
            // This is reached only when validation, the lock check, header errors or a reorder or
            // client guard stopped the save, and fStatus is still false.
            return fStatus;
        }




        /// <summary>
        /// Returns true only for a quote open in a tab whose dirty status is not None. A quote that is
        /// not open is never reported as dirty.
        /// </summary>
        private bool CheckDirtyQuote(Guid gQuoteID)
        {
            bool isdirty = false;
            if (m_oCQ.ContainsKey(gQuoteID))
            {
                if ((m_oCQ[gQuoteID].eIsDirty != DirtyStatus.None))
                {
                    isdirty = true;
                }
            }
            return isdirty;
        }


        // ************************************
        // HANDLES THE ON CLICK OF this form QUOTE:CLOSE:All BUT THIS
        // ************************************
        private void OnCloseAllButThis(object sender, EventArgs e)
        {
            CloseAllButThis(m_oQuoteControl.CurrentQuote.QuotationID);
        }

        private bool CloseAllButThis(Guid oQuoteID)
        {
            string strQuotenames = "";
            bool missingoneclosedquote = false;

            // Keyed by tab position, so the quotes close in tab order. Two quotes reporting the
            // same position would make Add throw.
            SortedList<int, CurrentQuote> quotestoclose = new SortedList<int, CurrentQuote>();

            foreach (CurrentQuote oQuote in m_oCQ.Values)
            {
                if (oQuoteID != oQuote.oCurrentOpenQuote.QuotationID)
                {
                    quotestoclose.Add(m_oQuoteControl.GetQuoteTabPosition(oQuote.oCurrentOpenQuote.QuotationID), oQuote);
                }
            }

            //close all but this tab
            foreach (CurrentQuote oQuote in quotestoclose.Values)
            {
                // A quote that fails to close, such as one where the user cancels, is named in the
                // message. Its QuoteNumber is used, or its name when the number is empty.
                if (!Current_CloseQuote(false, false, oQuote.oCurrentOpenQuote))
                {
                    if (!missingoneclosedquote)
                    {
                        strQuotenames += (oQuote.oCurrentOpenQuote.QuoteNumber == "" ? oQuote.oCurrentOpenQuote.QuotationName : oQuote.oCurrentOpenQuote.QuoteNumber);
                    }
                    else
                    {
                        strQuotenames += ", " + (oQuote.oCurrentOpenQuote.QuoteNumber == "" ? oQuote.oCurrentOpenQuote.QuotationName : oQuote.oCurrentOpenQuote.QuoteNumber);
                    }
                    missingoneclosedquote = true;
                }
            }

            quotestoclose.Clear();

            if (missingoneclosedquote)
            {
                MessageBox.Show(strQuotenames + CenterpointResources.Strings.DidNotCloseCorrectly, CenterpointResources.Strings.FailedClose, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            return true;

        }



        // ************************************
        // HANDLES THE ON CLICK OF this form QUOTE:CLOSE:CURRENT QUOTE
        // ************************************
        private void OnCurrentCloseQuote(object sender, EventArgs e)
        {
            Current_CloseQuote();
        }

        private bool OnCloseQuote(Guid quoteID)
        {
            bool blnRes = false;
            //close quote
            if (m_oQuoteControl.CurrentQuote.QuotationID != quoteID)
            {
                if (m_oCQ.ContainsKey(quoteID))
                {
                    // A quote that is not the current one is closed only if it is open in m_oCQ.
                    // Otherwise the result stays false.
                    blnRes = Current_CloseQuote(false, false, m_oCQ[quoteID].oCurrentOpenQuote);
                }
            }
            else
            {
                blnRes = Current_CloseQuote();
            }
            return blnRes;
        }


        /// <summary>
        /// creates a quote from another quote, but in template form
        /// </summary>
        /// <param name="quoteId"></param>
        private void CreateQuoteFromTemplate(Guid quoteId)
        {
            CommonLibrary.Quotation.clsQuotation quote = null;

            if (m_oCQ.ContainsKey(quoteId))
            {
                quote = m_oCQ[quoteId].oCurrentOpenQuote;
            }
            else
            {
                quote = oSQO.LoadQuote(quoteId, true, false, AppObject.AppConfig.ApplicationName, false);
                // Returns with nothing done when the quote is neither open nor loadable.
                if (quote == null) return;
            }

            CommonLibrary.Quotation.clsQuotation otqNew=null;
            if (quote != null && CreateFromTemplateShared.CreateQuoteFromTemplateQuote(quote, out otqNew, AppObject, m_oProgrammingPoints, this))
            {
                UpdateQuoteHeaderForCopy(otqNew);

                CurrentQuote udtCQNew = new CurrentQuote();
                udtCQNew.oCurrentOpenQuote = otqNew;
                udtCQNew.eCurrentQuoteSource = CurrentQuoteSource.FROMLIB;
                udtCQNew.eOpenedLockStatus = OpenedLockStatus.UNLOCKED;

                if (otqNew.QuotationID != Guid.Empty)
                {
                    udtCQNew.oCurrentOpenQuote.QuotationID = otqNew.QuotationID;
                }

                if (udtCQNew.oCurrentOpenQuote != null)
                {
                    projectControl1.AddOpenQuote(udtCQNew.oCurrentOpenQuote);
                    // The quote is registered in m_oCQ before the tab is added, so the tab and the
                    // world update can find it by ID.
                    m_oCQ.Add(udtCQNew.oCurrentOpenQuote.QuotationID, udtCQNew);
                    udtCQNew.oCurrentOpenQuote.OnSetQuoteDirty(false, udtCQNew.oCurrentOpenQuote);
                    // IsNewQuote is true only while the tab is built and the world is updated,
                    // then it is cleared.
                    udtCQNew.oCurrentOpenQuote.IsNewQuote = true;

                    m_oQuoteControl.AddQuoteTab(udtCQNew.oCurrentOpenQuote, AppObject.Clone(), false, null, true, null);
                    Form_UpdateTheWorld(udtCQNew.oCurrentOpenQuote);
                    udtCQNew.oCurrentOpenQuote.IsNewQuote = false;
                }
            }
        }



        private bool Current_CloseQuote()
        {
            return Current_CloseQuote(false, false, m_oQuoteControl.CurrentQuote);
        }

        private bool Current_CloseQuote(bool fJustDoIt)
        {
            return Current_CloseQuote(fJustDoIt, false, m_oQuoteControl.CurrentQuote);
        }

        private bool Current_CloseQuote(bool fJustDoIt, bool bReOpeningCurrentQuote, clsQuotation oQuote)
        {
            bool fRes = false;
            // The ref result is thrown away, and the final flag is passed as false.
            return Current_CloseQuote(fJustDoIt, bReOpeningCurrentQuote, oQuote, ref fRes, false);
        }


        #endregion members
    }
}
