/*
 * Handles quote-wide edits on the quote control: importing a new line through the configurator or
 * a copy-activator programming point, running the global change dialogs (general, find and
 * replace, product search, series, line info, value add), applying installation charges across
 * selected lines, and applying pricing changes. All of these share m_oQuote, AppObject,
 * m_oProgrammingPoints and fCustomerDiscount. Most successful paths end the same way: recompute
 * the quote, redisplay it, then call QuoteSetDirty. Pricing goes through a dialog, then margin
 * checks, per-line changes and setup charges, then programming points. For accepted orders whose
 * only changes are non-invoiceable installation charges, the changes are saved at once instead of
 * waiting for a save.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DorroTo.LineItemControl;
using ZALDETIA.GeneralUI;
using ZALDETIA.IDataAccess;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using TenTec.Windows.iGridLib;
using WeltaRia.WebCommon;
using ZALDETIA.User;
using ZALDETIA.ApplicationObject;
using ZALDETIA.HelperClasses;
using ZALDETIA.QuoteManagement;
using WeltaRia.CenterpointQuoteControlsResources;
using ZALDETIA.RemoteDataAccessSQL;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.UpdatePK;

namespace WeltaRia
{
    public partial class MasterControlQoute : UserControl
    {
        /// <summary>
        /// Returns true when the copy-activator programming point handles the import, whatever the
        /// copy outcome. Otherwise it returns NewItem's result. A false from that programming point
        /// falls through to the normal window and door configurator path.
        /// </summary>
        private bool NewItemImport(bool bInsert, ConfiguratorStruct oCS, clsLineItemMaster oLIM,
            string sQuickCode, bool bSpecialOrder, Hashtable oHash, DateTime startTimeOpenConfigurator)
        {
            bool blRetVal = false;
            // An empty ID means no window and door configurator is installed locally; the method
            // then stops with a message and false before anything else runs.
            Guid guidWindowAndDoorConfiguratorID = AppObject.LocalDataAccess.GetConfiguratorID(ConfiguratorTypes.WindowAndDoor);

            if (guidWindowAndDoorConfiguratorID == Guid.Empty)
            {
                ZALDETIABox.Show(Strings.ThereIsNoWindowAndDoorConfiguratorPresentInTheLocalSystem, Strings.MissingConfigurator);
                return false;
            }

            // The newest configurator version is fetched before the branch, but only the NewItem
            // path below uses it.
            var winDoorConfig = AppObject.LocalDataAccess.GetNewestVersion(guidWindowAndDoorConfiguratorID, true, true);
            // For a copy-activator item, the programming point decides through copyAcross whether
            // the line is duplicated and opened for editing.
            if (oCS.ConfiguratorType == (int)ConfiguratorTypes.CopyItemActivator)
            {
                bool copyAcross = false;
                if (m_oProgrammingPoints.ImportCustomNewLineItem(m_oQuote, oLIM, AppObject, ref copyAcross))
                {
                    if (copyAcross)
                    {
                        Guid newLimId = Guid.Empty;
                        string errorMessage = string.Empty;
                        // On success newLimId holds the new line master's ID, which is looked up
                        // in the quote and opened in the editor with the original start time.
                        if (CopyItem(oLIM, copyAcross, true, ref newLimId, false, -1, ref errorMessage))
                        {
                            var newLim = m_oQuote.GetLineItemMaster(newLimId);
                            EditItem(newLim, startTimeOpenConfigurator);
                        }
                        else
                        {
                            // Falls back to the generic copy error text when CopyItem left
                            // errorMessage empty.
                            ZALDETIABox.Show(String.IsNullOrEmpty(errorMessage) ?
                                Strings.AnErrorHasOccurredWhileCopyingTheLine : errorMessage, Strings.CopyFailure);
                        }
                    }
                    return true;
                }
            }

            LineItemMasterList limcClone;
            ConfigurationSessionPerformanceInfo performanceLogging;
            // The vendor comes from the incoming line's DealerVendor. The performanceLogging and
            // limcClone outputs are not used further here.
            blRetVal = NewItem(bInsert, winDoorConfig, ref oLIM, sQuickCode,
                bSpecialOrder, oHash, false,
                oLIM.DealerVendor.VendorID, true, startTimeOpenConfigurator, out performanceLogging, out limcClone);

            return blRetVal;
        }

        /// <summary>
        /// This function will verify that the user can open the configurator they have selected.
        /// This is useful as a user point to limit a user
        /// from opening a line type or creating a line type that might be restricted to only some users.
        /// </summary>
        /// <param name="oCS">the configurator being opened</param>
        /// <returns>Whether or not the configurator structure can be opened</returns>
        private bool VerifyConfigurator(ConfiguratorStruct oCS)
        {
            //Just to be safe make sure that the quote is updated before we run the programming point.
            AppObject.GetQuoteDirtyData(m_oQuote);
            // The programming point's answer is returned unchanged, so false blocks the
            // configurator from opening. Dirty data is pulled first so the check sees current
            // edits.
            bool blRetVal = m_oProgrammingPoints.BeforeRunConfigurator(m_oQuote, AppObject, oCS.ConfiguratorType);

            return blRetVal;
        }

        /// <summary>
        /// This event is called when someone clicks the global changes menu item
        /// </summary>
        private void tsmiGlobalChanges_Click(object sender, EventArgs e)
        {
            // Plain global changes: no find-and-replace, no product change, scroll position
            // updated.
            DoGlobalChanges(false, false, true);
        }

        private void tsmiGlobalChangesFindAndReplace_Click(object sender, EventArgs e)
        {
            // Same dialog opened in find-and-replace mode.
            DoGlobalChanges(true, false, true);
        }

        private void tsmiGlobalChangesProductSearch_Click(object sender, EventArgs e)
        {
            // Same dialog opened in product-change mode.
            DoGlobalChanges(false, true, true);
        }

        /// <summary>
        /// Returns the dialog result from RunGlobalChanges. On success it feeds the affected lines
        /// into the shared post-edit update.
        /// </summary>
        private bool DoGlobalChanges(bool FindAndReplace, bool productChange, bool UpdateScrollPosition)
        {
            List<Guid> aLimcGuidsAffectedByGlobalChanges;
            // The out list receives the IDs of every line group the global change touched; null is
            // passed for the argument after the quote view.
            bool retVal = ZALDETIA.GlobalChanges.GlobalChangesStatic.RunGlobalChanges(false, FindAndReplace, productChange, out aLimcGuidsAffectedByGlobalChanges, false,
                m_oProgrammingPoints, m_oQuote, AppObject, appIcon,
                this, lineItemMasterContainer.QuoteView, null, fCustomerDiscount);
            if (retVal)
            {
                EditItemSharedResults UpdateResults = new EditItemSharedResults(m_oQuote);
                UpdateResults.GloballyChangedLines.AddRange(aLimcGuidsAffectedByGlobalChanges);
                // Selects the first line master when the quote has any; an empty quote leaves
                // LineToSelect at its default.
                if (m_oQuote.LineItemMasters.Count != 0)
                    UpdateResults.LineToSelect = m_oQuote.LineItemMasters[0].LineItemMasterID;
                UpdateResults.DisplayQuote = true;
                UpdateResults.QuoteSetDirty = true;
                // The flags set above ask UpdatesAfterNewOrEdit to redisplay the quote and mark it
                // dirty.
                UpdatesAfterNewOrEdit(UpdateResults);
            }

            return retVal;
        }

        /// <summary>
        /// Finds a value-add configurator and runs its global add or change, then updates the quote
        /// for each line it returns.
        /// </summary>
        private void DoGlobalChangesVA()
        {
            ConfiguratorStructList configStructList = AppObject.LocalDataAccess.GetAllConfigurators(false, false);

            ConfiguratorStruct valueAddConfigurator = null;

            Hashtable valueAddConfigurators = new Hashtable();
            // Every configurator is stored in the hashtable keyed by ConfiguratorID; Hashtable.Add
            // throws if two share an ID. If several are ValueAdd, the last one in the list wins.
            foreach (ConfiguratorStruct con in configStructList)
            {
                if ((int)con.ConfiguratorType == (int)ConfiguratorTypes.ValueAdd)
                    valueAddConfigurator = con;

                valueAddConfigurators.Add(con.ConfiguratorID, con);
            }
            if (valueAddConfigurator == null)
            {
                ZALDETIABox.Show(Strings.NoValueAddConfiguratorWasFoundPleaseContactYourAdministrator, Strings.ValueAddGlobalAddChange);
                return;
            }
            // The configurator window is owned by the parent form's handle so it stays on top of
            // this control's window.
            var callConfigurator = new CallOldParadigm.CallConfigurator(valueAddConfigurator, AppObject, m_oProgrammingPoints, m_oQuote, valueAddConfigurators)
            {
                ParentWindowHandle = ParentForm.Handle
            };


            // Each returned line ID is registered with the shared edit helper first and then
            // raised through LineItemAddedValueAdd.
            var lineItems = callConfigurator.DoGlobalChangesVA();
            foreach (Guid limId in lineItems)
            {
                m_oEditItemShared.OnLineItemAddValueAdd(m_oQuote, limId);
                LineItemAddedValueAdd(limId);
            }
            // Quote totals, redisplay and dirty flag are only done when at least one line was
            // added or changed.
            if (lineItems.Count > 0)
            {
                m_oEditItemShared.UpdateQuoteAfterLineChanges(m_oQuote, fCustomerDiscount);
                DisplayQuote();
                QuoteSetDirty(true, m_oQuote);
            }
        }

        /// <summary>
        /// ContextLIM is handed to the attachments form as the line in context.
        /// </summary>
        private void DisplayQuoteAttachmentsForm(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster ContextLIM)
        {
            FormQuoteAttachments frmQA = new FormQuoteAttachments(this.ParentForm.Icon, m_oQuote, AppObject.DataAccess, false, AppObject, ContextLIM);
            // Both the grid container and the WPF line container are refreshed only on OK, because
            // attachments may have changed line display.
            if (frmQA.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
            {
                lineItemMasterContainer.Refresh();
                wpfLineItemControl.LineItemContainer.RefreshAllLines(false);
                QuoteSetDirty(true, m_oQuote);
                this.UpdateToolbarButtons();
            }
        }
        /// <summary>
        /// Records one performance entry per affected brand, but only when pricing changes
        /// succeeded and a performance data object exists.
        /// </summary>
        private void tsmiGlobalPricingChanges_Click(object sender, EventArgs e)
        {
            List<int> BrandsAffected;
            if (GlobalChangesPricing(out BrandsAffected))
            {
                if(AddPerformanceDataStatic.AddPerformanceDataObject != null)
                {
                    foreach (int brandid in BrandsAffected)
                    {
                        AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.ConfiguratorOperation_GlobalMargin, true, ConfiguratorTypes.GlobalChange, null, false, string.Empty, brandid);
                    }
                }
            }
                        
            // Runs whatever the pricing outcome: selects the first line when there is one,
            // otherwise only refreshes toolbar buttons.
            if (m_oQuote.LineItemMasterCount() > 0)
                this.SelectLineItemMaster(m_oQuote.LineItemMasters[0].LineItemMasterID);
            else
                this.UpdateToolbarButtons();
        }

        /// <summary>
        /// Series changes follow the same post-update pattern as DoGlobalChanges, but nothing is
        /// returned to a caller.
        /// </summary>
        private void tsmiGlobalSeriesChanges_Click(object sender, EventArgs e)
        {
            List<Guid> aLimcGuidsAffectedByGlobalChanges;
            bool retVal = ZALDETIA.GlobalChanges.SeriesChangesStatic.RunSeriesChanges(false, out aLimcGuidsAffectedByGlobalChanges, false,
                m_oProgrammingPoints, m_oQuote, AppObject, appIcon,
                this, lineItemMasterContainer.QuoteView, fCustomerDiscount);
            if (retVal)
            {
                EditItemSharedResults UpdateResults = new EditItemSharedResults(m_oQuote);
                UpdateResults.GloballyChangedLines.AddRange(aLimcGuidsAffectedByGlobalChanges);
                if (m_oQuote.LineItemMasters.Count != 0)
                    UpdateResults.LineToSelect = m_oQuote.LineItemMasters[0].LineItemMasterID;
                UpdateResults.DisplayQuote = true;
                UpdateResults.QuoteSetDirty = true;
                UpdatesAfterNewOrEdit(UpdateResults);
            }
        }

        /// <summary>
        /// Applies or removes installation charges on the line items chosen in the dialog. For
        /// accepted orders it may save them right away.
        /// </summary>
        private void tsmiGlobalInstallationCharges_Click(object sender, EventArgs e)
        {

            FormGlobalChangesInstallations frmGCI = new FormGlobalChangesInstallations(AppObject, this.ParentForm.Icon, m_oQuote);
            UIHelper.SetWPFWindowWithWinFormsParentWindow(frmGCI, this.ParentForm);
            // WPF dialogs return bool?, so only an explicit true continues; false and null both
            // leave the quote untouched.
            bool? result = frmGCI.ShowDialog();

            if (result == true)
            {
                // Nothing is applied unless some charge type was modified or the remove-all option
                // was chosen.
                if (frmGCI.InvoiceableChargesModified || frmGCI.NonInvoiceableChargesModified || frmGCI.RemoveAll)
                    {
                    var lis = frmGCI.SelectedLI;
                    var charges = frmGCI.Charges;

                    // Each line item in the quote is matched against the selected ID list, so the
                    // work grows with lines times selections.
                    foreach (clsLineItemMaster lim in m_oQuote.LineItemMasters)
                    {
                        foreach (clsLineItem li in lim)
                        {
                            for (int ndxLIs = 0; ndxLIs < lis.Count; ndxLIs++)
                            {
                                if (li.LineItemID == lis[ndxLIs])
                                {
                                    // Without remove-all, the dialog's charges are applied to the
                                    // matching line. With remove-all, the user-context charges are
                                    // removed instead.
                                    if (!frmGCI.RemoveAll)
                                        LineLevelInstallationsControl.ApplyGlobalLineLevelInstall(li, lim, m_oQuote, AppObject, charges);
                                    else
                                    {
                                        bool invoiceablehasbeenModified = false;
                                        bool nonInvoiceablehasbeenModified = false;
                                        li.InstallationCharges.RemoveUserContextCharges(ref invoiceablehasbeenModified,ref nonInvoiceablehasbeenModified);
                                        // The flags are ORed so removals also count as
                                        // modifications. That choice decides which save path runs
                                        // below.
                                        frmGCI.InvoiceableChargesModified |= invoiceablehasbeenModified;
                                        frmGCI.NonInvoiceableChargesModified |= nonInvoiceablehasbeenModified;
                                        
                                    }
                                }
                            }
                        }
                    }

                    DisplayQuote();
                    lineItemMasterContainer.Refresh();
                    // For an order-accepted quote where only non-invoiceable charges changed, the
                    // change is persisted now. Every other case just marks the quote dirty.
                    if (m_oQuote.Status == QuoteStatus.OrderAccepted)
                    {
                        if (frmGCI.NonInvoiceableChargesModified && !frmGCI.InvoiceableChargesModified)
                        {
                            string sMessage = Strings.ChangesToInstallChargesSavedMessage;
                            // Local caching is allowed only for non-manufacturer users with
                            // caching enabled in both app config and the local quote cache
                            // options.
                            bool bAllowCaching = !AppObject.User.Manufacturer && AppObject.AppConfig.AllowDataCaching && AppObject.LocalDataAccess.QuoteCacheOptions.Enabled;
                            // Offline: the quote structure is flagged dirty locally and each
                            // affected line master is written to the file system. Any failed write
                            // replaces the success message.
                            if (!AppObject.NetworkIsAvailable)
                            {
                                AppObject.LocalDataAccess.UpdateQuoteDirtyBit(m_oQuote.QuotationID, ZALDETIA.CommonLibrary.Quotation.LocalQuoteDirtyBit.QuoteStructureDirty);
                                foreach (clsLineItemMaster lim in m_oQuote.LineItemMasters)
                                {
                                    if (IsLIMDirty(lim,lis))
                                    {
                                        // The serialization is built and the hash codes
                                        // regenerated before saving, so the stored hash matches
                                        // the changed charges.
                                        string sData = lim.GetSerialization(true, true);
                                        lim.GenerateStandardHashCodes(sData,m_oQuote.HashCodeTypeVersion);
                                        if (!AppObject.LocalDataAccess.SaveLineToFileSystemForNonInvoicedCharge(m_oQuote, lim, bAllowCaching))
                                            sMessage = Strings.UnableToSaveChangesLocallyMessage;
                                    }
                                }
                            }
                            else if (AppObject.User.Manufacturer)
                            {

                                // Manufacturer users write each line item's installation charges
                                // straight through the remote SQL layer, passing the freshly
                                // computed hash.
                                foreach (clsLineItemMaster lim in m_oQuote.LineItemMasters)
                                {
                                    if (IsLIMDirty(lim,lis))
                                    {
                                        string sData = lim.GetSerialization(true, true);
                                        lim.GenerateStandardHashCodes(sData,m_oQuote.HashCodeTypeVersion);
                                        foreach (clsLineItem li in lim)
                                        {
                                            //UpdatePK sends over all line level installation charges for a line.
                                            AppObject.RemoteDataAccessSQL.SaveLineLevelInstallationCharges(li.LineItemID, li.InstallationCharges, true, lim.LineItemMasterID, lim.HashCode, m_oQuote.QuotationID);
                                        }
                                    }

                                }
                            }
                            else
                            {
                                string sMsg = string.Empty;
                                // Other users must lock the quote first. Saving proceeds only when
                                // the lock call succeeds and its reason text equals
                                // LockReason.New.
                                if (AppObject.RemoteDataAccess.GetQuoteLock(m_oQuote.QuotationID, AppObject.User.UserID, ref sMsg) == ReturnCodes.Success)
                                {
                                    if (sMsg == LockReason.New.ToString())
                                    {
                                        
                                        foreach (clsLineItemMaster lim in m_oQuote.LineItemMasters)
                                        {
                                            if (IsLIMDirty(lim,lis))
                                            {
                                                string sData = lim.GetSerialization(true, true);
                                                lim.GenerateStandardHashCodes(sData,m_oQuote.HashCodeTypeVersion);
                                                foreach (clsLineItem li in lim)
                                                {
                                                    // A server failure sets one message; a server
                                                    // success followed by a failed local save sets
                                                    // another. sMessage keeps whichever failure happened
                                                    // last.
                                                    if (AppObject.RemoteDataAccess.SaveLineLevelInstallationCharges(li.LineItemID, li.InstallationCharges, true, lim.LineItemMasterID, lim.HashCode, m_oQuote.QuotationID) != ReturnCodes.Success)
                                                        sMessage = "Changes could not be saved to the server.  Please try again later.";
                                                    else
                                                        if (!AppObject.LocalDataAccess.SaveLineToFileSystemForNonInvoicedCharge(m_oQuote, lim, bAllowCaching))
                                                            sMessage = "Changes saved to server, but unable to save locally.  Please import the quote to get the changes.";
                                                }
                                            }
                                        }
                                        bool bSave = false;
                                        // The lock is released after all affected lines are
                                        // processed; bSave is not examined afterwards.
                                        AppObject.RemoteDataAccess.GetQuoteUnLock(m_oQuote.QuotationID, ref bSave);
                                    }
                                    else
                                        sMessage = Strings.UnableToObtainQuoteLockPleaseTryAgainLater;
                                }
                                else
                                    sMessage = Strings.UnableToObtainQuoteLockPleaseTryAgainLater;
                            }
                            // The message is shown on all three save paths, whether it reports
                            // success or the last failure.
                            ZALDETIABox.Show(sMessage, Strings.InstallationChargesSave);
                        }
                        else
                        {
                            QuoteSetDirty(true, m_oQuote);
                        }
                    }
                    else
                    {
                        QuoteSetDirty(true, m_oQuote);
                    }
               }
            }   
        }

        /// <summary>
        /// Returns true as soon as any line item of LIM appears in Lines. For items {A, B} and
        /// Lines {B}, A misses, B hits, and the result is true. An empty Lines list gives false.
        /// </summary>
        private bool IsLIMDirty(clsLineItemMaster LIM, List<Guid> Lines)
        {
            bool bLIMDirty = false;
            foreach (clsLineItem li in LIM.LineItems)
            {
                // Stops scanning the remaining line items once a match was found in the previous
                // pass.
                if (bLIMDirty)
                    break;
                for (int ndxLines = 0; ndxLines < Lines.Count; ndxLines++)
                {
                    if (li.LineItemID == Lines[ndxLines])
                    {
                        bLIMDirty = true;
                        break;
                    }
                }
            }
            return bLIMDirty;
        }
        /// <summary>
        /// Opens the line-level installation dialog for one line item and applies the selections
        /// only when the dialog returns true.
        /// </summary>
        private void LineLevelInstallCharges(clsLineItem li, clsLineItemMaster lim)
        {
            FormLineLevelInstallations frmLLI = new FormLineLevelInstallations(AppObject, this.ParentForm.Icon, li, m_oQuote);
            UIHelper.SetWPFWindowWithWinFormsParentWindow(frmLLI, this.ParentForm);
            bool? result = frmLLI.ShowDialog();
            bool needsSaveToServer;
            // The && short-circuits, so ApplyLineLevelInstall runs only after an OK. Its true
            // result triggers the redisplay.
            if (result == true && LineLevelInstallationsControl.ApplyLineLevelInstall(li, lim, m_oQuote, AppObject,
                frmLLI.GetSelections(), true, out needsSaveToServer))
            {
                DisplayQuote();
                lineItemMasterContainer.Refresh();
                // The quote is marked dirty only when the applied charges need to reach the
                // server; otherwise only the display is refreshed.
                if (needsSaveToServer == true)
                    QuoteSetDirty(true, m_oQuote);
            }
              
        }

        /// <summary>
        /// Runs the global line item info dialog. On OK it recomputes and redisplays the quote,
        /// then always resets the selection.
        /// </summary>
        private void tsmiGlobalLineItemInfo_Click(object sender, EventArgs e)
        {
            ZALDETIA.GlobalChanges.GlobalChangesLineItemInfo frmGCLII = new ZALDETIA.GlobalChanges.GlobalChangesLineItemInfo(this.ParentForm.Icon, m_oQuote, AppObject, m_oProgrammingPoints, fCustomerDiscount);
            if (frmGCLII.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
            {
                // Guid.Empty is passed rather than a specific line because the dialog may have
                // edited many lines.
                m_oEditItemShared.OnLineItemEdit(m_oQuote, Guid.Empty);
                m_oEditItemShared.UpdateQuoteAfterLineChanges(m_oQuote, fCustomerDiscount);
                LineItemEdited(Guid.Empty);
                // m_bOpenFromOrderHoldForm is passed through so the display matches how the quote
                // was opened.
                this.DisplayQuote(m_bOpenFromOrderHoldForm);
                QuoteSetDirty(true, m_oQuote);
            }

            if (m_oQuote.LineItemMasterCount() > 0)
                this.SelectLineItemMaster(m_oQuote.LineItemMasters[0].LineItemMasterID);
            else
                this.UpdateToolbarButtons();
        }

        /// <summary>
        /// BrandsAffected starts as an empty list, so the caller's loop is harmless when the dialog
        /// is cancelled or no vendor lines apply.
        /// </summary>
        bool GlobalChangesPricing(out List<int> BrandsAffected)
        {
            bool bRetVal = false;
            BrandsAffected = new List<int>();
            ZALDETIA.GlobalChanges.PricingGlobalChanges frmPGC = null;
            // The shared data access is preferred; the local data access is used only when
            // oDataAccess is null.
            ZALDETIA.IDataAccess.IDataAccess oLocalData = oDataAccess == null ? (ZALDETIA.IDataAccess.IDataAccess)oLocalDataAccess : oDataAccess;
            frmPGC = new ZALDETIA.GlobalChanges.PricingGlobalChanges(oLocalData, m_oQuote, AppObject.User, AppConfig.EnableGCCustomerTaxes, AppConfig, m_oProgrammingPoints);
            if (frmPGC.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
            {
                // The dialog's selections are copied into a parameter object so the same pricing
                // logic can also be driven without the dialog.
                PricingGlobalChangesParam globalChangesInfo = new PricingGlobalChangesParam();
                globalChangesInfo.ApplyDiscountsEvenThoughOverriddenDealerPrice = frmPGC.ApplyDiscountsEventThoughOverriddenDealerPrice;
                globalChangesInfo.ApplyToCustomerInstallationCharges = frmPGC.ApplyToCustInstall;
                globalChangesInfo.ApplyToDealerInstallationCharges = frmPGC.ApplyToDlrInstall;
                globalChangesInfo.PriceChanges = frmPGC.priceChanges;
                globalChangesInfo.QuoteMarkupType = frmPGC.QuoteMarkupType;
                // Applies the changes locally first. Vendor line items are only forwarded
                // afterwards, and only if this step succeeded.
                bRetVal = RunGlobalChangesPricingLogic(frmPGC.LIMCollection, frmPGC.SetupCharges, globalChangesInfo);
                //There is no customer level override so the vendors should be sent to UpdatePK
                if (bRetVal && AppConfig.DealerSystem && frmPGC.LIMCollection.Count > 0 && OnVendorPricingGlobalChangesRequest != null)
                {
                    //Used further down to make performance data
                    BrandsAffected = frmPGC.LIMCollection.OfType<LineItemMasterCollection>()
                                                               .Where(l => l.lim.IsDealerVendorLine && !l.lim.VendorIndependentPricing)
                                                               .GroupBy(l => l.lim.BrandID, (k, g) => k).ToList();
                    // Collects line item IDs only from dealer-vendor lines without
                    // vendor-independent pricing. Entries in limcLineItems that are not Guids are
                    // skipped.
                    foreach (var obj in frmPGC.LIMCollection)
                    {
                        if (obj is LineItemMasterCollection)
                        {
                            LineItemMasterCollection limc = (LineItemMasterCollection)obj;
                            if (limc.lim.IsDealerVendorLine && !limc.lim.VendorIndependentPricing)
                            {
                                foreach (var lineItemId in limc.limcLineItems)
                                {
                                    var guidTest = lineItemId;
                                    if (guidTest is Guid)
                                    {
                                        globalChangesInfo.LineItemIDs.Add((Guid)guidTest);
                                    }
                                }
                            }
                        }
                    }
                    // FromDealerPoint is set so the handler's re-entry into
                    // RunGlobalChangesPricingLogic skips the markup-type event and may update the
                    // price set control.
                    if (globalChangesInfo.LineItemIDs.Count > 0)
                    {
                        globalChangesInfo.FromDealerPoint = true;
                        OnVendorPricingGlobalChangesRequest(globalChangesInfo);
                    }
                }
            }

            return bRetVal;
        }

        /// <summary>
        /// Due to dependency issues with UpdatePK we cant access this DLL in there, and we dont want to duplicate data in each version of UpdatePK (non-dealer/dealer)
        /// If We take a set of items locked it for PK we lock and unlock fields already updated for PK includes DealerPrice
        /// If we take a set of items unlocked for PK we unlock the fields that are currently updated for PK and if setting 
        /// the boolean is set to true we also can lock the Dealer Price.
        /// </summary>
        public static void LockUnlockPriceFieldsForUpdatePK(clsApplicationObject appObject, clsQuotation quote, bool setting, bool includeDealerPrice,bool ignoreVersions)
        {
            // Delegates entirely to ManagedAccessoryHelper, passing every argument through
            // unchanged.
            ManagedAccessoryHelper.LockUnlockPriceFieldsForUpdatePK(appObject, quote, setting, includeDealerPrice, ignoreVersions);
        }

        /// <summary>
        /// Apply Pricing Changes to Selected Line Items on the given quote
        /// VERY IMPORTANT: When calling from WPF line container you must convert the LineItemsMaster in WPFLineItemsCollection to 
        /// clsLineItemMaster prior to calling this method see example implimentation in RunGlobalChangesPricing()
        /// and also pass in the collection of LineItemMasterCollection objects not the collection of clsLineItemMaster object
        /// </summary>
        /// <param name="globalChangesInfo">The object containing the global changes information</param>
        /// <returns>The bool if the pricing changes were sucessful</returns>
        public bool RunGlobalChangesPricingLogic(PricingGlobalChangesParam globalChangesInfo)
        {
            // Resolves each line item ID to its clsLineItem by scanning masters and stopping at
            // the first master that holds it. IDs found in no master are dropped.
            List<IPriceFields> priceFieldsCollection = new List<IPriceFields>();
            foreach (Guid lineItemId in globalChangesInfo.LineItemIDs)
            {
                foreach (clsLineItemMaster lim in this.m_oQuote.LineItemMasters)
                {
                    clsLineItem li = lim.GetLineItem(lineItemId);
                    if (li != null)
                    {
                        priceFieldsCollection.Add(li);
                        break;
                    }
                }
            }

            //Check the cusomter and dealer margins that they fall above the minimum allowable margins if we are changing the markup type for this quote.
            if (!ZALDETIA.GlobalChanges.PricingGlobalChanges.CustomerMarginsValid(m_oQuote, m_oQuote.MarkupType, globalChangesInfo.PriceChanges, priceFieldsCollection, this.oDataAccess, globalChangesInfo.QuoteMarkupType))
                return false;
            // Either margin check failing returns false before any pricing change is made. The
            // customer check also considers the requested quote markup type.
            if (!ZALDETIA.GlobalChanges.PricingGlobalChanges.DealerMarginsValid(m_oQuote, m_oQuote.MarkupType, globalChangesInfo.PriceChanges, priceFieldsCollection, this.oDataAccess, this.m_oProgrammingPoints, this.AppConfig))
                return false;

            //Get the collection of LineItemMasterCollection for each lineItem in the quote, 
            //note the collection may contain multiple line items if a custom product is attached and copy across is true.
            ArrayList limCollection = ZALDETIA.GlobalChanges.PricingGlobalChanges.GetLineItemMasterCollection(m_oQuote, globalChangesInfo.LineItemIDs);

            //Perform the pricing changes
            return RunGlobalChangesPricingLogic(limCollection, m_oQuote.SetupCharges, globalChangesInfo);
        }

        /// <summary>
        /// Apply Pricing Changes to Selected Line Items on the given quote
        /// VERY IMPORTANT: When calling from WPF line container you must convert the LineItemsMaster in WPFLineItemsCollection to 
        /// clsLineItemMaster prior to calling this method see example implimentation in RunGlobalChangesPricing()
        /// and also pass in the collection of LineItemMasterCollection objects not the collection of clsLineItemMaster object
        /// </summary>
        /// <param name="lineItemMasterCollection">Collection of LineItemMasterCollections</param>
        /// <param name="setupCharges">Collection of setup charges</param>
        /// <param name="globalChangesPricingInfo">The object containing the global changes information</param>
        /// <returns>true if the pricing changes were sucessful</returns>
        public bool RunGlobalChangesPricingLogic(ArrayList lineItemMasterCollection, SetupChargeList setupCharges, PricingGlobalChangesParam globalChangesPricingInfo)
        {
            // bSuccess starts false and is set by GlobalChangesPricing through its ref parameter;
            // the wait cursor is reset at the end.
            bool bSuccess = false;
            this.Cursor = Cursors.WaitCursor;

            //first we raise an event for the quote markup change being edited.	
            if (globalChangesPricingInfo.QuoteMarkupType != m_oQuote.MarkupType && !globalChangesPricingInfo.FromDealerPoint && QuoteMarkupTypeEdited != null)
            {
                // A pricing profile whose markup type no longer matches is cleared, and the
                // preferences XML is regenerated before handlers see the new markup type.
                if (m_oQuote.PricingProfile != null && m_oQuote.PricingProfile.MarkupType != globalChangesPricingInfo.QuoteMarkupType)
                {
                    m_oQuote.PricingProfile = null;
                    QuotePreferencesHelper.RegenerateQuotePreferencesXml(m_oQuote);
                }
                QuoteMarkupTypeEdited(globalChangesPricingInfo.QuoteMarkupType);
            }

            List<Guid> limGuidsWithReprice = new List<Guid>();

            // True only for a dealer-point request whose target markup differs from the quote's
            // and is not Pricing_Omega. It is passed on as flipMarkupType.
            bool bUpdatePriceSetControl = globalChangesPricingInfo.FromDealerPoint && globalChangesPricingInfo.QuoteMarkupType != MarkupTypes.Pricing_Omega && globalChangesPricingInfo.QuoteMarkupType != m_oQuote.MarkupType;
            GlobalChangesPricing(lineItemMasterCollection, globalChangesPricingInfo.PriceChanges, globalChangesPricingInfo.ApplyDiscountsEvenThoughOverriddenDealerPrice, ref limGuidsWithReprice, setupCharges,
                globalChangesPricingInfo.ApplyToCustomerInstallationCharges, globalChangesPricingInfo.ApplyToDealerInstallationCharges, ref bSuccess, bUpdatePriceSetControl);

            if (bSuccess)
            {
                int iWriteValues = 1;
                // Setup charge recomputation is suppressed while lines are updated so edited setup
                // charges are not recomputed over. It is re-enabled below.
                if (setupCharges.Count > 0)
                {
                    m_oQuote.SetupCharges.SuppressSCRecomputation = true;
                }


                if (iWriteValues != 0)
                {
                    //Only the line item masters that were repriced are updated
                    if (limGuidsWithReprice.Count > 0)
                    {
                        // Only line masters that GlobalChangesPricing marked for repricing are
                        // rewritten.
                        UpdateLineItemMasters(limGuidsWithReprice, true);
                    }
                    // A customer discount of -1 skips the pricing update; margins are updated
                    // either way.
                    if (fCustomerDiscount != -1)
                    {
                        UpdatePricing();
                    }
                    UpdateMargin();

                    // The programming point gets the processed collection, the price changes and a
                    // CalculateSetupCharges delegate so it can recompute setup charges itself.
                    GlobalPricingChangesInfo progPointArgs = new GlobalPricingChangesInfo(AppObject, m_oQuote, lineItemMasterCollection);
                    progPointArgs.PriceChanges = globalChangesPricingInfo.PriceChanges;
                    //Give User access to CalculateSetupCharges Delegate
                    progPointArgs.CalcSetupCharges = CalculateSetupCharges;;
                    m_oProgrammingPoints.AfterGlobalPricingChanges(progPointArgs);
                    // Shared edit notification, quote recompute, edit event, redisplay and dirty
                    // flag run in that order after the programming point.
                    m_oEditItemShared.OnLineItemEdit(m_oQuote, Guid.Empty);
                    m_oEditItemShared.UpdateQuoteAfterLineChanges(m_oQuote, fCustomerDiscount);
                    LineItemEdited(Guid.Empty);
                    this.DisplayQuote(m_bOpenFromOrderHoldForm);
                    QuoteSetDirty(true, m_oQuote);
                }
                m_oQuote.SetupCharges.SuppressSCRecomputation = false;
            }
            // Fires on every attempt, successful or not, with no line collection.
            m_oProgrammingPoints.AfterGlobalPricingChangesAttempt(new GlobalPricingChangesInfo(AppObject, m_oQuote, null));
            if (m_oQuote.SetupCharges.Count > 0)
            {
                // Tax-exempt changes are not applied to setup charges here, so the user is told to
                // use the setup charges tab when the quote has any.
                if (globalChangesPricingInfo.PriceChanges.CustomerIsTaxable != TaxExemptChanges.NoChange
                 || globalChangesPricingInfo.PriceChanges.DealerIsTaxable != TaxExemptChanges.NoChange)
                {
                    MessageBox.Show(this, Strings.TaxExemptChangesCanOnlyBeMadeInTheSetupChargesTab);
                }
            }
            this.Cursor = Cursors.Default;
            return bSuccess;
        }

        /// <summary>
        /// Apply Pricing Changes to Selected Line Items on the given quote
        /// </summary>
        /// <param name="limcs">Collection of LineItemMasterCollections</param>
        /// <param name="priceChanges">Price Changes that will be applied to Selected Line Items</param>
        /// <param name="ApplyDiscountsEvenThoughOverriddenDealerPrice">Do you want to apply Discounts to Lines even with Overridden Dealer Price</param>
        /// <param name="alLineItemMastersNeedRePricing">Adds All LIMs that are Updated to Repricings List</param>
        /// <param name="setupcharges">List of Setup Charges to Apply Changes to</param>
        private void GlobalChangesPricing(ArrayList limcs,
            PriceChanges priceChanges,
            bool ApplyDiscountsEvenThoughOverriddenDealerPrice,
            ref List<Guid> alLineItemMastersNeedRePricing,
            SetupChargeList setupcharges,
            bool ApplyToCustInstall,
            bool ApplyToDlrInstall,
            ref bool bSuccess,
            bool flipMarkupType)
        {
            // Applies the price changes to each line group and then to matching setup charges.
            // bSuccess ends true if any line or setup charge changed.
            bool bCancelGC = false;
            // The caller's list is replaced with a new empty one, so only masters repriced in this
            // call are reported.
            alLineItemMastersNeedRePricing = new List<Guid>();
            for (int ndx = 0; ndx < limcs.Count; ++ndx)
            {
                if (bCancelGC)
                {
                    bSuccess = false;

                    break;
                }
                else
                {
                    // bSuccess is ORed, so one changed line group keeps it true. For results
                    // false, true, false it ends true. Each element must be a
                    // LineItemMasterCollection or the cast throws.
                    bSuccess |= ApplyGlobalPricingChangesToLIM(priceChanges, (LineItemMasterCollection)limcs[ndx],
                        ref alLineItemMastersNeedRePricing, ApplyDiscountsEvenThoughOverriddenDealerPrice, ApplyToCustInstall, ApplyToDlrInstall, flipMarkupType);
                }
            }

            //Update the Margins for the Lines changed in the General Tab of the Line Item.
            PricingHelper.UpdateMarginWithTieredPromotion(m_oProgrammingPoints, m_oQuote, AppObject, bUseCustomerListPriceCodes);

            // Setup charges are only touched when the price changes contain something to apply.
            if (priceChanges.HaveChanges())
            {
                foreach (SetupCharge sc in setupcharges)
                {
                    // Charges not present in the quote's own list (index -1) are skipped. Changed
                    // ones are written back at their index and count as success even when no line
                    // changed.
                    int chargeIndex = m_oQuote.SetupCharges.IndexOf(sc);
                    if (chargeIndex != -1 && priceChanges.ApplyChangesToSetupCharge(sc, m_oQuote.MarkupType))
                    {
                        //Assign back to quoteStructure
                        m_oQuote.SetupCharges[chargeIndex] = sc;
                        bSuccess = true;
                    }
                }
            }
        }
    }
}
