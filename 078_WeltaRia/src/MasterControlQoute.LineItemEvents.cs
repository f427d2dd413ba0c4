/*
 * Connects the hosted line item control to the quote held in m_oQuote: it handles drag-out,
 * reorder flags, the right-click favorites menu, double-click editing, selection and in-place
 * edits of quantity, prices, numbering, rejection, room and SKU. Most edit paths change the quote,
 * run the matching m_oProgrammingPoints hooks, and then either redisplay the whole quote or
 * refresh totals and toolbar buttons. Vendor lines are not changed here; the handlers build a
 * QuoteInputData request, raise VendorLineEditRequest, and refresh the UI for that master. A
 * validation pass re-applies each master's quantity through a configurator host on a worker
 * thread, reporting back through the shared gcfSuccess and gcsErrorMessage fields. The remaining
 * handlers launch scaled drawings, route quantity changes through the shared edit helper, and
 * build the line item container.
 */
namespace WeltaRia
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing.Imaging;
    using System.Windows.Forms;
    using System.Runtime.InteropServices;
    using TenTec.Windows.iGridLib;

    using CommonLibrary;
    using WeltaRia.ProgrammingPoints;
    using WeltaRia.CenterpointQuoteControlsResources;
    using System.Windows.Documents;
    using ZALDETIA.CommonLibrary.Quotation;
    using System.Threading;
    using ZALDETIA.HelperClasses;
    using QuoteManagement;
    using DorroTo.LineItemControl;
    using DorroTo;
    using CenterpointUI;

    public partial class MasterControlQoute : System.Windows.Forms.UserControl
    {
        #region LineItem Events

        /// <summary>
        /// Re-implements the setting of the drag-and-drop data object to include
        /// the Markup Type in addition to the LIM ID.
        /// </summary>
        /// <param name="sender">Sender.</param>
        private void lineItem1_DragOut(object sender) {
            // A drag starts only when a master is selected; the payload holds a one-element ID
            // list, and MarkupType stays at its default when no quote is loaded.
            clsLineItemMaster oLIM = FindSelectedLIM();
            if (oLIM != null) {
                LineItemMasterDragAndDrop oLIMDragDrop = new LineItemMasterDragAndDrop();
                oLIMDragDrop.LineItemMasterIDs = new List<Guid>();
                oLIMDragDrop.LineItemMasterIDs.Add(oLIM.LineItemMasterID);
                if (m_oQuote != null) {
                    oLIMDragDrop.MarkupType = m_oQuote.MarkupType;
                }
                DataObject oDataObj = new DataObject();
                oDataObj.SetData(oLIMDragDrop);
                // Both Copy and Move are offered; which one applies is chosen by the drop target.
                DoDragDrop(oDataObj, DragDropEffects.Copy | DragDropEffects.Move);
            }
        }

        /// <summary>
        /// Shows the reorder flag details dialog modally for the master in the event args; only a
        /// Cancel result is reported back as cancelled, and any other result counts as accepted.
        /// </summary>
        private void LineItemControlPO_ReorderFlagChecked(object sender, ReorderFlagCheckedEventArgs eventArgs) {
            FormReorderFlagDetails frmFlagDetails = new FormReorderFlagDetails();
            frmFlagDetails.Initialize(eventArgs.ReadOnly, this.m_oQuote, eventArgs.LineItemMaster, this.AppObject, m_oProgrammingPoints);
            var dr = frmFlagDetails.ShowDialog(this);
            eventArgs.UserCancelledForm = (dr == DialogResult.Cancel);
        }

        /// <summary>
        /// Assigning the control's ContextMenuStrip on every right-click decides whether any menu
        /// appears, so the menu always reflects the item just clicked rather than the previous one.
        /// </summary>
        private void LineItemContainer_LineItemRightClick(clsLineItemMaster lineItemMaster, clsLineItem lineItem) {
            // Save as Favorite is offered only for window and door configurator lines: either the
            // master's first line item, or the clicked line item itself.
            if (((lineItemMaster != null && lineItemMaster.LineItems.Count > 0 && ((clsLineItem)lineItemMaster.LineItems[0]).ConfiguratorType == CommonLibrary.ConfiguratorTypes.WindowAndDoor) ||
                (lineItem != null && lineItem.ConfiguratorType == CommonLibrary.ConfiguratorTypes.WindowAndDoor)) &&
                AppConfig.EnableMyFavorites) {
                this.ContextMenuStrip = contextMenuStripFavorite; //For the Save as Favorite right-click feature
                // Item 0 is the Save as Favorite entry; its caption is built from the configured
                // singular favorites name.
                contextMenuStripFavorite.Items[0].Text = string.Format(Strings.SaveAsFavorite, AppConfig.MyFavoritesNameSingular);

                // The entry is re-enabled first on each right-click, so the checks below can only
                // switch it off and an earlier disabled state does not carry over.
                contextMenuStripFavorite.Items[0].Enabled = true;
                //Check if there is a Selected LineItem (since right-clicking a line item also selects it)
                if (wpfLineItemControl.LineItemContainer.SelectedLineItem == null) {
                    contextMenuStripFavorite.Items[0].Enabled = false;
                }

                //Disabled context menu if LIM has any free-add.
                if (lineItemMaster.HasAssessmentWithoutConfiguration()) {
                    contextMenuStripFavorite.Items[0].Enabled = false;
                }
            } else {
                //Setting the context menu to null keeps the right-click menu from showing
                this.ContextMenuStrip = null;
            }
        }

        /// <summary>
        /// Works on the current selection found through FindSelectedLIM and FindSelectedLI, not on
        /// the handler's parameters; the checks below run in order and the first match decides how
        /// the line is edited.
        /// </summary>
        private void wpfLineItemControl_DoubleClick(CommonLibrary.Quotation.clsLineItemMaster lineItemMaster, CommonLibrary.Quotation.clsLineItem lineItem)
        {
            clsLineItemMaster oLIM = FindSelectedLIM();

            if (oLIM != null)
            {
                //If the line is read only due to a backordered status, do not allow double-click edit
                if (oLIM.ReturnLIM == ReturnLIMTypes.ReturnNoAllowed || 
                    (oLIM.ReturnLIM == ReturnLIMTypes.ReturnAllowed && oLIM.SourceLineItemMaster != Guid.Empty))
                {
                    this.UpdateToolbarButtons();
                    return;
                }

                // Stock-sourced lines are never opened for editing by double-click.
                if (oLIM.LineItemSourceType == LineItemSourceType.Stock)
                {
                    this.UpdateToolbarButtons();
                    return;
                }

                clsLineItem oLI = FindSelectedLI();
                
                // Because of short-circuit evaluation, EditLineAsService is only asked when the
                // Edit toolbar button is enabled; the button state acts as the permission gate for
                // every edit path below.
                if (tsbtnEditLine.Enabled && EditLineAsService(oLIM, oLI, ServiceLineEditTypes.Edit))
                {
                    EditServiceLine(oLIM, oLI, ServiceLineEditTypes.Edit);
                }
                else
                {
                    // Allow order service line editing for dealer vendor lines
                    if (this.m_oQuote.ChildType == ChildQuoteTypes.ServiceOrder)
                    {
                        // Allow a service order to edit the selected line(vendor line only), for capturing the change in DealerVendor.IVStatus
                        if (oLIM.IsDealerVendorLine && oLIM.DMSServicePlaceholder)
                        {
                            EditServiceOrderVendorLine(oLIM);
                            return; 
                        }
                    }

                    //Vendor lines, other than contract adjustments, are edited through the vendor quote
                    if (oLIM.IsDealerVendorLine && !oLIM.ContractAdjustment)
                    {
                        // A null VendorLineEditRequest means nobody handles vendor edits, so the
                        // user is told to edit the line from the vendor quote instead.
                        if (this.VendorLineEditRequest != null)
                        {
                            // With independent vendor pricing the user is asked whether to reset
                            // it; a null answer abandons the edit, and only
                            // KeepCustomPricingOnlyForLIM adds a flag to the request, while other
                            // answers send it without one.
                            IndependentPricingOptions? eResetType = IndependentPricingOptions.NoChange;
                            if (oLIM.VendorIndependentPricing)
                            {
                                eResetType = CheckResetVendorIndependentPricing(oLIM);
                                if (eResetType == null)
                                    return;
                            }
                            // The request addresses the vendor quote through DealerVendor.QuoteID
                            // and names the master, so the subscriber can perform the edit there.
                            QuoteInputData oInputData = new QuoteInputData();
                            oInputData.LineEditRequest = LineEditRequestType.EditLine;
                            oInputData.QuoteID = oLIM.DealerVendor.QuoteID;
                            oInputData.LineItemMasterID = oLIM.LineItemMasterID;
                            if (eResetType == IndependentPricingOptions.KeepCustomPricingOnlyForLIM)
                                oInputData.KeepCustomPricingOnlyForLIM = true;

                            this.VendorLineEditRequest(oInputData);
                            UpdateUIAfterVendorEvent(oInputData.LineItemMasterID);
                            // Returning here skips the final toolbar refresh;
                            // UpdateUIAfterVendorEvent has already refreshed the UI for this
                            // master.
                            return;
                        }
                        else
                        {
                            ZALDETIABox.Show(Strings.ThisLineMustBeEditedFromWithinTheVendorQuote, Strings.RequestValidation);
                            return;
                        }
                    }
                    else
                    {
                        if (tsbtnEditLine.Enabled)
                        {
                            // Ordinary lines go to EditItem with the current time, and again only
                            // while the Edit button is enabled.
                            EditItem(oLIM, DateTime.Now, true);
                        }
                    }
                    
                }
            }
            // Also reached when nothing is selected, so the toolbar always ends up matching the
            // selection.
            this.UpdateToolbarButtons();
        }

        private void wpfLineItemControl_LineItemDirty(clsLineItemMaster lineitemMaster, clsLineItem lineItem) {
            // Any edit reported by the control marks the quote dirty.
            QuoteSetDirty(true, m_oQuote);
        }

        private void wpfLineItemControl_LineItemSelected(clsLineItemMaster lineitemMaster, clsLineItem lineItem)
        {
            // The toolbar is updated first; Ctrl-selection then passes null so the pricing
            // worksheet shows no single master, while a plain selection shows the clicked one.
            this.UpdateToolbarButtons();
            if ((ModifierKeys & Keys.Control) == Keys.Control) {
                lineItemMasterContainer.UpdatePricingWorksheet(null);
            } else {
                lineItemMasterContainer.UpdatePricingWorksheet(lineitemMaster);
            }
        }

        /// <summary>
        /// Returns true only for the six listed configurator types; any other type falls through
        /// the switch and returns false.
        /// </summary>
        private bool AllowPriceLock(CommonLibrary.ConfiguratorTypes type) {
            bool boolRet = false;
            switch (type) {
                case CommonLibrary.ConfiguratorTypes.HomeAccessories:
                case CommonLibrary.ConfiguratorTypes.WindowAndDoor:
                case CommonLibrary.ConfiguratorTypes.VendorPrice:
                case CommonLibrary.ConfiguratorTypes.Stock:
                case CommonLibrary.ConfiguratorTypes.SpecialOrder:
                case CommonLibrary.ConfiguratorTypes.StockSheet:
                    boolRet = true;
                    break;
            }
            return boolRet;
        }

        /// <summary>
        /// Copies the parent's Backordered flag depth-first to every descendant; the item passed in
        /// is left unchanged. For example, a backordered line whose child has two grandchildren
        /// makes all three descendants backordered.
        /// </summary>
        private void FlipLineItemChildrenBackorderStatus(clsLineItem oLI)
        {
            foreach (clsLineItem oChildLI in oLI.LineItems)
            {
                oChildLI.Backordered = oLI.Backordered;
                FlipLineItemChildrenBackorderStatus(oChildLI);
            }
        }

        /// <summary>
        /// The two flags defer work until after the switch: refreshLineItems is set only by
        /// LineNumber and updateQuoteWorksheet only by RoomChanged, so a single call never sets
        /// both.
        /// </summary>
        void wpfLineItemControl_DataEdited(clsLineItemMaster lineitemMaster, clsLineItem lineItem, LineItemEditType editType, LineItemEditedData newData)
        {
            var refreshLineItems = false;
            var updateQuoteWorksheet = false;

            switch (editType) {
                case LineItemEditType.RoomChanged:
                    // Room edits store the new room as a comment on the line item, and the
                    // programming point step is left to the worksheet block at the end.
                    LineItemMasterHelper.SetRoomComment(lineItem, (string)newData.NewData, AppConfig);
                    updateQuoteWorksheet = true;
                    break;
                case LineItemEditType.Quantity:
                    // NewData arrives as text for quantity edits and is parsed with
                    // float.TryParse.
                    float quantity = lineitemMaster.Quantity;
                    float.TryParse((string)newData.NewData, out quantity);
                    // Regular lines go through the max-quantity check. Vendor lines are sent to
                    // the vendor quote as VendorLineQuantityChange after the same pricing-reset
                    // prompt as the double-click path, and a null prompt answer returns from the
                    // whole handler.
                    if (!lineitemMaster.IsDealerVendorLine) {
                        ChangeQuantityWithMaxCheck(quantity, lineitemMaster, null, false);
                    } else if (VendorLineEditRequest != null) {
                        IndependentPricingOptions? eResetType = IndependentPricingOptions.NoChange;
                        if (lineitemMaster.VendorIndependentPricing) {
                            eResetType = CheckResetVendorIndependentPricing(lineitemMaster);
                            if (eResetType == null)
                                return;
                        }
                        QuoteInputData oInputData = new QuoteInputData();
                        oInputData.LineEditRequest = LineEditRequestType.VendorLineQuantityChange;
                        oInputData.QuoteID = lineitemMaster.DealerVendor.QuoteID;
                        oInputData.LineItemMasterID = lineitemMaster.LineItemMasterID;
                        oInputData.NewQuantity = quantity;
                        if (eResetType == IndependentPricingOptions.KeepCustomPricingOnlyForLIM)
                            oInputData.KeepCustomPricingOnlyForLIM = true;

                        this.VendorLineEditRequest(oInputData);
                        UpdateUIAfterVendorEvent(oInputData.LineItemMasterID);
                    } else
                        ZALDETIABox.Show(Strings.ThisLineMustBeEditedFromWithinTheVendorQuote, Strings.RequestValidation);
                    break;
                case LineItemEditType.ChildQuantityChanged:
                    {
                        // Works like the master quantity case but targets the child line: the
                        // non-vendor path passes lineItem along, and the vendor request adds its
                        // LineItemID.
                        float oldChildQuantity = lineItem.Quantity;
                        float.TryParse((string)newData.NewData, out oldChildQuantity);
                        if (!lineitemMaster.IsDealerVendorLine) {
                            ChangeQuantityWithMaxCheck(oldChildQuantity, lineitemMaster, lineItem, false);
                        } else if (VendorLineEditRequest != null) {
                            IndependentPricingOptions? eResetType = IndependentPricingOptions.NoChange;
                            if (lineitemMaster.VendorIndependentPricing) {
                                eResetType = CheckResetVendorIndependentPricing(lineitemMaster);
                                if (eResetType == null)
                                    return;
                            }
                            QuoteInputData oInputData = new QuoteInputData();
                            oInputData.LineEditRequest = LineEditRequestType.VendorLineQuantityChange;
                            oInputData.QuoteID = lineitemMaster.DealerVendor.QuoteID;
                            oInputData.LineItemMasterID = lineitemMaster.LineItemMasterID;
                            oInputData.LineItemID = lineItem.LineItemID;
                            oInputData.NewQuantity = oldChildQuantity;
                            if (eResetType == IndependentPricingOptions.KeepCustomPricingOnlyForLIM)
                                oInputData.KeepCustomPricingOnlyForLIM = true;

                            this.VendorLineEditRequest(oInputData);
                            UpdateUIAfterVendorEvent(oInputData.LineItemMasterID);
                        } else
                            ZALDETIABox.Show(Strings.ThisLineMustBeEditedFromWithinTheVendorQuote, Strings.RequestValidation);
                    }
                    break;
                case LineItemEditType.CustomerPrice:
                    {
                        // Here NewData is a boxed double rather than text; the price is marked as
                        // an override and the extended prices are recalculated before the
                        // AfterEditLineItem hook runs.
                        double newPrice = (double)newData.NewData;
                        lineItem.CustomerPrice = newPrice;
                        lineItem.OverrideCustomerPrice = true;
                        LineItemMasterHelper.SetLineItemExtendedPrices(lineItem, AppObject, m_oQuote);

                        var editlineitemparms = new AfterEditLineItemParameters(AppObject, m_oQuote, lineitemMaster, true, true);
                        m_oProgrammingPoints.AfterEditLineItem(editlineitemparms);

                        // RefreshQuote is a one-shot request set by the programming point; it is
                        // cleared before the full redisplay so that later edits do not redisplay
                        // again, and without it only the totals are recalculated.
                        if (m_oProgrammingPoints.RefreshQuote) {
                            m_oProgrammingPoints.RefreshQuote = false;
                            DisplayQuote(m_bOpenFromOrderHoldForm);
                        } else {
                            UpdatePricingTotals();
                        }
                        QuoteSetDirty(true, m_oQuote);
                    }
                    break;
                case LineItemEditType.DealerPrice:
                    {
                        double newPrice = (double)newData.NewData;
                        // Work continues only if ApplyDealerPriceOverride accepts the price. With
                        // tiered pricing for the brand, whether reported by the hook or by the
                        // line, every master of that brand is repriced through the tiered
                        // promotion path; otherwise only this line's margin is updated, between
                        // the Before and After margin hooks.
                        if (CommonLibrary.Pricing.ApplyDealerPriceOverride(lineItem, newPrice, null, false, false)) {
                            var lineitemPromoParms = new DoesTieredPricingExistForBrandParameters(m_oQuote, lineitemMaster.BrandID);
                            if (m_oProgrammingPoints.DoesTieredPricingExistForBrand(lineitemPromoParms) || lineItem.DoesTieredPricingExist()) {
                                //use the same mechanism used when changing margins
                                //will use Mass Promotion programmng point
                                var lineitemmasters = m_oQuote.GetLineItemMastersToReprice(lineitemMaster.BrandID);
                                PricingHelper.UpdateMarginWithTieredPromotion(m_oProgrammingPoints, m_oQuote, AppObject, bUseCustomerListPriceCodes, lineitemmasters, lineitemMaster.BrandID, true);
                            } else {
                                var updateMarginParams = new BeforeUpdateMarginParameters(BeforeUpdateMarginParametersTypes.LinePriceChanged, m_oQuote, lineitemMaster, lineItem, AppObject);
                                m_oProgrammingPoints.BeforeUpdateMargin(updateMarginParams);

                                AppObject.UpdateMarginFromQuote(lineitemMaster, lineItem, m_oQuote, true, false,
                                                                bUseCustomerListPriceCodes);

                                var afterMarginParams = new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.LinePriceChanged, m_oQuote, lineitemMaster, lineItem, AppObject);
                                m_oProgrammingPoints.AfterUpdateMargin(afterMarginParams);
                            }

                            var editlineitemparms = new AfterEditLineItemParameters(AppObject, m_oQuote, lineitemMaster, true, true);
                            m_oProgrammingPoints.AfterEditLineItem(editlineitemparms);

                            // After pricing, the shared edit helper is notified and recalculates
                            // the quote with the customer discount before LineItemEdited runs for
                            // this master.
                            m_oEditItemShared.OnLineItemEdit(m_oQuote, lineitemMaster.LineItemMasterID);
                            m_oEditItemShared.UpdateQuoteAfterLineChanges(m_oQuote, fCustomerDiscount);
                            LineItemEdited(lineitemMaster.LineItemMasterID);

                            if (m_oProgrammingPoints.RefreshQuote) {
                                m_oProgrammingPoints.RefreshQuote = false;
                                DisplayQuote(m_bOpenFromOrderHoldForm);
                            } else {
                                UpdatePricingTotals();
                            }
                            QuoteSetDirty(true, m_oQuote);
                        }
                    }
                    // Update Setup Charge line items (bounty) associated to the given line item
                    RefreshSetupChargeLineItems();
                    break;
                case LineItemEditType.LineNumber:
                    // The flags and the dirty mark are set before parsing; int.Parse throws a
                    // FormatException on non-numeric text, unlike the TryParse quantity paths.
                    refreshLineItems = true;
                    QuoteSetDirty(true, m_oQuote);
                    // Makes the quote refresh when the user next switches view, so the new
                    // numbering shows there too.
                    this.m_bRefreshQuoteWhenSwitchView = true;
                    lineitemMaster.Number = int.Parse((string)newData.NewData);
                    break;
                case LineItemEditType.Rejected:
                    // NewData is a boxed bool for rejection edits.
                    lineitemMaster.Rejected = (bool)newData.NewData;
                    QuoteSetDirty(true, m_oQuote);
                    break;
                case LineItemEditType.SKUIdentityChanged:
                    // The SKU identifier is stored on the master as given.
                    lineitemMaster.SKUIdentifier = (string)newData.NewData;
                    break;
            }

            this.UpdateToolbarButtons();

            // Stops scanning at the first master that holds an Installation line item; if any
            // exists anywhere in the quote, the whole quote is redisplayed after every edit,
            // whatever line was changed.
            if (AppConfig.InstallationLinesEnabled) {
                bool installable = false;
                foreach (clsLineItemMaster lineitemmaster in m_oQuote.LineItemMasters) {
                    foreach (clsLineItem lineItemInLineItemMaster in lineitemmaster.LineItems) {
                        if (lineItemInLineItemMaster.Installable == Installable.Installation) {
                            installable = true;
                        }
                    }

                    if (installable) {
                        break;
                    }
                }

                if (installable) {
                    DisplayQuote(m_bOpenFromOrderHoldForm);
                }
            }

            // With renumbering allowed, a failed duplicate-number check returns before the numbers
            // are reset. Otherwise every master is renumbered, and all lines are redrawn with the
            // edited master and item kept in focus.
            if (refreshLineItems) {
                if (AppConfig.AllowLineRenumbering) {
                    if (!DuplicateMasterNumberValidation()) {
                        return;
                    }
                }
                //If individual line numbering, then need to update number for all other lines
                m_oQuote.ResetLineItemMasterNumber();
                if (!updateQuoteWorksheet) {
                    wpfLineItemControl.LineItemContainer.RefreshAllLines(false, lineitemMaster.LineItemMasterID, lineItem.LineItemID);
                }
            }

            // Only room edits reach this block. When the hook returns true and PO functionality is
            // enabled, the refresh is deferred until a view switch while in quote view; otherwise
            // the quote is redisplayed at once.
            if (updateQuoteWorksheet) {
                var parms = new AfterEditLineItemParameters(AppObject, m_oQuote, lineitemMaster, true, true);
                if (m_oProgrammingPoints.AfterEditLineItem(parms)) {
                    if (AppConfig.EnablePOFunctionality) {
                        if (lineItemMasterContainer.QuoteView) {
                            m_bRefreshQuoteWhenSwitchView = true;
                        } else {
                            DisplayQuote(m_bOpenFromOrderHoldForm);
                        }
                    }
                }
                QuoteSetDirty(true, m_oQuote);
            }
        }
        #endregion

        #region Validation

        public bool ValidateInstallableAllLines() {
            // Runs the validation worker through ASITBox with a please-wait message; the result is
            // then read from the gcfSuccess and gcsErrorMessage fields that the worker writes.
            ASITBox.Show(new Thread(new ThreadStart(ValidateInstallableAllLinesThread)), Strings.Validating, Strings.PleaseWait);

            bool success = gcfSuccess;
            if (!success) {
                var formErr = new FormViewError(gcsErrorMessage);
                formErr.ShowDialog();
            }
            //reset the error message after use
            gcsErrorMessage = "";
            return success;
        }

        /// <summary>
        /// Validates every master by re-applying its own current quantity through a configurator
        /// host built from the master's configurator version. gcfSuccess and gcsErrorMessage are
        /// reassigned for each master, so the values left after the loop come from the last master
        /// processed, or from the one that threw.
        /// </summary>
        private void ValidateInstallableAllLinesThread() {
            gcfSuccess = true;

            for (int intCount = 0; intCount < m_oQuote.LineItemMasters.Count; intCount++) {
                clsLineItemMaster oLIM = m_oQuote.LineItemMasters[intCount];
                ConfiguratorStruct CS = AppObject.LocalDataAccess.GetVersionInfo(oLIM.ConfiguratorVersion);

                gcsErrorMessage = "";
                float fQuantity = oLIM.Quantity;

                try {
                    // The configurator list is loaded and keyed by ConfiguratorID for each master;
                    // Hashtable.Add throws on a duplicate ID, which the catch below turns into a
                    // failure.
                    ConfiguratorStructList oCSList = AppObject.LocalDataAccess.GetAllConfigurators(true, false);

                    Hashtable htCons = new Hashtable();
                    foreach (ConfiguratorStruct oCS in oCSList) {
                        htCons.Add(oCS.ConfiguratorID, oCS);
                    }

                    CallOldParadigm.CallConfigurator ccHost = null;
                    ccHost = new CallOldParadigm.CallConfigurator(CS, AppObject, m_oProgrammingPoints, m_oQuote, htCons);
                    gcfSuccess = ccHost.ApplyQuantityChange(ref oLIM, fQuantity, ref gcsErrorMessage);

                    // Success is judged by whether the error message is empty, which replaces the
                    // bool returned by ApplyQuantityChange.
                    if ((gcsErrorMessage == null) || (gcsErrorMessage.Length == 0)) {
                        gcfSuccess = true;
                    } else {
                        gcfSuccess = false;
                    }

                } catch (Exception exScan) {
                    // On an exception, its message becomes the error, the loop stops, and the
                    // master at that index is not written back.
                    gcsErrorMessage = exScan.Message;
                    gcfSuccess = false;
                    break;
                }
                // ApplyQuantityChange takes the master by ref and may replace it, so the result is
                // stored back at the same index in the quote.
                m_oQuote.LineItemMasters[intCount] = oLIM; //set back to the quote object
                CS = null;
                oLIM = null;
            }
        }

        /// <summary>
        /// Delegates validation to the shared edit helper; only when it succeeds is the matching
        /// service line resized to the new quantity.
        /// </summary>
        private bool ValidateQuantityChange(
            ref clsLineItemMaster oLIM,
            float Quantity,
            ConfiguratorStruct oCS)
        {
            //input: clsLineItemMaster oLIM
            //input: the new quantity of the linitemmaster
            //input: the verion of the CS (needed to check if backordered
            //output: false if error,
            //			true if ok
            //		oLIM.ConfigValue will hold the total price for the configuration

            bool boolRet = m_oEditItemShared.ValidateQuantityChange(m_oQuote, ref oLIM, Quantity, oCS);
            if (boolRet)
            {
                // after the ValidateQuantityChange, the LIM quantity has changed.
                // We need to adjust for the corresponding Service Line quantity
                LineItemMasterHelper.ServiceLineChangeQuantity(AppObject, m_oQuote, oLIM, Quantity);
            }

            return boolRet;
        }
        #endregion

        #region Events
        /// <summary>
        /// The four drawing handlers pass the same scale in both branches (0.25 equals 0.250), so
        /// the backend measurement type does not change the call. menuItem8 and menu18Copy pass
        /// false and menuItem9 and menu18Save pass true; the menuItem pair uses a 0.25 scale and
        /// the menu18 pair 0.125.
        /// </summary>
        private void menuItem8_Click(object sender, System.EventArgs e)
        {
            if(AppConfig.BackendType == CommonLibrary.ManufacturerMeasurementTypes.Imperial)
            {
                this.ScaledDrawing(false, 0.25);
            }
            else
            {
                this.ScaledDrawing( false, 0.250); // Metric
            }
        }

        /// <summary>
        /// Same scale as menuItem8, with the first argument set to true.
        /// </summary>
        private void menuItem9_Click(object sender, System.EventArgs e)
        {
            if(AppConfig.BackendType == CommonLibrary.ManufacturerMeasurementTypes.Imperial)
            {
                this.ScaledDrawing( true, 0.25); // English
            }
            else
            {
                this.ScaledDrawing( true, 0.250); // Metric
            }
        }

        /// <summary>
        /// Same first argument as menuItem8, at half of its scale.
        /// </summary>
        private void menu18Copy_Click(object sender, System.EventArgs e)
        {
            if(AppConfig.BackendType == CommonLibrary.ManufacturerMeasurementTypes.Imperial)
            {
                this.ScaledDrawing( false, 0.125); // English
            }
            else
            {
                this.ScaledDrawing( false, 0.1250); // Metric
            }
        }

        /// <summary>
        /// Same call as menu18Copy, with the first argument set to true.
        /// </summary>
        private void menu18Save_Click(object sender, System.EventArgs e)
        {
            if(AppConfig.BackendType == CommonLibrary.ManufacturerMeasurementTypes.Imperial)
            {
                this.ScaledDrawing( true, 0.125); // English
            }
            else
            {
                this.ScaledDrawing(true, 0.1250); // Metric
            }
        }
        #endregion

        #region Line Item Methods
        /// <summary>
        /// Changes the quantity of a line, checking it against the maximums.
        /// 
        /// This function may display forms in order to notify the user of issues, and obtain info like
        /// whether to close or keep open, that sort of thing
        /// </summary>
        /// <returns></returns>
        private bool ChangeQuantityWithMaxCheck(float fNewQuantity, clsLineItemMaster oLIM, clsLineItem oLI, bool forceChange)
        {

            // Passes the quote, customer discount, whether Cancel Line is enabled, and whether the
            // container is outside quote view to the shared helper. Its results are always applied
            // through UpdatesAfterNewOrEdit, whatever bool it returns.
            EditItemSharedResults editItemResults;
            bool result = m_oEditItemShared.ChangeQuantityWithMaxCheck(m_oQuote, fNewQuantity, oLIM, oLI, forceChange, this.fCustomerDiscount, tsbtnCancelLine.Enabled, !lineItemMasterContainer.QuoteView, out editItemResults);
            this.UpdatesAfterNewOrEdit(editItemResults);

            return result;
        }
        #endregion

        /// <summary>
        /// Initialize the Line Item Control.
        /// </summary>
        private void InitializeLineItemContol() {
            // The container is created first and its inner control is kept as wpfLineItemControl,
            // so both fields refer to the same hosted control. It fills this control, and the
            // toolstrip is set up only after the container has been added.
            lineItemMasterContainer = new LineItemMasterContainer();
            wpfLineItemControl = lineItemMasterContainer.LineItemControl;

            wpfLineItemControl.Name = "WindowAndDoorLineItem";
            lineItemMasterContainer.Name = "LineItemMasterContainer";
            lineItemMasterContainer.TabIndex = 0;
            lineItemMasterContainer.Dock = DockStyle.Fill;

            this.Controls.Add(lineItemMasterContainer);

            InitializeLineItemToolstrip();
        }
    }
}
