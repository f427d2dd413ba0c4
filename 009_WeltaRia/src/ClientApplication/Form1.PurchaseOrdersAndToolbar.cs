/*
 * Opens, reuses and closes single-instance child windows for resource scheduling, purchase order
 * search and purchase order editing, and dispatches clicks on the main toolbar. Each child window
 * is kept in a form field while it exists, so a second request restores and activates it instead
 * of building another one. Its FormClosed handler removes the hooks, disposes the window and
 * clears the field, so the next request builds a fresh window. Both purchase order windows share a
 * scheduler configuration and a BaseDataAccess that are created lazily on first use, and that
 * first use also loads the user's parent branches. Save As and Send check consistency and call
 * programming point hooks before they copy, render or prune line images, or save.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.Remoting;
using DorroTo;
using ZALDETIA.HelperClasses;
using ZALDETIA.CommonLibrary;
using ZALDETIA.GeneralUI;
using ZALDETIA.CenterpointQuoteControls;
using ZALDETIA.RemoteDataAccess;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.User;
using ZALDETIA.AdministrativeUI;
using Environment = System.Environment;
using System.Data.SqlClient;
using ZALDETIA.SchedulerNET;

namespace WeltaRia.ClientApplication
{
    /// <summary>
    /// Summary description for Form1.
    /// </summary>
    public partial class Form1 : System.Windows.Forms.Form
    {
        #region Menu Event Handlers

        #region Resource Scheduling & Purchase Orders
        /// <summary>
        /// Displays the Resource Scheduling form in a new window
        /// </summary>
        /// Initialize scheduler configurations and appobject
        /// Launch res scheduling form
        private void DisplayResourceSchedulingForm()
        {

            // When NewApplicationVersion is set, OptionDisabled is called and no window is created
            // or activated.
            if (AppObject.NewApplicationVersion)
            {
                OptionDisabled();
                return;
            }
            // The `as` cast gives null when no window is held, and also when the field holds some
            // other type; either case goes down the create path.
            FormResourceScheduling frmResource = m_frmResSched as FormResourceScheduling;
            // Opening the form for the first time
            if (frmResource == null)
            {
                try
                {
                    frmResource = new FormResourceScheduling();
                    // The field is set before Initialize runs, so if Initialize throws, the catch
                    // block can clear the field and dispose this partly built form.
                    m_frmResSched = frmResource;
                    frmResource.Initialize(AppObject.AppConfig.ResourceSchedulingConfiguration, ApplicationTypes.Centerpoint, AppObject, m_oProgrammingPoints);
                    frmResource.Focus();
                    // The close callback is hooked only after Initialize has succeeded, so a form
                    // that fails during setup never has the handler attached.
                    frmResource.FormClosed += m_frmResSched_FormClosed;
                    
                    // Passing this to Show makes Form1 the owner of the scheduling window without
                    // making it modal.
                    frmResource.Show(this);
                }
                catch (System.Exception e)
                {
                    // The exception text is added to the resource message. The field is then
                    // cleared and the form disposed, so the next request starts again from nothing
                    // rather than reusing a broken window.
                    ZALDETIABox.Show(CenterpointResources.Strings.ThereWasAnErrorLoadingTheResourceSchedulingModule + e.Message, CenterpointResources.Strings.ResourceScheduling);
                    if (frmResource != null)
                    {
                        m_frmResSched = null;
                        frmResource.Dispose();
                    }
                }
            }
            else
            {
                if (frmResource.WindowState == FormWindowState.Minimized)
                {
                    // A minimized window comes back maximized if WasMaximized is set, and
                    // otherwise comes back in the normal state.
                    frmResource.WindowState = frmResource.WasMaximized ? FormWindowState.Maximized : FormWindowState.Normal;
                }
                frmResource.Activate();
            }
        }

        // Display Purchase orders config
        private void DisplayPurchaseOrderSearchForm()
        {
            // This check returns before the wait cursor is set, so a disabled option leaves the
            // cursor as it was.
            if (AppObject.NewApplicationVersion)
            {
                OptionDisabled();
                return;
            }
            // Prepare the cursor
            this.Cursor = Cursors.WaitCursor;

            // Make sure we have an instance of the business objects and their initialized
            InitializeCalnoVioBusinessObjects();

            // Opening the form for the first time
            FormPurchaseOrderSearch frm = m_frmSearchPurchaseOrders as FormPurchaseOrderSearch;
            // A null result means no search window is open, so one is built and stored in
            // m_frmSearchPurchaseOrders.
            if (frm == null)
            {
                // The casts depend on InitializeCalnoVioBusinessObjects having run just above.
                // Without it they would pass null data access and configuration objects.
                frm = new FormPurchaseOrderSearch(this.Icon, m_oBaseDataAccess as BaseDataAccess, m_oSchedulerConfig as SchedulerConfiguration, AppObject);
                m_frmSearchPurchaseOrders = frm;
                // The close handler clears the stored reference. Both handlers hooked here are
                // removed again in CloseSearchPurchaseOrdersForm.
                frm.FormClosed += this.SearchPurchaseOrders_FormClosed;
                // A purchase order picked in the search window goes to DisplayPurchaseOrderForm,
                // so it opens in the single shared edit window.
                frm.DisplayPurchaseOrder += this.DisplayPurchaseOrderForm;
                frm.Focus();
                frm.Show(this);
            }
            else
            {
                if (frm.WindowState == FormWindowState.Minimized)
                {
                    // This restore rule is the same as for the scheduling window: maximized if
                    // WasMaximized, otherwise normal.
                    frm.WindowState = frm.WasMaximized ? FormWindowState.Maximized : FormWindowState.Normal;
                }
                frm.Activate();
            }

            // Release the cursor
            this.Cursor = Cursors.Default;
        }

        private void SearchPurchaseOrders_FormClosed(object sender, System.Windows.Forms.FormClosedEventArgs e)
        {
            // Closing the search window by any means sends it through the same cleanup path.
            CloseSearchPurchaseOrdersForm();
        }

        /// <summary>
        /// The null check lets repeated calls do nothing. Both event hooks are removed before
        /// Dispose, and the field is cleared, so DisplayPurchaseOrderSearchForm builds a new window
        /// next time.
        /// </summary>
        private void CloseSearchPurchaseOrdersForm()
        {
            if (m_frmSearchPurchaseOrders != null)
            {
                // This is a direct cast, so a field holding any other type would throw
                // InvalidCastException here rather than being skipped.
                FormPurchaseOrderSearch frm = (FormPurchaseOrderSearch)m_frmSearchPurchaseOrders;
                frm.FormClosed -= this.SearchPurchaseOrders_FormClosed;
                frm.DisplayPurchaseOrder -= this.DisplayPurchaseOrderForm;
                frm.Dispose();
                m_frmSearchPurchaseOrders = null;
            }
        }

        /// <summary>
        /// Only FormClosed is hooked on the edit window, so only FormClosed is removed. Clearing
        /// m_frmPurchaseOrder lets DisplayPurchaseOrderForm create a new edit window on the next
        /// call.
        /// </summary>
        private void ClosePurchaseOrderForm()
        {
            if (m_frmPurchaseOrder != null)
            {
                m_frmPurchaseOrder.FormClosed -= this.PurchaseOrder_FormClosed;
                m_frmPurchaseOrder.Dispose();
                m_frmPurchaseOrder = null;
            }
        }

        #endregion Resource Scheduling & Purchase Orders

        #region Purchase Order Master Points

        /// <summary>
        /// Each of the two objects is built only when its field is empty, so calling this before
        /// every purchase order action is cheap after the first call. The configuration must exist
        /// first because BaseDataAccess.Initialize takes it. The user's branch default and branch
        /// list are loaded only when BaseDataAccess is first created, not on later calls.
        /// </summary>
        private void InitializeCalnoVioBusinessObjects()
        {
            // This configuration is used to configure the BaseDataAccess object
            SchedulerConfiguration schedulerConfig = m_oSchedulerConfig as SchedulerConfiguration;
            if (schedulerConfig == null)
            {
                schedulerConfig = new SchedulerConfiguration();
                m_oSchedulerConfig = schedulerConfig;
            }

            // This is the implementation of the RData interface.
            BaseDataAccess baseDataAccess = m_oBaseDataAccess as BaseDataAccess;
            if (baseDataAccess == null)
            {
                baseDataAccess = new BaseDataAccess();
                m_oBaseDataAccess = baseDataAccess;
                baseDataAccess.Initialize(schedulerConfig, AppObject.User);
                // The user ID is used to ask BaseDataAccess for the user's default parent branch,
                // which is written straight onto the shared user object.
                AppObject.User.ParentBranchDefault = baseDataAccess.GetUserParentBranchDefault(AppObject.User.UserID);
                List<int> parentBranchList = new List<int>();
                System.Data.DataSet parentBranchs = baseDataAccess.GetUserParentBranches(AppObject.User.UserID);
                // A null DataSet leaves parentBranchList empty, and that empty list is still
                // assigned to the user.
                if (parentBranchs != null)
                {
                    // Only the first table is read. Each row's BranchID is converted to int, so
                    // rows holding 4 and 9 give the list [4, 9] in row order.
                    foreach (System.Data.DataRow row in parentBranchs.Tables[0].Rows)
                    {
                        parentBranchList.Add(Convert.ToInt32(row["BranchID"]));
                    }

                }
                AppObject.User.ParentBranchList = parentBranchList;
            }
        }

        /// <summary>
        /// The quote number is used as the SONumber criterion for the search. Matches are appended
        /// to the caller's purchaseOrders list, which is how the results get back, since nothing is
        /// returned. A null search result leaves the caller's list untouched.
        /// </summary>
        private void OnLoadPurchaseOrdersForQuote(string quoteNumber, ZALDETIA.CommonLibrary.Purchasing.POLimitedInfoList purchaseOrders)
        {
            // Make sure we have an instance of the business objects and their initialized
            InitializeCalnoVioBusinessObjects();

            ZALDETIA.CommonLibrary.Purchasing.POSearchData searchData = new ZALDETIA.CommonLibrary.Purchasing.POSearchData();
            searchData.SONumber = quoteNumber;

            ZALDETIA.CommonLibrary.Purchasing.POLimitedInfoList purchaseOrderList = new ZALDETIA.CommonLibrary.Purchasing.POLimitedInfoList();
            // This is a direct cast to BaseDataAccess. It relies on
            // InitializeCalnoVioBusinessObjects above having filled m_oBaseDataAccess.
            purchaseOrderList = ((BaseDataAccess)m_oBaseDataAccess).SearchForPONumber(searchData);

            if (purchaseOrderList != null)
            {
                purchaseOrders.AddRange(purchaseOrderList);
            }
        }

        /// <summary>
        /// Converts a purchase order summary into display info, with IsInternalRequisition false
        /// and no parts groups or inventory items. When forPaperwork is true, the form is built
        /// hidden, printed and then closed instead of being shown.
        /// </summary>
        private void DisplayPurchaseOrderFormSimple(ZALDETIA.CommonLibrary.Purchasing.POLimitedInfo purchaseOrder, bool forPaperwork)
        {

            ZALDETIA.CommonLibrary.Purchasing.DisplayPurchaseOrderEventInfo info = new ZALDETIA.CommonLibrary.Purchasing.DisplayPurchaseOrderEventInfo(purchaseOrder.ID, purchaseOrder.IsStock, false, purchaseOrder.Vendor, purchaseOrder.Branch, null, null);

            if (forPaperwork)
            {
                // Setting DisplayForm to false keeps DisplayPurchaseOrderForm from calling Show,
                // while it still creates, initializes and registers the form.
                info.DisplayForm = false;
            }

            FormEditPurchaseOrder frm = DisplayPurchaseOrderForm(info);

            // frm is null when the option is disabled or initialization failed, and in those cases
            // printing is skipped.
            if (forPaperwork && frm != null)
            {
                frm.PrintPurchaseOrder();
                // Close raises FormClosed, which runs PurchaseOrder_FormClosed and
                // ClosePurchaseOrderForm. Those dispose the window and clear m_frmPurchaseOrder.
                frm.Close();
            }
        }

        /// <summary>
        /// Returns the edit window that was opened or reused, or null if the option is disabled or
        /// setup failed. If an edit window is already held, it is only restored and activated, and
        /// purchaseOrderInfo is not applied to it.
        /// </summary>
        private FormEditPurchaseOrder DisplayPurchaseOrderForm(ZALDETIA.CommonLibrary.Purchasing.DisplayPurchaseOrderEventInfo purchaseOrderInfo)
        {
            FormEditPurchaseOrder frm = null;
            if (AppObject.NewApplicationVersion)
            {
                OptionDisabled();
                return frm;
            }
            // Make sure we have an instance of the business objects and their initialized
            InitializeCalnoVioBusinessObjects();

            // Opening the form for the first time
            frm = m_frmPurchaseOrder as FormEditPurchaseOrder;
            if (frm == null)
            {
                bool formInitializationError = false;
                try
                {
                    // The form receives the shared BaseDataAccess created by
                    // InitializeCalnoVioBusinessObjects, so it works through the same data access
                    // instance as the search window.
                    frm = new FormEditPurchaseOrder(this.Icon, AppObject, (BaseDataAccess)m_oBaseDataAccess);

                    // The field is set before Initialize so that the error path below can clear it
                    // whether setup throws or cancels.
                    m_frmPurchaseOrder = frm;
                    // Pass the CommonLibrary PO object to the initialize method...
                    frm.Initialize(purchaseOrderInfo.PurchaseOrderID, purchaseOrderInfo.IsStock, purchaseOrderInfo.IsInternalRequisition, purchaseOrderInfo.Vendor, purchaseOrderInfo.Location, purchaseOrderInfo.PurchasedPartsGroupsToAdd, purchaseOrderInfo.InventoryItems);

                    // A Cancel DialogResult after Initialize counts as a failed setup. The window
                    // is disposed and null is returned, and no message is shown from here.
                    if (frm.DialogResult != DialogResult.Cancel)
                    {
                        frm.FormClosed += this.PurchaseOrder_FormClosed;

                        // With DisplayForm false the window stays hidden, but it is still stored
                        // in m_frmPurchaseOrder and hooked for close, so a later Close cleans it
                        // up normally.
                        if (purchaseOrderInfo.DisplayForm)
                        {
                            frm.Focus();
                            frm.Show(this);
                        }
                    }
                    else
                    {
                        formInitializationError = true;
                    }
                }
                catch (Exception ex)
                {
                    formInitializationError = true;
                    ZALDETIABox.Show(CenterpointResources.Strings.AnErrorOccurredWhenOpeningThePurchaseOrder + " " + ex.Message, CenterpointResources.Strings.PurchaseOrder);
                }

                // Both a thrown exception and a cancel during Initialize lead here. The field is
                // cleared and the form disposed, so the caller gets null.
                if (formInitializationError)
                {
                    m_frmPurchaseOrder = null;
                    if (frm != null)
                    {
                        frm.Dispose();
                        frm = null;
                    }
                }
            }
            else
            {
                if (frm.WindowState == FormWindowState.Minimized)
                {
                    // Unlike the other two windows, this one always returns to the normal state;
                    // WasMaximized is not consulted.
                    frm.WindowState = FormWindowState.Normal;
                }
                frm.Activate();
            }
            return frm;
        }
        #endregion Purchase Order Master Points

        #endregion

        /// <summary>
        /// SaveQuote() which governs the Save Menu and Toolbar.
        /// </summary>
        private void SaveQuote()
        {
            // The timing covers the whole save, including any prompts Current_SaveQuote shows, and
            // is recorded as a QuoteSaveProcessing operation.
            DateTime dStart = DateTime.Now;
            // This fixed set of boolean options with FromClientToolBar is the menu and toolbar
            // save. SendQuote calls Current_SaveQuote with a different set and FromSend.
            Current_SaveQuote(((QuoteControl)m_oQuoteControl).CurrentQuote, true, true, true, true, true, false, true, false, false, false, false, QuoteSaveContext.FromClientToolBar, false);
            AppObject.InsertPerformanceRecordTimed(dStart, DateTime.Now, ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.QuoteSaveProcessing, true, ConfiguratorTypes.Invalid, false);

        }

        // Callback when the purchase order form is closed
        private void PurchaseOrder_FormClosed(object sender, System.Windows.Forms.FormClosedEventArgs e)
        {
            // Every close of the edit window goes through ClosePurchaseOrderForm, so the field is
            // cleared however the window was closed.
            ClosePurchaseOrderForm();
        }

        #region CPQ FORM CONTROL MENU / TOOLBAR BUTTON / COMBOBOX SELECT

        #region Toolbar Item Click
        /// <summary>
        /// Handles the single event that is subscribed by all Toolbar buttons. Test on that item.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolBar1_ItemClicked(object sender, System.Windows.Forms.ToolStripItemClickedEventArgs e)
        {
            // The toolbar takes focus before pending edits are forced into the current quote.
            this.toolBar1.Focus();

            // Pending edits are pushed into the quote before any button action reads it.
            if (m_oQuoteControl.CurrentQuote != null)
                m_oQuoteControl.ForceEditsToApply(m_oQuoteControl.CurrentQuote.QuotationID);
            // If the duplicate master number check fails, the click is dropped. This return sits
            // before the try, so the finally block below does not run for it.
            if (m_oQuoteControl.CurrentQuote != null && !this.m_oQuoteControl.DuplicateMasterNumberValidation(m_oQuoteControl.CurrentQuote.QuotationID))
                return;
            // While the view edit text box is showing, the quote is marked as made dirty by the
            // toolbar. The finally block sets the flag back to false.
            if (m_oQuoteControl.QuoteViewEditTextBoxVisible)
                m_oQuoteControl.CurrentQuote.MadeDirtyByClickingMainToolbar = true;
            try
            {
                // The clicked item is compared with each toolbar field in turn, and only the first
                // match runs.
                if (e.ClickedItem.Equals(toolBarButtonNewQuote))
                {
                    Current_NewQuote(Guid.Empty, false);
                }
                else if (e.ClickedItem.Equals(toolStripButtonQuotes))
                {

                    // This is the same call as the New Quote button, but with true as the second
                    // argument.
                    Current_NewQuote(Guid.Empty, true);

                }

                else if (e.ClickedItem.Equals(toolBarButtonNewReturn))
                {
                    LoadReturn();
                }
                else if (e.ClickedItem.Equals(toolBarButtonCloseQuote))
                {
                    Current_CloseQuote();
                    projectControl1.UnSelectQuote();
                }
                else if (e.ClickedItem.Equals(toolBarButtonCreatePO))
                {
                    // Create PO starts a standard child quote that uses the configured default
                    // project and quote names.
                    Current_NewQuote(AppObject.AppConfig.DefaultProjectName, AppObject.AppConfig.DefaultQuoteName, true, ZALDETIA.CommonLibrary.Quotation.ChildQuoteTypes.StdQuote, Guid.Empty, true, Guid.Empty);
                }
                else if (e.ClickedItem.Equals(toolBarButtonFindQuote))
                {
                    // When ShowNewToolbarFindQuoteButton is off, the quick find is used; when it
                    // is on, the full find is used.
                    if (!AppObject.AppConfig.ShowNewToolbarFindQuoteButton)
                        QuickFindQuote();
                    else
                        FindQuote();
                }
	            else if (e.ClickedItem.Equals(toolBarButtonMessages))
		        {
                    Invoke_MessageManagementForm();
                }
                else if (e.ClickedItem.Equals(toolBarButtonSaveQuote))
                {
                    SaveQuote();
                }
                else if (e.ClickedItem.Equals(toolBarButtonSaveQuoteAs))
                {
                    SaveAsQuote();
                }
                else if (e.ClickedItem.Equals(toolBarButtonSendQuote))
                {
                    SendQuote(m_oQuoteControl.CurrentQuote);
                }
                else if (e.ClickedItem.Equals(toolBarButtonOpenQuote))
                {
                    OpenQuote(true);
                }
                else if (e.ClickedItem.Equals(toolBarButtonLeadTime))
                {

                    // lead time
                    Current_LTQuote(m_oQuoteControl.CurrentQuote);
                }
                else if (e.ClickedItem.Equals(toolBarButtonCertify))
                {
                    DoCertify(m_oQuoteControl.CurrentQuote);
                }
                else if (e.ClickedItem.Equals(toolBarButtonOrder))
                {
                    // Ordering offline is blocked only when AllowOffLineOrder is false. The return
                    // is inside the try, so the finally block still restores focus.
                    if (!AppObject.AppConfig.AllowOffLineOrder)
                    {
                        if (!(AppObject.RemoteDataAccess.HaveServerConnection(AppObject.AppConfig.SecureService)))
                        {
                            MessageBox.Show(this, CenterpointResources.Strings.YouAreUnableToOrderWhileWorkingOffline);
                            return;
                        }
                    }
                    // An empty ConfirmOrderMessageBox orders without asking. Otherwise the
                    // configured text is shown, and the order goes ahead only on Yes.
                    if ((AppObject.AppConfig.ConfirmOrderMessageBox.Length == 0) ||
                        ((AppObject.AppConfig.ConfirmOrderMessageBox.Length > 0) &&
                        (MessageBox.Show(AppObject.AppConfig.ConfirmOrderMessageBox, CenterpointResources.Strings.Validation, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)))
                    {

                        // The order call is timed as an Order operation. An operation total for
                        // Order is then recorded as well.
                        DateTime dStart = DateTime.Now;
                        Current_OrderQuote(m_oQuoteControl.CurrentQuote, false);
                        AppObject.InsertPerformanceRecordTimed(dStart, DateTime.Now, ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.Order, true, ConfiguratorTypes.Invalid, false);

                        AppObject.InsertPerformanceRecordOperationTotals(ZALDETIA.CommonLibrary.PerformanceData.OperationType.Order, true, ConfiguratorTypes.Invalid, null, false, string.Empty);
                    }
                }
                else if (e.ClickedItem.Equals(toolBarButtonEngineering))
                {
                    Current_EngineerQuote(m_oQuoteControl.CurrentQuote);
                }
                else if (e.ClickedItem.Equals(toolBarButtonStartWorkflow))
                {
                    Current_StartWorkflow(m_oQuoteControl.CurrentQuote);
                }
                else if (e.ClickedItem.Equals(toolBarButtonReports))
                {
                    ExternalReports();
                }
                else if (e.ClickedItem.Equals(toolBarButtonExternalApp1))
                {
                    LaunchExternalApp1();
                }
                else if (e.ClickedItem.Equals(toolBarButtonExternalApp2))
                {
                    LaunchExternalApp2();
                }
                else if (e.ClickedItem.Equals(toolBarButtonExternalApp3))
                {
                    LaunchExternalApp3();
                }
                else if (e.ClickedItem.Equals(toolBarButtonServiceOrder))
                {
                    Current_CreateServiceOrder();
                }
                else if (e.ClickedItem.Equals(toolBarButtonReleaseScreens))
                {
                    ReleaseScreens();
                }
                else if (e.ClickedItem.Equals(toolBarButtonOrderIntegration))
                {
                    // Export Order to external Application
                    if (m_bOrderIntegrationExport)
                    {
                        // When order integration export is on, it takes precedence; the BaseCamp
                        // integration runs only when export is off and
                        // BaseCampOnDemandIntegrationVisible is true.
                        this.RunOrderIntegration(GetCurrentOpenQuote(), OrderIntegrationDisplay.Save);
                    }
                    else if (this.BaseCampOnDemandIntegrationVisible)
                    {
                        this.RunBaseCampOrderIntegration(GetCurrentOpenQuote());
                    }
                }
                else if (e.ClickedItem.Equals(toolBarButtonContractBook))
                {

                    // One button serves two actions. If its text matches ContractingButtonName it
                    // contracts the quote, and otherwise it books it.
                    if (toolBarButtonContractBook.Text == AppObject.AppConfig.ContractingButtonName)
                    {
                        Current_ContractQuote(m_oQuoteControl.CurrentQuote);
                    }
                    else
                    {
                        Current_BookQuote(m_oQuoteControl.CurrentQuote);
                    }
                }
                else if (e.ClickedItem.Equals(this.toolStripButtonCreateQuoteFromTemplate))
                {
                    // Gridview
                    this.CreateQuoteFromTemplate(m_oQuoteControl.CurrentQuote.QuotationID);
                }
                else if (e.ClickedItem.Equals(this.toolbarButtonCreateQuoteFromOpportunity))
                {
                    // Gridview
                    string strGridViewProject = AppObject.AppConfig.DefaultProjectName;
                    // With no open quote, the project name falls back to the configured default
                    // project.
                    if (m_oQuoteControl.CurrentQuote != null)
                    {
                        strGridViewProject = m_oQuoteControl.CurrentQuote.ProjectName;
                    }
                    this.Current_CreateQuoteFromOpportunity(strGridViewProject, true);
                }
                else if (e.ClickedItem.Equals(toolBarButtonLogOff))
                {
                    Current_LogOff(string.Empty, null, null, false);
                }
                else if (e.ClickedItem.Equals(this.tsmiDashboardOpen))
                {
                    DashboardLaunch();
                }
                else if (e.ClickedItem.Equals(this.tsmiDashboardLaunchBrowser))
                {
                    // The dashboard address is RemoteServer1, a slash, DashboardVirtualPath, then
                    // /default.aspx with the user name added as the user query value.
                    // Process.Start then opens it.
                    Process.Start(AppObject.AppConfig.RemoteServer1 + "/" + AppObject.AppConfig.DashboardVirtualPath + "/default.aspx?user=" + AppObject.User.UserName);
                }
                else if (e.ClickedItem.Equals(toolBarButtonCredit))
                {
                    LoadCredit();
                }
                else if (e.ClickedItem.Equals(toolBarButtonContractAdjustment))
                {
                    //contract adjustment
                    CreateNewContractAdjustment();
                }
                else if (e.ClickedItem.Equals(toolBarButtonRemake))
                {
                    //a remake is actually a regular quote, that has a parent.  The remake just happens to not be in the same project as it's parent.
                    Current_NewQuote(AppObject.AppConfig.DefaultProjectName, AppObject.AppConfig.DefaultQuoteName, false, ZALDETIA.CommonLibrary.Quotation.ChildQuoteTypes.Remake, Guid.Empty, true, Guid.Empty);
                }
                else if (e.ClickedItem.Equals(toolBarButtonCreateTemplate))
                {
                    // The template button also has two roles. Text equal to AddOptionButton adds a
                    // template option, and any other text creates a new quote template.
                    if (toolBarButtonCreateTemplate.Text == CenterpointResources.Strings.AddOptionButton)
                    {
                        CreateNewTemplateOption();
                    }
                    else
                    {
                        CreateNewQuoteTemplate();
                    }

                }
                else if (e.ClickedItem.Equals(toolBarButtonResourceScheduling))
                {
                    // Open a new window for Resource Scheduling
                    DisplayResourceSchedulingForm();
                }
                else if (e.ClickedItem.Equals(toolBarButtonPurchaseOrders))
                {
                    // Open a new window for Purchase orders
                    DisplayPurchaseOrderSearchForm();
                }
                else if (e.ClickedItem.Equals(toolStripButtonHelp))
                {
                    ZALDETIA.CommonLibrary.TrainingHelper.DisplayTrainingModule("CP");
                }
                else if (e.ClickedItem.Equals(toolBarButtonReject))
                {
                    // The reject parameters carry the current quote. RejectLines can put a message
                    // into them for the user.
                    WeltaRia.ProgrammingPoints.RejectQuoteParams rejectQuoteParams = new WeltaRia.ProgrammingPoints.RejectQuoteParams(this.AppObject, m_oQuoteControl.CurrentQuote);
                    // When no programming points object is loaded, this goes to the error branch.
                    // With an empty message, nothing is shown and nothing is saved.
                    if (m_oProgrammingPoints != null && m_oProgrammingPoints.RejectLines(rejectQuoteParams))
                    {
                        if (!string.IsNullOrEmpty(rejectQuoteParams.Message))
                        {
                            ZALDETIA.CommonLibrary.ZALDETIABox.Show(rejectQuoteParams.Message, "Reject Lines");
                        }
                        // Lines are saved only after RejectLines reports success, and that success
                        // message is shown as a plain box before the save.
                        SaveQuote();
                    }
                    else
                    {
                        if (!string.IsNullOrEmpty(rejectQuoteParams.Message))
                        {
                            MessageBox.Show(rejectQuoteParams.Message, "Reject Lines", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }

                    // Toolbar buttons are refreshed after a reject whether it succeeded or failed.
                    Current_UpdateToolbarButtons(m_oQuoteControl.CurrentQuote);
                }
                else if (e.ClickedItem.Equals(toolBarButtonExitSupport))
                {
                    // Unlike the plain Log Off button, which passes an empty name and nulls, this
                    // passes the stored support user name, salt and hashed password to
                    // Current_LogOff.
                    Current_LogOff(AppObject.User.SupportUserName, AppObject.User.SupportUserSalt, AppObject.User.SupportUserHashedPassword, false);
                }
                else if (e.ClickedItem.Equals(this.toolBarButtonTouchQuote))
                {
                    // The Touch Quote menu click handler is reused here, with null sender and
                    // args.
                    this.menuItemTouchQuote_Click(null, null);
                }
                else if (e.ClickedItem.Equals(this.toolBarButtonSaveToSKU))
                {
                    SaveQuoteToSKU(m_oQuoteControl.CurrentQuote);
                }
            }
            finally
            {
                // This runs after every action in the try, including early returns from it. It
                // re-enables New Quote and unhooks Form1_SizeChanged.
                this.toolBarButtonNewQuote.Enabled = true;
                this.SizeChanged -= Form1_SizeChanged;
                // Help is the one action that leaves the main form where it is, without bringing
                // it to the front or focusing it.
                if (!e.ClickedItem.Equals(toolStripButtonHelp))
                {
                    this.BringToFront();
                    this.Focus();
                }
                this.Update();
                // This resets the flag set before the try, so later edits are not put down to the
                // toolbar.
                if (m_oQuoteControl.CurrentQuote != null)
                    m_oQuoteControl.CurrentQuote.MadeDirtyByClickingMainToolbar = false;
            }
        }
        #endregion Toolbar Item Click
        #region SaveAsQuote
        /// <summary>
        /// The event arguments are not used; the custom UI request runs the same Save As as the
        /// toolbar.
        /// </summary>
        private void SaveAsQuoteFromCustomUI(CustomUI.SaveAsQuoteFromCustomRegionEventArgs args)
        {
            SaveAsQuote();
        }

        /// <summary>
        /// An empty first extra field makes Save As fall back to a plain save. Otherwise the quote
        /// is copied through OnCopyQuote and the original is closed.
        /// </summary>
        private void SaveAsQuote()
        {
            if (string.IsNullOrEmpty(m_oQuoteControl.CurrentQuote.ExtraFields[0].ToString()))
            {
                SaveQuote();
                return;
            }

            bool bConsistent = true;
            ZALDETIA.CommonLibrary.Quotation.CurrentQuote oCQ = m_oCQ[m_oQuoteControl.CurrentQuote.QuotationID];
            // Consistency is checked only for users holding ConsistencyCheckSave, and only when
            // the quote is dirty or was opened dirty; in every other case it counts as consistent.
            if (AppObject.User.ValidateSecurity("ConsistencyCheckSave"))
            {
                if (oCQ.eIsDirty != ZALDETIA.CommonLibrary.Quotation.DirtyStatus.None || oCQ.QuoteOpenAsDirty)
                {
                    bConsistent = CheckConsistency(m_oQuoteControl.CurrentQuote, false);
                }
            }
            if (bConsistent)
            {
                // set the 'save as' quote's new name
                WeltaRia.ProgrammingPoints.BeforeSaveAsInfo saveAsQuoteParams = new WeltaRia.ProgrammingPoints.BeforeSaveAsInfo(m_oQuoteControl.CurrentQuote, this.AppObject);
                // The BeforeSaveAs programming point can veto the copy. When it returns false,
                // nothing is copied and the original stays open.
                if (m_oProgrammingPoints.BeforeSaveAs(saveAsQuoteParams))
                {
                    // The original ID is captured before the copy, so the quote closed afterwards
                    // is the original rather than the copy.
                    Guid oldQuoteID = m_oQuoteControl.CurrentQuote.QuotationID;

                    // Executing CopyQuote() method
                    OnCopyQuote(oldQuoteID, null, true,
                        m_oQuoteControl.CurrentQuote.KeepOverriddenQuoteName
                            ? m_oQuoteControl.CurrentQuote.QuotationName
                            : string.Empty,
                        null);

                    ZALDETIA.CommonLibrary.Quotation.CurrentQuote oCurrQuote = m_oCQ[oldQuoteID];
                    bool moveNextTab = false;

                    // The close uses the original's open-quote entry, looked up by oldQuoteID from
                    // m_oCQ.
                    Current_CloseQuote(true, false, oCurrQuote.oCurrentOpenQuote, ref moveNextTab, true);
                }
                else
                {
                    // This flag was being set preemtively. This would cause problems when the next save as attempt
                    // was made. We return program flow to the user and we need this flag set to false. It will
                    // be set back to true on a successful copy attempt.
                    m_oQuoteControl.CurrentQuote.KeepExtraFieldsOnCopy = false;
                }
            }
        }
        #endregion SaveAsQuote
        #region Send Quote
        /// <summary>
        /// Sends the quote.
        /// </summary>
        /// <param name="currentQuote">The current quote.</param>
        /// <returns></returns>
        private bool SendQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation currentQuote)
        {
            // The passed quote becomes the control's current quote before any check, so it stays
            // current even if the send stops early.
            m_oQuoteControl.CurrentQuote = currentQuote;
            bool boolSendAgain = false;
            // A quote disabled by catalog updates stops the send straight away and returns false.
            if (CheckDisabledDueToCatalogUpdates(currentQuote))
                return false;
            bool bConsistent = true;
            ZALDETIA.CommonLibrary.Quotation.CurrentQuote oCQ = m_oCQ[currentQuote.QuotationID];
            // The dirty status is captured in the parameters when they are built, and the
            // consistency check below reads that captured value.
            WeltaRia.ProgrammingPoints.BeforeSendQuoteInfo beforeSendQuoteParams = new WeltaRia.ProgrammingPoints.BeforeSendQuoteInfo(currentQuote, this.AppObject, oCQ.eIsDirty);

            if (AppObject.User.ValidateSecurity("ConsistencyCheckSave") && beforeSendQuoteParams != null)
            {
                if (beforeSendQuoteParams.QuoteDirtyStatus != ZALDETIA.CommonLibrary.Quotation.DirtyStatus.None || oCQ.QuoteOpenAsDirty)
                {
                    bConsistent = CheckConsistency(currentQuote, false);
                }
            }

            if (bConsistent)
            {
                // The result of BeforeSendQuote is what SendQuote returns. An inconsistent quote
                // skips this call and returns false.
                boolSendAgain = m_oProgrammingPoints.BeforeSendQuote(beforeSendQuoteParams);

                // we need to do another refresh here in case of a 5070 response in the rtnforagent type programming points.
                m_oQuoteControl.CurrentQuote = currentQuote;
                if (beforeSendQuoteParams.RefreshQuote)
                {
                    m_oQuoteControl.RefreshLines(currentQuote);
                }

                // This flag decides whether every master and line image is removed after the image
                // handling below.
                bool DoSaveCachedImage = false;
                // take out the static image bitmaps and save the memory
                if (AppObject.AppConfig.SaveLineItemImage)
                {
                    // Images are re-rendered only for open quotes (None). For any other status
                    // they are removed.
                    if (currentQuote.Status == ZALDETIA.CommonLibrary.Quotation.QuoteStatus.None)
                    {
                        // ImagePPI stays 0 when the user has no application preferences.
                        int iImagePPI = 0;
                        if (AppObject.User.ApplicationPreferences != null)
                        {
                            iImagePPI = AppObject.User.ApplicationPreferences.ImagePPI;
                        }
                        int iSaveImageHgt = AppObject.AppConfig.SaveLineItemImageResolutionHeight;
                        int iSaveImageWidth = AppObject.AppConfig.SaveLineItemImageResolutionWidth;
                        int iScreenHgt = AppObject.AppConfig.ResolutionHeight;
                        int iScreenWidth = AppObject.AppConfig.ResolutionWidth;
                        float flScalingFactor = AppObject.AppConfig.ReportImageScalingFactor;
                        bool bUseWireFrame = AppObject.AppConfig.UseWireFrameForCartLineImages;
                        // Form_UpdateTheWorld runs before any images are drawn.
                        this.Form_UpdateTheWorld(currentQuote);
                        foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM in (ArrayList)currentQuote.LineItemMasters)
                        {
                            if (oLIM.SerializedDrawingPrimesNative != null)
                            {
                                // The final argument is true for line item masters and false for
                                // the line items below.
                                Bitmap tempImage = ZALDETIA.CommonLibrary.UI.ImageHelpers.DrawImage(oLIM.SerializedDrawingPrimes, iImagePPI, iSaveImageHgt, iSaveImageWidth, true, flScalingFactor, iScreenHgt, iScreenWidth, bUseWireFrame, true);
                                oLIM.SetImage(tempImage);
                            }
                            foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem oLI in oLIM.LineItems)
                            {
                                if (oLI.SerializedDrawingPrimesNative != null)
                                {
                                    Bitmap tempImage = ZALDETIA.CommonLibrary.UI.ImageHelpers.DrawImage(oLI.SerializedDrawingPrimes, iImagePPI, iSaveImageHgt, iSaveImageWidth, true, flScalingFactor, iScreenHgt, iScreenWidth, bUseWireFrame, false);
                                    oLI.SetImage(tempImage);
                                }
                            }
                        }
                    }
                    else
                    {
                        DoSaveCachedImage = true;
                    }
                    // In the PrimDraw line item view, images are still pruned, even ones just
                    // rendered above.
                    if (DorroTo.LineItemControl.WPFLineItemContainer.LineItemViewOption.LineItemControlView == ZALDETIA.CommonLibrary.LineItemControlViews.PrimDraw)
                    {
                        DoSaveCachedImage = true;
                    }
                }
                else
                {
                    // When SaveLineItemImage is off, no images are rendered and all of them are
                    // pruned.
                    DoSaveCachedImage = true;
                }
                // Prune out the bitmpas happened here...
                if (DoSaveCachedImage)
                {
                    // Pruning sets Image to null on every master and every line item under it.
                    foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM in (ArrayList)currentQuote.LineItemMasters)
                    {
                        if (oLIM.Image != null) { oLIM.Image = null; }
                        foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem oLI in oLIM.LineItems)
                        {
                            if (oLI.Image != null) { oLI.Image = null; }
                        }
                    }
                }

                // The quote is saved in the send only when the BeforeSendQuote hook has set
                // SaveQuote, and that save uses the FromSend context.
                if (object.ReferenceEquals(beforeSendQuoteParams, null) == false && beforeSendQuoteParams.SaveQuote)
                {
                    // Save the quote in the Send Operation.
                    Current_SaveQuote(currentQuote, true, true, true, false, false, false, false, false, false, true, true, QuoteSaveContext.FromSend, false);
                }
            }
            return boolSendAgain;
        }
        /// <summary>
        /// This handler turns a minimize straight back into the normal window state. The toolbar
        /// handler's finally block unhooks it.
        /// </summary>
        private void Form1_SizeChanged(object sender, EventArgs e)
        {
            // Only the minimized state is changed; a maximized or normal window is left alone.
            if (this.WindowState == System.Windows.Forms.FormWindowState.Minimized)
            {
                WindowState = System.Windows.Forms.FormWindowState.Normal;
            }
        }
        #endregion Send Quote

        #endregion CPQ FORM CONTROL MENU / TOOLBAR BUTTON / COMBOBOX SELECT
    }
}
