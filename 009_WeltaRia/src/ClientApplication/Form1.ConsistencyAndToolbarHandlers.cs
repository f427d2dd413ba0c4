/*
 * Runs the main form's quote actions that sit between toolbar or menu clicks and the quote data:
 * attribute consistency checks before ordering, line editing from the attribute display, find and
 * contact search, copy and alternate quotes, custom integration, and hand-offs to update and
 * ordering routines. RunConsistencyCheckIfNeededForOrder calls CheckConsistency, which shows the
 * attribute display form and gives it LaunchConfigurator; that maps a grid row to a line item
 * master and calls EditItem, which edits through the shared PK editor and refreshes the open grid.
 * Most handlers raise a ProgrammingPoints hook and then act on its result or ReturnCode. They
 * share m_oCQ (open quotes keyed by QuotationID), m_oQuoteControl (the active quote and its master
 * controls) and m_oProgrammingPoints.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Reflection;
using System.IO;
using System.Collections.Generic;
using System.Diagnostics;
using ZALDETIA.Errorhandler;

using ZALDETIA.ApplicationObject;

using ZALDETIA.CenterpointUI;

using ZALDETIA.CommonLibrary;
using static ZALDETIA.CommonLibrary.Pricing;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Scheduling;

using ZALDETIA.HelperClasses;

using ZALDETIA.LocalDataAccess;





using Common = WeltaRia.Common;
using IDataAccess = ZALDETIA.IDataAccess;





namespace WeltaRia.ClientApplication
{
	/// <summary>
	/// Summary description for Form1.
	/// </summary>
    public partial class Form1 : System.Windows.Forms.Form
    {
        #region Attribute Display Helpers

        /// <summary>
        /// Reads display options from AppConfig, builds the quote's attribute data and compares it
        /// with the user's saved display settings. The attribute form is shown when any
        /// inconsistent column is found or signOffMode is set. Returns false only when that form
        /// was shown and closed with Cancel; when it is skipped, or the hook declines it, the
        /// result is true.
        /// </summary>
        private bool CheckConsistency(clsQuotation oQuote, bool signOffMode)
        {
            bool bOK = true;

            // These defaults stand when AppConfig is null; only the configurator ID depends on
            // AppObject alone.
            bool showNonVisible = true;
            Guid cfgID = Guid.Empty;

            bool filteringRequired = false;
            bool processPreferences = false;
            bool hideParentAttributes = false;
            bool hideAccessoryAttributes = false;
            if (this.AppObject != null)
            {
                cfgID = this.AppObject.DataAccess.GetConfiguratorID(default(ConfiguratorTypes));
                if (this.AppObject.AppConfig != null)
                {
                    // Inverted flag: UseAttributesPKFiltering set to true gives filteringRequired
                    // false, and the reverse.
                    filteringRequired = (AppObject.AppConfig.UseAttributesPKFiltering == false);
                    showNonVisible = AppObject.AppConfig.ShowNonVisibleAnswersInAttributeDisplay;
                    processPreferences = AppObject.AppConfig.IncludeAllConfiguratorsInAttributeDisplay;
                    hideAccessoryAttributes = AppObject.AppConfig.HideAccessoryAttributes;
                    hideParentAttributes = AppObject.AppConfig.HideParentAttributes;
                }
            }

            AttributeDisplayData attribute = new AttributeDisplayData(oQuote, cfgID, filteringRequired, processPreferences, showNonVisible,
                                                                AppObject.User.ValidateSecurity("HideLinesForInaccessibleBrands"), false,
                                                                AppObject.AppConfig.HideAdditionalLinesInAttributeDisplay,
                                                                hideParentAttributes, hideAccessoryAttributes);

            // The settings store is located by the attribute form's assembly path and the current
            // user name, so saved column settings are kept per user.
            AttributeDisplayConfig AttributeDisplayConfig = new AttributeDisplayConfig(typeof(GeneralUI.FormAttributeDisplay).Assembly.Location, AppObject.User.UserName);

            attribute.GetUnquieColumnNames();
            // Settings must be loaded here, because GetInconsistentCols on the next line is handed
            // AttributeDisplayConfig.Settings.
            AttributeDisplayConfig.LoadSettingsXML(false, string.Empty);
            List<String> alInconsistencCols = attribute.GetInconsistentCols(AttributeDisplayConfig.Settings);

            // The non-short-circuit | evaluates both operands; the result is the same as ||.
            // Example: no inconsistent columns with signOffMode false skips the form and returns
            // true, while signOffMode true shows the form even with an empty list.
            if (alInconsistencCols.Count > 0 | signOffMode)
            {
                ProgrammingPoints.BeforeAttributeDisplayParams EventInfo = new ProgrammingPoints.BeforeAttributeDisplayParams(this.Icon, oQuote, AppObject, filteringRequired, showNonVisible, attribute, AttributeDisplayConfig, alInconsistencCols, false, false, signOffMode);
                // The form is built from the values just placed in EventInfo, before the hook
                // runs, so the hook receives an already constructed form.
                var form = new GeneralUI.FormAttributeDisplay(EventInfo.Icon, EventInfo.Quote, EventInfo.AppObject, EventInfo.GetAll, EventInfo.ShowNonVisible, EventInfo.Attribute, EventInfo.Config, EventInfo.AlInconsistencCols, EventInfo.SharedAppFolderForTerminalServices, EventInfo.ProcessPreferences, EventInfo.SignOffMode);
                Form frmRes = null;
                EventInfo.AllowEditLineItem = true;
                form.AllowEditLineItem = true;
                // Wraps the form so the BeforeAttributeDisplay hook can swap in its own
                // IAttributeDisplay implementation.
                ProgrammingPoints.BeforeAttributeDisplayFormInfo ici = new ProgrammingPoints.BeforeAttributeDisplayFormInfo(form);
                // A false result from the hook shows nothing and leaves bOK true.
                if (m_oProgrammingPoints.BeforeAttributeDisplay(ici, EventInfo))
                {
                    // Whatever form the hook left in ici gets LaunchConfigurator, so editing a row
                    // from the display opens that row's line in the configurator.
                    ici.IAttributeDisplay.SetLaunchConfiguratorHandler(LaunchConfigurator);
                    frmRes = (Form)ici.IAttributeDisplay;
                    frmRes.ShowDialog();
                    // A cancelled dialog stops the caller's ordering path and clears QuoteReOpen
                    // on the application object.
                    if (frmRes.DialogResult == DialogResult.Cancel)
                    {
                        this.AppObject.QuoteReOpen = false;
                        bOK = false;
                    }
                }

                // When the hook substituted a different form, that form is disposed as well; the
                // original form is disposed in either case.
                if (frmRes != null && !frmRes.Equals(form))
                {
                    frmRes.Dispose();
                }
                form.Dispose();
              
            }

            return bOK;
        }

        /// <summary>
        /// Gets the customer discount, takes the first line item of the master and delegates the
        /// edit to UpdatePK.EditItemShared, which returns the result. Global change is allowed by
        /// either the config flag or the matching security right. The master is expected to hold at
        /// least one line item, because index 0 is read directly.
        /// </summary>
        private bool EditItem(clsQuotation Quote, clsLineItemMaster LIM, DateTime startTimeOpenConfigurator,
            bool AllowMultiselect)
        {
            float dcp = -1;

            dcp = this.GetCustomerDiscount(Quote);

            clsLineItem Line = null;

            // The first line item is treated as the line being edited for this master.
            Line = (clsLineItem)LIM.LineItems[0];

            UpdatePK.EditItemShared editingItemPK = new UpdatePK.EditItemShared(this.AppObject, this.m_oProgrammingPoints, this);
            
            bool globalChange = AppObject.AppConfig.EnableGlobalChangeFromConfigurator ||
                AppObject.User.ValidateSecurity("EnableGlobalChangeFromConfigurator");

            HelperClasses.EditItemSharedResults editItemInfo;

            bool ret = editingItemPK.EditItem(Quote, LIM, Line,
                startTimeOpenConfigurator,  AllowMultiselect, dcp, 
                false, false, globalChange, false, out editItemInfo);

            // Only a quote open in a master control has a grid to refresh; for other quotes the
            // edit result is returned without refreshing.
            if (this.m_oQuoteControl.MasterControls.ContainsKey(Quote.QuotationID))
            {
                this.m_oQuoteControl.RefreshLines(Quote);
            }

            return ret;
        }

        /// <summary>
        /// Called back from the attribute display with a zero-based row index. The row is matched
        /// to the line item master at the same position in LineItemMasters enumeration order; for
        /// example, row 2 selects the third master. A negative row edits nothing and returns false.
        /// </summary>
        private bool LaunchConfigurator(int row, clsQuotation quote)
        {
            bool bOk = false;

            if (row >= 0)
            {
                clsLineItemMaster lineItemMaster = null;
                int rowCounter = -1;
                foreach (clsLineItemMaster lim in quote.LineItemMasters)
                {
                    rowCounter++;
                    if (row == rowCounter)
                    {
                        lineItemMaster = lim;
                        break;
                    }
                }
                
                // The current time is passed as the configurator start time, and multiselect is
                // allowed for edits launched from the attribute display.
                bOk = EditItem(quote, lineItemMaster, DateTime.Now, true);
            }

            return bOk;
        }
        #endregion Attribute Display Helpers

        #region Toolbars and Menus
        #region Main Menu Event Handlers
        #region Tools
        private void tsmiPricingSettings_Click(object sender, System.EventArgs e)
        {
            // Pricing settings can only be changed while m_oCQ holds no open quotes; otherwise the
            // user is told to close them first.
            if (m_oCQ.Count == 0)
            {
                FormPricingSettings frmPricingSettings = new FormPricingSettings(this.Icon, AppObject);
                frmPricingSettings.ShowDialog(this);
            }
            else
            {
                CommonLibrary.ZALDETIABox.Show(CenterpointResources.Strings.CloseAnyOpenQuotesBeforeChangingPricingSettings, CenterpointResources.Strings.PricingSettings);
            }
        }
        #endregion Tools
        #endregion Main Menu Event Handlers

        #region ProjectControl Event Handlers
        /// <summary>
        /// Loads summary data for the source quote and raises BeforeCreateNewQuoteFromQuote. If the
        /// hook returns false, nothing happens. Otherwise ReturnCode decides: ContinueDefault and
        /// StopDefault both create a new parent quote from the source using the names in
        /// QuoteInformation, CopyQuote copies the source quote instead, and any other code does
        /// nothing.
        /// </summary>
        private void OnCreateNewQuoteFromQuote(Guid sourceQuoteID)
        {
            IDataAccess.QuoteLimitedInfo quoteLimitedInfo = this.AppObject.DataAccess.GetQuoteLimitedInfo(sourceQuoteID, false);

            ProgrammingPoints.BeforeCreateNewQuoteFromQuoteParams EventInfo = new ProgrammingPoints.BeforeCreateNewQuoteFromQuoteParams(AppObject, 
                quoteLimitedInfo.QuoteName, quoteLimitedInfo.ProjectName, this.projectControl1.Projects,
                quoteLimitedInfo.ChildType, sourceQuoteID);

            if (m_oProgrammingPoints.BeforeCreateNewQuoteFromQuote(EventInfo))
            {

                switch (EventInfo.ReturnCode)
                {
                    case ProgrammingPoints.CustomActionCode.ContinueDefault:

                        this.Current_NewQuote(EventInfo.QuoteInformation.ProjectName, EventInfo.QuoteInformation.QuoteName, 
                                                    true, ChildQuoteTypes.Parent, Guid.Empty, true, sourceQuoteID);
                        break;

                    case ProgrammingPoints.CustomActionCode.CopyQuote:

                        OnCopyQuote(sourceQuoteID);

                        break;

                    case ProgrammingPoints.CustomActionCode.StopDefault:

                        //another information about the quote that is being created is on the EventInfo.QuoteInformation object with all the user specified options

                        this.Current_NewQuote(EventInfo.QuoteInformation.ProjectName, EventInfo.QuoteInformation.QuoteName, 
                                                            true, ChildQuoteTypes.Parent, Guid.Empty, true, sourceQuoteID);
                        break;

                    default:

                        break;
                }
           }
        }


        /// <summary>
        /// Raises CustomProjectControlMenuItemClick once for each selected quote, in list order; an
        /// empty list does nothing. The hook's ReturnCode, not a return value, drives the action:
        /// CopyQuote copies that quote, StopDefault creates a new parent quote from it, and every
        /// other code leaves it alone.
        /// </summary>
        private void OnCustomMenuItemClick(List<Guid> sourceQuoteIDList)
        {
            //process all quotes in list
            foreach (Guid selectedQuoteId in sourceQuoteIDList)
            {
                IDataAccess.QuoteLimitedInfo qinfo = this.AppObject.DataAccess.GetQuoteLimitedInfo(selectedQuoteId, false);

                ProgrammingPoints.CustomProjectControlMenuItemClickParams cpcmiEvt = new ProgrammingPoints.CustomProjectControlMenuItemClickParams(AppObject,
                  qinfo.QuoteName, qinfo.ProjectName, this.projectControl1.Projects,
                  qinfo.ChildType, selectedQuoteId);

                this.m_oProgrammingPoints.CustomProjectControlMenuItemClick(cpcmiEvt);

                switch (cpcmiEvt.ReturnCode)
                {
                    case ProgrammingPoints.CustomActionCode.CopyQuote:

                        OnCopyQuote(selectedQuoteId);
                        break;

                    case ProgrammingPoints.CustomActionCode.StopDefault:

                        this.Current_NewQuote(cpcmiEvt.QuoteInformation.ProjectName, cpcmiEvt.QuoteInformation.QuoteName, 
                                                            true, ChildQuoteTypes.Parent, Guid.Empty, true, selectedQuoteId);
                        break;

                    case ProgrammingPoints.CustomActionCode.ContinueDefault:

                        break;

                    case ProgrammingPoints.CustomActionCode.CreateChild:

                        break;

                    case ProgrammingPoints.CustomActionCode.CreateParent:

                        break;

                    case ProgrammingPoints.CustomActionCode.ContinueProcessing:

                        break;

                    default:

                        break;
                }
            }
   
        }

        #endregion ProjectControl Event Handlers
      
        #region Startup
        #region Performance information
        /// <summary>
        /// Writes one timed performance record for the remote connection made at startup. Start and
        /// end times equal to DateTime.MinValue mean they were never recorded, so nothing is
        /// written unless both were set.
        /// </summary>
        private void WriteStartupPerformanceData()
        {
            //Don't grab current info, this is a performance enhancement. We cached the server connection results from during startup
            if ((this.AppObject != null) && (this.AppObject.RemoteDataAccess != null) &&
                (this.AppObject.RemoteDataAccess.RemoteServerConnectionTimedInfoStartTime != DateTime.MinValue) &&
                (this.AppObject.RemoteDataAccess.RemoteServerConnectionTimedInfoEndTime != DateTime.MinValue))
            {
                this.AppObject.InsertPerformanceRecordTimed(this.AppObject.RemoteDataAccess.RemoteServerConnectionTimedInfoStartTime,
                    this.AppObject.RemoteDataAccess.RemoteServerConnectionTimedInfoEndTime, TimedInfoOperation.ParadigmConnectToRemoteDatabase,
                    false, ConfiguratorTypes.ErrorCode);
            }
        }
        #endregion Performance information

        #endregion Startup

        #region DealerVendor Event Handlers

        /// <summary>
        /// Passes the stopped process's ID and Process to local data access; nothing is recorded
        /// when AppObject, its LocalDataAccess or dv is null.
        /// </summary>
        private void DealerVendor_ProcessStopped(DealerVendorProcess dv)
        {
            if ((AppObject != null) && (AppObject.LocalDataAccess != null) && (dv != null))
            {
                AppObject.LocalDataAccess.DealerVendorProcessStopped(dv.ID, dv.Process);
            }
        }

        /// <summary>
        /// Counterpart of DealerVendor_ProcessStopped: records a started process under the same
        /// null checks.
        /// </summary>
        private void DealerVendor_ProcessStarted(DealerVendorProcess dv)
        {
            if ((AppObject != null) && (AppObject.LocalDataAccess != null) && (dv != null))
            {
                AppObject.LocalDataAccess.DealerVendorProcessAdded(dv.ID, dv.Process);
            }
        }
        #endregion DealerVendor Event Handlers

        #region User clicks the desired button
        #region buttons from version 2.1

        /// <summary>
        /// The toolbar button and the menu item both use FindQuoteOption, so the setting in that
        /// method decides which search they open.
        /// </summary>
        private void Find(object sender, System.EventArgs e)
        {
            FindQuoteOption();
        }

        private void findQuoteToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            FindQuoteOption();
        }

        private void FindQuoteOption()
        {
            // When ShowNewToolbarFindQuoteButton is false the quick find runs; when it is true the
            // full FindQuote screen runs.
            if (!this.AppObject.AppConfig.ShowNewToolbarFindQuoteButton)
            {
                QuickFindQuote();
            }
            else
            {
                FindQuote();
            }
        }

        private void findCustomerToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            FindCustomerWithNoQuote();
        }

        private void findCustomerToolStripMenuItem_Click(object sender, EventArgs e)
        {
            FindCustomerWithNoQuote();
        }

        /// <summary>
        /// Chooses one contact search, in this priority: with the CentralizedContacts right and a
        /// fully configured screen, the custom search (search and add) if its services are
        /// available, otherwise the centralized search form; next, an available custom search
        /// (search only); next, the server contact form when both the config flag and the right
        /// allow it; and last, the centralized search form.
        /// </summary>
        private void FindCustomerWithNoQuote()
        {
            bool centralizedContactsScreenIsConfigured = false;

            // The custom search object is created at most once, when both its assembly and class
            // are configured, and then kept in m_oCustomContactSearch for later calls.
            if (!string.IsNullOrEmpty(this.AppObject.AppConfig.CustomerSearchAssembly) && !string.IsNullOrEmpty(this.AppObject.AppConfig.CustomerSearchClass)
                && this.m_oCustomContactSearch == null)
            {
                this.m_oCustomContactSearch = CreateCustomSearch();
            }

            // The centralized screen counts as configured only when all four assembly and class
            // settings read from DebugAppPath are non-empty.
            ParadigmPlus.CentralizedContacts.CentralizedContactsConfiguration ccc = new ParadigmPlus.CentralizedContacts.CentralizedContactsConfiguration(this.AppObject.AppConfig.DebugAppPath);
            if (!string.IsNullOrEmpty(ccc.DataAccessAssembly) && !string.IsNullOrEmpty(ccc.DataAccessClass) && !string.IsNullOrEmpty(ccc.ScreenAssembly) && !string.IsNullOrEmpty(ccc.ScreenClass))
            {
                centralizedContactsScreenIsConfigured = true;
            }

            // The list goes to the search through ccsParams.CustomerContacts.
            List<CustomerContact> newOrReturnedCustomerInfo = new List<CustomerContact>();

            var ccsParams = new ZALDETIA.CustomContactSearch.CustomContactSearchParameters();
            ccsParams.AppObject = this.AppObject;
            ccsParams.CustomerContacts = newOrReturnedCustomerInfo;

            if (this.AppObject.User.ValidateSecurity("CentralizedContacts") && centralizedContactsScreenIsConfigured)
            {
                // Only this centralized branch catches exceptions; any failure is shown in the
                // ErrorHandler dialog instead of propagating.
                try
                {
                    if ((this.m_oCustomContactSearch != null) && (this.m_oCustomContactSearch.RequestServicesAvailable(ccsParams)))
                    {
                        ccsParams.Request = ZALDETIA.CustomContactSearch.RequestType.SearchAndAddCustomers;
                        this.m_oCustomContactSearch.DoRequest(ccsParams);
                    }
                    else
                    {
                        System.Windows.Forms.Form sfc = (System.Windows.Forms.Form)WeltaRia.CentralizedContacts.CentralizedContacts.CreateCCSearchForm(AppObject, this.Icon);
                        sfc.ShowDialog(this);
                    }
                }
                catch (Exception ex)
                {
                    ErrorHandler eMod = new ErrorHandler(ex);
                    eMod.ShowDialog(this);
                }
            }
            else if (this.m_oCustomContactSearch != null && (this.m_oCustomContactSearch.RequestServicesAvailable(ccsParams)))
            {
                ccsParams.Request = ZALDETIA.CustomContactSearch.RequestType.SearchCustomers;
                this.m_oCustomContactSearch.DoRequest(ccsParams);
            }
            else if (AppObject.AppConfig.UseServerContacts && AppObject.User.ValidateSecurity("UseServerContacts"))
            {
                FormContactSearch fcs = new FormContactSearch(this.Icon, this.AppObject, true, false, false, true, true, true);

                // The & makes E the button's access key, and the configured singular contact name
                // completes the caption.
                fcs.AddButtonName = "N&ew " + this.AppObject.AppConfig.SystemNameContactSingular;
                // A request to add a new contact from the search form is routed to
                // fcs_AddNewContact.
                fcs.AddNewContact += new FormContactSearch.OnAddContact(this.fcs_AddNewContact);

                fcs.ShowDialog(this);
            }
            else
            {
                System.Windows.Forms.Form sfc = (System.Windows.Forms.Form)WeltaRia.CentralizedContacts.CentralizedContacts.CreateCCSearchForm(AppObject, this.Icon);
                sfc.ShowDialog(this);
            }

        }

        /// <summary>
        /// Raises AfterContractAdjustmentLineCancelledStatusChange only for a quote open in m_oCQ
        /// that is a contract adjustment, for a line flagged ContractAdjustment, and when the
        /// parent quote is loaded. Every other status change is ignored here.
        /// </summary>
        private void OnLineItemCancelledStatusChange(Guid quoteID, clsLineItemMaster affectedLIM, CanceledStatus newStatus)
        {
            if (this.m_oCQ.ContainsKey(quoteID))
            {
                CurrentQuote currentQuote = this.m_oCQ[quoteID];
                if (currentQuote.oCurrentOpenQuote.ChildType == ChildQuoteTypes.ContractAdjustment && affectedLIM.ContractAdjustment == true
                    && currentQuote.ParentQuote != null)
                {
                    ProgrammingPoints.SetLineItemCancelledStatusInfo LICSCEvt = new ProgrammingPoints.SetLineItemCancelledStatusInfo(this.AppObject);
                    LICSCEvt.CurrentQuote = currentQuote.oCurrentOpenQuote;
                    LICSCEvt.ParentQuote = currentQuote.ParentQuote;
                    LICSCEvt.AffectedLineItemMaster = affectedLIM;
                    LICSCEvt.NewCancelledStatus = newStatus;

                    m_oProgrammingPoints.AfterContractAdjustmentLineCancelledStatusChange(LICSCEvt);
                }
            }
        }
        #endregion


      

        private bool OnShipOrder(Guid quoteID)
        {
            // Only manufacturer users can ship; for other users the method returns false and
            // nothing is recorded.
            if (AppObject.User.Manufacturer == false)
            {
                return false;
            }

            // In CalnoVioes separation mode the result comes from the API. Otherwise the quote
            // is scanned as shipped on the remote SQL store and always reported as successful.
            if (AppObject.AppConfig.SeparationMode == ZALDETIA.CommonLibrary.SeparationMode.SeparationMode.CalnoVioes)
            {
                return AppObject.CalnoVioApi.ShipOrder(quoteID, AppObject.User.UserID);
            }
            else
            {
                AppObject.RemoteDataAccessSQL.ScanQuoteAsComplete(quoteID, AppObject.User.MachineID, AppObject.User.UserID,
                    ScheduledStatus.Shipped);
                return true;
            }
        }


        /// <summary>
        /// Returns true only when Current_OrderQuote reports OrderSuccessful; every other submittal
        /// result maps to false.
        /// </summary>
        private bool OnOrderQuote(Guid quoteID)
        {
            bool ReturnResult = false;

            if (this.Current_OrderQuote(quoteID, true, false) == OrderSubmittalResult.OrderSuccessful)
            {
                ReturnResult = true;
            }

            return ReturnResult;
        }


        /// <summary>
        /// Runs the static UpdatePK routine for the given lines and returns its dialog result, with
        /// hasFatalErrors passed straight through. If the quote is open in a master control, that
        /// control's AppObject is used instead of the form's.
        /// </summary>
        private DialogResult RunUpdatePK(clsQuotation quote, List<Guid> lineItemMasterIDs, bool keepCustomDealerPricing,
            bool keepCustomCustomerPricing, bool screensRequired, bool useLatestPK, bool useCurrentPKVersion, 
            bool changeLIIDs, bool useUpdatePKConfiguratorFunction, bool calculateCosting, bool allowTestPK, 
            int alternateCultureID, ProgrammingPoints.UpdateLocations location, 
            ProgrammingPoints.LineItemsOutOfDateReason reason, bool showAcceptAndReturn, out bool hasFatalErrors, 
            bool checkProgrammingPoint, bool forCopy, bool readOnlyQuote, int uiCultureID)
        {
            ApplicationObject.clsApplicationObject appObject = AppObject;
            MasterControl theCtrol = null;

            if (m_oQuoteControl.MasterControls.ContainsKey(quote.QuotationID))
            {
                appObject = m_oQuoteControl.MasterControls[quote.QuotationID].AppObject;
                theCtrol = m_oQuoteControl.MasterControls[quote.QuotationID];
            }


            DialogResult ret = UpdatePK.UpdatePKStatic.RunUpdatePK(quote, lineItemMasterIDs, appObject, m_oProgrammingPoints, keepCustomDealerPricing,
                keepCustomCustomerPricing, screensRequired, useLatestPK,  useCurrentPKVersion, changeLIIDs, useUpdatePKConfiguratorFunction, calculateCosting,
                allowTestPK, alternateCultureID, location, reason, null, showAcceptAndReturn, out hasFatalErrors, checkProgrammingPoint, forCopy, readOnlyQuote, uiCultureID, this);

            // Ship date restrictions are applied again only after an OK result, for a quote open
            // in a master control, with UseShipDateRestrictions enabled.
            if ((ret == DialogResult.OK) && (theCtrol != null) && (appObject != null) && 
                (appObject.AppConfig != null) && appObject.AppConfig.UseShipDateRestrictions)
            {
                theCtrol.SetShipDateRestrictions();
            }
            return ret;

        }

        /// <summary>
        /// Sets the service line's new quantity, if it changed, and when touch time is enabled
        /// saves the line through EditServiceLine.
        /// </summary>
        private void OnServiceLineChangeQuantity(clsLineItem serviceLine, clsLineItemMaster lim, float newQuantity)
        {
            if (serviceLine.Quantity != newQuantity)
            {
                serviceLine.Quantity = newQuantity;
            }
   
            if (this.AppObject.AppConfig.TouchTimeConfiguration.Enabled)
            {
                // The line's current override dealer and customer prices are passed back in, so
                // the save keeps them; the using block disposes the editor afterwards.
                using (EditServiceLine esl = new EditServiceLine(serviceLine, lim, AppObject, serviceLine.OverrideDealerPrice,
                                                                    serviceLine.OverrideCustomerPrice, false, 0, m_oQuoteControl.CurrentQuote, false))
                {
                    // Initialize must run before SaveData so the editor has loaded the line it
                    // writes.
                    esl.Initialize();
                    esl.SaveData();
                }
            }
        }

        #region Tools
        private void mnuToolsAttributeSignOffDisclaimer_Click(object sender, System.EventArgs e)
        {
            FormManageAttributeSignOffDisclaimer form = new FormManageAttributeSignOffDisclaimer();
            // The dialog is shown only when Initialize succeeds with the application object.
            if (form.Initialize(this.AppObject))
            {
                form.ShowDialog(this);
            }
        }
        #endregion Tools

        #endregion
        #region Toolbar Event Handlers


        #region Custom Integration

        /// <summary>
        /// Event Handler for Custom Integration point
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolBarButtonCustomIntegration_Click(object sender, System.EventArgs e)
        {
            // A default entry stands in when no quote is open, so the before-hook then receives
            // that entry's default dirty status.
            CurrentQuote cq = new CurrentQuote();

            if (m_oQuoteControl.CurrentQuote != null)
            {
                // Pending data is collected from the control for the current quote before its
                // m_oCQ entry and dirty status are read for the hook.
                m_oQuoteControl.AcquireDirtyData(m_oQuoteControl.CurrentQuote.QuotationID);
                cq = m_oCQ[m_oQuoteControl.CurrentQuote.QuotationID];
            }
	
	        //Run before run custom integration programming point.
            ProgrammingPoints.BeforeRunCustomIntegrationData brci = new ProgrammingPoints.BeforeRunCustomIntegrationData(m_oQuoteControl.CurrentQuote, AppObject,
                                                                                cq.eIsDirty, m_oCQ.Count, this);

            brci.QuoteBusinessLogic = m_oQuoteBusinessLogic;
            brci.Quote = m_oQuoteControl.CurrentQuote;
            brci.QuoteCopy = oQuoteCopy;
	        // A false result from the before-hook cancels the whole integration, including
	        // AfterRunCustomIntegration.
	        if (!this.m_oProgrammingPoints.BeforeRunCustomIntegration(brci)) 
	        {
		        return;
            }

            // Without an open quote, nothing runs after the before-hook.
            if (m_oQuoteControl.CurrentQuote != null)
            {
                // Called again after the before-hook, so the integration works on the quote's
                // latest data.
                this.m_oQuoteControl.AcquireDirtyData(m_oQuoteControl.CurrentQuote.QuotationID);
                //Run custom integration programming point.
                ProgrammingPoints.RunCustomIntegrationData rci = new ProgrammingPoints.RunCustomIntegrationData(AppObject, m_oQuoteControl.CurrentQuote, this);
                this.m_oProgrammingPoints.RunCustomIntegration(rci);

                //Reset the dirty status of the quote if nessecary.
                if ((rci.ResetDirtyStatus)	)
                {
                    // The entry is read, changed and stored back into m_oCQ, so the update reaches
                    // the dictionary even if CurrentQuote is a value type.
                    CurrentQuote cqit = m_oCQ[m_oQuoteControl.CurrentQuote.QuotationID];
                    cqit.eIsDirty = DirtyStatus.None;
                    m_oCQ[m_oQuoteControl.CurrentQuote.QuotationID] = cqit;
                }

                //Determine if we need to refresh the lines collection due to the changes made onBeforeRunCustomIntegration where the 
                // BOM was updated (AddMarkupToBOM method for example), yet they didn't updated the InnerXML PK for the Lines (InnerBOMApplyCommand method for example)
                if (brci.RefreshLines)
                {
                    m_oQuoteControl.RefreshLines(m_oQuoteControl.CurrentQuote);
                }

                // Check Quote Dirty Status, if the status has been changed, set it.
                if (brci.QuoteDirtyStatus != CommonLibrary.Quotation.DirtyStatus.None|| 
                    rci.QuoteDirtyStatus != CommonLibrary.Quotation.DirtyStatus.None)
                {
                    bool BackgroundClean = (brci.QuoteDirtyStatus == CommonLibrary.Quotation.DirtyStatus.BackgroundClean) ||
                        (rci.QuoteDirtyStatus == CommonLibrary.Quotation.DirtyStatus.BackgroundClean);
                    this.m_oQuoteControl.CurrentQuote.OnSetQuoteDirty(BackgroundClean, m_oQuoteControl.CurrentQuote);
                }
          
                // When the hooks ask for a quote refresh, each line's margin is recalculated
                // between the BeforeUpdateMargin and AfterUpdateMargin hooks. The tiered promotion
                // is then applied over the whole quote, after the line margins, and the display is
                // refreshed last.
                if (m_oProgrammingPoints.RefreshQuote)
                {

                    for (int i = 0; i < this.m_oQuoteControl.CurrentQuote.LineItemMasters.Count; i++)
                    {
                        clsLineItemMaster line = (clsLineItemMaster)this.m_oQuoteControl.CurrentQuote.LineItemMasters[i];

            
                        ProgrammingPoints.BeforeUpdateMarginParameters BUMEvt = new ProgrammingPoints.BeforeUpdateMarginParameters(ProgrammingPoints.BeforeUpdateMarginParametersTypes.LineItemMaster,
                            this.m_oQuoteControl.CurrentQuote, line, null, this.AppObject);

                        this.m_oProgrammingPoints.BeforeUpdateMargin(BUMEvt);

                        
                        AppObject.UpdateMarginFromQuote(line, this.m_oQuoteControl.CurrentQuote, true,
                            AppObject.UseCustomerListPriceCodes(this.m_oQuoteControl.CurrentQuote.ClientID));

                        ProgrammingPoints.AfterUpdateMarginParameters AUMEvt = new ProgrammingPoints.AfterUpdateMarginParameters(ProgrammingPoints.AfterUpdateMarginParametersTypes.LineItemMaster,
                            this.m_oQuoteControl.CurrentQuote, line, null, this.AppObject);

                        this.m_oProgrammingPoints.AfterUpdateMargin(AUMEvt);
                    }

                    HelperClasses.PricingHelper.UpdateMarginWithTieredPromotion(this.m_oProgrammingPoints, this.m_oQuoteControl.CurrentQuote, this.AppObject,
                        AppObject.UseCustomerListPriceCodes(this.m_oQuoteControl.CurrentQuote.ClientID));
                   
                    this.RefreshQuoteAfterProgrammingPoints();
                }

                //Determine if we need to close the APP or the QUOTE.
                if (rci.CloseApplication)
                {
                    this.Close();
                }
                else if (rci.CloseQuote)
                {
                    this.Current_CloseQuote();
                    this.projectControl1.UpdateMe();
                }

                //Run after run custom integration programming point.
                ProgrammingPoints.AfterRunCustomIntegrationParams arci = new ProgrammingPoints.AfterRunCustomIntegrationParams(this.AppObject);
                this.m_oProgrammingPoints.AfterRunCustomIntegration(arci);
            }
        }


        #region Private Methods

        /// <summary>
        /// Property that determines if the BaseCampOnDemandIntegration menu item should be visible
        /// </summary>
        private bool BaseCampOnDemandIntegrationVisible
        {
            // Lazily cached in a nullable field: the first read checks whether
            // IntegrationOnDemand.config.enc exists in sAppPath and stores the result. Later reads
            // return the stored value and never check the disk again, so a file added after that
            // first read is not picked up until the form is recreated.
            get
            {
                if (m_bBaseCampOnDemandIntegrationVisible != null)
                {
                    return (bool)m_bBaseCampOnDemandIntegrationVisible;
                }

                string fileName = Path.Combine(sAppPath, "IntegrationOnDemand.config.enc");
                if (!File.Exists(fileName))
                {
                    m_bBaseCampOnDemandIntegrationVisible = false;
                    return (bool)m_bBaseCampOnDemandIntegrationVisible;
                }

                m_bBaseCampOnDemandIntegrationVisible = true;
                return (bool)m_bBaseCampOnDemandIntegrationVisible;
            }
        }

        #endregion Private Methods
        #endregion Custom Integration

        #region Copy Quote
        /// <summary>
        /// Event handler for Copy Quote Button.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolBarButtonCopyQuote_Click(object sender, System.EventArgs e)
        {
            // Delegates to Current_CopyQuote; its success flag is ignored here.
            Current_CopyQuote();
        }
        #endregion Copy Quote

        #region Create Alternative Quote
        /// <summary>
        /// Event handler for Create Alternative Quote Button.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolBarButtonCreateAlternate_Click(object sender, System.EventArgs e)
        {
            // Delegates to Current_CreateAlternateQuote; its success flag is ignored here.
            Current_CreateAlternateQuote();
        }
        #endregion Create Alternative Quote

        #endregion Toolbar Event Handlers
        #endregion Toolbars and Menus

        #region General Quote Functionality

        #region Copy Quote

        /// <summary>
        /// Returns false when no quote is active. Non-manufacturer users must first pass
        /// VerifyCompleteQuote, while manufacturers copy directly. Success means OnCopyQuote
        /// returned a non-empty quote ID.
        /// </summary>
        private bool Current_CopyQuote()
        {
            Guid newQuoteId = Guid.Empty;
            bool functionResult = false;

            if (this.m_oQuoteControl.CurrentQuote == null)
            {
                return false;
            }

            if (this.AppObject.User.Manufacturer == false)
            {
                // This method will verify that the quote has all needed data. If it 
                // does not, the user will have the opportunity to stop the process.
                if (VerifyCompleteQuote(this.m_oQuoteControl.CurrentQuote))
                {
                    newQuoteId = this.OnCopyQuote(this.m_oQuoteControl.CurrentQuote.QuotationID);
                }
            }
            else
            {
                newQuoteId = this.OnCopyQuote(this.m_oQuoteControl.CurrentQuote.QuotationID);
            }

            if (newQuoteId != Guid.Empty)
            {
                functionResult = true;
            }

            return functionResult;
        }

        #endregion Copy Quote

        #region Create Alternate Quote

        /// <summary>
        /// Mirrors Current_CopyQuote: no active quote returns false, and only non-manufacturers go
        /// through VerifyCompleteQuote first. The result comes straight from OnCreateAlternate.
        /// </summary>
        private bool Current_CreateAlternateQuote()
        {
            bool functionResult = false;

            if (this.m_oQuoteControl.CurrentQuote == null)
            {
                return false;
            }

            if (this.AppObject.User.Manufacturer)
            {
                functionResult = this.OnCreateAlternate(this.m_oQuoteControl.CurrentQuote.QuotationID);
            }
            else
            {
                // This method will verify that the quote has all needed data. If it 
                // does not, the user will have the opportunity to stop the process.
                if (VerifyCompleteQuote(this.m_oQuoteControl.CurrentQuote))
                {
                    functionResult = this.OnCreateAlternate(this.m_oQuoteControl.CurrentQuote.QuotationID);
                }
            }

            return functionResult;
        }
        #endregion Create Alternate Quote

        #region Verify Complete Quote

        /// <summary>
        /// If local data reports the quote as only partly downloaded, the user is asked whether to
        /// download it. Yes downloads it and returns true; No returns false. A quote with no
        /// missing data returns true without asking.
        /// </summary>
        private bool VerifyCompleteQuote(clsQuotation oQuote)
        {
            bool success = true;
            if (this.AppObject.LocalDataAccess.QuoteHasMissingData(oQuote.QuotationID))
            {
                if (ZALDETIA.CommonLibrary.ZALDETIABox.Show(string.Format(CenterpointResources.Strings.NeedsToBeFullyDownloadedFromTheServerBeforePerformingTheRequestedActionContinue
                     , AppObject.AppConfig.SystemNameRetailQuoteSingularCaps, oQuote.QuoteNumber), CenterpointResources.Strings.PartialDataOnly, MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    DownloadQuote(oQuote.QuotationID, true, true, true, false);
                }
                else
                {
                    success = false;
                }
            }
            return success;
        }

        #endregion Verify Complete Quote

        #region DealerWeb SignOff Dialog

        /// <summary>
        /// Sign-off mode is on when either the config flag or the security right enables it. The
        /// check runs when the ConsistencyCheckOrder right or sign-off mode applies and the quote
        /// is not being canceled. Returns false only when CheckConsistency was cancelled; a passed
        /// check sets m_bAttributeConsistencyChecked. For example, a canceled quote skips the check
        /// and returns true.
        /// </summary>
        private bool RunConsistencyCheckIfNeededForOrder(clsQuotation quote, bool quoteIsBeingCanceled)
        {
            bool useAttributeDisplaySignOffForm = AppObject.AppConfig.UseAttributeDisplaySignOffForm ||
                AppObject.User.ValidateSecurity("UseAttributeDisplaySignOffForm");

            if ((this.AppObject.User.ValidateSecurity("ConsistencyCheckOrder") || useAttributeDisplaySignOffForm) && !quoteIsBeingCanceled)
            {
                if (!CheckConsistency(quote, useAttributeDisplaySignOffForm))
                    return false;

                this.m_bAttributeConsistencyChecked = true;
            }

            return true;
        }

        #endregion DealerWeb SignOff Dialog

        #region Complete Workflow Tasks

        /// <summary>
        /// Completes the quote's on-order workflow tasks and returns their success. A quote with
        /// WorkflowQueueQuoteStatus of 0 or less, or with no workflow info, returns false without
        /// running any task.
        /// </summary>
        private bool VerifyWorkflowTasksForOrder(clsQuotation quote)
        {
            bool taskResult = false;

            if (quote.WorkflowQueueQuoteStatus > 0 && quote.QuoteWFInfo != null)
            {
                // The helper's CurrentQuote is set only while the tasks run and is cleared
                // afterwards.
                this.m_oWorkflowHelper.CurrentQuote = quote;
                var result = this.m_oWorkflowHelper.CompleteAllOnOrderTasks(quote.QuoteWFInfo);
                taskResult = result.Success;
                // A failure shows the helper's own message when it is not blank; otherwise a
                // generic failure warning is shown.
                if (taskResult == false && !string.IsNullOrWhiteSpace(result.Message))
                {
                    ZALDETIA.CommonLibrary.ZALDETIABox.Show(result.Message, CenterpointResources.Strings.Warning);
                }
                else if (taskResult == false)
                {
                    ZALDETIA.CommonLibrary.ZALDETIABox.Show(CenterpointResources.Strings.FailedToCompleteTask, CenterpointResources.Strings.Warning);
                }
                this.m_oWorkflowHelper.CurrentQuote = null;
            }

            return taskResult;
        }

        #endregion Complete Workflow Tasks
        #endregion General Quote Functionality
    }
}
