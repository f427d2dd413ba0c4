/*
 * Drives the main form's quote-finding, startup and quote-import behaviour. Toolbar and menu
 * buttons are shown, hidden, enabled or disabled by button type, and quotes are found or opened
 * through dialogs, programming-point hooks and local, cache and remote lookups. The Activated and
 * Shown handlers share one-time state: the pending background-thread flags, the mbActivated flag
 * and the launch info are each cleared after use, so their work runs once. Activated restores the
 * saved window and splitter layout. Shown then acts on the launch request and shows the message of
 * the day and the quote errors. Every import entry point here ends in the multi-argument
 * ImportQuote call, with importMode and importAsInherited passed by ref.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.UserManagement;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using WeltaRia.ProgrammingPoints;
using WeltaRia.SpecialOrder;
using WeltaRia.ThreadManager;
using WeltaRia.WebCommon;
using WeltaRia.CenterpointResources;
using ApplicationPreferences = ZALDETIA.ApplicationPrefs.ApplicationPrefs;
using QuoteInfo = ZALDETIA.IDataAccess.QuoteInfo;

namespace WeltaRia.ClientApplication
{
    /// <summary>
    /// Client Side portion of the application.  This holds a lot of the the references
    /// to controls and sets them up with events.
    /// 
    /// </summary>
    public partial class Form1 : System.Windows.Forms.Form
    {
        #region Private Methods

        //-----------------------------------------------------------------------------
        //
        //-----------------------------------------------------------------------------
        private void HideToolBarButtons(Dictionary<ToolBarButtonTypesForPP, bool> oButtonsVisibility)
        {
            // A null or empty dictionary changes nothing, and buttons missing from it keep their
            // current visibility; keys that match no case below are ignored.
            if (oButtonsVisibility != null && oButtonsVisibility.Count > 0)
            {
                // Each key names a button and its value is the visibility to apply, so one call
                // can show some buttons and hide others.
                foreach (ToolBarButtonTypesForPP eButton in oButtonsVisibility.Keys)
                {
                    bool fVisibility = oButtonsVisibility[eButton];
                    switch (eButton)
                    {
                        // ContractBook and WiraButton both drive the same toolbar button, so if
                        // both keys are present, whichever the dictionary yields last decides its
                        // visibility.
                        case ToolBarButtonTypesForPP.ContractBook:
                        case ToolBarButtonTypesForPP.WiraButton:
                            toolBarButtonContractBook.Visible = fVisibility;
                            break;
                        case ToolBarButtonTypesForPP.Certify:
                            toolBarButtonCertify.Visible = fVisibility;
                            break;
                        case ToolBarButtonTypesForPP.CloseQuote:
                            toolBarButtonCloseQuote.Visible = fVisibility;
                            break;
                        case ToolBarButtonTypesForPP.Engineering:
                            toolBarButtonEngineering.Visible = fVisibility;
                            break;
                        case ToolBarButtonTypesForPP.LeadTime:
                            toolBarButtonLeadTime.Visible = fVisibility;
                            break;
                        case ToolBarButtonTypesForPP.Order:
                            toolBarButtonOrder.Visible = fVisibility;
                            break;
                        // Print keeps three controls in step: the dropdown print button, the plain
                        // print button and the print-report menu entry.
                        case ToolBarButtonTypesForPP.Print:
                            toolBarButtonPrint.Visible = fVisibility;
                            toolBarButtonPrintNoDropdown.Visible = fVisibility;
                            mnuPrintReport.Visible = fVisibility;
                            break;
                        case ToolBarButtonTypesForPP.SaveQuote:
                            toolBarButtonSaveQuote.Visible = fVisibility;
                            break;
                        case ToolBarButtonTypesForPP.SaveQuoteAs:
                            toolBarButtonSaveQuoteAs.Visible = fVisibility;
                            break;
                        case ToolBarButtonTypesForPP.SendQuote:
                            toolBarButtonSendQuote.Visible = fVisibility;
                            break;
                        case ToolBarButtonTypesForPP.CopyQuote:
                            toolBarButtonCopyQuote.Visible = fVisibility;
                            break;
                        case ToolBarButtonTypesForPP.NewQuote:
                            toolBarButtonNewQuote.Visible = fVisibility;
                            // The menu items are checked for null before use here and in the
                            // FindQuote case, while the toolbar buttons are used without a check.
                            if (menuItemFileNewQuote != null)
                            {
                                menuItemFileNewQuote.Visible = fVisibility;
                            }
                            break;
                        case ToolBarButtonTypesForPP.OpenQuote:
                            toolBarButtonOpenQuote.Visible = fVisibility;
                            break;
                        case ToolBarButtonTypesForPP.FindQuote:
                            // Find visibility covers the toolbar button and both find menus, so
                            // quick find and full find disappear together.
                            toolBarButtonFindQuote.Visible = fVisibility;
                            if (mnuQuickFind != null)
                            {
                                mnuQuickFind.Visible = fVisibility;
                            }
                            if (mnuFindQuote != null)
                            {
                                mnuFindQuote.Visible = fVisibility;
                            }
                            break;
                        case ToolBarButtonTypesForPP.CreateAlternate:
                            toolBarButtonCreateAlternate.Visible = fVisibility;
                            break;
                    }
                }
            }
        }

        //-----------------------------------------------------------------------------
        //
        //-----------------------------------------------------------------------------
        private void EnableDisableToolBarButtons(List<ToolBarButtonTypesForPP> toolBarButtons, bool enable)
        {
            // Uses the same button mapping as HideToolBarButtons, but applies one Enabled value to
            // every listed button. The list must not be null, because foreach on null throws, and
            // a duplicate entry only sets the same value twice.
            foreach (ToolBarButtonTypesForPP eButton in toolBarButtons)
            {
                switch (eButton)
                {
                    case ToolBarButtonTypesForPP.ContractBook:
                    case ToolBarButtonTypesForPP.WiraButton:
                        toolBarButtonContractBook.Enabled = enable;
                        break;
                    case ToolBarButtonTypesForPP.Certify:
                        toolBarButtonCertify.Enabled = enable;
                        break;
                    case ToolBarButtonTypesForPP.CloseQuote:
                        toolBarButtonCloseQuote.Enabled = enable;
                        break;
                    case ToolBarButtonTypesForPP.Engineering:
                        toolBarButtonEngineering.Enabled = enable;
                        break;
                    case ToolBarButtonTypesForPP.LeadTime:
                        toolBarButtonLeadTime.Enabled = enable;
                        break;
                    case ToolBarButtonTypesForPP.Order:
                        toolBarButtonOrder.Enabled = enable;
                        break;
                    case ToolBarButtonTypesForPP.Print:
                        // Unlike the visibility path, printing is switched through EnablePrinting
                        // rather than by setting the print controls directly here.
                        EnablePrinting(enable);
                        break;
                    case ToolBarButtonTypesForPP.SaveQuote:
                        toolBarButtonSaveQuote.Enabled = enable;
                        break;
                    case ToolBarButtonTypesForPP.SaveQuoteAs:
                        toolBarButtonSaveQuoteAs.Enabled = enable;
                        break;
                    case ToolBarButtonTypesForPP.SendQuote:
                        toolBarButtonSendQuote.Enabled = enable;
                        break;
                    case ToolBarButtonTypesForPP.CopyQuote:
                        toolBarButtonCopyQuote.Enabled = enable;
                        break;
                    case ToolBarButtonTypesForPP.NewQuote:
                        toolBarButtonNewQuote.Enabled = enable;
                        if (menuItemFileNewQuote != null)
                        {
                            menuItemFileNewQuote.Enabled = enable;
                        }
                        break;
                    case ToolBarButtonTypesForPP.OpenQuote:
                        toolBarButtonOpenQuote.Enabled = enable;
                        break;
                    case ToolBarButtonTypesForPP.FindQuote:
                        toolBarButtonFindQuote.Enabled = enable;
                        if (mnuQuickFind != null)
                        {
                            mnuQuickFind.Enabled = enable;
                        }
                        if (mnuFindQuote != null)
                        {
                            mnuFindQuote.Enabled = enable;
                        }
                        break;
                    case ToolBarButtonTypesForPP.CreateAlternate:
                        toolBarButtonCreateAlternate.Enabled = enable;
                        break;
                }
            }
        }

        //-----------------------------------------------------------------------------
        //
        //-----------------------------------------------------------------------------
        private void FindQuote()
        {
            // FindQuote is gated on ApplicationDisabled, whereas QuickFindQuote below is gated on
            // NewApplicationVersion.
            if (AppObject.ApplicationDisabled)
            {
                OptionDisabled();
                return;
            }

            // The programming point can veto the search by returning false, in which case the
            // project control is never asked to search.
            if (!m_oProgrammingPoints.BeforeQuoteSearch(AppObject))
            {
                return;
            }

            projectControl1.FindQuote();
        }

        //-----------------------------------------------------------------------------
        //
        //-----------------------------------------------------------------------------
        private void OpenQuote(bool QuoteOpenAsDirty)
        {
            // The programming point fills the search info it is given. A QuoteId left at
            // Guid.Empty means nothing was chosen, so nothing is opened.
            AlternateQuoteSearchInfo oOpenQuoteInfo = new AlternateQuoteSearchInfo(AppObject);
            m_oProgrammingPoints.AlternateQuoteSearch(oOpenQuoteInfo);

            if (oOpenQuoteInfo.QuoteId == Guid.Empty)
            {
                return;
            }

            // Opens on the user's default start tab and passes the customer quote status from the
            // search info along with the caller's dirty flag.
            Current_OpenQuote(oOpenQuoteInfo.QuoteId, true, AppObject.User.ApplicationPreferences.DefaultStartTab, true, true, false, false, false,
                oOpenQuoteInfo.CustomerQuoteStatus, QuoteOpenAsDirty);
        }

        //-----------------------------------------------------------------------------
        //
        //-----------------------------------------------------------------------------
        private void QuickFindQuote()
        {
            if (AppObject.NewApplicationVersion)
            {
                OptionDisabled();
                return;
            }

            if (!m_oProgrammingPoints.BeforeQuoteSearch(AppObject))
            {
                return;
            }

            // The using block disposes the dialog on exit, and all the work below reads the
            // results the closed dialog left in its properties.
            using (FormQuickFind oQuickFindForm = new FormQuickFind(this.Icon, AppObject))
            {
                if (oQuickFindForm.ShowDialog(this) == DialogResult.OK)
                {
                    clsQuotation oQuote;
                    oQuote = oQuickFindForm.Quote;
                    // A quote returned by the dialog that it marks as needing a save is saved
                    // locally, and its local dirty bit is set to CreateNew.
                    if (oQuickFindForm.NeedToSaveQuote && oQuote != null)
                    {
                        SimpleQuoteOperations oSQO = new SimpleQuoteOperations(AppObject);
                        oSQO.SaveQuote(oQuote, false, false);

                        AppObject.LocalDataAccess.UpdateQuoteDirtyBit(oQuote.QuotationID, LocalQuoteDirtyBit.CreateNew);
                    }

                    // FogBugz 46759
                    // When we are a manufacturer, we are not going to automatically do the import related process
                    // because, if we have some related quote who had been downloaded in quote cache, we"ll do another
                    // server hit for each related quote, which will slow down the overall process.

                    ChildQuoteTypes oChildType;
                    // Non-manufacturers may import the chosen quote in ASK mode and then select it
                    // and refresh the tree. Manufacturers skip the import and instead add the
                    // quote to the recent list, update it and select it.
                    if (!fIsManufacturer)
                    {
                        if (oQuickFindForm.NeedToImportQuote)
                        {
                            // importMode and importAsInherited are passed by ref, but any values
                            // written back are not read again here.
                            int importMode = Convert.ToInt32(RelatedQuotesImportingMode.ASK);
                            bool importAsInherited = false;
                            ImportQuote(oQuickFindForm.QuoteID, RelatedQuotesImportingMode.ASK, true, false, false, true, ref importMode, ref importAsInherited, false, true, false);
                        }

                        projectControl1.SelectQuote(oQuickFindForm.QuoteID, false);
                        projectControl1.UpdateMe();
                    }
                    else
                    {
                        ArrayList quotesToHighlight = new ArrayList();
                        // The ID used is the returned quote object's ID when there is one,
                        // otherwise the dialog's QuoteID; the same choice is repeated on the next
                        // lines.
                        quotesToHighlight.Add(oQuote != null ? oQuote.QuotationID : oQuickFindForm.QuoteID);
                        projectControl1.AddRecentQuotes(quotesToHighlight);

                        projectControl1.UpdateQuote(oQuote != null ? oQuote.QuotationID : oQuickFindForm.QuoteID);
                        projectControl1.SelectQuote(oQuote != null ? oQuote.QuotationID : oQuickFindForm.QuoteID, false);
                    }

                    // The child type comes from the in-memory quote when available. Otherwise it
                    // costs a GetQuoteLimitedInfo lookup by ID.
                    if (oQuote != null)
                    {
                        oChildType = oQuote.ChildType;
                    }
                    else
                    {
                        oChildType = AppObject.DataAccess.GetQuoteLimitedInfo(oQuickFindForm.QuoteID, false).ChildType;
                    }

                    // Credit and Return children go to their own handlers, using the parent and
                    // child pair that the project control reports as selected after the
                    // SelectQuote calls above.
                    if (oChildType == ChildQuoteTypes.Credit)
                    {
                        clsQuotation oSelectedParentQuote = null;
                        clsQuotation oSelectedChildQuote = null;

                        projectControl1.GetSelectedParentChildQuote(out oSelectedChildQuote, out oSelectedParentQuote);

                        OnProjectControlCreditClick(oSelectedChildQuote, oSelectedParentQuote);
                    }
                    else if (oChildType == ChildQuoteTypes.Return)
                    {
                        clsQuotation oSelectedParentQuote = null;
                        clsQuotation oSelectedChildQuote = null;
                        projectControl1.GetSelectedParentChildQuote(out oSelectedChildQuote, out oSelectedParentQuote);

                        OnProjectControlReturnClick(oSelectedChildQuote, oSelectedParentQuote);
                    }
                    else
                    {
                        // With no line item master found, the quote opens on the default start
                        // tab; with one, it opens on the LineItemMasters tab and the master is
                        // then selected.
                        QuoteTabs TabToOpen = (oQuickFindForm.LineItemMasterID == Guid.Empty) ? AppObject.User.ApplicationPreferences.DefaultStartTab :
                            QuoteTabs.LineItemMasters;

                        Current_OpenQuote(oQuickFindForm.QuoteID, true, TabToOpen, false, true, false, false, true, string.Empty, false);

                        // The master is selected only after Current_OpenQuote, so the quote is
                        // already open in the quote control when SelectLineItemMaster runs.
                        if (oQuickFindForm.LineItemMasterID != Guid.Empty)
                        {
                            m_oQuoteControl.SelectLineItemMaster(oQuickFindForm.LineItemMasterID, oQuote != null ? oQuote.QuotationID : oQuickFindForm.QuoteID);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Attempts to find a quote with a given design name in Local and
        /// Remote Quote Cache and if found, returns that quote's QuoteID;
        /// otherwise returns Guid.Empty
        /// </summary>
        /// <param name="designName"></param>
        /// <param name="ReadOnly"></param>
        /// <returns></returns>
        public Guid FindQuoteByDesignName(string designName, Boolean ReadOnly)
        {
            // new Guid() equals Guid.Empty, so each lookup below runs only while no earlier step
            // has found a quote.
            Guid quoteID = new Guid();

            // The local lookup by the quote's field-1 value runs only for non-manufacturer users.
            if (!AppObject.User.Manufacturer)
            {
                quoteID = AppObject.LocalDataAccess.GetQuoteIDFromQuotesField1Value(designName);
            }

            // The quote cache is searched only when the save-and-open-from-cache option is on.
            if (AppObject.LocalDataAccess.QuoteCacheOptions.SaveAndOpenQuoteFromCache && quoteID == Guid.Empty)
            {
                quoteID = AppObject.LocalDataAccess.QuoteCacheOptions.FindQuoteIDByDesignNameFromCache(designName);
            }

            if (quoteID == Guid.Empty)
            {
                // The remote search runs last and writes its result through the out parameter, so
                // the returned ID is whatever that call sets.
                AppObject.RemoteDataAccess.FindQuoteByDesignName(designName, ReadOnly, out quoteID);
            }

            return quoteID;
        }

        //-----------------------------------------------------------------------------
        //
        //-----------------------------------------------------------------------------
        private void Form1_Activated(object sender, EventArgs e)
        {
            // Background threads are queued only while flags are pending, and the flags are reset
            // to None right after queueing, so later activations do not queue them again. The
            // current culture and UI culture go into the state array so the worker can use them,
            // and the array order is what StartBackgroundThreadsInBackground receives.
            if (m_eCenterpointBackgroundThreadsOnActivation != CenterpointBackgroundThreads.None)
            {
                // This part of initiailization MUST occur after we open the on -thread Datbase connection
                // so we are doing this when we launch the form.
                var deferTimeInSec = m_oProgrammingPoints.GetStartBackgroundThreadDeferTime(!AppObject.User.Manufacturer);
                var threadInfo = new object[] { m_eCenterpointBackgroundThreadsOnActivation, AppObject, m_bHasThreadManager, deferTimeInSec, Thread.CurrentThread.CurrentCulture, Thread.CurrentThread.CurrentUICulture };
                ThreadPool.QueueUserWorkItem(StartBackgroundThreadsInBackground, threadInfo);
                m_eCenterpointBackgroundThreadsOnActivation = CenterpointBackgroundThreads.None;
            }


            // mbActivated limits the layout restore below to the first activation; later
            // activations skip it.
            if (mbActivated == false)
            {
                mbActivated = true;

                // In vendor mode the form is hidden unless a remote vendor function is running,
                // and no layout is restored.
                if (AppObject.VendorMode && !AppObject.RunningRemoteVendorFunction)
                {
                    HideMe();
                }
                else
                {
                    // Get the last coordinates from the user preferences, if required to
                    if (AppObject.User.ApplicationPreferences.FormMainCoordinates.Width > 0 && AppObject.User.ApplicationPreferences.FormMainCoordinates.Height > 0)
                    {
                        // A saved maximized state is not reapplied: the form instead comes up
                        // normal at DefaultFormSize, centred. Saved non-maximized bounds are
                        // restored only when RestoreCenterpointOnLaunch is set.
                        if (AppObject.User.ApplicationPreferences.FormMainWindowState == FormWindowState.Maximized)
                        {
                            Size = DefaultFormSize;
                            StartPosition = FormStartPosition.CenterScreen;
                            WindowState = FormWindowState.Normal;
                        }
                        else
                        {
                            if (AppObject.AppConfig.RestoreCenterpointOnLaunch)
                            {
                                WindowState = AppObject.User.ApplicationPreferences.FormMainWindowState;
                                DesktopBounds = new System.Drawing.Rectangle(AppObject.User.ApplicationPreferences.FormMainCoordinates.Left, AppObject.User.ApplicationPreferences.FormMainCoordinates.Top,
                                    AppObject.User.ApplicationPreferences.FormMainCoordinates.Width, AppObject.User.ApplicationPreferences.FormMainCoordinates.Height);
                            }
                        }
                    }

                    // The project splitter is restored only when the contact selection or the
                    // project tree is shown. A saved position above zero wins; otherwise a
                    // grid-based tree sizes the splitter to the grid's current width.
                    if (AppObject.AppConfig.ShowContactSelectionOnMainScreen || AppObject.User.ValidateSecurity("ShowContactSelectionEvenIfHiddenByConfig") || !AppObject.User.ValidateSecurity("HideProjectTree"))
                    {
                        if (AppObject.User.ApplicationPreferences.ProjectControlSplitterPosition > 0)
                        {
                            splitter1.SplitPosition = AppObject.User.ApplicationPreferences.ProjectControlSplitterPosition;
                        }
                        else
                        {
                            if (AppObject.AppConfig.UseGridBasedProjectTree || AppObject.User.ValidateSecurity("UseGridBasedProjectTree"))
                            {
                                splitter1.SplitPosition = projectControl1.GetCurrentProjectGridWidth();
                            }
                        }
                    }

                    if (scProjectAndContact != null)
                    {
                        // The saved contact splitter distance is applied only when it lies between
                        // Panel1MinSize and the display height minus Panel2MinSize. For example,
                        // with a height of 600 and Panel2MinSize of 100, a saved 550 is skipped
                        // and a saved 400 is applied.
                        if (scProjectAndContact.Panel2.Enabled && AppObject.User.ApplicationPreferences.ContactSplitterPosition > 0)
                        {
                            if (AppObject.User.ApplicationPreferences.ContactSplitterPosition >= scProjectAndContact.Panel1MinSize)
                            {
                                if (AppObject.User.ApplicationPreferences.ContactSplitterPosition <= scProjectAndContact.DisplayRectangle.Height
                                        - scProjectAndContact.Panel2MinSize)
                                {
                                    scProjectAndContact.SplitterDistance = AppObject.User.ApplicationPreferences.ContactSplitterPosition;
                                }
                            }
                        }
                    }



                    // Brings the window to the front and takes focus only after the layout has
                    // been restored.
                    this.BringToFront();
                    SetFocusToOurProcess();
                }
            }
        }

        //-----------------------------------------------------------------------------
        //
        //-----------------------------------------------------------------------------
        private void Form1_Shown(object sender, EventArgs e)
        {
            // A window state carried in the launch info is applied before the form is brought
            // forward.
            if (m_oLaunchCenterpointInfo != null)
            {
                if (m_oLaunchCenterpointInfo.LaunchWindowState.HasValue)
                {
                    this.WindowState = m_oLaunchCenterpointInfo.LaunchWindowState.Value;
                }
            }
            this.BringToFront();
            SetFocusToOurProcess();
            // The loading form is closed only once the main form has been brought forward and
            // focused.
            ApplicationLoading.CloseForm();

            if (!AppObject.VendorMode)
            {
                // This should bring the app to the top in Windows 10
                UIHelper.SetWindowPos(this.Handle, UIHelper.HWND.TopMost, 0, 0, 0, 0, UIHelper.SWP.NOMOVE | UIHelper.SWP.NOSIZE | UIHelper.SWP.SHOWWINDOW);
                // Going TopMost, then Top, then NoTopMost raises the window above the others and
                // then drops the always-on-top flag (the form's own TopMost, which also runs where
                // user32 doesn't), so it does not stay pinned over other applications and dialogs.
                UIHelper.SetWindowPos(this.Handle, UIHelper.HWND.Top, 0, 0, 0, 0, UIHelper.SWP.NOMOVE | UIHelper.SWP.NOSIZE | UIHelper.SWP.SHOWWINDOW);
                UIHelper.SetWindowPos(this.Handle, UIHelper.HWND.NoTopMost, 0, 0, 0, 0, UIHelper.SWP.NOMOVE | UIHelper.SWP.NOSIZE | UIHelper.SWP.SHOWWINDOW);
                TopMost = false;
            }

            // If the contact were launcher crated a quote, then we may need to launch
            // into this form quote.
            if (m_oLaunchCenterpointInfo != null)
            {
                // A launch quote is acted on only if it is already in m_oCQ. Otherwise the request
                // is dropped silently, and the launch info is still cleared below.
                if (m_oLaunchCenterpointInfo.LaunchQuoteID != Guid.Empty)
                {
                    if (m_oCQ.ContainsKey(m_oLaunchCenterpointInfo.LaunchQuoteID))
                    {
                        clsQuotation oQuote = m_oCQ[m_oLaunchCenterpointInfo.LaunchQuoteID].oCurrentOpenQuote;
                        m_oQuoteControl.DisplayQuote(m_oLaunchCenterpointInfo.LaunchQuoteID, m_oLaunchCenterpointInfo.LaunchTab);

                        // Opening the configurator takes precedence over editing a line, and a
                        // line edit is attempted only for a line number above zero.
                        if (m_oLaunchCenterpointInfo.OpenChooseConfiguratorDialog)
                        {
                            QuoteInputData oData = new QuoteInputData();
                            oData.LineEditRequest = LineEditRequestType.ProductConfigurator;

                            string strError = string.Empty;
                            m_oQuoteControl.PerformEditRequest(
                                oQuote.QuotationID, null, oData, ref strError, DateTime.Now);
                        }
                        else if (m_oLaunchCenterpointInfo.LaunchEditLineNumber > 0)
                        {
                            QuoteInputData oData = new QuoteInputData();
                            oData.LineEditRequest = LineEditRequestType.EditLine;

                            clsLineItemMaster oLineItemMater = null;

                            // Lines are matched on Number, and the first match is used.
                            foreach (clsLineItemMaster oLineItemMaster in oQuote.LineItemMasters)
                            {
                                if (oLineItemMaster.Number == m_oLaunchCenterpointInfo.LaunchEditLineNumber)
                                {
                                    oLineItemMater = oLineItemMaster;
                                    break;
                                }
                            }

                            // If no line has the requested number, the user gets a message naming
                            // the line and the quote, and no edit request is made.
                            if (oLineItemMater == null)
                            {
                                MessageBox.Show(string.Format("Line {0} was not found in quote {1}",
                                    m_oLaunchCenterpointInfo.LaunchEditLineNumber, oQuote.QuoteNumber));
                            }
                            else
                            {
                                string strError = string.Empty;
                                m_oQuoteControl.PerformEditRequest(
                                    oQuote.QuotationID, oLineItemMater, oData, ref strError, DateTime.Now);
                            }
                        }
                    }
                }

                // Clearing the launch info makes this launch handling run only once, even if Shown
                // fires again.
                m_oLaunchCenterpointInfo = null;
            }

            if (AppObject.AppConfig.RunInRetailMode)
            {
                // Records the whole login span, from m_dtRetailLoginStartTime up to the moment the
                // main form is shown.
                AppObject.InsertPerformanceRecordTimed(m_dtRetailLoginStartTime, DateTime.Now,
                    ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.CPEntireLogin, true, ConfiguratorTypes.ParadigmPlus, false);

                DateTime currentTime = DateTime.Now;
                // MinValue marks that no programming-point time was measured. Otherwise that time
                // is taken off the end point; for example, a start of 10:00:00, a current time of
                // 10:00:30 and 12 seconds of programming-point time give an end of 10:00:18.
                if (m_oProgrammingPointLoginTime != TimeSpan.MinValue) //because if it is greater than 0 it could be negative
                {
                    currentTime = currentTime.Subtract(m_oProgrammingPointLoginTime);
                }

                // Time between Login and Main Screen Display == Programming Point Login
                AppObject.InsertPerformanceRecordTimed(m_dtRetailLoginStartTime, currentTime,
                    ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.TimeBetweenLoginCompletionAndMainScreen, true, ConfiguratorTypes.ParadigmPlus, false);
            }



            // The message of the day and the quote-error dialog come only after the launch request
            // has been handled.
            ViewMessageOfTheDay();
            ViewQuoteErrors();

            //Get QuoteShells if the user is a retail user and has enabled UseShellQuote and has access to it in security
            if (!AppObject.User.Manufacturer && AppObject.NetworkIsAvailable && AppObject.AppConfig.ShowQuoteShellFolder)
            {
                UserDataMgt userItem = ClassLibrary.GetUserInfo(AppObject.AppConfig, AppObject.User);
                if (userItem != null && userItem.CustomField1 == "Y")
                {
                    if (AppObject.User.ValidateSecurity("DownloadQuoteShellsOnLogin"))
                    {
                        System.ComponentModel.BackgroundWorker bw = new System.ComponentModel.BackgroundWorker();
                        bw.DoWork += new DoWorkEventHandler(bw_DoWork);
                        bw.RunWorkerAsync();
                    }
                    else
                    {
                        projectControl1.UpdateQuoteShellFolderOnLogin();
                    }
                }
            }
        }

        public void ViewMessageOfTheDay()
        {
            // The message count comes from oDataAccess, while the acknowledged IDs come from the
            // local data store for the same user.
            if (AppObject.AppConfig.MessageOfTheDay)
            {
                int totalMsgCount = oDataAccess.MessageOfTheDayCount(AppObject.User.UserID);
                var acknowlegedMessages = AppObject.LocalDataAccess.GetAcknowledgedMOTDIDs(AppObject.User.UserID);

                var motdList = oDataAccess.GetAllMessageOfTheDay();

                // Take the ID's of those we are already acknowlging and remove them from the full count
                for (int i = (acknowlegedMessages.Count - 1); i >= 0; i--)
                {
                    Guid tempGuid = acknowlegedMessages[i];
                    if (motdList.Where(x => x.ID == tempGuid).Count() == 0)
                    {
                        acknowlegedMessages.RemoveAt(i);
                    }
                    else
                    {
                        // FirstOrDefault cannot return null here, because the Count check above
                        // has already found a match.
                        if (motdList.Where(x => x.ID == tempGuid).FirstOrDefault().Acknowledgeable == false)
                        {
                            acknowlegedMessages.RemoveAt(i);
                        }
                    }
                }


                // Messages are shown only when some remain unacknowledged. For example, with 5
                // messages and 3 acknowledged IDs of which one is stale, 5 - 2 = 3, so the display
                // runs.
                if (totalMsgCount > 0 && (totalMsgCount - acknowlegedMessages.Count) > 0)
                {
                    // Display runs on its own background thread, started with this thread's
                    // cultures, so it does not block the form and does not keep the process alive.
                    Thread oMessageOfTheDayThread = new Thread(() => MessageOfTheDay.MessageOfTheDay.Display(AppObject));
                    oMessageOfTheDayThread.Name = "ViewMessageOfTheDay";
                    oMessageOfTheDayThread.IsBackground = true;
                    oMessageOfTheDayThread.CurrentUICulture = Thread.CurrentThread.CurrentUICulture;
                    oMessageOfTheDayThread.CurrentCulture = Thread.CurrentThread.CurrentCulture;
                    oMessageOfTheDayThread.Start();
                }
            }
        }

        public void ViewQuoteErrors()
        {
            // Quote errors are shown only to non-manufacturers outside vendor mode who lack the
            // HideQuoteErrors right, and only when the error count is above zero.
            if (!fIsManufacturer && !AppObject.VendorMode && !AppObject.User.ValidateSecurity("HideQuoteErrors"))
            {
                if (AppObject.DataAccess.GetQuoteErrorCount() > 0)
                {
                    FormQuoteErrors oFormQuoteErrors = new FormQuoteErrors(AppObject, oSQO, this.Icon, m_oProgrammingPoints);
                    // Handlers are attached before the modal ShowDialog call, so selecting,
                    // deleting or downloading from the dialog reaches this form while it is open;
                    // the dialog is disposed when it closes.
                    oFormQuoteErrors.SelectedQuote += OnFormErrorSelectedQuote;
                    oFormQuoteErrors.DeleteQuoteError += OnDeleteQuoteError;
                    oFormQuoteErrors.DownloadQuote += DownloadQuote;
                    oFormQuoteErrors.ShowDialog(this);
                    oFormQuoteErrors.Dispose();
                }
            }
        }

        //-----------------------------------------------------------------------------
        //
        //-----------------------------------------------------------------------------
        private bool ImportQuote(Guid QuoteID, bool RequestedByExternalApplication)
        {
            // The external path marks a remote vendor function as running and imports with related
            // quotes set to ALWAYS rather than ASK. It then loads the quote without UI only if the
            // import succeeded, so retval is true only when both steps succeed.
            if (RequestedByExternalApplication)
            {
                bool retval = false; // Added for Change Order Returns because we need to know whether a return quote was actually added.  If not we are not leaving CP open.
                AppObject.RunningRemoteVendorFunction = true;

                try
                {
                    int importMode = Convert.ToInt32(RelatedQuotesImportingMode.ASK);
                    bool importAsInherited = false;
                    retval = ImportQuote(QuoteID, RelatedQuotesImportingMode.ALWAYS, true, false, false, true, ref importMode, ref importAsInherited, false, true, false);
                    if (retval)
                    {
                        retval = LoadQuoteNoUI(QuoteID);
                    }
                }
                catch (Exception ex)
                {
                    // With a vendor host, the exception text is handed to the host and retval
                    // keeps its last assigned value. Without one, a new exception is thrown
                    // carrying the message, source and stack trace as text.
                    if (m_oVendorHost != null)
                    {
                        m_oVendorHost.AddMessage(ex.Message + Environment.NewLine + ex.Source + Environment.NewLine + ex.StackTrace);
                    }
                    else
                    {
                        throw new Exception(ex.Message + Environment.NewLine + ex.Source + Environment.NewLine + ex.StackTrace);
                    }
                }
                finally
                {
                    // The finally block runs even when an exception is rethrown. With a host it
                    // fires the empty-quote-closed event on failure and clears the remote-vendor
                    // flag, and HideMe runs in every case.
                    if (m_oVendorHost != null)
                    {
                        //Hack: Was seeing a race condition issue when the remoting server and client
                        //were side by side in the same process.  Making the below fire synced to make sure it
                        //occurs prior to closing the app.
                        if (retval == false)
                        {
                            //Added for Change Order return.  When retval != true it means we are not going to open any quotes
                            //Meaning we also won't close centerpoint like we would normally expect.  Therefore
                            //we need to fire the remote event that will make the wire return process to close
                            m_oVendorHost.FireEmptyQuoteClosedEvent();
                        }

                        this.AppObject.RunningRemoteVendorFunction = false;
                    }

                    HideMe();
                }

                return retval;
            }
            else
            {
                // Requests not made by an external application use the ordinary ASK import with no
                // follow-up load.
                return ImportQuote(QuoteID);
            }
        }

        private bool ImportQuote(clsQuotation quote)
        {
            // Imports by the quote's ID; a null quote throws when QuotationID is read.
            return ImportQuote(quote.QuotationID);
        }

        /// <summary>
        /// For Version 12, we need to add this overload of ImportQuote that will display
        /// the normal import dialog, download the quote and then return a boolean value
        /// indicating Success.
        /// </summary>
        /// <param name="QuoteID"></param>
        /// <returns></returns>
        private bool ImportQuote(Guid QuoteID)
        {
            // These are the same ASK-mode arguments that QuickFindQuote passes, and the ref values
            // written back are discarded.
            int importMode = Convert.ToInt32(RelatedQuotesImportingMode.ASK);
            bool importAsInherited = false;
            return ImportQuote(QuoteID, RelatedQuotesImportingMode.ASK, true, false, false, true, ref importMode, ref importAsInherited, false, true, false);
        }

        private bool OnImportQuotes(ArrayList alQuoteID, bool ImportQuoteInfoOnly, bool UseQuoteCache, ref int importMode)
        {
            // One importMode and one asInherited variable are shared across the loop, so whatever
            // a call writes back is what the next call receives.
            bool asInherited = false;
            bool result = false;

            for (int i = 0; i < alQuoteID.Count; i++)
            {
                // ImportQuote sits on the left of || so it runs for every ID even after a success.
                // Results of false, true, false give true.
                result = ImportQuote((Guid)alQuoteID[i], RelatedQuotesImportingMode.ASK, true, ImportQuoteInfoOnly, false, UseQuoteCache, ref importMode, ref asInherited, false, true, false) || result;
            }

            return result;
        }

        private bool AddTabForArchivedQuote(QuoteInfo quoteInfo)
        {
            // Returns true only when all of these hold: not vendor mode, an open limit above 1,
            // download-in-tabs enabled, room for another quote, and a successful
            // AddDownloadingQuoteTab.
            var status = false;
            if (!AppObject.VendorMode)
            {
                if (AppObject.AppConfig.QuoteOpenLimit > 1)
                {
                    if (AppObject.AppConfig.DownloadQuotesInTabs)
                    {
                        if (m_oQuoteControl.CanOpenAnotherQuote())
                        {
                            status = m_oQuoteControl.AddDownloadingQuoteTab(quoteInfo.QuoteID, quoteInfo.QuoteNumber, true);
                        }
                        else
                        {
                            // At the open-quote limit, the user is told the remaining quotes will
                            // download to the tree, and false is returned.
                            var message = string.Format(CenterpointResources.Strings.TheLimitForOpenQuotesHasBeenReachedTheRemainingQuoteSWillBeDownloadedInTheBackgroundToTheProjectTree,
                                AppObject.AppConfig.SystemNameRetailQuotePlural, AppObject.AppConfig.SystemNameRetailQuoteSingular);
                            var title = string.Format(CenterpointResources.Strings.QuoteLimitReached,
                                AppObject.AppConfig.SystemNameRetailQuoteSingularCaps);

                            ZALDETIABox.Show(message, title);
                        }
                    }
                }
            }

            return status;
        }

        private void OnImportQuotesNoChildren(ArrayList alQuoteID)
        {
            // Imports each ID with related quotes set to NEVER and the quote-cache argument false.
            // Each iteration starts from a fresh ASK importMode, and the results are ignored.
            for (int i = 0; i < alQuoteID.Count; i++)
            {
                int importMode = Convert.ToInt32(RelatedQuotesImportingMode.ASK);
                bool importAsInherited = false;
                ImportQuote((Guid)alQuoteID[i], RelatedQuotesImportingMode.NEVER, true, false, false, false, ref importMode, ref importAsInherited, false, true, false);
            }
        }

        #endregion Private Methods

    }
}
