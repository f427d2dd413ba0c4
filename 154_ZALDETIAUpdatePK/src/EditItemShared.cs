/*
 * Runs the line-level operations on a quotation: editing a line through the configurator, a
 * special order form or a service line dialog, building several lines from one master, copying,
 * deleting, cancelling and changing quantities. Each public entry point creates an
 * EditItemSharedResults for the quote and runs a private worker that records what changed in it:
 * added, deleted, edited or cancelled lines, the line to select, and the redisplay and dirty
 * flags. When the results report any change, the entry point calls UpdateQuoteAfterLineChanges to
 * reprice the quote. Programming point hooks are consulted before and after most operations and
 * can veto or replace them. Quantity changes pass through RunChangeQuantity,
 * ChangeQuantityWithMaxCheckPrivate and ChangeQuantity, which may split a line into copies, prompt
 * for cancel fees, or re-run the configurator on a worker thread.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

using ZALDETIA.ApplicationConfiguration.CustomProcess;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CenterpointUI;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GlobalChanges;
using ZALDETIA.HelperClasses;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using WeltaRia.SpecialOrder;
using ZALDETIA.QuoteManagement;
using ZALDETIA.UpdatePK.resources;
using ZALDETIA.WorkflowProject;
using PerformanceData = ZALDETIA.CommonLibrary.PerformanceData;

namespace ZALDETIA.UpdatePK
{
    /// <summary>
    /// Holds only the application object, programming points and parent window given at
    /// construction. No other state survives between calls, so each operation's outcome travels in
    /// the EditItemSharedResults it fills.
    /// </summary>
    public class EditItemShared
    {
        /// <summary>
        /// Source of configuration, user security checks, data access and pricing for every
        /// operation in this class.
        /// </summary>
        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Hooks consulted around each operation. Many of them return false to veto the step, and
        /// ChangeQuantity reads and resets their RefreshQuote flag.
        /// </summary>
        private AProgrammingPoints m_oProgrammingPoints;
        /// <summary>
        /// Owner window for the dialogs. It may be null, and EditItem and CopyItemPrivate test it
        /// before reading its Handle.
        /// </summary>
        private IWin32Window m_oParentControl;

        /// <summary>
        /// Stores the three collaborators without checking them. The application object and
        /// programming points are used later without null checks, so callers must supply both.
        /// </summary>
        public EditItemShared(clsApplicationObject appObject, AProgrammingPoints programmingPoints, IWin32Window parent)
        {
            this.m_oAppObject = appObject;
            m_oProgrammingPoints = programmingPoints;
            this.m_oParentControl = parent;
        }
        /// <summary>
        /// Creates multiple new lines from a single line item master using the latest product knowledge.
        /// </summary>
        public EditItemSharedResults CreateMultipleItemsFromLIM(clsQuotation quote, clsLineItemMaster lim)
        {
            // Takes every configurator entry and launches the first one in the returned list. An
            // empty list throws on the index, and the cast requires the call to return a List.
            List<ConfiguratorStruct> allConfigurators = (List<ConfiguratorStruct>)m_oAppObject.LocalDataAccess.GetAllConfigurators();
            ConfiguratorStruct latestVersion = allConfigurators[0];

            // Lookup of all configurator entries keyed by ConfiguratorID, handed to
            // CallConfigurator. Hashtable.Add throws if two entries share an ID.
            Hashtable configuratorInfoTable = new Hashtable();
            foreach (ConfiguratorStruct configuratorInfo in allConfigurators)
            {
                configuratorInfoTable.Add(configuratorInfo.ConfiguratorID, configuratorInfo);
            }

            var o = new CallConfigurator(latestVersion, m_oAppObject, this.m_oProgrammingPoints, quote, configuratorInfoTable);
            // With UseLatestPK set, the call builds the new lines on the newest product knowledge
            // instead of the version recorded on lim.
            o.UseLatestPK = true;

            // Template master for the new lines. A null quote is replaced by an empty quotation
            // only for building this template.
            clsLineItemMaster newLineItemMaster = LineItemMasterHelper.CreateLIMObjectForNewLine(quote ?? new clsQuotation(), false, m_oAppObject, null);

            // Splits lim into several new masters based on the template.
            LineItemMasterList oNewItems = o.MakeMultipleLinesFromOneLIM(lim, newLineItemMaster);
            // The result stays null when no lines came back, so callers must test for null before
            // reading it. Otherwise AfterNewItems supplies a fresh results object.
            EditItemSharedResults results = null;
            if (oNewItems != null && oNewItems.Count > 0)
            {
                // Appends the lines (insert false, selected index 0) with dealer vendor 0 and
                // customer discount 0. AfterNewItems then reprices the quote if anything changed.
                this.AfterNewItems(quote, oNewItems, false, 0, 0, false, 0, out results);
            }
            return results;
        }
        /// <summary>
        /// Edits the selected item.  Selecting EditItem launches the configurator
        /// for the selected line.
        /// </summary>
        /// <param name="selectedLI">The line item record whose entry point launched the edit item</param>
        public bool EditItem(clsQuotation quote, clsLineItemMaster lim, clsLineItem selectedLI, DateTime startTimeOpenConfigurator, bool AllowMultiselect, float customerDiscount, bool readOnly, bool calledFromPurchaseView, bool allowGlobalChangesAfterEditWorkflow, bool cancelLineEnabled, out EditItemSharedResults results)
        {
            // The results object is created before any check, so every path, including the early
            // refusals, hands one back to the caller.
            results = new EditItemSharedResults(quote);

            // Brand and master ID are captured before the configurator or a hook can replace lim.
            // AfterEditItem uses them to reprice the original brand and to compare against the
            // original line.
            int originalBrandID = lim.BrandID;
            Guid originalLineItemMasterID = lim.LineItemMasterID;

            m_oAppObject.GetQuoteDirtyData(quote);

            // A refusing BeforeEditLineItem hook ends the edit. If product group dates are in use
            // and lim is marked deleted, the line is also removed through DeleteItemPrivate. These
            // early returns skip AfterEditLineItemAttempt and the final repricing.
            if (!this.m_oProgrammingPoints.BeforeEditLineItem(quote, lim, m_oAppObject))
            {
                if (m_oAppObject.AppConfig.UseProductGroupDates && lim.Deleted)
                {
                    this.DeleteItemPrivate(quote, lim, null, results);
                }
                return false;
            }

            // A master with no line items cannot be edited, and the checks below read
            // LineItems[0].
            if (lim.LineItems.Count == 0)
            {
                return false;
            }

            // Configurator versions used to find this line's entry. When there are none, the
            // configurator branch is skipped and the line is left as it was.
            ConfiguratorStructList versions = m_oAppObject.LocalDataAccess.GetAllConfigurators(true, false);
            bool lineLockedNoSave = false;              // the line is opened read-only because its changes cannot be saved
            // Set when the line may be viewed but not changed. It is folded into the
            // configurator's read-only flag and can also be set from the Edit/View prompt.
            bool bPreventChanges = false;
            // Outcome of the edit. Every refusal branch leaves it false.
            bool changeLine = false;
            // A brand list holding only this line's brand, used by the PK version checks.
            List<int> listBrandIDs = new List<int>();
            listBrandIDs.Add(lim.BrandID);

            // Rapid response anywhere in the line item tree makes the line read-only once the
            // quote has a first order date.
            bool bLIMHasRapidResponse = LIMHasRapidResponse(lim);

            // Despite its name, bReadOnly routes the line to the special order editor. It is true
            // for special order units when the user is a manufacturer or engineer, the line is
            // approved, its approval failed, or pending custom data may be viewed.
            bool bReadOnly = (this.IsSpecialOrderUnit(lim)) && (m_oAppObject.User.Manufacturer || this.IsLineApproved(lim, selectedLI) || this.IsLineApprovalFailed(lim, selectedLI) || m_oAppObject.User.ValidateSecurity("Engineer") || m_oAppObject.AppConfig.ViewPendingCustomData);

            // Refreshes separation status for the line. A failed call or out-of-sync data later
            // turns the edit into a no-save edit.
            var oCalnoVioStatusParms = SeparationsHelper.UpdateCalnoVioStatusInformationForLineItemMaster(quote, lim, m_oAppObject, false);
            // Only the first matching condition in this chain applies. A locked line whose PK
            // version exists and may be used opens with its changes discarded. A locked line
            // without usable PK sets nothing here and is refused further down.
            if (lim.IsLocked)
            {
                if (m_oAppObject.LocalDataAccess.CheckForPKVersion(lim.ConfiguratorID, lim.ProductKnowledgeVer, false, false, listBrandIDs) && CopyLineHelper.IHavePermissionToUsePK(m_oAppObject, lim.ConfiguratorVersion, false))
                {
                    lineLockedNoSave = true;
                    ZALDETIABox.Show(resources.Strings.ThisLineIsLockedNoChangesWillBeSaved, resources.Strings.Warning);
                }
            }
            else if (lim.HasManufacturerPriceLock() && !m_oAppObject.User.ValidateSecurity("CanEditLinesWithLockedManufacturerPrices"))
            {
                // A manufacturer price lock makes the edit no-save unless the user holds the
                // override right. Lines routed to the special order editor are exempt from this
                // flag.
                if (!bReadOnly && m_oAppObject.LocalDataAccess.CheckForPKVersion(lim.ConfiguratorID, lim.ProductKnowledgeVer, false, false, listBrandIDs) && CopyLineHelper.IHavePermissionToUsePK(m_oAppObject, lim.ConfiguratorVersion, false))
                {
                    lineLockedNoSave = true;
                    ZALDETIABox.Show(resources.Strings.ThisLineIsLockedNoChangesWillBeSaved, resources.Strings.Warning);
                }
            }
            else if (!oCalnoVioStatusParms.Success)
            {
                // If the separation server could not be reached, changes cannot be saved. If data
                // changed since the line was loaded, the same applies.
                lineLockedNoSave = true;
                ZALDETIABox.Show(resources.Strings.TheCalnoVioServerCouldNotBeReached, resources.Strings.Warning);
            }
            else if (oCalnoVioStatusParms.DataOutOfSync)
            {
                lineLockedNoSave = true;
                ZALDETIABox.Show(resources.Strings.ChangesHaveBeenMadeSinceLastLineLoad, resources.Strings.Warning);
            }

            bool addedAfterEngineering = false;
            // This check covers a special order line on a quote in Engineering that was engineered
            // after the quote went to engineering, or never engineered. A manufacturer may still
            // edit such a line if an internal user created it. For anyone else it is blocked.
            if (quote.Status == QuoteStatus.Engineering && IsSpecialOrderUnit(lim))
            {
                if (quote.EngineeringDate < lim.LastEngineeringTime || lim.LastEngineeringTime == DateTime.MinValue)
                {
                    if (m_oAppObject.User.Manufacturer && ((clsLineItem)lim.LineItems[0]).CreatedByInternalUser)
                    {
                        ZALDETIABox.Show(resources.Strings.ThisLineWasAddedAfterTheQuoteWasSenttoEngineeringAndCannotBeApprovedButCanBeEditedTheOtherLinesOfThisQuoteMustBeApprovedAndThisQuoteMustBeSentBackToEngineering, resources.Strings.Warning);
                    }
                    else
                    {
                        ZALDETIABox.Show(resources.Strings.ThisLineWasAddedAfterTheQuoteWasSentToEngineeringAndCannotBeApprovedOrEditedTheOtherLinesOfThisQuoteMustBeApprovedAndThisQuoteMustBeSentBackToEngineering, resources.Strings.Warning);
                        addedAfterEngineering = true;
                    }
                }
            }

            // The first matching case decides how the line is edited. Each refusal shows a message
            // and leaves changeLine false.
            if (addedAfterEngineering)
            {
                changeLine = false;
            }
            else if (lim.MissingPK || (lim.IsLocked && !CopyLineHelper.IHavePermissionToUsePK(m_oAppObject, lim.ConfiguratorVersion, false)))
            {
                // Lines missing product knowledge are refused. Locked lines whose PK version the
                // user may not use are also refused.
                changeLine = false;
                ZALDETIABox.Show(HelperClasses.Resources.Strings.PermissionDeniedYouDoNotHaveThisPKVersion, resources.Strings.Error);
            }
            else if (((clsLineItem)lim.LineItems[0]).ConfiguratorType == ConfiguratorTypes.Custom && !m_oAppObject.User.ValidateSecurity("CustomLineItem"))
            {
                changeLine = false;
                ZALDETIABox.Show(HelperClasses.Resources.Strings.PermissionDenied, resources.Strings.Error);
            }
            else if (((clsLineItem)lim.LineItems[0]).ConfiguratorType == ConfiguratorTypes.ServiceOrder)
            {
                // A service order line opens in the service line dialog only when it is a service
                // appointment and the user may edit install lines.
                clsLineItem li = (clsLineItem)lim.LineItems[0];
                if (li.Installable == Installable.ServiceAppointment && m_oAppObject.User.ValidateSecurity("CanEditInstallLines"))
                {
                    changeLine = this.UpdateServiceLine(li, lim, quote, false, readOnly);
                }
                else
                {
                    ZALDETIABox.Show(HelperClasses.Resources.Strings.PermissionDenied, resources.Strings.Error);
                    changeLine = false;
                }
            }
            else if (((clsLineItem)lim.LineItems[0]).ConfiguratorType == ConfiguratorTypes.Assessment)
            {
                changeLine = false;
                ZALDETIABox.Show(HelperClasses.Resources.Strings.PermissionDenied, resources.Strings.Error);
            }
            else if (((clsLineItem)lim.LineItems[0]).ConfiguratorType == ConfiguratorTypes.ChargeLine)
            {
                changeLine = false;
                ZALDETIABox.Show(resources.Strings.YouCannotEditChargeLines, resources.Strings.Error);
            }
            else if (((clsLineItem)lim.LineItems[0]).ConfiguratorType == ConfiguratorTypes.CancellationFee)
            {
                changeLine = false;
                ZALDETIABox.Show(resources.Strings.YouCanNotEditCancellationFees, resources.Strings.Error);
            }
            else if (((clsLineItem)lim.LineItems[0]).ConfiguratorType == ConfiguratorTypes.ServiceOrder)
            {
                var bi = new EditServiceOrderInfo(m_oAppObject, quote, lim);
                changeLine = m_oProgrammingPoints.EditServiceOrder(bi);
                if (changeLine && !bi.ServiceOrderEditedInProgrammingPoint)
                {
                    clsLineItem li = (clsLineItem)lim.LineItems[0];
                    changeLine = this.UpdateServiceLine(li, lim, quote, false, readOnly);
                }
            }
            else if (bReadOnly)
            {
                // Special order units open the custom process form. With lineLockedNoSave set, the
                // form works on clones so nothing is saved.
                changeLine = this.EditSpecialOrderItem(quote, lim, selectedLI, customerDiscount, lineLockedNoSave, calledFromPurchaseView, cancelLineEnabled, results);
            }
            else if (versions.Count > 0)
            {
                // The old number lets the line keep its position when the quote is not renumbered.
                int originalLineNumber = lim.Number;

                // see if this is for updating price.  Used to update the customer price.
                bool bUseCustomerListPriceCodes = m_oAppObject.UseCustomerListPriceCodes(quote.ClientID);

                // The values captured from here up to the price override prompt form a snapshot.
                // AfterEditItem uses it to decide whether the configurator actually changed
                // anything.
                StopTypeEnum iBeforeStopType = lim.StopType;

                string sUnitConfigurationHashCode = lim.UnitConfigurationHashCode;
                // Quantities before editing, keyed by GUID. The master's entry holds its own
                // quantity. RunChangeQuantity later also reads entries by line item ID and by PO
                // line item ID.
                Dictionary<Guid, float> od = lim.SaveOffQuantities();
                float quantity = od[lim.LineItemMasterID];
                float maximumQuantity = 0;
                bool isCancelledOrDeleted = false;
                // The loop stops at the first line item, whatever its state. If that item is
                // deleted or cancelled, the whole line opens without changes. Otherwise its
                // enabled maximum becomes the baseline maximum quantity.
                foreach (clsLineItem li in lim.LineItems)
                {
                    if (!li.Deleted && li.Canceled != CanceledStatus.True)
                    {
                        if (li.MaximumQtyEnabled)
                        {
                            maximumQuantity = li.MaximumQty;
                        }
                        break;
                    }
                    else
                    {
                        isCancelledOrDeleted = true;
                        break;
                    }
                }

                // A default struct has an empty ConfiguratorID, so a failed search is caught
                // below. When several entries share the ID, the last one wins.
                ConfiguratorStruct currentVersion = new ConfiguratorStruct();
                Guid ConfiguratorIDForUpdates = lim.GetConfiguratorIDForUpdates();

                foreach (ConfiguratorStruct csTemp in versions)
                {
                    if (csTemp.ConfiguratorID == ConfiguratorIDForUpdates)
                    {
                        currentVersion = csTemp;
                    }
                }
                if (currentVersion.ConfiguratorID == Guid.Empty)
                {
                    ZALDETIABox.Show(resources.Strings.CanTFindConfiguratorEntryForThisLineItems, resources.Strings.Error);
                }
                else
                {
                    // Snapshots are kept per line item in LineItems order. AfterEditItem compares
                    // them by index, so the lists must stay aligned with the line items.
                    List<double> lListPrice = new List<double>();
                    List<double> lDealerPrice = new List<double>();
                    List<NameValue.clsNameValueVisibleList> lDiscounts = new List<NameValue.clsNameValueVisibleList>();
                    List<NameValue.clsNameValueVisibleList> lModifiers = new List<NameValue.clsNameValueVisibleList>();
                    foreach (clsLineItem li in lim.LineItems)
                    {
                        lListPrice.Add(li.ListPrice);
                        lDealerPrice.Add(li.DealerPrice);
                        lDiscounts.Add(li.Discounts);
                        lModifiers.Add(li.PricingModifiers);
                    }

                    List<string> lRooms = new List<string>(lim.LineItems.Count);
                    foreach (clsLineItem li in lim.LineItems)
                    {
                        lRooms.Add(li.Room);
                    }

                    // Before the walk below, this map records the rapid response permission of
                    // each PO line item, keyed by ID. Only the first sighting of an ID is kept.
                    // The explicit stack visits the tree depth-first.
                    Dictionary<Guid, bool> PONumberToRRAllowed = new Dictionary<Guid, bool>();
                    // Walk all the sub-lineitems
                    Stack<clsLineItem> lineItems = new Stack<clsLineItem>(lim.LineItems.Cast<clsLineItem>());
                    while (lineItems.Count != 0)
                    {
                        clsLineItem li = lineItems.Pop();
                        // Check for the presence of Rapid response flag.
                        if (li.POLineItem != null)
                        {
                            if (!PONumberToRRAllowed.ContainsKey(li.POLineItem.POLineItemID))
                            {
                                PONumberToRRAllowed.Add(li.POLineItem.POLineItemID, li.POLineItem.RapidResponseAllowed);
                            }
                        }

                        foreach (clsLineItem li2 in li.LineItems)
                        {
                            lineItems.Push(li2);
                        }
                    }

                    // Starts as OK so that lines without overridden prices skip the prompt and go
                    // straight to editing.
                    DialogResult hasOverRideLPPricesToKeep = DialogResult.OK;

                    bool keepLineCustomerPrices = true;

                    bool canEditOverridden = this.m_oAppObject.User.ValidateSecurity("EditDlrPrice") || this.m_oAppObject.User.ValidateSecurity("EditCustomPriceMods");
                    bool keepPrices = true;

                    // The prompt sets keepPrices and keepLineCustomerPrices. Both stay true when
                    // it is not shown.
                    if (lim.HasOverRiddenPrice(false))
                    {
                        // See if any prices for this line were overriden.
                        hasOverRideLPPricesToKeep = FormPriceOverRide.DetermineIfKeepOverridePricesLine(lim,
                                                                                                        m_oAppObject.User.ApplicationPreferences,
                                                                                                        m_oAppObject.AppConfig,
                                                                                                        canEditOverridden,
                                                                                                        m_oParentControl,
                                                                                                        true,
                                                                                                        out keepPrices,
                                                                                                        out keepLineCustomerPrices);
                    }
                    // Any answer other than OK abandons the edit and only reselects the line.
                    if (hasOverRideLPPricesToKeep != DialogResult.OK)
                    {
                        results.LineToSelect = lim.LineItemMasterID;
                    }
                    else
                    {
                        bool ignorePrices = false;
                        CallConfigurator myCNP = null;

                        // Changes are prevented in five cases: read-only calls, read-only
                        // configurators, a cancelled or deleted first line item, read-only quotes,
                        // and rapid response lines on quotes that already have a first order date.
                        bPreventChanges = readOnly || lim.ConfiguratorReadOnly || isCancelledOrDeleted || quote.ReadOnly ||
                                          (bLIMHasRapidResponse && quote.FirstOrderDate != DateTime.MinValue);

                        // Updating to the latest PK follows the force-update setting. On service
                        // order child quotes it is turned off when either service order setting
                        // keeps the original PK.
                        bool allowPkUpdate = m_oAppObject.AppConfig.ForceUpdatePKUponLIModification;
                        if (allowPkUpdate && quote.ChildType == ChildQuoteTypes.ServiceOrder)
                        {
                            if (m_oAppObject.AppConfig.EditServiceLinesWithOriginalPK || m_oAppObject.AppConfig.ServiceOrdersSkipPKUpdate)
                            {
                                allowPkUpdate = false;
                            }
                        }

                        bool updateLineItemMaster = true;
                        // if we're allowed to edit and the line is out of date, ask the user how to proceed
                        if (!bPreventChanges && allowPkUpdate)
                        {
                            // The prompt is triggered by either an older PK than the latest or a
                            // breach of the product group dates.
                            if ((IsLIMOutOfDate(lim, quote, currentVersion) || IsLIMInvalidDueToProductGroupDates(lim)))
                            {
                                bool bPastQuoteDate = IsLIMPastProductGroupQuoteDates(lim);
                                bool bPastShipDate = IsLIMPastProductGroupShipDates(lim);
                                bool bPastOrderDate = IsLIMPastProductGroupOrderDates(lim);

                                FENMEROMessageBox fenmeroBox = new FENMEROMessageBox();
                                fenmeroBox.Caption = resources.Strings.LineItemEdit;
                                // The message names the first failing window, checked in the order
                                // quote, ship, order, and shows its start and stop as short dates.
                                // Otherwise a generic update message is used.
                                if (bPastQuoteDate)
                                {
                                    fenmeroBox.Text = string.Format(resources.Strings.UpdatePKPastQuoteDate, lim.GetStartQuoteDate().ToShortDateString(), lim.GetStopQuoteDate().ToShortDateString());
                                }
                                else if (bPastShipDate)
                                {
                                    fenmeroBox.Text = string.Format(resources.Strings.UpdatePKPastShipDate, lim.GetStartShipDate().ToShortDateString(), lim.GetStopShipDate().ToShortDateString());
                                }
                                else if (bPastOrderDate)
                                {
                                    fenmeroBox.Text = string.Format(resources.Strings.UpdatePKPastOrderDate, lim.GetStartOrderDate().ToShortDateString(), lim.GetStopOrderDate().ToShortDateString());
                                }
                                else
                                {
                                    fenmeroBox.Text = resources.Strings.UpdatePK;
                                }

                                // The Value strings of the buttons are what Show returns, and they
                                // are compared against the selection below.
                                FENMEROMessageBoxButton editButton = new FENMEROMessageBoxButton();
                                editButton.IsCancelButton = false;
                                editButton.Text = resources.Strings.EditButtonText;
                                editButton.Value = "Edit";
                                editButton.HelpText = resources.Strings.EditButtonHelpText;
                                fenmeroBox.AddButton(editButton);

                                FENMEROMessageBoxButton viewButton = new FENMEROMessageBoxButton();
                                viewButton.IsCancelButton = false;
                                viewButton.Text = resources.Strings.ViewButtonText;
                                viewButton.Value = "View";
                                viewButton.HelpText = resources.Strings.ViewButtonHelpText;
                                fenmeroBox.AddButton(viewButton);

                                FENMEROMessageBoxButton cancelButton = new FENMEROMessageBoxButton();
                                cancelButton.IsCancelButton = true;
                                cancelButton.Text = resources.Strings.CancelButtonText;
                                cancelButton.Value = "Cancel";
                                cancelButton.HelpText = resources.Strings.CancelButtonHelpText;
                                fenmeroBox.AddButton(cancelButton);

                                string selection = fenmeroBox.Show();

                                // View opens the configurator read-only on the current PK. Cancel
                                // skips the configurator, so AfterEditItem gets success false and
                                // only reselects the line. Edit, or any other value, proceeds with
                                // the PK update.
                                if (selection == "View")
                                {
                                    allowPkUpdate = false;
                                    bPreventChanges = true;
                                    updateLineItemMaster = true;
                                }
                                else if (selection == "Cancel")
                                {
                                    updateLineItemMaster = false;
                                }
                                else
                                {
                                    updateLineItemMaster = true;
                                }
                            }
                        }
                        LineItemMasterList newLineItemMaster = null;
                        UserConfigurationChangeWorkflows userConfigurationChangeWorkflows = UserConfigurationChangeWorkflows.None;
                        GCNewWorkFlow m_oGCWorkFlow = null;
                        if (updateLineItemMaster)
                        {
                            // A programming point may take over the whole edit.
                            // InsteadOfLineItemEdit writes its outcome back into this parameter
                            // object.
                            InsteadOfLineItemEditParameter pInsteadOfLineItemEditParams = new InsteadOfLineItemEditParameter(m_oAppObject, quote, lim);
                            pInsteadOfLineItemEditParams.ConfiguratorStructure = currentVersion;
                            pInsteadOfLineItemEditParams.ParentConfiguratorType = null;
                            pInsteadOfLineItemEditParams.ParentWindowHandle = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle;

                            m_oProgrammingPoints.InsteadOfLineItemEdit(pInsteadOfLineItemEditParams);

                            // On interception, the hook's master replaces lim and any new lines it
                            // made are added afterwards. ignorePrices is passed to AfterEditItem
                            // as its intercepted-edit flag, which suppresses the performance
                            // viewer.
                            if (pInsteadOfLineItemEditParams.InterceptedLineItemEdit)
                            {
                                updateLineItemMaster = pInsteadOfLineItemEditParams.LineItemChanged;
                                ignorePrices = true;
                                lim = pInsteadOfLineItemEditParams.LineItemMaster;
                                if (pInsteadOfLineItemEditParams.NewLineItems != null && pInsteadOfLineItemEditParams.NewLineItems.Count > 0)
                                {
                                    newLineItemMaster = pInsteadOfLineItemEditParams.NewLineItems;
                                }
                                // Other masters the hook edited go through AfterEditItem with
                                // forceChangeLine true and no snapshot, so they skip the no-change
                                // comparisons and are treated as changed. The null quantity map
                                // keeps RunChangeQuantity from running for them.
                                if (updateLineItemMaster && pInsteadOfLineItemEditParams.AdditionalLinesEdited != null)
                                {
                                    foreach (clsLineItemMaster alim in pInsteadOfLineItemEditParams.AdditionalLinesEdited)
                                    {
                                        this.AfterEditItem(true,
                                                            alim,
                                                            customerDiscount,
                                                            quote,
                                                            alim.BrandID,
                                                            bUseCustomerListPriceCodes,
                                                            alim.LineItemMasterID,
                                                            keepPrices,
                                                            string.Empty,
                                                            0,
                                                            StopTypeEnum.Immediate,
                                                            null,
                                                            null,
                                                            null,
                                                            null,
                                                            null,
                                                            null,
                                                            alim.Number,
                                                            ignorePrices,
                                                            myCNP,
                                                            currentVersion,
                                                            0,
                                                            null,
                                                            null,
                                                            true,
                                                            calledFromPurchaseView,
                                                            cancelLineEnabled,
                                                            results,
                                                            keepPrices,
                                                            keepLineCustomerPrices
                                                            );

                                    }
                                }

                            }
                            else
                            {
                                // Reset until the configurator reports a saved edit.
                                updateLineItemMaster = false;
                                // Every version keyed by ConfiguratorID for CallConfigurator.
                                // Duplicate IDs would make Add throw.
                                Hashtable htbl = new Hashtable();
                                foreach (ConfiguratorStruct csTemp in versions)
                                {
                                    htbl.Add(csTemp.ConfiguratorID, csTemp);
                                }

                                myCNP = new CallConfigurator(currentVersion, m_oAppObject, this.m_oProgrammingPoints, quote, htbl);
                                // In this branch the configurator UI change workflow is collected
                                // every time. The global change workflow is added only when
                                // requested and when the quote has candidates for this line.
                                userConfigurationChangeWorkflows = UserConfigurationChangeWorkflows.ConfiguratorUIChangeWorkflow;

                                if (allowGlobalChangesAfterEditWorkflow)
                                {
                                    m_oGCWorkFlow = new GCNewWorkFlow();
                                    m_oGCWorkFlow.Initialize(quote, this.m_oProgrammingPoints, m_oAppObject);
                                    if (m_oGCWorkFlow.HasCandidatesForGlobalChangeOnEdit(lim))
                                    {
                                        userConfigurationChangeWorkflows |= UserConfigurationChangeWorkflows.GlobalChange;
                                    }
                                }
                                // The session data must be attached before the configurator runs
                                // so it can record suggested changes. Those changes are processed
                                // after a successful edit.
                                myCNP.UserConfigurationChanges = UserConfigurationChangesSessionData.InitializeUserConfigurationChanges(userConfigurationChangeWorkflows, m_oAppObject, quote, false);

                                if (this.m_oParentControl != null)
                                {
                                    myCNP.ParentWindowHandle = this.m_oParentControl.Handle;
                                }

                                // do not update line to current PK for rapid response or read-only Lines
                                bool bEditReadOnly = lineLockedNoSave || bPreventChanges;
                                // For example, a rapid response line on an ordered quote has
                                // bPreventChanges true. UseLatestPK is then false even when
                                // allowPkUpdate is true.
                                myCNP.UseLatestPK = !bEditReadOnly && allowPkUpdate;

                                clsLineItemMaster editLim;
                                // A no-save edit runs on a SmartClone, so the stored line stays
                                // untouched whatever the user does in the configurator.
                                if (lineLockedNoSave)
                                {
                                    editLim = lim.SmartClone(lim.Number);
                                }
                                else
                                {
                                    editLim = lim;
                                }
                                // ID of the line being edited. It separates the edited line from
                                // the additional lines when performance data is recorded.
                                Guid originalLimID = editLim.LineItemMasterID;

                                // Lines with an assessment that has no configuration are rebuilt
                                // from the assessment instead of opening the configurator.
                                if (!lim.HasAssessmentWithoutConfiguration())
                                {
                                    CallConfiguratorEditParams ccEditParams = new CallConfiguratorEditParams();
                                    // KeepPrices and KeepCustomerPrices carry the user's answer to
                                    // the price override prompt into the configurator.
                                    ccEditParams.KeepCustomerPrices = keepLineCustomerPrices;
                                    ccEditParams.KeepPrices = keepPrices;
                                    ccEditParams.LineItemMaster = editLim;
                                    ccEditParams.LockMullType = false;
                                    ccEditParams.ReadOnly = bEditReadOnly;
                                    ccEditParams.UpdatePreferences = true;
                                    ccEditParams.PreferenceConfiguration = m_oAppObject.RetrievePreferenceGroups(quote.ClientID, quote.ParentClientID);
                                    ccEditParams.ConfiguratorCalledFromPurchaseView = calledFromPurchaseView;
                                    ccEditParams.ConfigurationSessionPerformanceData.ConfiguratorLaunchedTime = startTimeOpenConfigurator;
                                    ccEditParams.AllowMultiSelect = AllowMultiselect;
                                    ccEditParams.AllowChangeBrandOnEdit = true;
                                    // Multi-select lets the configurator return extra lines, and
                                    // those need a template master to be created from.
                                    if (AllowMultiselect)
                                    {
                                        ccEditParams.BaseLIMObjectForNewLine = LineItemMasterHelper.CreateLIMObjectForNewLine(quote, calledFromPurchaseView, m_oAppObject);
                                    }
                                    updateLineItemMaster = myCNP.CallConfiguratorEditLineItemMaster(ccEditParams);
                                    // The configurator may hand back a different master. For a
                                    // no-save edit the original lim is kept, so AfterEditItem sees
                                    // it unchanged or still locked.
                                    if (!lineLockedNoSave)
                                    {
                                        lim = ccEditParams.LineItemMaster;
                                    }

                                    // Preferences edited in the configurator are merged into the
                                    // quote's configurator preferences.
                                    if (ccEditParams.UpdatePreferences)
                                    {
                                        UpdateQuotePreferences(quote, ccEditParams.UpdatedPreferences);
                                    }
                                    newLineItemMaster = ccEditParams.AdditionalLines;
                                    // One performance record is written for each additional line
                                    // whose ID differs from the edited line.
                                    if (PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject != null && newLineItemMaster != null)
                                    {
                                        for (int i = 0; i < newLineItemMaster.Count; i++)
                                        {
                                            if (originalLimID != newLineItemMaster[i].LineItemMasterID)
                                            {
                                                PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(PerformanceData.OperationType.Default, true, (ConfiguratorTypes)currentVersion.ConfiguratorType, null, false, string.Empty, newLineItemMaster[i].BrandID);
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    LineItemMasterList Limlist = new LineItemMasterList();
                                    Limlist.Add(editLim);
                                    LineItemMasterList assessmentLines;
                                    // The assessment path builds masters from a one-item list. The
                                    // first master returned becomes the edited line.
                                    updateLineItemMaster = myCNP.BuildLineItemMastersFromAssessment(Limlist, out assessmentLines, calledFromPurchaseView, bEditReadOnly);
                                    if (updateLineItemMaster && assessmentLines != null && assessmentLines.Count != 0)
                                    {
                                        lim = assessmentLines[0];
                                    }
                                }
                            }
                        }

                        // Every path that reached the configurator, the hook or the Cancel button
                        // ends here. AfterEditItem returns false when nothing was saved.
                        changeLine = AfterEditItem(updateLineItemMaster,
                                                                           lim,
                                                                           customerDiscount,
                                                                           quote,
                                                                           originalBrandID,
                                                                           bUseCustomerListPriceCodes,
                                                                           originalLineItemMasterID,
                                                                           keepPrices,
                                                                           sUnitConfigurationHashCode,
                                                                           quantity,
                                                                           iBeforeStopType,
                                                                           lRooms,
                                                                           lListPrice,
                                                                           lDealerPrice,
                                                                           lDiscounts,
                                                                           lModifiers,
                                                                           PONumberToRRAllowed,
                                                                           originalLineNumber,
                                                                           ignorePrices,
                                                                           myCNP,
                                                                           currentVersion,
                                                                           maximumQuantity,
                                                                           od,
                                                                           newLineItemMaster,
                                                                           false,
                                                                           calledFromPurchaseView,
                                                                           cancelLineEnabled,
                                                                           results,
                                                                           keepPrices,
                                                                           keepLineCustomerPrices
                                                    );
                        // After a saved edit, user configuration changes are processed. When the
                        // global change workflow was set up, its suggested changes are offered for
                        // other lines.
                        if (changeLine)
                        {
                            UserConfigurationChangesSessionData.ProcessUserConfigurationChanges(myCNP.UserConfigurationChanges, m_oAppObject, quote);
                            if (m_oGCWorkFlow != null && myCNP.UserConfigurationChanges != null)
                            {
                                if (myCNP.UserConfigurationChanges.HasSuggestedChanges(UserConfigurationChangeWorkflows.GlobalChange))
                                {
                                    // The global change dialogs are owned by the form that
                                    // contains the parent control, or by nothing when that form
                                    // cannot be found.
                                    Form m_parentForm = null;
                                    if (this.m_oParentControl != null)
                                    {
                                        System.Windows.Forms.Control oControl = Control.FromChildHandle(this.m_oParentControl.Handle);
                                        if (oControl != null)
                                        {
                                            m_parentForm = oControl.FindForm();
                                        }
                                    }
                                    m_oGCWorkFlow.GlobalChangesAfterEditWorkflowForNonAssessment(lim, myCNP.UserConfigurationChanges.GetSuggestedChanges(UserConfigurationChangeWorkflows.GlobalChange), m_parentForm, out List<clsLineItemMaster> gcEditedLineItemMasters, customerDiscount, keepPrices, keepLineCustomerPrices);
                                    // Lines changed by the global change workflow are reported,
                                    // and they force a redisplay and a dirty quote.
                                    if (gcEditedLineItemMasters != null && gcEditedLineItemMasters.Count > 0)
                                    {
                                        foreach (clsLineItemMaster editedLine in gcEditedLineItemMasters)
                                        {
                                            results.GloballyChangedLines.Add(editedLine.LineItemMasterID);
                                        }
                                        results.DisplayQuote = true;
                                        results.QuoteSetDirty = true;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            // Called with the final outcome for every path that got past the early checks at the
            // top of the method.
            this.m_oProgrammingPoints.AfterEditLineItemAttempt(quote, lim, this.m_oAppObject, changeLine);
            // Reprices the quote once for all the changes gathered in results.
            if (results.AnyChanges)
            {
                UpdateQuoteAfterLineChanges(quote, customerDiscount);
            }
            return changeLine;
        }

        /// <summary>
        /// Finishes an edit. It decides whether the line really changed and, if so, applies the
        /// change, adds extra lines, syncs special order documents and replays quantity changes. It
        /// returns false only when nothing was saved or the post-change helper refuses. Otherwise
        /// it returns true, whether or not the line changed.
        /// </summary>
        private bool AfterEditItem(bool success, clsLineItemMaster lim, float customerDiscount, clsQuotation quote,
            int iOriginalBrandID, bool bUseCustomerListPriceCodes, Guid gOriginalLineItemMasterID, bool bKeepPrices,
            string sBeforeValue, float fBeforeQty, StopTypeEnum eBeforeStopType, List<string> lRooms, List<double> lListPrice,
            List<double> lDealerPrice, List<NameValue.clsNameValueVisibleList> lDiscounts,
            List<NameValue.clsNameValueVisibleList> lModifiers, Dictionary<Guid, bool> PONumberToRRAllowed, int nLineNumber,
            bool bInterceptedEdit, CallConfigurator oCNP, ConfiguratorStruct oCS, float fBeforeMaxQty, Dictionary<Guid, float> oBeforeQuantities,
            LineItemMasterList oAdditionalLineItems, bool forceChangeLine, bool calledFromPurchaseView, bool cancelLineEnabled,
            EditItemSharedResults results, bool keepOverriddenDealerPrice, bool keepOverriddenCustomerPrice)
        {
            // A line that was not saved, is locked or lacks PK is only reselected.
            if (!success || lim.IsLocked || lim.MissingPK)
            {
                results.LineToSelect = lim.LineItemMasterID;
                return false;
            }

            // Runs before the comparison so that the comparison sees the recalculated values.
            EditItemsHelper.AfterEditItemBeforeNoChangeCheck(quote, lim, customerDiscount, bUseCustomerListPriceCodes, m_oAppObject, this.m_oProgrammingPoints);

            var sAfterValue = lim.UnitConfigurationHashCode;

            var fAfterQty = lim.Quantity;
            // In this method changeLine stays true while the line still matches the snapshot.
            // forceChangeLine starts it false, which skips the comparisons that need the snapshot
            // lists.
            var changeLine = !forceChangeLine;
            if (changeLine)
            {
                // The quick test needs kept prices, an unchanged non-empty configuration hash, the
                // same quantity and stop type, and the same number of line items. Equal counts
                // also keep the indexed loops below in range.
                changeLine = bKeepPrices && sBeforeValue == sAfterValue && !string.IsNullOrEmpty(sAfterValue) && fBeforeQty == fAfterQty && eBeforeStopType == lim.StopType && lim.LineItems.Count == lRooms.Count;
            }
            if (changeLine)
            {
                // Rooms, list prices and dealer prices are compared position by position. Any
                // difference marks the line as changed.
                for (var i = 0; i < lRooms.Count; i++)
                {
                    if (((clsLineItem)lim.LineItems[i]).Room != lRooms[i])
                    {
                        changeLine = false;
                        break;
                    }
                }
            }
            if (changeLine)
            {
                for (var i = 0; i < lListPrice.Count; i++)
                {
                    if (((clsLineItem)lim.LineItems[i]).ListPrice != lListPrice[i])
                    {
                        changeLine = false;
                        break;
                    }
                }

                for (var i = 0; i < lDealerPrice.Count; i++)
                {
                    if (((clsLineItem)lim.LineItems[i]).DealerPrice != lDealerPrice[i])
                    {
                        changeLine = false;
                        break;
                    }
                }
            }
            if (changeLine)
            {
                // Discounts must match in count and, entry by entry, in all eleven compared
                // fields. For example, a discount whose Value went from 10 to 15 makes changeLine
                // false, and the line goes through the full after-change handling.
                for (var i = 0; i < lDiscounts.Count; i++)
                {
                    var li = (clsLineItem)lim.LineItems[i];
                    var lOldDiscounts = lDiscounts[i];
                    if (li.Discounts.Count != lOldDiscounts.Count)
                    {
                        changeLine = false;
                        break;
                    }
                    for (var j = 0; j < lOldDiscounts.Count; j++)
                    {
                        NameValue.clsNameValueVisible oOldDiscount = lOldDiscounts[j];
                        NameValue.clsNameValueVisible oNewDiscount = li.Discounts[j];

                        if (oOldDiscount.Name != oNewDiscount.Name ||
                            oOldDiscount.Value != oNewDiscount.Value ||
                            oOldDiscount.Custom != oNewDiscount.Custom ||
                            oOldDiscount.Grouper != oNewDiscount.Grouper ||
                            oOldDiscount.ModItemNumber != oNewDiscount.ModItemNumber ||
                            oOldDiscount.ModOverrideType != oNewDiscount.ModOverrideType ||
                            oOldDiscount.ModQuantity != oNewDiscount.ModQuantity ||
                            oOldDiscount.Override != oNewDiscount.Override ||
                            oOldDiscount.PromotionID != oNewDiscount.PromotionID ||
                            oOldDiscount.SequenceID != oNewDiscount.SequenceID ||
                            oOldDiscount.Visible != oNewDiscount.Visible)
                        {
                            changeLine = false;
                            break;
                        }
                    }
                }
            }
            if (changeLine)
            {
                // Pricing modifiers are compared the same way as discounts.
                for (var i = 0; i < lModifiers.Count; i++)
                {
                    var li = (clsLineItem)lim.LineItems[i];
                    var lOldModifiers = lModifiers[i];
                    if (li.PricingModifiers.Count != lOldModifiers.Count)
                    {
                        changeLine = false;
                        break;
                    }
                    for (var j = 0; j < lOldModifiers.Count; j++)
                    {
                        NameValue.clsNameValueVisible oOldModifier = lOldModifiers[j];
                        NameValue.clsNameValueVisible oNewModifier = li.PricingModifiers[j];

                        if (oOldModifier.Name != oNewModifier.Name ||
                            oOldModifier.Value != oNewModifier.Value ||
                            oOldModifier.Custom != oNewModifier.Custom ||
                            oOldModifier.Grouper != oNewModifier.Grouper ||
                            oOldModifier.ModItemNumber != oNewModifier.ModItemNumber ||
                            oOldModifier.ModOverrideType != oNewModifier.ModOverrideType ||
                            oOldModifier.ModQuantity != oNewModifier.ModQuantity ||
                            oOldModifier.Override != oNewModifier.Override ||
                            oOldModifier.PromotionID != oNewModifier.PromotionID ||
                            oOldModifier.SequenceID != oNewModifier.SequenceID ||
                            oOldModifier.Visible != oNewModifier.Visible)
                        {
                            changeLine = false;
                            break;
                        }
                    }
                }
            }
            if (changeLine)
            {
                // Walks the line item tree again. A PO line item missing from the snapshot, or one
                // with a different rapid response permission, counts as a change. Children are
                // pushed only below a PO line item that matched.
                Stack<clsLineItem> lineItems = new Stack<clsLineItem>(lim.LineItems.Cast<clsLineItem>());
                while (lineItems.Count != 0 && changeLine)
                {
                    clsLineItem li = lineItems.Pop();
                    // Check for the presence of Rapid response flag.
                    if (li.POLineItem != null)
                    {
                        bool rapidResponseAllowed = false;
                        if (PONumberToRRAllowed.TryGetValue(li.POLineItem.POLineItemID, out rapidResponseAllowed))
                        {
                            if (li.POLineItem.RapidResponseAllowed != rapidResponseAllowed)
                            {
                                changeLine = false;
                            }
                            else
                            {
                                foreach (clsLineItem li2 in li.LineItems)
                                {
                                    lineItems.Push(li2);
                                }
                            }
                        }
                        else
                        {
                            changeLine = false;
                        }
                    }
                }
            }
            // Lines whose quote carries an assessment unit configuration are always processed as
            // changed.
            if (changeLine && lim.TouchQuote.HasAssessmentUnitConfiguration())
            {
                changeLine = false;
            }

            float maxQty = 0;

            // When nothing changed, the line is only reselected.
            if (changeLine)
            {
                results.LineToSelect = lim.LineItemMasterID;
            }
            else
            {
                // When the line changed, the helper applies the edit to the quote. If it refuses,
                // the whole edit reports failure.
                if (!EditItemsHelper.AfterEditItemAfterNoChangeCheck(quote, lim, nLineNumber, bUseCustomerListPriceCodes, m_oAppObject, this.m_oProgrammingPoints, results, keepOverriddenDealerPrice, keepOverriddenCustomerPrice))
                {
                    return false;
                }
                // display any performance information
                if (!bInterceptedEdit && oCNP.PreformanceData != null && oCNP.PreformanceData.Trim().Length > 0)
                {
                    PerformanceListViewer xpv = new PerformanceListViewer(oCNP.PreformanceData);
                    xpv.ShowDialog(this.m_oParentControl);
                }
 
            }

            // Extra lines from multi-select or from the hook are appended (insert false, selected
            // index -1) under the edited line's dealer vendor.
            if (oAdditionalLineItems != null && oAdditionalLineItems.Count > 0)
            {
                AfterNewItemsPrivate(quote, oAdditionalLineItems, false, lim.DealerVendor.VendorID, -1, calledFromPurchaseView, customerDiscount, results);
            }

            // This applies to a special order line that otherwise matched the snapshot. Edited
            // SpecialOrderChangesDocument values are copied onto the matching line items in the
            // quote. Any copied document counts as a change, marks the line edited and the quote
            // dirty, and leads into the quantity handling below.
            if (changeLine && lim.HasSpecialOrderUnit())
            {
                for (int i = 0; i < quote.LineItemMasters.Count; i++)
                {
                    if (quote.LineItemMasters[i].LineItemMasterID == lim.LineItemMasterID)
                    {
                        foreach (clsLineItem editedLineItem in lim.LineItems)
                        {
                            foreach (clsLineItem quoteLine in quote.LineItemMasters[i].LineItems)
                            {
                                if (quoteLine.LineItemID == editedLineItem.LineItemID)
                                {
                                    if (!editedLineItem.SpecialOrderChangesDocument.Equals(quoteLine.SpecialOrderChangesDocument))
                                    {
                                        quoteLine.SpecialOrderChangesDocument = editedLineItem.SpecialOrderChangesDocument;
                                        changeLine = false;
                                    }
                                }
                            }
                        }
                        if (changeLine)
                        {
                            break;
                        }
                        results.EditedLine = lim.LineItemMasterID;
                        results.QuoteSetDirty = true;
                        break;
                    }
                }
            }

            if (!changeLine)
            {
                // The maximum used is that of the last line item with a positive, enabled maximum.
                foreach (clsLineItem li in lim.LineItems)
                {
                    if (li.MaximumQtyEnabled && li.MaximumQty > 0)
                    {
                        maxQty = li.MaximumQty;
                    }
                }
                // Option list, item master and count-within-line-item configurators are left out
                // of this quantity handling.
                if (oCS.ConfiguratorType != (int)ConfiguratorTypes.OptionList && oCS.ConfiguratorType != (int)ConfiguratorTypes.ItemMaster && oCS.ConfiguratorType != (int)ConfiguratorTypes.CountWithinLineItem)
                {
                    // Multipliers are recomputed when the quantity or the maximum changed. For
                    // example, a line item of 6 under a master of 3 gets multiplier 2. A master
                    // quantity of 0 sets 0 instead of dividing.
                    if (lim.Quantity != fBeforeQty || (maxQty > 0 && maxQty != fBeforeMaxQty))
                    {
                        foreach (clsLineItem oLI in lim.LineItems)
                        {
                            if (lim.Quantity != 0)
                            {
                                oLI.Multiplier = oLI.Quantity / lim.Quantity;
                            }
                            else
                            {
                                oLI.Multiplier = 0;
                            }
                        }
                        // Without saved quantities, as for lines edited by the intercepting hook,
                        // the quantity change is not replayed.
                        if (oBeforeQuantities != null)
                        {
                            RunChangeQuantity(lim, quote, oBeforeQuantities, lim.Quantity, false, (maxQty != fBeforeMaxQty), customerDiscount, cancelLineEnabled, calledFromPurchaseView, results, m_oAppObject, m_oProgrammingPoints);
                        }
                    }
                }
            }

            // Reaching this point means the edit was accepted, whether or not it changed anything.
            return true;
        }

        /// <summary>
        /// Edits the selected special order item in the custom process form.
        /// </summary>
        /// <param name="selectedLI">The line item record whose entry point launched the edit item</param>
        private bool EditSpecialOrderItem(clsQuotation quote, clsLineItemMaster lim, clsLineItem selectedLI, float customerDiscount, bool useClone, bool calledFromPurchaseView, bool cancelLineEnabled, EditItemSharedResults results)
        {
            // Kept so the original brand can be repriced if the form changes the brand.
            int originalBrandID = lim.BrandID;

            bool lineEdited = false;

            // see if this is for updating price.  Used to update the customer price.
            bool bUseCustomerListPriceCodes = m_oAppObject.UseCustomerListPriceCodes(quote.ClientID);

            int originalLineNumber = lim.Number;

            // The hash and the joined special order documents captured here are compared after the
            // form closes. The comparison decides whether the line counts as edited.
            string originalHash = lim.UnitConfigurationHashCode;
            string originalSpecialOrderChanges = string.Empty;

            // Quantities before the form opens. RunChangeQuantity uses them if the form changes
            // the quantity.
            Dictionary<Guid, float> od = lim.SaveOffQuantities();
            float quantity = od[lim.LineItemMasterID];
            float maximumQuantity = 0;
            float newMaximumQuantity = 0;

            bool canClone = true;
            // canClone is passed only to the workflow form's initialization.
            if (quote == null)
            {
                canClone = false;
            }

            // Only the first line item is examined. Its enabled maximum becomes the baseline, and
            // the loop exits after it in every case.
            foreach (clsLineItem li in lim.LineItems)
            {
                if (!li.Deleted && li.Canceled != CanceledStatus.True)
                {
                    if (li.MaximumQtyEnabled)
                    {
                        maximumQuantity = li.MaximumQty;
                    }
                    break;
                }
                break;
            }

            // Each document is followed by "|||", so two line items with documents A and B give
            // "A|||B|||". Any change to any document changes this key.
            foreach (clsLineItem li in lim.LineItems)
            {
                originalSpecialOrderChanges += li.SpecialOrderChangesDocument + "|||";
            }

            string specialOrderChanges = string.Empty;

            // Users who can edit special order units, and manufacturers, get the editable custom
            // process form. Everyone else gets the read-only form.
            if (CanEditSpecialOrderUnit() || m_oAppObject.User.Manufacturer)
            {
                clsLineItem selectedItem = null;
                // With a single special order line, or no selected line item, the first line item
                // is used.
                if (lim.SpecialOrderLineCount() == 1 || selectedLI == null)
                {
                    selectedItem = (clsLineItem)lim.LineItems[0];
                }
                else
                {
                    selectedItem = selectedLI;
                }
                // The clone takes the same line item IDs and cloned pricing modifiers and
                // discounts. Customer pricing modifiers are copied only when customer list price
                // is used. The clone stands in for the selected line item and is matched against
                // process steps.
                var selectedItemClone = new clsLineItem(selectedItem);
                CopyLineItemIDs(selectedItemClone, selectedItem);

                if (m_oAppObject.AppConfig.UseCustomerListPrice)
                {
                    foreach (NameValue.clsNameValueVisible module in selectedItem.PricingModifiersCustomer)
                    {
                        selectedItemClone.PricingModifiersCustomer.Add((NameValue.clsNameValueVisible)module.Clone());
                    }
                }
                foreach (NameValue.clsNameValueVisible module in selectedItem.PricingModifiers)
                {
                    selectedItemClone.PricingModifiers.Add((NameValue.clsNameValueVisible)module.Clone());
                }
                foreach (NameValue.clsNameValueVisible discount in selectedItem.Discounts)
                {
                    selectedItemClone.Discounts.Add((NameValue.clsNameValueVisible)discount.Clone());
                }
                // Check to see if someone else has locked.  If they have, we're gonna give you the boot.

                if (CheckLocking(quote.QuotationID) == true)
                {
                    // The selected line item's special order is marked opened before the form is
                    // created and shown.
                    m_oAppObject.RemoteDataAccessSQL.UpdateSpecialOrderOpened(selectedItem.LineItemID, true);
                    ICustomProcess oCustomEngineering = this.CreateCustomForm();
                    Form custom = (Form)oCustomEngineering;

                    clsLineItemMaster limToPass;
                    clsQuotation quoteToPass;
                    // For a no-save edit the form gets clones of the master and the quote, so its
                    // changes never reach lim or quote.
                    if (useClone)
                    {
                        limToPass = lim.SmartClone(lim.Number);
                        quoteToPass = quote.SmartClone() as clsQuotation;
                    }
                    else
                    {
                        limToPass = lim;
                        quoteToPass = quote;
                    }

                    clsLineItem seletedli = selectedLI != null ? selectedLI : selectedItemClone;
                    // The form receives the negation of CanEditSpecialOrderUnit as its editable
                    // flag.
                    bool isLineEditable = this.CanEditSpecialOrderUnit() ? false : true;
                    // With the custom process workflow, the form is wired to the workflow's
                    // cancel-engineering and complete-task handlers. Otherwise it is given the
                    // process step the user is working on.
                    if (m_oAppObject.AppConfig.EnableCustomProcessWF)
                    {
                        var customProcessUI = new WorkflowHelper(this.m_oAppObject, quote);
                        oCustomEngineering.CancelEngineering += customProcessUI.CancelEngineering;
                        oCustomEngineering.CompleteCustomTask += customProcessUI.CompleteCustomTask;
                        oCustomEngineering.Initialize(this.m_oAppObject, quoteToPass, ref limToPass, seletedli, isLineEditable, this.m_oProgrammingPoints, canClone);
                    }
                    else
                    {
                        ArrayList currentSteps = new ArrayList();
                        ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessConfiguration cpc;
                        CustomProcessStep editStep = null;
                        CustomProcessStepDynamic editDynamicStep = null;
                        // With dynamic status, the first permitted step is the default. The last
                        // step whose waiting status equals the line item's status ID wins.
                        if (m_oAppObject.AppConfig.UseDynamicSpecialOrderStatus)
                        {
                            cpc = new ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessConfiguration(null, true);
                            GetStepsDynamic(currentSteps, cpc);
                            if (currentSteps.Count > 0)
                            {
                                editStep = null;
                                editDynamicStep = ((StatusDataDynamic)currentSteps[0]).Step;
                                foreach (StatusDataDynamic statusData in currentSteps)
                                {
                                    if (selectedItemClone.SpecialOrderStatusID == statusData.Step.WaitingStatus)
                                    {
                                        editDynamicStep = statusData.Step;
                                    }
                                }
                            }
                        }
                        else
                        {
                            // Static steps follow the same rule, matched on specialOrderStatus.
                            cpc = new ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessConfiguration();
                            GetSteps(currentSteps, cpc);
                            if (currentSteps.Count > 0)
                            {
                                editStep = ((StatusData)currentSteps[0]).Step;
                                editDynamicStep = null;
                                foreach (StatusData statusData in currentSteps)
                                {
                                    if (selectedItemClone.specialOrderStatus == statusData.Step.WaitingStatus)
                                    {
                                        editStep = statusData.Step;
                                    }
                                }
                            }
                        }


                        CustomProcessStep oEditStep = null;
                        CustomProcessStepDynamic oEditDynamicStep = null;
                        // Steps are passed only to users who can edit special order units.
                        // Manufacturers without that right get none.
                        if (CanEditSpecialOrderUnit())
                        {
                            oEditStep = editStep;
                            oEditDynamicStep = editDynamicStep;
                        }
                        else
                        {
                            oEditStep = null;
                            oEditDynamicStep = null;
                        }

                        // The form gets the selected line item, the line and quote identifiers,
                        // the current user, the chosen step and configuration, and the master by
                        // reference.
                        oCustomEngineering.Initialize(this.m_oAppObject, seletedli, lim.LineItemMasterID, selectedItem.Number.ToString(), quote.UserQuoteNumber, quote.ClientID, quote.QuotationID, m_oAppObject.User.UserID, oEditStep, cpc, isLineEditable, ref limToPass, quoteToPass, oEditDynamicStep, this.m_oProgrammingPoints);
                    }

                    // When not cloning, the reference argument may have swapped the master, so lim
                    // follows it.
                    if (!useClone)
                    {
                        lim = limToPass;
                    }

                    // Results are applied only if the user confirmed, the line is still unlocked
                    // with its PK, and the form did not order the quote.
                    if (custom.ShowDialog(m_oParentControl) == DialogResult.OK && !lim.IsLocked && !lim.MissingPK && !oCustomEngineering.QuoteOrdered)
                    {
                        Cursor.Current = Cursors.WaitCursor;

                        if (oCustomEngineering.UpdateQuoteStatus)
                        {
                            // The form can ask for the quote status to be updated after
                            // engineering.
                            SpecialOrderHelper.UpdateQuoteAfterEngineering(quote, m_oAppObject);
                        }

                        // From here on, the form's master is the edited line.
                        lim = oCustomEngineering.LineItemMaster;
                        // The customer discount is applied only when PricingHelper allows it for
                        // this quote.
                        if (PricingHelper.CanUpdateQuoteDiscount(customerDiscount, quote, m_oAppObject))
                        {
                            ZALDETIA.CommonLibrary.Pricing.UpdatePricing(lim, customerDiscount, m_oAppObject.AppConfig.DiscountUserEnteredParts);
                        }

                        // The edited master is put back into the quote. Lines of its brand are
                        // then repriced with tiered promotions, and so are lines of the original
                        // brand if it changed.
                        quote.EditLineItemMaster(lim);

                        var theLines = quote.GetLineItemMastersToReprice(lim.BrandID);
                        PricingHelper.UpdateMarginWithTieredPromotion(m_oProgrammingPoints, quote, m_oAppObject, bUseCustomerListPriceCodes, theLines, lim.BrandID);

                        if (lim.BrandID != originalBrandID)
                        {
                            theLines = quote.GetLineItemMastersToReprice(originalBrandID);
                            PricingHelper.UpdateMarginWithTieredPromotion(m_oProgrammingPoints, quote, m_oAppObject, bUseCustomerListPriceCodes, theLines, originalBrandID);
                        }

                        // On proposal, pending or closed quotes, lines are renumbered when
                        // ResetNumberAfterDelete is set, or when the quote was never ordered and
                        // is not a reorder PO. On other statuses only the second condition
                        // renumbers. Otherwise the line keeps its old number.
                        if (quote.Status == QuoteStatus.Proposal || quote.Status == QuoteStatus.Pending || quote.Status == QuoteStatus.Closed)
                        {
                            if (m_oAppObject.AppConfig.ResetNumberAfterDelete ||
                                (quote.FirstOrderDate == DateTime.MinValue &&
                                quote.Status != QuoteStatus.ReorderPO))
                            {
                                quote.ResetLineItemMasterNumber();
                            }
                            else
                            {
                                lim.Number = originalLineNumber;
                            }
                        }
                        else
                        {
                            if (quote.FirstOrderDate == DateTime.MinValue &&
                                quote.Status != QuoteStatus.ReorderPO)
                            {
                                quote.ResetLineItemMasterNumber();
                            }
                            else
                            {
                                lim.Number = originalLineNumber;
                            }
                        }

                        results.DisplayQuote = true;
                        results.LineToSelect = lim.LineItemMasterID;
                        string hash = lim.UnitConfigurationHashCode;
                        // Collects the documents after editing and picks up the new maximum
                        // quantity.
                        foreach (clsLineItem li in lim.LineItems)
                        {
                            if (selectedItemClone.MaximumQtyEnabled && selectedItemClone.MaximumQty > 0)
                            {
                                newMaximumQuantity = li.MaximumQty;
                            }
                            specialOrderChanges += li.SpecialOrderChangesDocument + "|||";
                        }

                        // A line that is no longer a special order unit loses its special unit
                        // drawings on the master and on every line item.
                        if (!IsSpecialOrderUnit(lim))
                        {
                            lim.SpecialUnitDrawing = null;
                            lim.SpecialUnitDrawingNative = null;
                            foreach (clsLineItem li in lim.LineItems)
                            {
                                li.SpecialUnitDrawing = null;
                                li.SpecialUnitDrawingNative = null;
                            }
                        }

                        // Update any line items that came back from the Special Order.
                        if (oCustomEngineering.UpdateQuoteStatus ||
                            (originalHash != hash && hash != null && hash.Length > 0) ||
                            (originalSpecialOrderChanges != specialOrderChanges))
                        {
                            // Taxes are reset and the line is reported edited in three cases: the
                            // status was updated, the hash changed to a non-empty value, or any
                            // special order document changed.
                            this.OnLineItemEdit(quote, lim.LineItemMasterID);
                            results.EditedLine = lim.LineItemMasterID;
                            results.QuoteSetDirty = true;
                        }

                        Cursor.Current = Cursors.Default;

                        // A changed quantity, or a positive maximum that changed, replays the
                        // quantity change against the saved quantities.
                        if (lim.Quantity != quantity || (newMaximumQuantity > 0 && newMaximumQuantity != maximumQuantity))
                        {
                            this.RunChangeQuantity(lim, quote, od, lim.Quantity, false, (newMaximumQuantity != maximumQuantity), customerDiscount, cancelLineEnabled, calledFromPurchaseView, results, m_oAppObject, m_oProgrammingPoints);
                        }
                        lineEdited = true;
                    }
                }
            }
            else
            {
                // Read-only path: the same flow without the quote lock check, using a different
                // form interface and slightly different rules below.
                ICustomProcessReadOnly oCustomEngineering = null;
                oCustomEngineering = this.CreateCustomFormReadOnly();
                Form custom = (Form)oCustomEngineering;
                clsLineItem selectedItem = null;
                if (lim.SpecialOrderLineCount() == 1 || selectedLI == null)
                {
                    selectedItem = (clsLineItem)lim.LineItems[0];
                }
                else
                {
                    selectedItem = selectedLI;
                }
                clsLineItemMaster oLIM;
                if (useClone)
                {
                    oLIM = lim.SmartClone(lim.Number);
                }
                else
                {
                    oLIM = lim;
                }

                // The read-only form is initialized through the workflow overload. Otherwise it
                // gets a process configuration whose dynamic mode follows
                // UseDynamicSpecialOrderStatus.
                if (m_oAppObject.AppConfig.EnableCustomProcessWF)
                {
                    oCustomEngineering.Initialize(m_oAppObject, quote, ref oLIM, selectedItem, this.m_oProgrammingPoints);
                }
                else
                {
                    var cpc = new ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessConfiguration(null, m_oAppObject.AppConfig.UseDynamicSpecialOrderStatus);
                    oCustomEngineering.Initialize(quote, selectedItem, ref oLIM, m_oAppObject, this.m_oProgrammingPoints, cpc);
                }


                // As in the editable path, lim follows the reference argument only when not
                // cloning.
                if (!useClone)
                {
                    lim = oLIM;

                }
                // Unlike the editable path, there is no ordered-quote check, and lineEdited is set
                // as soon as the dialog returns OK.
                if (custom.ShowDialog(m_oParentControl) == DialogResult.OK && !lim.IsLocked && !lim.MissingPK)
                {
                    Cursor.Current = Cursors.WaitCursor;
                    lineEdited = true;
                    lim = oCustomEngineering.LineItemMaster;

                    if (PricingHelper.CanUpdateQuoteDiscount(customerDiscount, quote, m_oAppObject))
                    {
                        ZALDETIA.CommonLibrary.Pricing.UpdatePricing(lim, customerDiscount, m_oAppObject.AppConfig.DiscountUserEnteredParts);
                    }

                    quote.EditLineItemMaster(lim);

                    var theLines = quote.GetLineItemMastersToReprice(lim.BrandID);
                    PricingHelper.UpdateMarginWithTieredPromotion(m_oProgrammingPoints, quote, m_oAppObject, bUseCustomerListPriceCodes, theLines, lim.BrandID);

                    if (lim.BrandID != originalBrandID)
                    {
                        theLines = quote.GetLineItemMastersToReprice(originalBrandID);
                        PricingHelper.UpdateMarginWithTieredPromotion(m_oProgrammingPoints, quote, m_oAppObject, bUseCustomerListPriceCodes, theLines, originalBrandID);
                    }

                    // Here only proposal and pending quotes use the ResetNumberAfterDelete rule.
                    if (quote.Status == QuoteStatus.Proposal || quote.Status == QuoteStatus.Pending)
                    {
                        if (m_oAppObject.AppConfig.ResetNumberAfterDelete ||
                            (quote.FirstOrderDate == DateTime.MinValue &&
                            quote.Status != QuoteStatus.ReorderPO))
                        {
                            quote.ResetLineItemMasterNumber();
                        }
                        else
                        {
                            lim.Number = originalLineNumber;
                        }

                    }
                    else
                    {
                        if (quote.FirstOrderDate == DateTime.MinValue &&
                            quote.Status != QuoteStatus.ReorderPO)
                        {
                            quote.ResetLineItemMasterNumber();
                        }
                        else
                        {
                            lim.Number = originalLineNumber;
                        }
                    }

                    results.DisplayQuote = true;
                    results.LineToSelect = lim.LineItemMasterID;
                    string hash = lim.UnitConfigurationHashCode;

                    foreach (clsLineItem li in lim.LineItems)
                    {
                        if (selectedItem.MaximumQtyEnabled && selectedItem.MaximumQty > 0)
                        {
                            newMaximumQuantity = li.MaximumQty;
                        }
                        specialOrderChanges += li.SpecialOrderChangesDocument + "|||";
                    }

                    // Update any line items that came back from the Special Order.
                    if (originalHash != hash ||
                        (originalSpecialOrderChanges != specialOrderChanges))
                    {
                        // The hash is compared as it is, so a change to an empty or null hash also
                        // counts as an edit.
                        this.OnLineItemEdit(quote, lim.LineItemMasterID);
                        results.EditedLine = lim.LineItemMasterID;
                        results.QuoteSetDirty = true;
                    }

                    Cursor.Current = Cursors.Default;

                    if (lim.Quantity != quantity || (newMaximumQuantity > 0 && newMaximumQuantity != maximumQuantity))
                    {
                        this.RunChangeQuantity(lim, quote, od, lim.Quantity, false, (newMaximumQuantity != maximumQuantity), customerDiscount, cancelLineEnabled,
                            calledFromPurchaseView, results, m_oAppObject, m_oProgrammingPoints);
                    }
                }
            }
            return lineEdited;
        }
        /// <summary>
        /// Shows the service line dialog and returns true only when it closes with OK. Lines that
        /// are not appointments first go through the price override prompt, whose answers feed the
        /// dialog. Appointment lines skip the prompt and keep both override flags false.
        /// </summary>
        public bool UpdateServiceLine(clsLineItem oLI, clsLineItemMaster oLIM, clsQuotation quote, bool applyTouchTimePrefs, bool readOnly)
        {
            DialogResult service = DialogResult.OK;
            bool bOverrideDealerPrice = false;
            bool bOverrideCustomerPrices = false;
            if (oLI.Installable != Installable.ServiceAppointment)
            {
                bool canEditOverridden = this.m_oAppObject.User.ValidateSecurity("EditDlrPrice") || this.m_oAppObject.User.ValidateSecurity("EditCustomPriceMods");
                service = FormPriceOverRide.DetermineIfKeepOverridePricesLine(oLI,
                                                                                    m_oAppObject.User.ApplicationPreferences,
                                                                                    m_oAppObject.AppConfig,
                                                                                    canEditOverridden,
                                                                                    m_oParentControl,
                                                                                    false,
                                                                                    out bOverrideDealerPrice,
                                                                                    out bOverrideCustomerPrices);
            }

            if (service == DialogResult.OK)
            {
                // The license ID is looked up only in the DCP user context. Elsewhere 0 is passed.
                int nClientLicenseId = 0;
                if (m_oAppObject.User.UserContext == UserContexts.DCP)
                {
                    nClientLicenseId = m_oAppObject.DataAccess.GetLicenseIDForClient(quote.ClientID, Convert.ToString(LicensedModules.UpdatePk));
                }
                #region Editing service Line
                EditServiceLine dlgEditService = new EditServiceLine(oLI, oLIM, this.m_oAppObject, bOverrideCustomerPrices,
                                                                      bOverrideDealerPrice, readOnly, nClientLicenseId, quote, applyTouchTimePrefs);
                service = dlgEditService.ShowDialog();
                #endregion
            }
            if (service == DialogResult.OK)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Merges preferences from the configurator into the quote. Quote preferences with the same
        /// brand, group and name as an incoming one are removed, and then every incoming preference
        /// is appended. Nothing happens for a null quote or for a null or empty list.
        /// </summary>
        public void UpdateQuotePreferences(clsQuotation oQuote, clsPreferencesList Preferences)
        {
            if (oQuote == null || Preferences == null || Preferences.Count.Equals(0))
            {
                return;
            }

            Dictionary<string, clsPreferences> updateQuotePreferencesDictionary = new Dictionary<string, clsPreferences>();
            clsPreferencesList preferencesToBeRemoved = new clsPreferencesList();
            // Brands present in the update. Only quote preferences of these brands are indexed for
            // replacement.
            List<int> Brands = new List<int>();

            if (oQuote.ConfiguratorPreferences == null)
            {
                oQuote.ConfiguratorPreferences = new clsPreferencesList();
            }

            foreach (clsPreferences updatedPreference in Preferences)
            {
                if (!Brands.Contains(updatedPreference.BrandID))
                {
                    Brands.Add(updatedPreference.BrandID);
                }
            }

            // Keys have the form brand|group|name. Dictionary.Add throws if the quote already
            // holds two preferences with the same key for an updated brand.
            foreach (clsPreferences quotePreference in oQuote.ConfiguratorPreferences)
            {
                if (Brands.Contains(quotePreference.BrandID))
                {
                    string keyBuilder = this.BuildUpdateQuotePreferencesDictionaryKey(quotePreference);
                    updateQuotePreferencesDictionary.Add(keyBuilder, quotePreference);
                }
            }

            // For example, an incoming preference for brand 7, group Glass, name Tint marks the
            // quote's "7|Glass|Tint" entry for removal. Incoming entries without a match are
            // simply added.
            foreach (clsPreferences updatedPreference in Preferences)
            {
                string keyBuilder = this.BuildUpdateQuotePreferencesDictionaryKey(updatedPreference);
                if (updateQuotePreferencesDictionary.ContainsKey(keyBuilder))
                {
                    preferencesToBeRemoved.Add(updateQuotePreferencesDictionary[keyBuilder]);
                }
            }
            foreach (clsPreferences removePreference in preferencesToBeRemoved)
            {
                oQuote.ConfiguratorPreferences.Remove(removePreference);
            }
            // Incoming preferences are appended after the removals, so replaced ones end up at the
            // end of the list.
            oQuote.ConfiguratorPreferences.AddRange(Preferences);

            // keep the quote preferences in the xml save file in sync with the edited preferences.
            QuotePreferencesHelper.RegenerateQuotePreferencesXml(oQuote);
        }

        /// <summary>
        /// Checks whether a new line may be added or inserted into the quote.
        /// </summary>
        public bool BeforeNewLineAttempt(clsQuotation quote, bool insert, int selectedLineItemMaster)
        {
            // Inserting and adding use different programming points. An insert also passes the
            // selected master, or null for an out-of-range index such as -1.
            if (insert)
            {
                clsLineItemMaster selectedLineItemMasterObj = selectedLineItemMaster < 0 || selectedLineItemMaster >= quote.LineItemMasters.Count ? null : quote.LineItemMasters[selectedLineItemMaster];
                var oBeforeInsertLineItemParam = new BeforeInsertLineItemParam(m_oAppObject, quote, selectedLineItemMasterObj);
                m_oAppObject.GetQuoteDirtyData(quote);
                if (!this.m_oProgrammingPoints.BeforeInsertLineItem(oBeforeInsertLineItemParam))
                {
                    return false;
                }
                // With incremental insert, a position where no more lines fit blocks the insert.
                if (m_oAppObject.AppConfig.AllowIncrementalInsert && insert)
                {
                    int minLength;
                    if (!EditItemsHelper.CanInsertIncrementalLine(quote, selectedLineItemMaster, out minLength))
                    {
                        MessageBox.Show(resources.Strings.NoMoreLinesCanBeInsertedInThisLocation, resources.Strings.NewLineCaption, MessageBoxButtons.OK);
                        return false;
                    }
                }
            }
            else
            {
                var oBeforeNewLineItemParam = new BeforeNewLineItemParam(m_oAppObject, quote);
                m_oAppObject.GetQuoteDirtyData(quote);
                if (!this.m_oProgrammingPoints.BeforeNewLineItem(oBeforeNewLineItemParam))
                {
                    return false;
                }
            }

            // A price book of 0 counts as none selected.
            if (m_oAppObject.AppConfig.RequirePriceBookBeforeNewLine)
            {
                if (quote.PriceBook == 0)
                {
                    MessageBox.Show(resources.Strings.YouMustSelectAPriceBookBeforeAddingANewLineItem, resources.Strings.NewLineCaption, MessageBoxButtons.OK, MessageBoxIcon.None);
                    return false;
                }
            }

            // A maximum of -1 disables the limit. For example, with a maximum of 50 and 50
            // masters, the new line is refused unless the user holds the override right.
            if (m_oAppObject.AppConfig.MaximumLineItemMastersPerQuote > -1 && !m_oAppObject.User.ValidateSecurity("OverrideLineItemMasterMaximum"))
            {
                if (quote.LineItemMasters.Count >= m_oAppObject.AppConfig.MaximumLineItemMastersPerQuote)
                {
                    MessageBox.Show(resources.Strings.NewLineMaxReachedMessage, resources.Strings.NewLineCaption, MessageBoxButtons.OK, MessageBoxIcon.None);
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Public wrapper that processes newly created lines into a fresh results object. It
        /// reprices the quote when anything changed.
        /// </summary>
        public bool AfterNewItems(clsQuotation quote, LineItemMasterList newItems, bool insert, int dealerVendorID, int selectedLineItemMaster, bool calledFromPurchaseView, float customerDiscount, out EditItemSharedResults results)
        {
            results = new EditItemSharedResults(quote);
            var success = AfterNewItemsPrivate(quote, newItems, insert, dealerVendorID, selectedLineItemMaster, calledFromPurchaseView, customerDiscount, results);
            if (results.AnyChanges)
            {
                UpdateQuoteAfterLineChanges(quote, customerDiscount);
            }
            return success;
        }
        /// <summary>
        /// Delegates to EditItemsHelper.AfterNewItems. The callback warns the user when more lines
        /// arrive than can be inserted. RunChangeQuantity is passed so quantity changes on new
        /// lines follow the same path as edits.
        /// </summary>
        private bool AfterNewItemsPrivate(clsQuotation quote, LineItemMasterList newItems, bool insert, int dealerVendorID, int selectedLineItemMaster, bool calledFromPurchaseView, float customerDiscount, EditItemSharedResults results)
        {
            System.Action MoreLinesThanCanBeInsertedCallback = () =>
            {
                MessageBox.Show(this.m_oParentControl, resources.Strings.MoreLinesThanCanBeInsertedMessage, resources.Strings.InsertLine, MessageBoxButtons.OK);
                return;
            };

            return EditItemsHelper.AfterNewItems(
                quote,
                newItems,
                insert,
                dealerVendorID,
                selectedLineItemMaster,
                calledFromPurchaseView,
                customerDiscount,
                results,
                m_oAppObject,
                m_oProgrammingPoints,
                MoreLinesThanCanBeInsertedCallback,
                this.RunChangeQuantity);
        }

        /// <summary>
        /// Public wrapper around DeleteItemPrivate that reprices the quote when the deletion
        /// changed anything.
        /// </summary>
        public void DeleteItem(clsQuotation quote, clsLineItemMaster line, clsQuotation parentForReturn, float customerDiscount, out EditItemSharedResults results)
        {
            results = new EditItemSharedResults(quote);
            this.DeleteItemPrivate(quote, line, parentForReturn, results);
            if (results.AnyChanges)
            {
                UpdateQuoteAfterLineChanges(quote, customerDiscount);
            }
        }

        /// <summary>
        /// Deletes a master after the hook and a series of permission checks. It either removes the
        /// master from the quote or flags its line items deleted. It then reprices tiered brands
        /// and releases return links on the parent quote. Most refusals show a message and return
        /// before results are touched.
        /// </summary>
        private void DeleteItemPrivate(clsQuotation quote, clsLineItemMaster line, clsQuotation parentForReturn, EditItemSharedResults results)
        {
            m_oAppObject.GetQuoteDirtyData(quote);
            if (!this.m_oProgrammingPoints.BeforeDeleteLineItem(quote, line, this.m_oAppObject))
            {
                return;
            }

            var deleteLineItemMasterParams = new LineItemMasterRelatedParams(this.m_oAppObject, quote, line);


            // The lock check applies only to regular lines; contract adjustments and return lines
            // skip it. A line missing PK can be deleted if the hook allows it. Any other locked
            // line is refused.
            if (!line.ContractAdjustment && line.ReturnLIM == ReturnLIMTypes.None)
            {
                if ((line.IsLocked || line.MissingPK))
                {
                    bool missingPKCanDelete = false;
                    if (line.MissingPK)
                    {
                        missingPKCanDelete = this.m_oProgrammingPoints.LineItemMissingPKCanDelete(deleteLineItemMasterParams);
                    }

                    if (!missingPKCanDelete)
                    {
                        ZALDETIABox.Show(HelperClasses.Resources.Strings.TheLineItemMasterIsLocked, resources.Strings.DeleteLineCaption);
                        return;
                    }
                }
            }

            // Custom lines need the CustomLineItem right. Service order and assessment lines
            // cannot be deleted here at all.
            if (line.LineItems.Count > 0 && ((clsLineItem)line.LineItems[0]).ConfiguratorType == ConfiguratorTypes.Custom && !m_oAppObject.User.ValidateSecurity("CustomLineItem"))
            {
                ZALDETIABox.Show(HelperClasses.Resources.Strings.PermissionDenied, resources.Strings.DeleteLineCaption);
                return;
            }

            if (line.LineItems.Count > 0)
            {
                if (((clsLineItem)line.LineItems[0]).ConfiguratorType == ConfiguratorTypes.ServiceOrder || ((clsLineItem)line.LineItems[0]).ConfiguratorType == ConfiguratorTypes.Assessment)
                {
                    ZALDETIABox.Show(HelperClasses.Resources.Strings.PermissionDenied, resources.Strings.DeleteLineCaption);
                    return;
                }
            }

            if (LineItemMasterHelper.IsServiceLineFromAnotherOrganization(line, m_oAppObject))
            {
                ZALDETIABox.Show(resources.Strings.YouCannotDeleteAServiceLineCreatedByAnotherOrganization, resources.Strings.DeleteLineCaption);
                return;
            }
            if (LineItemMasterHelper.IsChargeLineFromAnotherOrganization(line, m_oAppObject))
            {
                ZALDETIABox.Show(resources.Strings.YouCannotDeleteAChargeLineCreatedByAnotherOrganization, resources.Strings.DeleteLineCaption);
                return;
            }
            if (line.ContractAdjustment && !m_oAppObject.User.ValidateSecurity("DeleteContractAdjustments"))
            {
                ZALDETIABox.Show(resources.Strings.YouDoNotHaveSecurityToDeleteContractAdjustmentLineItems, resources.Strings.DeleteLineCaption);
                return;
            }

            bool hardDelete = false;
            // Special order engineering for the line is cancelled before the line is removed.
            if (line.HasSpecialOrderUnit())
            {
                WorkflowHelperShared.CancelLineItemMasterEngineering(quote.QuoteWFInfo, line, quote, m_oAppObject, null, null);
            }

            // The hook chooses between two kinds of delete. A hard delete removes the master and
            // reports it in DeletedLines. A soft delete only marks every line item deleted.
            if (this.m_oProgrammingPoints.LineItemDeleteCanDelete(deleteLineItemMasterParams))
            {
                hardDelete = true;
                LineItemMasterHelper.DeleteItemGuts(quote, line, false, m_oAppObject.AppConfig.ResetNumberAfterDelete);
            }
            else
            {
                foreach (clsLineItem oLI in line.LineItems)
                {
                    oLI.Deleted = true;
                }
            }

            // The hook sees the deleted master before the screen refresh.
            var lineItemDeleteBeforeScreenRefreshInfo = new DeleteLineItemInfo(m_oAppObject, quote);
            lineItemDeleteBeforeScreenRefreshInfo.DeletedLIM = line;
            this.m_oProgrammingPoints.LineItemDeleteBeforeScreenRefresh(lineItemDeleteBeforeScreenRefreshInfo);

            results.DisplayQuote = true;
            if (hardDelete)
            {
                results.DeletedLines.Add(line.LineItemMasterID);
            }

            // A refusing AfterDeleteLineItem hook stops before repricing, return link cleanup and
            // the dirty flag. DisplayQuote has already been set by then.
            if (!this.m_oProgrammingPoints.AfterDeleteLineItem(quote, m_oAppObject))
            {
                return;
            }

            // When tiered pricing exists for the brand, every line of that brand is repriced and
            // all lines are refreshed.
            var deleteLineItemMasterParamsForTiered = new DoesTieredPricingExistForBrandParameters(quote, line.BrandID);
            if (this.m_oProgrammingPoints.DoesTieredPricingExistForBrand(deleteLineItemMasterParamsForTiered))
            {
                var usePriceCodes = m_oAppObject.UseCustomerListPriceCodes(quote.ClientID);
                var theLines = quote.GetLineItemMastersToReprice(line.BrandID);
                PricingHelper.UpdateMarginWithTieredPromotion(m_oProgrammingPoints, quote, m_oAppObject, usePriceCodes, theLines, line.BrandID, true);
                results.RefreshAllLines = true;
                results.UpdatePricingTotals = true;
            }

            // Deleting a credit line restores the quote's hardcoded default order type if it
            // differs.
            if (line.ReturnLIM == ReturnLIMTypes.CreditLine)
            {
                OrderType defaultOrderType = quote.GetHardcodedOrderType(m_oAppObject.DataAccess.GetOrderTypes());
                if (defaultOrderType != null && quote.OrderType != defaultOrderType.ID)
                {
                    quote.OrderType = defaultOrderType.ID;
                    results.OrderTypeChanged = true;
                }

                // For each line item, the master holding its source line item on the parent quote
                // has its return flag cleared. This is skipped if a credit line in another child
                // quote still points at the same source. Each match loads every other child quote,
                // so the cost grows with the number of siblings.
                if (line.SourceLineItemMaster != Guid.Empty)
                {
                    if (parentForReturn != null)
                    {
                        foreach (clsLineItem line1 in line.LineItems)
                        {
                            foreach (clsLineItemMaster lim2 in parentForReturn.LineItemMasters)
                            {
                                foreach (clsLineItem line2 in lim2.LineItems)
                                {
                                    if (line1.SourceLineItem == line2.LineItemID)
                                    {
                                        bool UsedInAnotherChild = false;
                                        foreach (QuoteRelationShip qrs in parentForReturn.ChildQuotes)
                                        {
                                            if (qrs.ChildID != quote.QuotationID)
                                            {
                                                clsQuotation child = new SimpleQuoteOperations(m_oAppObject).LoadQuote(qrs.ChildID, false, false, m_oAppObject.AppConfig.ApplicationName, false);
                                                foreach (clsLineItemMaster otherLIM in child.LineItemMasters)
                                                {
                                                    if (otherLIM.ReturnLIM == ReturnLIMTypes.CreditLine)
                                                    {
                                                        foreach (clsLineItem otherLi in otherLIM.LineItems)
                                                        {
                                                            if (otherLi.LineItemID != line1.LineItemID && otherLi.SourceLineItem == line2.LineItemID)
                                                            {
                                                                UsedInAnotherChild = true;
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                        if (!UsedInAnotherChild)
                                        {
                                            lim2.ReturnLIM = ReturnLIMTypes.None;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            // A RefreshQuote request from the hooks asks for a full redisplay.
            if (this.m_oProgrammingPoints.RefreshQuote)
            {
                results.DisplayQuote = true;
            }
            results.QuoteSetDirty = true;
        }

        /// <summary>
        /// Public wrapper for a quantity change with the maximum-quantity split. It reprices the
        /// quote afterwards when anything changed.
        /// </summary>
        public bool ChangeQuantityWithMaxCheck(clsQuotation quote, float newQuantity, clsLineItemMaster lineItemMaster, clsLineItem lineItem, bool forceChange, float customerDiscount, bool cancelLineEnabled, bool calledFromPurchaseView, out EditItemSharedResults results)
        {
            results = new EditItemSharedResults(quote);
            var success = ChangeQuantityWithMaxCheckPrivate(quote, newQuantity, lineItemMaster, lineItem, forceChange, customerDiscount, cancelLineEnabled, calledFromPurchaseView, results);
            if (results.AnyChanges)
            {
                UpdateQuoteAfterLineChanges(quote, customerDiscount);
            }
            return success;
        }

        /// <summary>
        ///     Determines if the quantity change is valid and returns the new Line Item Master.
        /// </summary>
        public bool ValidateQuantityChange(clsQuotation quote, ref clsLineItemMaster line, float quantity, ConfiguratorStruct configuratorVersion)
        {
            // The parameter object holds plain fields so the worker thread can pass LIM and
            // ErrorMessage by reference.
            ValidateQuantityChangeThreadParams args = new ValidateQuantityChangeThreadParams
            {
                Quote = quote,
                LIM = line,
                NewQuantity = quantity,
                CS = configuratorVersion,
                Success = false,
                ErrorMessage = string.Empty
            };

            // Runs ValidateQuantityChangeThread through ASITBox.Show with args as its parameter.
            // args is read right after Show returns, so the outcome depends on the thread having
            // finished by then.
            ZALDETIA.CommonLibrary.ASITBox.Show(new System.Threading.Thread(new System.Threading.ParameterizedThreadStart(this.ValidateQuantityChangeThread))
                , ZALDETIA.UpdatePK.resources.Strings.Validating, ZALDETIA.UpdatePK.resources.Strings.PleaseWait, args);
            // On success, the caller's master is replaced by the one the configurator produced. On
            // failure, the error is shown and line stays as it was.
            if (args.Success)
            {
                line = args.LIM;
            }
            else
            {
                ZALDETIA.QuoteManagement.FormViewError i = new ZALDETIA.QuoteManagement.FormViewError(args.ErrorMessage);
                i.ShowDialog();
            }

            return args.Success;
        }

        /// <summary>
        /// Worker body. It re-runs the configurator for the new quantity and stores success and the
        /// error message on the shared args. Any exception becomes a failure carrying its message,
        /// so nothing escapes the thread.
        /// </summary>
        private void ValidateQuantityChangeThread(object args)
        {
            ValidateQuantityChangeThreadParams concreteArgs = (ValidateQuantityChangeThreadParams)args;
            try
            {
                concreteArgs.Success = LineItemMasterHelper.RunConfiguratorForLineItemMasterQuantityChange(concreteArgs.Quote, ref concreteArgs.LIM, this.m_oAppObject, m_oProgrammingPoints, concreteArgs.NewQuantity, concreteArgs.CS, null, null, 0, out concreteArgs.ErrorMessage);
            }
            catch (Exception ex)
            {
                concreteArgs.ErrorMessage = ex.Message;
                concreteArgs.Success = false;
            }
        }
        /// <summary>
        /// Public wrapper for cancelling or restoring a line. It reprices the quote when anything
        /// changed.
        /// </summary>
        public bool SetLineCancelledStatus(clsQuotation quote, clsLineItemMaster line, ZALDETIA.CommonLibrary.Quotation.CanceledStatus cancelledStatus, bool suppressUI, bool customerCancel, float customerDiscount, out EditItemSharedResults results)
        {
            results = new EditItemSharedResults(quote);
            var result = SetLineCancelledStatusPrivate(quote, line, cancelledStatus, suppressUI, customerCancel, results);
            if (results.AnyChanges)
            {
                UpdateQuoteAfterLineChanges(quote, customerDiscount);
            }
            return result;
        }

        /// <summary>
        /// Confirms with the user unless suppressUI is set, then asks LineItemMasterHelper to apply
        /// the status. It records any cancel fee line, a hard deletion and the new status in
        /// results. It returns false when the user declines or the helper fails, showing the
        /// helper's message if one was given.
        /// </summary>
        private bool SetLineCancelledStatusPrivate(clsQuotation quote, clsLineItemMaster line, ZALDETIA.CommonLibrary.Quotation.CanceledStatus cancelledStatus, bool suppressUI, bool customerCancel, EditItemSharedResults results)
        {
            string title;
            // The prompt and title depend on whether the line is being cancelled or restored.
            string prompt = LineItemMasterHelper.GetCancelConfirmationPrompt(line, m_oAppObject, cancelledStatus == CanceledStatus.True, out title);
            if (!suppressUI)
            {
                if (MessageBox.Show(prompt, title, MessageBoxButtons.YesNo) != DialogResult.Yes)
                {
                    return false;
                }
            }

            bool success = false;
            var setLineCanceledParams = new SetLineCanceledParams
            {
                Quote = quote,
                LIM = line,
                CancelledStatus = cancelledStatus,
                SuppressUI = suppressUI,
                HardDeleted = false,
                CustomerCancel = customerCancel,
                AppObject = m_oAppObject,
                ShowCancelFee = CancelFee.ShowCancelFee,
                CanceledFeeLIM = null,
                SecondMeasure = false,
                ProgrammingPoints = m_oProgrammingPoints
            };
            // The helper fills HardDeleted and CanceledFeeLIM on the parameter object.
            success = LineItemMasterHelper.SetLineCancelledStatus(setLineCanceledParams);
            var hardDeleted = setLineCanceledParams.HardDeleted;
            var theCustomCancelFeeLIM = setLineCanceledParams.CanceledFeeLIM;
            if (!success)
            {
                if (setLineCanceledParams.FailureMessage != null)
                {
                    MessageBox.Show(setLineCanceledParams.FailureMessage, title);
                }
                return success;
            }

            else
            {
                if (theCustomCancelFeeLIM != null)
                {
                    results.AddedCancelFeeLines.Add(theCustomCancelFeeLIM.LineItemMasterID);
                }
            }

            if (!suppressUI)
            {
                // The flag tells CheckCanceledLinesForActiveAppointments whether a cancelled
                // service order line item exists. A true return shows the appointment warning.
                bool userMayNeedToCancelApptAfterServiceLineCancelShowMessage = false;
                foreach (clsLineItem oLI in line.LineItems)
                {
                    if (oLI.Canceled == CanceledStatus.True &&
                        oLI.ConfiguratorType == ConfiguratorTypes.ServiceOrder)
                    {
                        userMayNeedToCancelApptAfterServiceLineCancelShowMessage = true;
                        break;
                    }
                }

                List<clsLineItemMaster> allCanceledLIMsWithActiveAppointments = new List<clsLineItemMaster>();
                if (CancellationHelper.CheckCanceledLinesForActiveAppointments(
                                                            quote,
                                                            cancelledStatus,
                                                            setLineCanceledParams.AppObject,
                                                            allCanceledLIMsWithActiveAppointments,
                                                            userMayNeedToCancelApptAfterServiceLineCancelShowMessage))
                {
                    ZALDETIABox.Show(resources.Strings.UserMayNeedToCancelApptAfterServiceLineCancelMessage,
                                                            resources.Strings.UserMayNeedToCancelApptAfterServiceLineCancelHeader,
                                                            MessageBoxButtons.OK);
                }
            }

            // A hard-deleted line needs a redisplay and is reported as deleted.
            if (hardDeleted)
            {
                results.DisplayQuote = true;
                results.DeletedLines.Add(line.LineItemMasterID);
            }

            results.QuoteSetDirty = true;
            // Every successful call is recorded here, whether or not the line was hard-deleted.
            results.CanceledLines.Add(new Tuple<Guid, ZALDETIA.CommonLibrary.Quotation.CanceledStatus>(line.LineItemMasterID, cancelledStatus));
            return success;
        }
        /// <summary>
        /// Replays a quantity change on a line after an edit, or on new lines, starting from the
        /// saved quantities. It first returns the line to its old quantity, then runs
        /// ChangeQuantity to the new one, followed by the maximum split. If either step fails, it
        /// rebuilds the line at the new quantity from quantity differences and asks ChangeQuantity
        /// to take it back to the old value.
        /// </summary>
        private void RunChangeQuantity(clsLineItemMaster oLIM, clsQuotation oQuote, Dictionary<Guid, float> oldQuantities, float fNewQuantity, bool bNewLine, bool forceRun, float customerDiscount, bool cancelLineEnabled, bool calledFromPurchaseView, EditItemSharedResults results, clsApplicationObject appObject, AProgrammingPoints programmingPoints)
        {
            // The map must hold the master's ID; a missing key throws.
            float quantity = oldQuantities[oLIM.LineItemMasterID]; // Get the quantity for the selected line item.

            // Nothing happens when the quantity is unchanged (unless forced) or when the quote
            // started as a PO.
            if ((fNewQuantity != quantity || forceRun) && !oQuote.StartedAsPO)
            {
                // For an existing line, or a zero target, the master goes back to its old quantity
                // and each line item is scaled by old/new. For example, with old 2 and new 4, a
                // line item at 8 becomes 2 * (8 / 4) = 4. Charge line items are left alone unless
                // the master itself is a charge line.
                if (fNewQuantity == 0 || bNewLine == false)
                {
                    // If the new quantity is ZERO, change it back to the original quantity (Cancel handled later on, if configured).
                    oLIM.Quantity = quantity; // Turn back the value of item master CP back to the value before opening the configurator, so configurator gets correct information to make making decisions.

                    //Multipliers are needed for multi-quantity support; therefore, upon change, these values need to be updated.
                    foreach (object oBase in oLIM.LineItems)
                    {
                        if (oBase is clsLineItem)
                        {
                            clsLineItem oLI = (clsLineItem)oBase;
                            if (LineItemMasterHelper.IsChargeLine(oLIM) || oLI.ConfiguratorType != ConfiguratorTypes.ChargeLine)
                            {
                                oLI.Quantity = ((float)quantity) * (oLI.Quantity / fNewQuantity);
                            }
                        }
                    }

                }
                
                bool success = true;
                // Only existing lines with a positive target are changed here. Service order line
                // items after the first are set to the old master quantity and changed as well.
                if (!bNewLine && fNewQuantity > 0)
                {
                    success = ChangeQuantity(oQuote, fNewQuantity, oLIM, null, customerDiscount, cancelLineEnabled, results);
                    for (int i = 1; i < oLIM.LineItems.Count; i++)
                    {
                        clsLineItem li = (clsLineItem)oLIM.LineItems[i];
                        if (li.ConfiguratorType == ConfiguratorTypes.ServiceOrder)
                        {
                            li.Quantity = quantity;
                            success &= ChangeQuantity(oQuote, fNewQuantity, oLIM, li, customerDiscount, cancelLineEnabled, results);
                        }
                    }
                }

                // The maximum-quantity check runs only when the direct change succeeded. A failure
                // in either step falls into the rebuild below.
                if (!success || !ChangeQuantityWithMaxCheckPrivate(oQuote, fNewQuantity, oLIM, null, forceRun, customerDiscount, cancelLineEnabled, calledFromPurchaseView, results))
                {
                    // Rebuild: each line item that is not PK-generated gets its old quantity plus
                    // the master's difference, and a multiplier from the old quantities. For
                    // example, a master going from 2 to 5 (difference 3) turns a line item of 2
                    // into 5 with multiplier 1. PK-generated line items drop to 0.
                    float changed = fNewQuantity - oldQuantities[oLIM.LineItemMasterID];
                    oLIM.Quantity = fNewQuantity;
                    // Setting this flag makes the final ChangeQuantity validate the change through
                    // the configurator.
                    oLIM.CallConfiguratorOnQtyChange = true;

                    Stack<clsLineItem> lineItems = new Stack<clsLineItem>();
                    foreach (clsLineItem oLI in oLIM.LineItems)
                    {
                        lineItems.Push(oLI);
                    }

                    while (lineItems.Count > 0)
                    {
                        clsLineItem oLI = lineItems.Pop();
                        if (oldQuantities.ContainsKey(oLI.LineItemID) && oLI.IsPKGenerated == false)
                        {
                            oLI.Quantity = changed + oldQuantities[oLI.LineItemID];
                            oLI.Multiplier = oldQuantities[oLI.LineItemID] / oldQuantities[oLIM.LineItemMasterID];
                            if (m_oAppObject.AppConfig.EnablePOFunctionality)
                            {
                                oLI.POLineItem.OrderQty = changed + oldQuantities[oLI.POLineItem.POLineItemID];
                            }
                        }
                        else if (oLI.IsPKGenerated == true)
                        {
                            oLI.Quantity = 0;
                            if (m_oAppObject.AppConfig.EnablePOFunctionality)
                            {
                                oLI.POLineItem.OrderQty = 0;
                            }
                        }

                        foreach (clsLineItem oChildLI in oLI.LineItems)
                        {
                            lineItems.Push(oChildLI);
                        }
                    }
                        
                    // The master now holds the new quantity, so this call sees a difference and
                    // runs the change back to the old value.
                    ChangeQuantity(oQuote, quantity, oLIM, null, customerDiscount, cancelLineEnabled, results); // Show the original value before editing if error occurs.
                }

            }
        }

        /// <summary>
        /// Applies a quantity and splits anything above the enabled maximum into copies of the
        /// line. The maximum comes from the given line item, or else the first line item. For
        /// example, with a maximum of 10 and a request of 25, the line is set to 10, one copy to 10
        /// and another to 5; the loop ends when the remainder reaches -5.
        /// </summary>
        private bool ChangeQuantityWithMaxCheckPrivate(clsQuotation quote, float newQuantity, clsLineItemMaster lineItemMaster, clsLineItem lineItem, bool forceChange, float customerDiscount, bool cancelLineEnabled, bool calledFromPurchaseView, EditItemSharedResults results)
        {
            // A given line item is the one checked and changed. Otherwise the master's first line
            // item supplies the maximum.
            bool override_exist = (lineItem != null);
            float newQuantityThread = 0;
            // The default of 1 matters only when no maximum is enabled. newQuantityThread then
            // stays 0 and no copies are made.
            float MaximumQuantity = 1;
            bool ok = true;

            clsLineItem maxLI = lineItem;

            if (!override_exist)
            {
                if (lineItemMaster.LineItems.Count > 0)
                {
                    maxLI = (clsLineItem)lineItemMaster.LineItems[0];
                }
            }

            if (maxLI != null)
            {
                if (maxLI.MaximumQtyEnabled == true)
                {
                    MaximumQuantity = maxLI.MaximumQty;
                    if (MaximumQuantity < newQuantity)
                    {
                        // A positive maximum offers to split: OK only when forced, otherwise OK or
                        // Cancel. A maximum of 0 or less with the check enabled refuses any
                        // quantity above it.
                        if (MaximumQuantity > 0)
                        {
                            MessageBoxButtons buttons = MessageBoxButtons.OKCancel;
                            if (forceChange)
                            {
                                buttons = MessageBoxButtons.OK;
                            }
                            if (ZALDETIABox.Show(string.Format(resources.Strings.MaxQuantityWillCopyMessage, MaximumQuantity.ToString()), resources.Strings.InvalidQuantity, buttons) == DialogResult.Cancel)
                            {
                                return false;
                            }
                            newQuantityThread = newQuantity - MaximumQuantity;
                            newQuantity = MaximumQuantity;
                        }
                        else
                        {
                            ZALDETIABox.Show(string.Format(resources.Strings.MaxQuantityMessage, maxLI.MaximumQty.ToString()), resources.Strings.InvalidQuantity);
                            return false;
                        }
                    }
                }
            }
            ok = this.ChangeQuantity(quote, newQuantity, lineItemMaster, lineItem, customerDiscount, cancelLineEnabled, results);
            while (ok && newQuantityThread > 0)
            {
                string errorMessage = string.Empty;
                Guid li = Guid.Empty;
                // Each copy returns its new master ID through li, and the copy is then found in
                // the quote. When a single line item was targeted and the copy has exactly one,
                // that line item is the one changed.
                ok = this.CopyItemPrivate(quote, lineItemMaster, false, false, ref li, false, -1, ref errorMessage, calledFromPurchaseView, customerDiscount, false, results);

                clsLineItemMaster value = null;
                if (ok)
                {
                    value = quote.GetLineItemMaster(li);
                    ok = value != null;
                }
                if (ok)
                {
                    clsLineItem li2 = null;
                    if (override_exist && value.LineItems.Count == 1)
                    {
                        li2 = (clsLineItem)value.LineItems[0];
                    }
                    float newQty = Math.Min(newQuantityThread, MaximumQuantity);
                    ok = this.ChangeQuantity(quote, newQty, value, li2, customerDiscount, cancelLineEnabled, results);
                }

                // The loop stops at the first failure or when the remainder is used up.
                newQuantityThread = newQuantityThread - MaximumQuantity;
            }

            return ok;
        }

        /// <summary>
        /// Changes the quantity of a master, or of one line item when oLI is given, after
        /// permission, lock and hook checks. An unchanged quantity returns true without calling any
        /// hook. Past the early refusals, the matching after-attempt hook is told the outcome.
        /// </summary>
        private bool ChangeQuantity(clsQuotation quote, float fNewQuantity, clsLineItemMaster oLIM, clsLineItem oLI, float customerDiscount, bool cancelLineEnabled, EditItemSharedResults results)
        {
            bool bHasLineItem = oLI != null;
            float fOldQuantity = 0;
            if (bHasLineItem)
            {
                fOldQuantity = oLI.Quantity;
            }
            else
            {
                fOldQuantity = oLIM.Quantity;
            }
            if (fOldQuantity == fNewQuantity)
            {
                return true;
            }

            // The last revision date counts as valid when it is unset, today or later.
            bool isLRDValid = (oLIM.EarliestLastRevisionDate == DateTime.MinValue || oLIM.EarliestLastRevisionDate >= System.DateTime.Today);
            // Past that date, only users with CanChangeOrderAfterLRD may change quantities.
            if (!m_oAppObject.User.ValidateSecurity("CanChangeOrderAfterLRD") && !isLRDValid)
            {
                ZALDETIABox.Show(resources.Strings.CannotChangeQuantityDueToLRD, resources.Strings.ChangeQuantityTitle, MessageBoxButtons.OK, (System.Drawing.Icon)null, false, m_oParentControl);
                return false;
            }
            // Locked rapid response lines cannot change quantity.
            if (oLIM.IsLocked && oLIM.RapidResponse)
            {
                return false;
            }
            
            // Before the last revision date, locked or PK-less lines may only be set to 0.
            if (isLRDValid)
            {
                if (oLIM.IsLocked || oLIM.MissingPK)
                {
                    if (fNewQuantity != 0)
                    {
                        return false;
                    }
                }
            }

            bool continueOperation = true;
            if (bHasLineItem)
            {
                continueOperation = m_oProgrammingPoints.BeforeLIQuantityChange(quote, oLIM, this.m_oAppObject, fNewQuantity);
            }
            else
            {
                continueOperation = m_oProgrammingPoints.BeforeLIMQuantityChange(quote, oLIM, this.m_oAppObject);
            }
            if (!continueOperation)
            {
                return false;
            }
            //Automate Cancel fees if past LRD
            if (this.m_oAppObject.AppConfig.PromptForCancelFeeIfPastLRD &&
                oLIM.EarliestLastRevisionDate != DateTime.MinValue &&
                oLIM.EarliestLastRevisionDate < System.DateTime.Today &&
                fNewQuantity != 0 && fNewQuantity < fOldQuantity && !quote.StartedAsPO)// don't prompt for over shipped (LRD's past) quotes
            {
                // Past the revision date, a reduction to a non-zero quantity prompts for a cancel
                // fee, except on quotes that started as a PO. The suggested fee is the sum of the
                // line items' customer prices times the reduction. For example, prices 100 and 50
                // going from 5 to 3 suggest 300.
                string displayNumber = oLIM.NumberForDisplay.ToString();
                // Each round first asks whether to continue, and No aborts the change. An accepted
                // positive fee adds a fee line and ends the loop. Otherwise the user is asked
                // whether to waive the fees, and No starts another round.
                do
                {
                    if (MessageBox.Show(resources.Strings.LineIsPastLRDAndFeesWillBeAppliedDoYouWantToContinue,
                        resources.Strings.CancelLineCaption,
                        MessageBoxButtons.YesNo,
                        MessageBoxIcon.Question) != DialogResult.Yes)
                    {
                        continueOperation = false;
                        break;
                    }
                    double dCurPrice = 0.0;
                    foreach (clsLineItem oCustomLI in oLIM.LineItems)
                    {
                        dCurPrice += oCustomLI.CustomerPrice;
                    }
                    CancelFee caF = new CancelFee(m_oAppObject.AppConfig.ApplicationIconActual, dCurPrice * (fOldQuantity - fNewQuantity));
                    if (caF.ShowDialog() == DialogResult.OK && caF.Amount > 0)
                    {
                        // The fee line is numbered -1 until the quote is renumbered. Renumbering
                        // happens only for quotes that were never ordered and never booked.
                        var cancelFee = new clsLineItemMaster(quote.NextLineItemMasterNumber);
                        clsLineItem fee = new clsLineItem();
                        fee.Quantity = 1;
                        fee.CustomerPrice = caF.Amount;
                        fee.CustomerListPrice = caF.Amount;
                        fee.CustomerExtendedPrice = caF.Amount;
                        fee.ListPrice = caF.Amount;
                        fee.ConfiguratorType = ConfiguratorTypes.CancellationFee;
                        fee.Description = "Cancellation Fee for line " + displayNumber;
                        fee.Number = -1;
                        cancelFee.AddLineItem(fee);
                        quote.AddLineItemMaster(cancelFee);
                        results.AddedCancelFeeLines.Add(cancelFee.LineItemMasterID);
                        if (quote.FirstOrderDate == DateTime.MinValue && !quote.WasBooked)
                        {
                            quote.ResetLineItemMasterNumber();
                        }
                        break;
                    }
                } while (MessageBox.Show(resources.Strings.AreYouSureThatYouWouldLikeToWaiveTheFees,
                resources.Strings.CancelLineCaption,
                MessageBoxButtons.YesNo,
                MessageBoxIcon.Question) != DialogResult.Yes);

            }
            // Lines flagged to call the configurator on quantity change are validated through it.
            // A missing or empty version entry refuses the change.
            if (continueOperation && oLIM.CallConfiguratorOnQtyChange && fNewQuantity != 0)
            {
                ConfiguratorStruct cs = this.m_oAppObject.LocalDataAccess.GetVersionInfo(oLIM.ConfiguratorVersion);
                if (cs != null && cs.ConfiguratorID != Guid.Empty)
                {
                    continueOperation = ValidateQuantityChange(quote, ref oLIM, fNewQuantity, cs);
                }
                else
                {
                    continueOperation = false;
                }

                if (continueOperation)
                {
                    // The line is reported as quantity-changed only when the post-update helper
                    // returns true. A redisplay and the dirty flag are set either way.
                    if (LineItemMasterHelper.AfterConfiguratorQtyUpdate(quote, this.m_oAppObject, oLIM, oLI, this.m_oProgrammingPoints, customerDiscount, fOldQuantity))
                    {
                        results.QuantityChangedLines.Add(oLIM.LineItemMasterID);
                    }
                    results.DisplayQuote = true;
                    results.QuoteSetDirty = true;
                }
            }
            else if (continueOperation)
            {
                // A zero quantity cancels the line when zero-quantity cancel is enabled and
                // allowed by the caller; otherwise the change is refused. Installation service
                // appointment line items are exempt and go straight to the quantity update with 0.
                if (fNewQuantity == 0)
                {
                    if (!m_oAppObject.AppConfig.InstallationLinesEnabled || oLI == null || oLI.Installable != Installable.ServiceAppointment)
                    {
                        if (m_oAppObject.AppConfig.EnableLineItemZeroQtyCancel & cancelLineEnabled)
                        {
                            continueOperation = SetLineCancelledStatusPrivate(quote, oLIM, ZALDETIA.CommonLibrary.Quotation.CanceledStatus.True, false, false, results);
                        }
                        else
                        {
                            continueOperation = false;
                        }
                    }
                }

                if (continueOperation)
                {
                    //Set Quantity (Need to take into account multipliers for all inner lineitems).
                    LineItemMasterHelper.SetLineItemMasterQuantity(oLIM, oLI, fNewQuantity, this.m_oAppObject, quote, this.m_oProgrammingPoints);
                    results.QuantityChangedLines.Add(oLIM.LineItemMasterID);
                    // RefreshQuote is consumed here. After it requests a full redisplay it is
                    // reset; without it, only the totals are refreshed.
                    if (m_oProgrammingPoints.RefreshQuote)
                    {
                        m_oProgrammingPoints.RefreshQuote = false;
                        results.DisplayQuote = true;
                    }
                    else
                    {
                        results.UpdatePricingTotals = true;
                    }
                    results.QuoteSetDirty = true;
                }
            }

            // The after-attempt hook that matches the earlier before hook is told whether the
            // change went through.
            if (bHasLineItem)
            {
                this.m_oProgrammingPoints.AfterLIQuantityChangeAttempt(quote, oLIM, this.m_oAppObject, continueOperation);
            }
            else
            {
                this.m_oProgrammingPoints.AfterLIMQuantityChangeAttempt(quote, oLIM, this.m_oAppObject, continueOperation);
            }

            if (continueOperation)
            {
                results.DisplayQuote = true;
            }
            return continueOperation;

        }
        /// <summary>
        /// Copies the selected item
        /// </summary>
        public bool CopyItem(clsQuotation quote, clsLineItemMaster lineToCopy, bool import, bool updatePK, ref Guid newLIMID, bool copyAndInsert, int newLineNumber, ref string errorMessage, bool calledFromPurchaseView, float customerDiscount, bool calledFromAssessmentView, out EditItemSharedResults results)
        {
            // newLIMID and errorMessage pass straight through, so the caller receives the copy's
            // ID and any configurator error.
            results = new EditItemSharedResults(quote);
            var success = CopyItemPrivate(quote, lineToCopy, import, updatePK, ref newLIMID, copyAndInsert, newLineNumber, ref errorMessage, calledFromPurchaseView, customerDiscount, calledFromAssessmentView, results);
            if (results.AnyChanges)
            {
                UpdateQuoteAfterLineChanges(quote, customerDiscount);
            }
            return success;
        }

        /// <summary>
        /// Copies a line in several steps: checks whether it can be copied, clones it, lets a hook
        /// adjust the clone, asks about overridden prices, re-runs the configurator and adds the
        /// copy to the quote. It returns true only when the copy was added. Unless an early check
        /// refused, AfterCopyLineItemAttempt is called with the outcome.
        /// </summary>
        private bool CopyItemPrivate(
            clsQuotation quote,
            clsLineItemMaster lineToCopy,
            bool import,
            bool updatePK,
            ref Guid newLIMID,
            bool copyAndInsert,
            int newLineNumber,
            ref string errorMessage,
            bool calledFromPurchaseView,
            float customerDiscount,
            bool calledFromAssessmentView,
            EditItemSharedResults results)
        {
            m_oAppObject.GetQuoteDirtyData(quote);

            // A non-empty message means the line cannot be copied; the message is shown as the
            // reason.
            string canBeCopiedReactive = CopyLineHelper.LineCanBeCopiedReactive(quote, lineToCopy, m_oAppObject);
            if (!String.IsNullOrEmpty(canBeCopiedReactive))
            {
                ZALDETIABox.Show(canBeCopiedReactive, resources.Strings.CopyLineCaption);
                return false;
            }

            if (!m_oProgrammingPoints.BeforeCopyLineItem(quote, lineToCopy, m_oAppObject))
            {
                return false;
            }
            bool bCopyAdded = false;
            clsLineItemMaster limAdded = null;
            bool showPriceOverrideForm = false;
            bool overridePrices = false;

            // Without import, a master with no line items copies nothing. The hook is then told
            // the copy failed, with a null new line.
            if (import || lineToCopy.LineItems.Count != 0)
            {
                // Depending on configuration, the special order approval and BOM may be reset on
                // the copy.
                bool removeApproval = WeltaRia.SpecialOrder.SpecialOrderShared.RemoveSpecialOrderApprovalOnCopy(lineToCopy, m_oAppObject);
                bool resetBom = WeltaRia.SpecialOrder.SpecialOrderShared.ResetSpecialOrderBOMOnCopy(lineToCopy.HasSpecialOrderUnit(), m_oAppObject);
                limAdded = CopyLineHelper.CloneLineToBeginCopy(quote, lineToCopy, m_oAppObject, copyAndInsert,
                 newLineNumber, calledFromPurchaseView, calledFromAssessmentView, removeApproval, resetBom);

                // Outside the assessment view, an assessment unit configuration is removed from
                // the copy. It is kept when the line has an assessment without configuration.
                if (!calledFromAssessmentView && limAdded.TouchQuote.HasAssessmentUnitConfiguration())
                {
                    if (!limAdded.HasAssessmentWithoutConfiguration())
                    {
                        limAdded.TouchQuote.RemoveAssessmentUnitConfiguration();
                    }
                }
                var duringCopyLineItemBeforeUpdateParameter = new DuringCopyLineItemBeforeUpdateParameters(limAdded, quote, m_oAppObject);
                DuringCopyLineItemBeforeUpdateResults iCopyResult = m_oProgrammingPoints.DuringCopyLineItemBeforeUpdateWithOutput(duringCopyLineItemBeforeUpdateParameter);
                bool continueCopy = true;
                // The hook can suppress the price override prompt, and the copy then goes ahead
                // without overriding prices.
                if (iCopyResult.HidePriceOverrideForm)
                {
                    showPriceOverrideForm = false;
                    overridePrices = false;
                }
                else
                {
                    bool canEditOverridden = this.m_oAppObject.User.ValidateSecurity("EditDlrPrice") || this.m_oAppObject.User.ValidateSecurity("EditCustomPriceMods");
                    // See if an override pricing exists and get their input to save the prices on copy line.
                    DialogResult hasOverRideLPPricesToKeep = FormPriceOverRide.DetermineIfKeepOverridePricesLine(lineToCopy,
                                                               m_oAppObject.User.ApplicationPreferences,
                                                               m_oAppObject.AppConfig,
                                                               canEditOverridden,
                                                               m_oParentControl,
                                                               false,
                                                               out overridePrices,
                                                               out showPriceOverrideForm);

                    // Any answer other than OK cancels the copy.
                    continueCopy = hasOverRideLPPricesToKeep == DialogResult.OK;
                }

                if (continueCopy)
                {
                    // update the configurator-related stuff.
                    IntPtr? owner = null;
                    if (this.m_oParentControl != null)
                    {
                        owner = this.m_oParentControl.Handle;
                    }
                    // An empty error message means the configurator run for the copy succeeded.
                    errorMessage = CopyLineHelper.RunConfiguratorForCopyLine(ref limAdded, quote, m_oAppObject, this.m_oProgrammingPoints, overridePrices, showPriceOverrideForm, false, updatePK, true, owner, null, null, 0);

                    bCopyAdded = String.IsNullOrEmpty(errorMessage);
                    if (bCopyAdded)
                    {
                        // Adding the copy may ask for a full redisplay with the copy selected, or
                        // only for a refresh of all lines.
                        bCopyAdded = CopyLineHelper.AddCopiedLine(quote, lineToCopy, limAdded, m_oAppObject, m_oProgrammingPoints, customerDiscount, out bool displayQuote, out bool refreshAllLines, overridePrices, showPriceOverrideForm);
                        if (bCopyAdded)
                        {
                            if (PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject != null && limAdded.LineItems.Count > 0)
                            {
                                PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(ZALDETIA.CommonLibrary.PerformanceData.OperationType.Default, true, limAdded.FirstLineOrNull.ConfiguratorType, null, false, string.Empty, limAdded.BrandID);
                            }
                            // One charge-line performance record is written per copied line item
                            // that has installation charges.
                            foreach (clsLineItem li in limAdded)
                            {
                                if (li.InstallationCharges.Count > 0)
                                {
                                    PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(ZALDETIA.CommonLibrary.PerformanceData.OperationType.ChargeLine, true, (ConfiguratorTypes)(-1), null, false, string.Empty, limAdded.BrandID);
                                }
                            }

                            newLIMID = limAdded.LineItemMasterID;
                            results.AddedLines.Add(limAdded.LineItemMasterID);
                            results.QuoteSetDirty = true;

                            if (displayQuote)
                            {
                                results.DisplayQuote = true;
                                results.LineToSelect = limAdded.LineItemMasterID;
                            }
                            else if (refreshAllLines)
                            {
                                results.RefreshAllLines = true;
                            }
                        }
                    }
                }
            }
            m_oProgrammingPoints.AfterCopyLineItemAttempt(new CopyLineItemInfo(m_oAppObject, quote, lineToCopy, limAdded, bCopyAdded, showPriceOverrideForm, overridePrices));
            return bCopyAdded;
        }

        /// <summary>
        /// Reprices the quote once after line changes. The public wrappers call it only when their
        /// results report a change.
        /// </summary>
        public void UpdateQuoteAfterLineChanges(clsQuotation quote, float customerDiscount)
        {
            PricingHelper.UpdateQuoteAfterLineChanges(quote, customerDiscount, m_oAppObject, m_oProgrammingPoints);
        }
        #region EditOld functions

        /// <summary>
        /// Resets default taxes for a line that was just added.
        /// </summary>
        public void OnLineItemAddValueAdd(clsQuotation quote, Guid lineItemMasterID)
        {
            // Set the default taxes.
            PricingShared.SetDefaultTaxes(m_oAppObject, quote, lineItemMasterID);
        }

        /// <summary>
        /// Resets default taxes for an edited line. EditSpecialOrderItem calls it when the edit
        /// changed the line.
        /// </summary>
        public void OnLineItemEdit(clsQuotation quote, Guid lineItemMasterID)
        {
            // Set the default taxes.
            PricingShared.SetDefaultTaxes(m_oAppObject, quote, lineItemMasterID);
        }
        #endregion
        #region helper functions

        /// <summary>
        /// Reports whether a window-and-door line's PK is older than the latest for the client.
        /// Locked and PK-less lines are never reported. A line with an assessment unit
        /// configuration is checked against its assessment brand and versions. Otherwise the line's
        /// own versions are checked, unless it has an assessment without configuration.
        /// </summary>
        private bool IsLIMOutOfDate(clsLineItemMaster line, clsQuotation quote, ConfiguratorStruct latestVersion)
        {
            bool bLIMOutOfDate = false;
            // Do not notify for locked lines or lines missing PK.
            if (!line.IsLocked && !line.MissingPK && latestVersion.ConfiguratorType == (int)ConfiguratorTypes.WindowAndDoor)
            {
                if (line.TouchQuote.HasAssessmentUnitConfiguration() && m_oAppObject.LinePKVersionIsNotLatest(quote.ClientID, latestVersion, line.TouchQuote.AssessmentBrandID, line.TouchQuote.AssessmentConfiguratorVersion, line.TouchQuote.AssessmentProductKnowledgeVer))
                {
                    return true;
                }
                else if (!line.HasAssessmentWithoutConfiguration() && m_oAppObject.LinePKVersionIsNotLatest(quote.ClientID, latestVersion, line.BrandID, line.ConfiguratorVersion, line.ProductKnowledgeVer))
                {
                    return true;
                }
            }
            return bLIMOutOfDate;
        }
        /// <summary>
        /// Used exclusively in the EditItemShared method so that order, ship, and quote dates can easily be updated across multiple brand platforms
        /// </summary>
        private bool IsLIMInvalidDueToProductGroupDates(clsLineItemMaster oLIM)
        {
            //Get the quote, start date, stop date, min start and max stop date
            bool bIsInvalidDueToProductGroupDates = false;
            // Applies only when product group dates or line item dates are enforced.
            if (m_oAppObject.AppConfig.UseProductGroupDates || m_oAppObject.AppConfig.EnforceLineItemDates)
            {
                // A line with active line items, valid permission and at least one line item is
                // reported at once. The per-item date check below runs only in the other cases.
                if (oLIM.AllLinesCanceledOrDeleted() == false && oLIM.UseablePermission == UseablePermissions.Valid && oLIM.LineItemCount() > 0)
                {
                    bIsInvalidDueToProductGroupDates = true;
                }
                if (!bIsInvalidDueToProductGroupDates)
                {
                    // Each line item with start and stop dates is tested. Today before the quote
                    // start, today on or after the quote stop, today before the order start, today
                    // on or after the order stop, or a ship date outside its window reports the
                    // line. Unset dates (MinValue) never trigger.
                    foreach (clsLineItem oLI in oLIM.LineItems)
                    {
                        DateTime dToday = DateTime.Today;
                        DateTime startQuoteDate, stopQuoteDate, startOrderDate, stopOrderDate, startShipDate, stopShipDate, shipDate;
                        bool hasDates = oLI.HasStartStopDates();
                        startQuoteDate = startOrderDate = startShipDate = stopQuoteDate = stopOrderDate = stopShipDate = shipDate = DateTime.MinValue;

                        if (hasDates)
                        {
                            startQuoteDate = oLI.GetStartQuoteDate();
                            stopQuoteDate = oLI.GetStopQuoteDate();
                            startOrderDate = oLI.GetStartOrderDate();
                            stopOrderDate = oLI.GetStopOrderDate();
                            startShipDate = oLI.GetStartShipDate();
                            stopShipDate = oLI.GetStopShipDate();
                            shipDate = oLI.GetShipDate();
                        }

                        if (hasDates)
                        {
                            if (dToday < startQuoteDate)
                            {
                                bIsInvalidDueToProductGroupDates = true;
                                break;
                            }
                            else if (stopQuoteDate != DateTime.MinValue && dToday >= stopQuoteDate)
                            {
                                bIsInvalidDueToProductGroupDates = true;
                                break;
                            }
                            else if (startOrderDate != DateTime.MinValue && dToday < startOrderDate)
                            {
                                bIsInvalidDueToProductGroupDates = true;
                                break;
                            }
                            else if (stopOrderDate != DateTime.MinValue && dToday >= stopOrderDate)
                            {
                                bIsInvalidDueToProductGroupDates = true;
                                break;
                            }
                            else if (startShipDate != DateTime.MinValue && shipDate != DateTime.MinValue && shipDate < startShipDate)
                            {
                                bIsInvalidDueToProductGroupDates = true;
                                break;
                            }
                            else if (stopShipDate != DateTime.MinValue && shipDate != DateTime.MinValue && shipDate >= stopShipDate)
                            {
                                bIsInvalidDueToProductGroupDates = true;
                                break;
                            }
                        }
                    }
                }
            }
            return bIsInvalidDueToProductGroupDates;
        }

        /// <summary>
        /// Used exclusively in the EditItemShared method so that order, ship, and quote dates can easily be updated across multiple brand platforms
        /// </summary>
        private bool IsLIMPastProductGroupQuoteDates(clsLineItemMaster oLIM)
        {
            bool bIsPastProductGroupQuoteDates = false;
            if (m_oAppObject.AppConfig.UseProductGroupDates || m_oAppObject.AppConfig.EnforceLineItemDates)
            {
                DateTime dStop = oLIM.GetStopQuoteDate();
                DateTime dStart = oLIM.GetStartQuoteDate();
                // Windows are half-open. With a start of 1 March and a stop of 31 March, today
                // being 31 March counts as past. Without a start date, the line is never past.
                if (dStart != DateTime.MinValue)
                {
                    if (System.DateTime.Today < dStart)
                    {
                        bIsPastProductGroupQuoteDates = true;
                    }
                    else if (dStop != DateTime.MinValue &&
                        System.DateTime.Today >= dStop)
                    {
                        bIsPastProductGroupQuoteDates = true;
                    }
                }
            }
            return bIsPastProductGroupQuoteDates;
        }

        /// <summary>
        /// Used exclusively in the EditItemShared method so that order, ship, and quote dates can easily be updated across multiple brand platforms
        /// </summary>
        private bool IsLIMPastProductGroupShipDates(clsLineItemMaster oLIM)
        {
            bool bIsPastProductGroupShipDates = false;
            if (m_oAppObject.AppConfig.UseProductGroupDates || m_oAppObject.AppConfig.EnforceLineItemDates)
            {
                DateTime dStop = oLIM.GetStopShipDate();
                DateTime dStart = oLIM.GetStartShipDate();
                DateTime shipDate = oLIM.GetShipDate();
                // For ship dates, the line's ship date is tested against the window instead of
                // today. Both the ship date and the start date must be set.
                if (dStart != DateTime.MinValue && shipDate != DateTime.MinValue)
                {
                    if (shipDate < dStart)
                    {
                        bIsPastProductGroupShipDates = true;
                    }
                    else if (dStop != DateTime.MinValue &&
                        shipDate >= dStop)
                    {
                        bIsPastProductGroupShipDates = true;
                    }
                }
            }
            return bIsPastProductGroupShipDates;
        }

        /// <summary>
        /// Used exclusively in the EditItemShared method so that order, ship, and quote dates can easily be updated across multiple brand platforms
        /// </summary>
        private bool IsLIMPastProductGroupOrderDates(clsLineItemMaster oLIM)
        {
            bool bIsPastProductGroupOrderDates = false;
            if (m_oAppObject.AppConfig.UseProductGroupDates || m_oAppObject.AppConfig.EnforceLineItemDates)
            {
                DateTime dStop = oLIM.GetStopOrderDate();
                DateTime dStart = oLIM.GetStartOrderDate();
                // Order dates follow the same rule as quote dates, tested against today.
                if (dStart != DateTime.MinValue)
                {
                    if (System.DateTime.Today < dStart)
                    {
                        bIsPastProductGroupOrderDates = true;
                    }
                    else if (dStop != DateTime.MinValue &&
                        System.DateTime.Today >= dStop)
                    {
                        bIsPastProductGroupOrderDates = true;
                    }
                }
            }
            return bIsPastProductGroupOrderDates;
        }

        /// <summary>
        /// Recursively reports whether this line item, or any of its descendants, has a PO line
        /// item flagged rapid response. It stops at the first hit.
        /// </summary>
        private bool LIHasRapidResponse(clsLineItem LI)
        {
            bool hasOne = false;
            if (LI.POLineItem != null)
            {
                if (LI.POLineItem.RapidResponse)
                {
                    hasOne = true;
                }
            }
            if (!hasOne)
            {
                foreach (clsLineItem child in LI.LineItems)
                {
                    if (LIHasRapidResponse(child))
                    {
                        hasOne = true;
                        break;
                    }
                }
            }
            return hasOne;
        }
        /// <summary>
        /// Applies the recursive check to each top-level line item and stops at the first hit. An
        /// empty master yields false.
        /// </summary>
        private bool LIMHasRapidResponse(clsLineItemMaster LIM)
        {
            bool hasOne = false;
            foreach (clsLineItem li in LIM.LineItems)
            {
                hasOne = LIHasRapidResponse(li);
                if (hasOne)
                {
                    break;
                }
            }
            return hasOne;
        }
        /// <summary>
        /// A master counts as a special order unit when its first line item, or that item's first
        /// child, is flagged. An empty master does not.
        /// </summary>
        private bool IsSpecialOrderUnit(clsLineItemMaster oLIM)
        {
            if (oLIM.LineItems.Count > 0)
            {
                clsLineItem oFirstLI = (clsLineItem)oLIM.LineItems[0];
                if ((oFirstLI != null) && (oFirstLI.SpecialOrderUnit))
                {
                    return true;
                }

                if ((oFirstLI.LineItems.Count > 0) && (oFirstLI.LineItems[0] != null) &&
                    ((clsLineItem)oFirstLI.LineItems[0]).SpecialOrderUnit)
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Determines if we're looking at a line item that is approved
        /// </summary>
        private bool IsLineApproved(clsLineItemMaster oLIM, clsLineItem oLI)
        {
            bool approved = false;

            // With one special order line, or no selected line item, the first line item's
            // approval decides. Otherwise the selected line item's approval decides.
            if (oLIM.SpecialOrderLineCount() == 1 || oLI == null)
            {
                if ((clsLineItem)oLIM.LineItems[0] != null)
                {
                    approved = ((clsLineItem)oLIM.LineItems[0]).SpecialOrderApproval;
                }
            }
            else
            {
                approved = oLI.SpecialOrderApproval;
            }

            return approved;
        }
        /// <summary>
        /// Determines if we're looking at a line item where the approval process has failed
        /// </summary>
        private bool IsLineApprovalFailed(clsLineItemMaster oLIM, clsLineItem oLI)
        {
            bool approvalFailed = false;

            // Without special order quotes, failure means a non-empty not-approved changes text.
            // With them, it means a completed special order process without approval. Both modes
            // use the same first-line-or-selected rule.
            if (!m_oAppObject.AppConfig.SpecialOrderQuotes)
            {
                if (oLIM.SpecialOrderLineCount() == 1 || oLI == null)
                {
                    if (((clsLineItem)oLIM.LineItems[0] != null) && ((clsLineItem)oLIM.LineItems[0]).SpecialOrderChangesNotApproved != null && ((clsLineItem)oLIM.LineItems[0]).SpecialOrderChangesNotApproved.Length > 0)
                    {
                        approvalFailed = true;
                    }
                }
                else
                {
                    if (oLI.SpecialOrderChangesNotApproved != null && oLI.SpecialOrderChangesNotApproved.Length > 0)
                    {
                        approvalFailed = true;
                    }
                }
            }
            else if (oLIM.SpecialOrderLineCount() == 1 || oLI == null)
            {
                if (((clsLineItem)oLIM.LineItems[0] != null) && ((clsLineItem)oLIM.LineItems[0]).IsSpecialOrderProcessComplete(m_oAppObject.AppConfig.GenerateWorkflowTasksForLineItemChildLines)
                    && !((clsLineItem)oLIM.LineItems[0]).SpecialOrderApproval)
                {
                    approvalFailed = true;
                }
            }
            else if (oLI.IsSpecialOrderProcessComplete(m_oAppObject.AppConfig.GenerateWorkflowTasksForLineItemChildLines) && !oLI.SpecialOrderApproval)
            {
                approvalFailed = true;
            }

            return approvalFailed;
        }

        /// <summary>
        /// Delegates the special order edit right to SpecialOrderHelper.
        /// </summary>
        private bool CanEditSpecialOrderUnit()
        {
            return SpecialOrderHelper.CanEditSpecialOrderUnit(this.m_oAppObject);
        }
        /// <summary>
        /// Copies Line Item Ids from oLIOld to oLINew.
        /// </summary>
        /// <param name="oLINew">New line item.</param>
        /// <param name="oLIOld">Old line item.</param>
        private void CopyLineItemIDs(clsLineItem oLINew, clsLineItem oLIOld)
        {
            // Copies IDs recursively by position. Children of the new item beyond the old item's
            // child count keep their own IDs.
            if ((oLINew != null) && (oLIOld != null))
            {
                oLINew.LineItemID = oLIOld.LineItemID;
                for (int i = 0; i < oLINew.LineItems.Count; i++)
                {
                    if (oLIOld.LineItems.Count > i)
                    {
                        // Copy Line Item Ids for Child Line Items
                        CopyLineItemIDs((clsLineItem)oLINew.LineItems[i], (clsLineItem)oLIOld.LineItems[i]);
                    }
                }
            }
        }
        /// <summary>
        /// Checks whether the quote is locked by another user or being processed.
        /// </summary>
        private bool CheckLocking(Guid QuoteID)
        {
            // Returns true when the quote may be opened: not locked, permission denied, or any
            // other reason. A lock by another user, or pending processing, shows a message and
            // returns false.
            bool Locked = true;
            ZALDETIA.IDataAccess.LockReason oLockReason = m_oAppObject.RemoteDataAccessSQL.QuoteLocked(QuoteID);

            switch (oLockReason)
            {
                case ZALDETIA.IDataAccess.LockReason.Locked:

                    Locked = false;
                    string UserName = m_oAppObject.RemoteDataAccessSQL.GetLockUserName(QuoteID);
                    DateTime Time = m_oAppObject.RemoteDataAccessSQL.GetLockTime(QuoteID);
                    ZALDETIABox.Show(resources.Strings.ThisQuoteIsBeingEditedBy +
                        UserName +
                        resources.Strings.ItWasLockedAt +
                        Time.ToString() + "." + "\n", resources.Strings.Locked);
                    break;
                case ZALDETIA.IDataAccess.LockReason.Processing:
                    Locked = false;
                    ZALDETIABox.Show(resources.Strings.TheQuoteIsBeingProcessedOrHasBeenQueuedForProcessingPleaseTryAgainInAFewMoments, resources.Strings.Notification);
                    break;

                case ZALDETIA.IDataAccess.LockReason.NotLocked:
                    break;
                case ZALDETIA.IDataAccess.LockReason.PermissionDenied:
                    break;
                default:
                    break;
            }

            return Locked;
        }

        /// <summary>
        /// Loads the configured special order assembly and creates the named class, ignoring case,
        /// as the editable form. A missing setting, an unknown class, or any load or cast failure
        /// falls back to BaseSpecialOrder.
        /// </summary>
        private ICustomProcess CreateCustomForm()
        {
            #region Sets oCustomProcess
            ICustomProcess oCustomProcess = null;
            if (m_oAppObject.AppConfig.SpecialOrderAssembly.Length > 0 &&
                m_oAppObject.AppConfig.SpecialOrderClass.Length > 0)
            {
                try
                {
                    string sAssemblyName = m_oAppObject.AppConfig.SpecialOrderAssembly;
                    string sClassName = m_oAppObject.AppConfig.SpecialOrderClass;
                    System.Reflection.Assembly assem = System.Reflection.Assembly.Load(sAssemblyName);
                    if (assem != null)
                    {
                        oCustomProcess = (ICustomProcess)
                            assem.CreateInstance(sClassName, true);
                    }
                }
                catch
                {
                }
            }

            if (oCustomProcess != null)
            {
                return oCustomProcess;
            }

            // No custom assembly found, return a Base assembly.
            return new WeltaRia.SpecialOrder.BaseSpecialOrder();
            #endregion
        }

        /// <summary>
        /// Adds a status entry for each dynamic step the user may work on. Engineer-group steps
        /// count for users with the Engineer right. Other steps count when their user set contains
        /// the hash of the lowercased user name.
        /// </summary>
        private void GetStepsDynamic(ArrayList alSteps, ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessConfiguration cpc)
        {
            // Dynamic Status.
            foreach (System.Collections.Generic.KeyValuePair<int, CustomProcessStepDynamic> cpStep in cpc.DynamicSteps)
            {
                var step = cpStep.Value;
                if ((step.UseEngineerGroupForSecurity && m_oAppObject.User.ValidateSecurity("Engineer")) || step.Users.Contains(m_oAppObject.User.UserName.ToLower().GetHashCode()))
                {
                    // Add All Steps for Update Quote
                    var status = new StatusDataDynamic();
                    status.status = step.WaitingStatus;
                    status.name = step.WaitingName;
                    status.Step = step;
                    alSteps.Add(status);
                }
            }
        }
        /// <summary>
        /// Selects from the static step configuration by the same rule.
        /// </summary>
        private void GetSteps(ArrayList alSteps, ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessConfiguration cpc)
        {
            // Static Step (old way).
            foreach (DictionaryEntry de in cpc.Steps)
            {
                var step = (CustomProcessStep)de.Value;
                if ((step.UseEngineerGroupForSecurity && m_oAppObject.User.ValidateSecurity("Engineer")) || step.Users.Contains(m_oAppObject.User.UserName.ToLower().GetHashCode()))
                {
                    // Add All Steps for Update Quote
                    var status = new StatusData();
                    status.status = step.WaitingStatus;
                    status.name = step.WaitingName;
                    status.Step = step;
                    alSteps.Add(status);
                }
            }
        }

        /// <summary>
        /// Same as CreateCustomForm, using the read-only class name with BaseSpecialOrderReadOnly
        /// as the fallback.
        /// </summary>
        private ICustomProcessReadOnly CreateCustomFormReadOnly()
        {
            #region Sets oCustomProcess
            ICustomProcessReadOnly oCustomProcess = null;
            if (m_oAppObject.AppConfig.SpecialOrderAssembly.Length > 0 &&
                m_oAppObject.AppConfig.SpecialOrderReadOnlyClass.Length > 0)
            {
                try
                {
                    string sAssemblyName = m_oAppObject.AppConfig.SpecialOrderAssembly;
                    string sClassName = m_oAppObject.AppConfig.SpecialOrderReadOnlyClass;
                    System.Reflection.Assembly assem = System.Reflection.Assembly.Load(sAssemblyName);
                    if (assem != null)
                    {
                        oCustomProcess = (ICustomProcessReadOnly)assem.CreateInstance(sClassName, true);
                    }
                }
                catch
                {
                }
            }

            if (oCustomProcess != null)
            {
                return oCustomProcess;
            }

            // No custom assembly found, return a Base assembly.
            return new WeltaRia.SpecialOrder.BaseSpecialOrderReadOnly();
            #endregion
        }

        /// <summary>
        /// Builds the key "brand|group|name", for example "7|Glass|Tint". A null preference gives
        /// an empty key.
        /// </summary>
        private string BuildUpdateQuotePreferencesDictionaryKey(clsPreferences oPrefernece)
        {
            if (oPrefernece == null)
            {
                return string.Empty;
            }
            else
            {
                return oPrefernece.BrandID.ToString() + "|" + oPrefernece.GroupName + "|" + oPrefernece.Name;
            }
        }
        #endregion
        /// <summary>
        /// Used for validating the quantity change on a separate thread to avoid running the configurator on the main thread.
        /// </summary>
        class ValidateQuantityChangeThreadParams
        {
            public clsQuotation Quote;
            /// <summary>
            /// On input, the master to validate. On success, the worker replaces it with the
            /// configurator's result.
            /// </summary>
            public clsLineItemMaster LIM;
            public float NewQuantity;
            public ConfiguratorStruct CS;
            /// <summary>
            /// Set by the worker and shown to the user only when Success is false.
            /// </summary>
            public string ErrorMessage;
            public bool Success;
        }
    }
}
