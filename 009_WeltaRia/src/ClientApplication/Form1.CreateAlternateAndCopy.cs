/*
 * Creates an alternate of a quote and hosts small handlers that forward CustomUI and
 * programming-point events into quote operations. OnCreateAlternateWithOptions takes the quote
 * from m_oCQ if it is already open, or loads it with a lock. It then starts the quote's vendors,
 * runs programming-point hooks at fixed steps, gets options from a dialog when none are given,
 * clones the quote, re-prices lines, runs global or series changes, and saves the clone. Its
 * finally block always stops started vendors and releases any lock it took, and timing records are
 * written only when it succeeds. The other methods share the same state (m_oCQ, m_oQuoteControl,
 * m_oProgrammingPoints, AppObject) and follow the same load, lock and unlock pattern.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using System.Drawing;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Globalization;
using System.Runtime.Remoting;
using WeltaRia.ClientApplication.CustomUI;
using ZALDETIA.ApplicationObject;
using ZALDETIA.HelperClasses;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CustomUIFramework.Events;
using System.Drawing.Drawing2D;
using IDataAccessLib = ZALDETIA.IDataAccess;
using GlobalChanges = ZALDETIA.GlobalChanges;
using WeltaRia.SpecialOrder;

namespace WeltaRia.ClientApplication
{
    public partial class Form1 : System.Windows.Forms.Form
    {
        /// <summary>
        /// Returns true only after the alternate has been saved and displayed; every cancelled
        /// dialog or refusing hook returns false. Returns inside the try still run the finally, so
        /// vendors are stopped and the lock is released on every path after loading.
        /// </summary>
        public bool OnCreateAlternateWithOptions(Guid quoteID, CreateAlternateOptions options)
        {
            // dtStart marks the start of the whole operation; the four timestamps below measure
            // the dialog and the change process so they can be left out of one timing record.
            DateTime dtStart = DateTime.Now;
            // These stay at MinValue when no dialog is shown or no change process runs, so their
            // differences work out to zero.
            DateTime timeToChooseOptions = DateTime.MinValue;
            DateTime timeAfterChoosingOptions = DateTime.MinValue;
            DateTime timeBeforeRunningChangeProcesses = DateTime.MinValue;
            DateTime timeAfterRunningChangeProcesses = DateTime.MinValue;
            // Decides two things: whether this method must take and release a lock, and whether
            // the existing CurrentQuote entry in m_oCQ is reused.
            bool fWasQuoteAlreadyOpened = false;
            // True only while this method holds a lock it took itself; the finally block unlocks
            // when it is still true.
            bool fLockStatus = false;
            // Set only after StartNeededVendors returns, so the finally block calls StopVendors
            // only when the start completed.
            bool fVendorsStarted = false;          // was there remote access used?
            // Stays null unless the quote is open and is also the one on screen, in which case its
            // selected line item masters are pre-selected in the dialog.
            List<Guid> liMasterIDsToPreSelect = null;

            if (!CanOpenQuote())
                return false;

            clsQuotation oQuote = null;

            // An open quote already holds its lock, so it is used as it is.
            fWasQuoteAlreadyOpened = m_oCQ.ContainsKey(quoteID);

            if (fWasQuoteAlreadyOpened)
            {
                oQuote = m_oCQ[quoteID].oCurrentOpenQuote;
                
                // Pre-selection applies only when the quote being altered is the current quote in
                // the quote control, not just any open quote.
                if (m_oQuoteControl.CurrentQuote.QuotationID == quoteID)
                    //pre-select the lineitem or specified LIMs that are selected/current visible
                    liMasterIDsToPreSelect = m_oQuoteControl.MasterControls[quoteID].GetSelectedLIMIDs();
            }
            
            if (!fWasQuoteAlreadyOpened)
            {
                // IF already managing the quote, then the app has already obtained the lock.
                // Manufacturer mode must obtain the lock.
                var oLineOptions = new IDataAccessLib.LineLoadingOptions() { CheckLocking = true, LoadUnitConfigurations = true};
                // Loads with CheckLocking set. A null result returns before the try block, so
                // there is no lock or vendor to release.
                oQuote = oSQO.LoadQuoteThreaded(quoteID, oLineOptions);
                if (oQuote == null)
                    return false;
                // From here on the lock belongs to this call.
                fLockStatus = true;
            }

            try
            {
                // get the dirty data from the PocketPC. (comes like PK numbers might have changed)
                AppObject.GetQuoteDirtyData(oQuote);

                //Start the vendors needed for this Quote instance and have the DealerVendorFromCurrentQuoteAccess class
                //start the vendors for this instance of this quote (if some vendor is missing)
                ((DealerVendorProcessList)AppObject.VendorProcessList).StartNeededVendors(oQuote, true, AppObject.NetworkIsAvailable);
                fVendorsStarted = true;

                //Use the Dealer users' security (read only mode) for when we save the object.
                AppObject.User.SetUserSecurity(((DealerVendorProcessList)AppObject.VendorProcessList).GetVendorSecurity(AppObject.AppConfig));

                // BeforeCreateAlternate can cancel the whole operation, and its
                // HidePriceOverrideForm result is used again later.
                BeforeCreateAlternateParameters oCreateAlternateParams = new BeforeCreateAlternateParameters(oQuote, AppObject);

                BeforeCreateAlternateResults oBeforeCreateAlternateResults =
                    m_oProgrammingPoints.BeforeCreateAlternate(oCreateAlternateParams);

                if (!oBeforeCreateAlternateResults.IsSuccess)
                    return false;

                // A fresh CurrentQuote is used for a quote that is not open, and the m_oCQ entry
                // for an open one. It goes by ref to CheckForPKDownloadRequired, which also sets
                // fIsThereRemotePricing.
                CurrentQuote oCurrentOpenQuote = new CurrentQuote();

                if (fWasQuoteAlreadyOpened)
                    oCurrentOpenQuote = m_oCQ[quoteID];

                bool fIsThereRemotePricing = false;

                if (!CheckForPKDownloadRequired(oQuote, true, ref oCurrentOpenQuote, ref fIsThereRemotePricing, true, true))
                    return false;

                // The remote-pricing result from the download check feeds this check.
                CreateAlternateStatic.AlternateCanBeCreatedReactive(oQuote, AppObject, fIsThereRemotePricing);

                // Both flags are taken from the original quote and passed to the clone and to
                // ResetLIMFieldsForCopy, so the two steps agree.
                bool fRemoveApprovalInfo = SpecialOrderShared.RemoveSpecialOrderApprovalOnCopy(oQuote, AppObject);

                bool fResetBOMInfo = SpecialOrderShared.ResetSpecialOrderBOMOnCopy(oQuote.HasSpecialOrderLines(), AppObject);

                // Null options means an interactive call. Only this path shows the dialog and
                // records its timing, and a result other than OK cancels.
                if (options == null)
                {
                    using (FormAlternateQuote frm = new FormAlternateQuote(this.Icon, oQuote, AppObject))
                    {
                        if (liMasterIDsToPreSelect != null)
                            frm.PreSelectedLIMs = liMasterIDsToPreSelect;

                        timeToChooseOptions = DateTime.Now;
                        DialogResult oDialogResult = frm.ShowDialog(this);
                        timeAfterChoosingOptions = DateTime.Now;

                        if (DialogResult.OK != oDialogResult)
                            return false;

                        options = frm.ChosenOptions;
                    }
                }

                // The wait cursor covers only the clone step, not the later prompts.
                Cursor.Current = Cursors.WaitCursor;

                // fUpdateLineItems is the opposite of the integration setting. With integration on
                // it is false, so the original line IDs are gathered here and used after cloning
                // to give the clone new IDs.
                bool fUpdateLineItems = !AppObject.AppConfig.IntegrateUpdateLineItemsIntoAlternateOptionChanges;

                List<Guid> liLineIDs = null;

                if (!fUpdateLineItems)
                {
                    liLineIDs = new List<Guid>();
                    oQuote.RetrieveLineIDs(null, liLineIDs);
                }

                // Every later step works on oNewQuote. oQuote is kept only as the source for
                // comparisons, the save flag and child quote data.
                clsQuotation oNewQuote = CreateAlternateStatic.CloneQuoteForAlternate(AppObject, oQuote, options, fRemoveApprovalInfo, fResetBOMInfo, m_oProgrammingPoints);

                Cursor.Current = Cursors.Default;

                KeepOverridePricesQuoteAnswer oKeepOverridePricesAnswer = null;

                bool fKeepCustomerPricing = false;
                bool fKeepDealerPricing = false;

                // When the hook hides the price-override form, both keep flags stay false.
                // Otherwise any result other than OK from the prompt cancels.
                if (!oBeforeCreateAlternateResults.HidePriceOverrideForm)
                {
                    if (FormPriceOverRide.DetermineIfKeepOverridePricesQuote(oNewQuote, AppObject.User.ApplicationPreferences,
                        AppObject.AppConfig, AppObject.User.ValidateSecurity("EditDlrPrice") || AppObject.User.ValidateSecurity("EditCustomPriceMods"),
                        this, false, false, out fKeepDealerPricing, out fKeepCustomerPricing) != DialogResult.OK)
                    {
                        return false;
                    }
                }

                // This answer object is passed only to the global changes process.
                oKeepOverridePricesAnswer = new KeepOverridePricesQuoteAnswer();

                oKeepOverridePricesAnswer.KeepDealerPricing = fKeepDealerPricing;
                
                oKeepOverridePricesAnswer.KeepCustomerPricing = fKeepCustomerPricing;

                //we don't have "programming points" for a normal copy but I think there should be one, so here we are for
                //the Special Order plugin. If AlternateOption changes happen as well in an ALternate then there
                //will be a programming points for that as well.
                if(!m_oProgrammingPoints.DuringCreateAlternateAfterLinesSelected(oNewQuote, AppObject))
                    return false;
                
                // Security is updated from the new quote's header before the header is updated for
                // copying.
                UpdateUserSecurityWithQuoteHeaderSettings(oNewQuote, true);

                UpdateQuoteHeaderForCopy(oNewQuote);

                //update things like DealerCost with the pocketPC pricing
                //which is not picked up by currentquote's lineitemcollection
                if (oNewQuote.LineItemMasterCount() > 0)
                {
                    // Lines are re-priced here when there are lines and either no change type is
                    // chosen or integration is off. With integration on and a change type chosen,
                    // re-pricing waits until the change process has run further below.
                    if ((options.ChangeType == CreateAlternateOptions.AlternateChangeTypes.None) || (!AppObject.AppConfig.IntegrateUpdateLineItemsIntoAlternateOptionChanges))
                    {
                        bool fUpdatePkVersion = false;
                        BeforeAndAfterQuoteUpdatePKInfo oBeforeUpdatePkInfo = new BeforeAndAfterQuoteUpdatePKInfo(AppObject, oNewQuote, oQuote, fKeepDealerPricing, fUpdatePkVersion);

                        //Only programming point call that occurs before updating quotes
                        if (!m_oProgrammingPoints.BeforeQuoteUpdatePK(oBeforeUpdatePkInfo))
                            return false;

                        if (oBeforeUpdatePkInfo.UpdateQuoteHeader)
                            UpdateQuoteHeaderForCopy(oNewQuote);

                        // Forcing the PK version update also marks remote pricing. The flag stays
                        // set for the later re-pricing block.
                        if (AppObject.AppConfig.ForcePKVersionUpdateOnAlternateCreation)
                            fIsThereRemotePricing = true;
                        var oBeforeAltQuoteWarningParam = new BeforeAlternateQuoteWarningParam(AppObject, oNewQuote, ChangeType.Standard, fKeepDealerPricing, fKeepCustomerPricing);
                        var oResultConf = m_oProgrammingPoints.BeforeAlternateQuoteWarning(oBeforeAltQuoteWarningParam);
                        // A hook result with SkipUpdatePK skips the update without cancelling.
                        // Otherwise any result other than OK from PerformUpdateLineItems cancels.
                        // Here no list of line item masters is passed; the later block passes one.
                        if (!oResultConf.SkipUpdatePK &&
                            (PerformUpdateLineItems(oNewQuote, fKeepDealerPricing, oNewQuote.GetSpecialHeaderDataBool("ScreensRequired"), fKeepCustomerPricing,
                            AppObject.AppConfig.ForcePKVersionUpdateOnAlternateCreation,
                            fIsThereRemotePricing, true, false, null, CultureInfo.InvariantCulture.LCID) != DialogResult.OK)) // Set programming point
                        {
                            return false;
                        }
                    }
                }

                // True only when the setting is IntegratedAltsOnly.
                bool fAllowVendorIndependentChanges = AppObject.AppConfig.AllowVendorIndependentPricingChanges == AllowVendorIndependentPricingChanges.IntegratedAltsOnly;

                //ATIPricingEngine field updating
                oNewQuote.ResetLIMFieldsForCopy(
                    fRemoveApprovalInfo,
                    AppObject.AppConfig.PKSetsSpecialOrderPrice,
                    fAllowVendorIndependentChanges,
                    fResetBOMInfo);

                //update things like the total quote line in the quote informatino display
                UpdateQuotePricing(oNewQuote);                

                // The header is applied once more after re-pricing, but only when the header XML
                // exists.
                if (oNewQuote.QuoteHeader.QuoteHeaderXML != null)
                    UpdateQuoteHeaderForCopy(oNewQuote);

                // Only the None, GlobalChanges and GlobalChangesSeries cases can set this; any
                // other change type falls to default, leaves it false and cancels below.
                bool fRunChangeProcessForAlternate = false;

                List<Guid> liLineItemMastersToRePricePKLater = null;

                // None runs no process. The two change cases time their process and may return a
                // list of line item masters that the later re-pricing treats differently.
                switch (options.ChangeType)
                {
                    case CreateAlternateOptions.AlternateChangeTypes.None:
                        fRunChangeProcessForAlternate = true;
                        break;
                    case CreateAlternateOptions.AlternateChangeTypes.GlobalChanges:
                            timeBeforeRunningChangeProcesses = DateTime.Now;
                        fRunChangeProcessForAlternate = GlobalChanges.GlobalChangesStatic.RunGlobalChangesForAlternate(ref liLineItemMastersToRePricePKLater, m_oProgrammingPoints, oNewQuote, AppObject, this, oKeepOverridePricesAnswer, options.GlobalChangeOptions);
                            timeAfterRunningChangeProcesses = DateTime.Now;
                        break;

                    case CreateAlternateOptions.AlternateChangeTypes.GlobalChangesSeries:
                            timeBeforeRunningChangeProcesses = DateTime.Now;
                        // The series process fills the list through out; the global process
                        // receives it by ref, starting from null.
                        fRunChangeProcessForAlternate = GlobalChanges.SeriesChangesStatic.RunSeriesChangesForAlternate(out liLineItemMastersToRePricePKLater, m_oProgrammingPoints, oNewQuote, AppObject, this, options.SeriesChangeOptions);
                            timeAfterRunningChangeProcesses = DateTime.Now;
                        break;
                            default:
                        break;
                }

                if (!fRunChangeProcessForAlternate)
                    return false;

                // Totals are recalculated again only when a change process may have altered lines.
                if (options.ChangeType != CreateAlternateOptions.AlternateChangeTypes.None)
                    UpdateQuotePricing(oNewQuote);

                // Takes the already-open flag so the copy can depend on whether the source quote
                // is open.
                CopyExtraPricingData(oQuote, oNewQuote, fWasQuoteAlreadyOpened);

                //PocketPC integrate the copying of lines when making an alt?
                if (AppObject.AppConfig.IntegrateUpdateLineItemsIntoAlternateOptionChanges)
                {
                    // Builds the re-price list. It holds every line item master that is not in the
                    // list returned by the change process, plus any that has special order lines.
                    // Example: masters A, B, C and a returned list {B, C}, where C has special
                    // order lines, gives {A, C}. A null list gives all masters.
                    if ((options.ChangeType == CreateAlternateOptions.AlternateChangeTypes.GlobalChanges) || 
                        (options.ChangeType == CreateAlternateOptions.AlternateChangeTypes.GlobalChangesSeries))
                    {
                        List<Guid> liLimIDsToReprice = new List<Guid>();
                        foreach (clsLineItemMaster oCurrentLim in oNewQuote.LineItemMasters)
                        {
                            Guid gCurrentLimID = oCurrentLim.LineItemMasterID;

                            if ((liLineItemMastersToRePricePKLater == null) || (!liLineItemMastersToRePricePKLater.Contains(gCurrentLimID)) || (oCurrentLim.SpecialOrderLineCount() > 0))
                                liLimIDsToReprice.Add(gCurrentLimID);
                        }

                        bool fUpdatePkVersion = false;
                        BeforeAndAfterQuoteUpdatePKInfo oBeforeUpdatePkInfo = new BeforeAndAfterQuoteUpdatePKInfo(AppObject, oNewQuote, oQuote, fKeepDealerPricing, fUpdatePkVersion);

                        // Hooks and re-pricing run only when at least one master needs it.
                        if (liLimIDsToReprice.Count > 0)
                        {
                            //Only programming point call that occurs before updating quotes
                            if (!m_oProgrammingPoints.BeforeQuoteUpdatePK(oBeforeUpdatePkInfo))
                                return false;

                            if (oBeforeUpdatePkInfo.UpdateQuoteHeader)
                                UpdateQuoteHeaderForCopy(oNewQuote);

                            if (AppObject.AppConfig.ForcePKVersionUpdateOnAlternateCreation)
                                fIsThereRemotePricing = true;
                            var oBeforeAltQuoteWarningParam = new BeforeAlternateQuoteWarningParam(AppObject, oNewQuote, ChangeType.GlobalChanges, fKeepDealerPricing, fKeepCustomerPricing);
                            var oResultConf = m_oProgrammingPoints.BeforeAlternateQuoteWarning(oBeforeAltQuoteWarningParam);
                            if (!oResultConf.SkipUpdatePK &&
                                (PerformUpdateLineItems(oNewQuote, fKeepDealerPricing, oNewQuote.GetSpecialHeaderDataBool("ScreensRequired"), fKeepCustomerPricing,
                                AppObject.AppConfig.ForcePKVersionUpdateOnAlternateCreation,
                                fIsThereRemotePricing, true, false, liLimIDsToReprice, CultureInfo.InvariantCulture.LCID) != DialogResult.OK)) // set programming point
                            {
                                return false;
                            }
                        }
                    }
                }

                //change names of the lines that were copied sep on main
                if (!fUpdateLineItems)
                {
                    // New line item IDs are generated for each master in the clone, checked
                    // against the IDs gathered from the original.
                    foreach (clsLineItemMaster oLineItemMaster in oNewQuote.LineItemMasters)
                        LineItemMasterHelper.GenerateNewLineItemIDs(oLineItemMaster, liLineIDs);

                    // The masters queued for deletion also get new IDs, but only when the
                    // copy-lines checkbox setting is on.
                    if (AppObject.AppConfig.DisplayCopyLinesCheckBox)
                    {
                        foreach (clsLineItemMaster oLineItemMaster in oNewQuote.LineItemMasterListToDelete)
                            LineItemMasterHelper.GenerateNewLineItemIDs(oLineItemMaster, liLineIDs);
                    }
                }

                // AfterCreateAlternate is the last hook that can cancel before anything is saved.
                if (!m_oProgrammingPoints.AfterCreateAlternate(new AfterQuoteCopyOrAlternateInfo(AppObject, oQuote, oNewQuote, fKeepDealerPricing, fKeepCustomerPricing)))
                    return false;

                oSQO.UpdateChildQuoteFlag(oQuote); //have to update the flag in case we run alternate twice.

                // For non-manufacturer users the original is marked for saving unless it is
                // already marked DeleteSave, so that mark is not replaced.
                if (!AppObject.User.Manufacturer)
                {                    
                    if (AppObject.LocalDataAccess.GetQuoteDirtyBit(oQuote.QuotationID) != (int)LocalQuoteDirtyBit.DeleteSave)
                    {
                        AppObject.LocalDataAccess.UpdateQuoteDirtyBit(oQuote.QuotationID, LocalQuoteDirtyBit.Save);
                    }
                }

                //Let CQ object know of parents Child Quotes.
                foreach ( Guid key in m_oCQ.Keys)
                {
                    if (m_oCQ[key].ParentQuote != null && m_oCQ[key].ParentQuote.QuotationID == oQuote.QuotationID)
                    {
                        var oQuoteToUpdate = m_oCQ[key];
                        oQuoteToUpdate.ParentQuote.ChildQuotes.Clear();
                        oQuoteToUpdate.ParentQuote.ChildQuotes.AddRange(oQuote.ChildQuotes);
                    }
                }
            
                CopyDealerVendorQuotes(oNewQuote, false);

                // This has to be done BEFORE saving the alt quote and should be done AFTER generating ids of the lineitems
                // so we can correct lineids in the attachment data.
                if (AppObject.User.Manufacturer)
                {
                    // Server time is read only when remote SQL access exists.
                    if (AppObject.RemoteDataAccessSQL != null)
                        oNewQuote.LastServerUpdate = AppObject.RemoteDataAccessSQL.GetServerTime();

                    AppObject.LocalDataAccess.UpdateUserRecentQuotesTable(oNewQuote.QuotationID, AppObject.User.UserID);
                }

                // This hook's return value is ignored, so it cannot cancel the save.
                m_oProgrammingPoints.BeforeQuoteSaveEvent(new SaveQuoteInfo(AppObject, oNewQuote));
                
                oSQO.SaveQuote(oNewQuote, true, true);

                //if we loaded it with a lock for this thread only, then we need to return the lock.
                if (fLockStatus)
                {
                    // The lock is released right after the save, and the flag is cleared so the
                    // finally block does not unlock a second time.
                    AppObject.DataAccess.UnlockQuote(quoteID, AppObject.DataAccess.UserID);
                    fLockStatus = false;
                }

                // Only manufacturers get the new quote added to the recent list in the project
                // control.
                if (fIsManufacturer)
                {
                    ArrayList alArrayList = new ArrayList();
                    alArrayList.Add(oNewQuote.QuotationID);
                    projectControl1.AddRecentQuotes(alArrayList);
                }

                // The original is shown again only if it was open before this call.
                if (fWasQuoteAlreadyOpened)
                    m_oQuoteControl.DisplayQuote(oQuote.QuotationID, null);

                projectControl1.UpdateMe();

                m_oQuoteControl.RefreshWFQ();
                projectControl1.ForceLoadChildren(quoteID);

                //Should we even open the window if the GC is run?
                if (oNewQuote.DealerVendors.Count == 0)
                    Current_OpenQuote(oNewQuote.QuotationID, false,
                        AppObject.User.ApplicationPreferences.DefaultStartTab, true,
                        true, false, false, true, string.Empty, false);
            }
            finally
            {
                // Runs on every exit after loading, including early returns and exceptions.
                if (fVendorsStarted)
                    ((DealerVendorProcessList)AppObject.VendorProcessList).StopVendors(false, false);

                if (fLockStatus)
                    AppObject.DataAccess.UnlockQuote(quoteID, AppObject.DataAccess.UserID);
            }

            // Example: 4000 ms in the dialog and 2500 ms of global changes give 6500. The
            // CreateAlternateBeforeClone record then starts 6500 ms after dtStart, so user wait
            // and change time are left out of it.
            int nTimeToRunChangeProcesses = (int) ((timeAfterChoosingOptions - timeToChooseOptions).TotalMilliseconds
                + (timeAfterRunningChangeProcesses - timeBeforeRunningChangeProcesses).TotalMilliseconds);

            AppObject.InsertPerformanceRecordTimed(dtStart.AddMilliseconds(nTimeToRunChangeProcesses), DateTime.Now,
                CommonLibrary.PerformanceData.TimedInfoOperation.CreateAlternateBeforeClone,
                true, CommonLibrary.ConfiguratorTypes.NoConfigurator);

            // The CreateAlternate record covers the full elapsed time, including the dialog.
            AppObject.InsertPerformanceRecordTimed(dtStart, DateTime.Now,
                CommonLibrary.PerformanceData.TimedInfoOperation.CreateAlternate, true, CommonLibrary.ConfiguratorTypes.NoConfigurator);

            AppObject.InsertPerformanceRecordOperationTotals(CommonLibrary.PerformanceData.OperationType.QuoteAlternateCreated, true, CommonLibrary.ConfiguratorTypes.NoConfigurator);

            return true;
        }
            
        /// <summary>
        /// Only the boolean result is passed back to the event args; customResult is discarded.
        /// </summary>
        private void OnSuggestionTriggeredActionEventFromCustomUI(SuggestionTriggeredActionFromCustomRegionEventArgs args)
        {
            string customResult = string.Empty;
            args.Result = RunSuggestionTriggeredAction(args.OriginalQuoteID, args.SuggestionInformation, ref customResult);
        }
        /// <summary>
        /// Refreshes the current quote and keeps its displayed tab, then marks it dirty. It relies
        /// on a current quote and a MasterControls entry for it.
        /// </summary>
        private void OnRefreshQuoteDisplayFromProgrammingPoints(RefreshQuoteDisplayFromCustomRegionEventArgs args)
        {
            m_oQuoteControl.UpdateQuoteTabName(m_oQuoteControl.CurrentQuote.QuotationID);
            m_oQuoteControl.DisplayQuote(m_oQuoteControl.CurrentQuote.QuotationID, m_oQuoteControl.MasterControls[m_oQuoteControl.CurrentQuote.QuotationID].CurrentDisplayedTab);
            m_oQuoteControl.CurrentQuote.OnSetQuoteDirty(true, m_oQuoteControl.CurrentQuote);
        }
        
        /// <summary>
        /// Does the same steps as the programming-point handler above, for events raised from
        /// CustomUI.
        /// </summary>
        private void OnRefreshQuoteDisplayFromCustomUI(RefreshQuoteDisplayFromCustomRegionEventArgs args)
        {
            m_oQuoteControl.UpdateQuoteTabName(m_oQuoteControl.CurrentQuote.QuotationID);
            m_oQuoteControl.DisplayQuote(m_oQuoteControl.CurrentQuote.QuotationID, m_oQuoteControl.MasterControls[m_oQuoteControl.CurrentQuote.QuotationID].CurrentDisplayedTab);
            m_oQuoteControl.CurrentQuote.OnSetQuoteDirty(true, m_oQuoteControl.CurrentQuote);
        }

        /// <summary>
        /// Uses the same open-or-lock pattern as creating an alternate, but loads with LoadQuote. A
        /// refusing hook only sets the result to false; AfterNewLineItemForReal still runs when the
        /// action created a line item master.
        /// </summary>
        private bool RunSuggestionTriggeredAction(Guid quoteID, SuggestionInformation suggestionInformation, ref string customResult)
        {
            clsQuotation oQuote = null;
            bool fWasQuoteAlreadyOpened = false;
            bool fLockStatus = false;
            bool fSuccess = true;

            fWasQuoteAlreadyOpened = m_oCQ.ContainsKey(quoteID);

            try
            {
                if (fWasQuoteAlreadyOpened)
                {
                    oQuote = m_oCQ[quoteID].oCurrentOpenQuote;
                }
                else
                {
                    // A null result returns inside the try while fLockStatus is still false, so
                    // the finally block unlocks nothing.
                    oQuote = oSQO.LoadQuote(quoteID, true, true, AppObject.AppConfig.ApplicationName, false);
                    if (oQuote == null)
                        return false;
                    fLockStatus = true;
                }

                SuggestionTriggeredActionParameters oParams = new SuggestionTriggeredActionParameters(AppObject, oQuote);
                oParams.SuggestionInformation = suggestionInformation;

                if (!m_oProgrammingPoints.SuggestionTriggeredAction(oParams))
                {
                    fSuccess = false;
                }

                if (oParams.NewLineItemMasterCreated != null)
                {
                    NewLineItemInfo oInfo = new NewLineItemInfo(AppObject, oQuote);
                    m_oProgrammingPoints.AfterNewLineItemForReal(oInfo);
                }
            }
            finally
            {
                //if we loaded it with a lock for this thread only, then we need to return the lock.
                if (fLockStatus)
                    AppObject.DataAccess.UnlockQuote(quoteID, AppObject.DataAccess.UserID);
            }
            return fSuccess;
        }

        /// <summary>
        /// The RefreshQuote flag is cleared before refreshing, so each request from the programming
        /// points refreshes once. Null is passed as the tab, unlike the event handlers, which pass
        /// the current tab.
        /// </summary>
        private void RefreshQuoteAfterProgrammingPoints()
        {                                   
            if (m_oProgrammingPoints.RefreshQuote)
            {
                m_oProgrammingPoints.RefreshQuote = false;
                m_oQuoteControl.UpdateQuoteTabName(m_oQuoteControl.CurrentQuote.QuotationID);
                m_oQuoteControl.DisplayQuote(m_oQuoteControl.CurrentQuote.QuotationID, null);
                m_oQuoteControl.CurrentQuote.OnSetQuoteDirty(true, m_oQuoteControl.CurrentQuote);
            }
        }

        /// <summary>
        /// Loads a quote with no user interface for remote vendor work. It returns true whenever no
        /// exception escapes. A failed load is reported to the vendor host, not returned.
        /// </summary>
        private bool LoadQuoteNoUI(Guid QuoteID)
        {
            bool fSuccess = true;
            // Set before loading. It is reset in the finally block only when a vendor host exists.
            AppObject.RunningRemoteVendorFunction = true;
            clsQuotation oQuote = null;
            try
            {
                // A local instance with pop-ups disabled is used instead of the form's shared one.
                SimpleQuoteOperations oSQO = new SimpleQuoteOperations(AppObject);
                oSQO.DisablePopUps = true;
                oQuote = oSQO.LoadQuote(QuoteID, true, false, "hidden", false);
                // A null quote is reported through LastErrorMessage, and only when a vendor host
                // exists.
                if (oQuote == null && m_oVendorHost != null)
                    m_oVendorHost.AddMessage(oSQO.LastErrorMessage);
            }
            catch (Exception ex)
            {
                if (m_oVendorHost != null)
                {
                    m_oVendorHost.AddMessage(ex.Message + System.Environment.NewLine + ex.Source + System.Environment.NewLine + ex.StackTrace);
                }
                else
                {
                    // Without a vendor host, the failure is rethrown as a new exception whose
                    // message carries the original message, source and stack trace.
                    throw new Exception(ex.Message + System.Environment.NewLine + ex.Source + System.Environment.NewLine + ex.StackTrace);
                }
            }
            finally
            {
                ((DealerVendorProcessList)AppObject.VendorProcessList).StopVendors(false, false);
                // The vendor host is told the quote is closed only when loading produced a quote.
                if (m_oVendorHost != null)
                {
                    if (oQuote != null)
                        m_oVendorHost.QuoteIsClosed(oQuote);
                    AppObject.RunningRemoteVendorFunction = false;
                }
            }
            return fSuccess;
        }

        #region Copy Quote
        //Called from programming points
        /// <summary>
        /// Copy a quote while keeping both versions open.
        /// </summary>
        /// <param name="gQuoteID">Guid of the quote to copy.</param>
        /// <returns>Guid of the copied quote; Empty guid if cancelled.</returns>
        public Guid OnCopyQuote(Guid gQuoteID)
        {
            // Programming points pass no copy options.
            return OnCopyQuote(gQuoteID, null);
        }

        //Called from CustomUI programming points
        private void OnCopyQuoteFromCustomUI(CopyQuoteFromCustomRegionEventArgs args)
        {
            // The copy options come from the CustomUI event, and the returned quote ID is written
            // back to the event args.
            args.Result = OnCopyQuote(args.OriginalQuoteID, args.Options);
        }

        private void OnSendQuoteFromCustomUI(SendQuoteFromCustomRegionEventArgs args)
        {
            // The event options are cast to BaseQuoteProgrammingPointParams to reach the quote
            // that is sent.
            args.WasSendSuccessful = SendQuote(((BaseQuoteProgrammingPointParams)args.Options).Quote);
        }

        /// <summary>
        /// Copy a quote while keeping both versions open.
        /// </summary>
        /// <param name="gQuoteID">Guid of the quote to copy.</param>
        /// <returns>Guid of the copied quote; Empty guid if cancelled.</returns>
        private Guid OnCopyQuote(Guid gQuoteID, QuoteCopyOptions Options)
        {
            // Fills the remaining parameters of the full overload with false, an empty string and
            // null.
            return OnCopyQuote(gQuoteID, Options, false, string.Empty, null);
        }
        #endregion
    }
}
