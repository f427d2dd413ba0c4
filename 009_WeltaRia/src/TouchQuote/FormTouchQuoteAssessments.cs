/*
 * Drives part of the touch-quote assessments window: it sets the bottom buttons and header for
 * each form view, runs the configurator to edit or create assessment lines, and folds each
 * returned line back into the quote with margin updates and programming-point hooks. Editing an
 * assessment row runs the configurator on a BackgroundWorker. Its completion handler can then
 * apply suggested cross-line changes to other checked lines on a thread-pool task, posting
 * progress back through the Dispatcher. Shared form state (m_oQuote, m_eCurrentFormView, ctlGrid,
 * ConfiguratorReturnedLine, ConfiguratorReturnedException) ties these steps together. Every
 * configured line re-enters the quote through AfterConfigureLine, which picks the new or edit path
 * by whether the line's ID is already in the quote.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CustomUIFramework;
using ZALDETIA.Errorhandler;
using ZALDETIA.GeneralUI;
using ZALDETIA.GlobalChanges;
using ZALDETIA.HelperClasses;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using WeltaRia.CenterpointResources;
using ZALDETIA.UpdatePK;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Forms;
using Label = System.Windows.Controls.Label;
using UserControl = System.Windows.Controls.UserControl;
using RowDefinition = System.Windows.Controls.RowDefinition;

namespace WeltaRia.TouchQuote
{
    public partial class FormTouchQuoteAssessments : ZALDETIA.CommonLibrary.WPFWindowWrapper, IAssessmentConfiguratorController, ITouchQuoteForWindowHost
    {
        /// <summary>
        /// Returns null when the check finds no out-of-date lines, so callers can tell "nothing to
        /// update" apart from an update that ran. When the update dialog runs, it returns true only
        /// if that dialog ends with OK; any other dialog result gives false.
        /// </summary>
        private Nullable<bool> HandleUpdatePK(CommonLibrary.Quotation.clsQuotation quote)
        {
            Nullable<bool> res = null;

            // Runs before the out-of-date check, so the check sees the application object with its
            // configurator versions already set.
            CallConfigurator.EnsureAppObjectConfiguratorLatestVersionsSet(AppObject);

            // The same info object is read again after the check for AllowTestPK, Location and
            // OutOfDateReason. It must therefore be the instance passed to LineItemsOutOfDate and
            // not a new one.
            LineItemsOutOfDateInfo outOfDateInfo = new LineItemsOutOfDateInfo(false, quote, true, AppObject, UpdateLocations.Both);
            if (m_oProgrammingPoints.LineItemsOutOfDate(outOfDateInfo))
            {
                bool isUnlockAddPriceVersionChecked = false;

                // Positional arguments: the invariant culture LCID and the current culture LCID go
                // in separate slots. The unlock flag that comes back through the out parameter is
                // not used after this call.
                DialogResult dlgres = UpdatePKStatic.RunUpdatePK(quote, null, AppObject, m_oProgrammingPoints, false, false, quote.GetSpecialHeaderDataBool("ScreensRequired"), true, false, false, true, false,
                   outOfDateInfo.AllowTestPK, CultureInfo.InvariantCulture.LCID, outOfDateInfo.Location,
                    outOfDateInfo.OutOfDateReason, null, false, out isUnlockAddPriceVersionChecked, true, false, false, CultureInfo.CurrentCulture.LCID, MyParentForm);
                res = new Nullable<bool>(dlgres == System.Windows.Forms.DialogResult.OK);
            }

            return res;
        }

        /// <summary>
        /// Applies brand filtering to the quote first, then scans its lines. At the first line with
        /// a disallowed brand it shows one message and returns false; the break keeps several bad
        /// lines from raising several boxes. A quote with no lines, or none disallowed, returns
        /// true.
        /// </summary>
        async private System.Threading.Tasks.Task<bool> ValidateAllowableBrandsAsync(CommonLibrary.Quotation.clsQuotation quote)
        {
            bool res = true;

            QuoteServiceOrderHelper.ApplyBrandFiltering(AppObject, quote);
            //If there are any disallowed lines, warn
            foreach (CommonLibrary.Quotation.clsLineItemMaster oLIM in quote.LineItemMasters)
            {
                if (quote.LineHasDisallowedBrand(oLIM))
                {
                    await ShowMessageBoxAsync(CenterpointResources.Strings.NoAccessToQuotePerBrandAccess, MessageBoxButtons.OK);
                    res = false;
                    break;
                }
            }

            return res;
        }

        #region Prices

        /// <summary>
        /// Outside the Main context prices are always hidden. In Main the application object
        /// decides per client, and Guid.Empty is passed when the grid has no current quote. The
        /// flag passed along is the negation of AllowHideCustomerPricing.
        /// </summary>
        private bool ShouldHidePriceInGrid()
        {
            if (ApplicationContext != TouchQuoteAssessmentsContext.Main) { return true; }
            bool isHideEnabled = !AppObject.AppConfig.AllowHideCustomerPricing;
            return AppObject.HideCustomerPrice(ctlGrid.CurrentQuote == null ? Guid.Empty : ctlGrid.CurrentQuote.ClientID, isHideEnabled);
        }

        #endregion

        #region Tbl3 Redesign

        /// <summary>
        /// Called on a view change, so the next view starts with no current quote, no remembered
        /// line and a clean dirty flag. UpdateFloatingButtons reads m_oQuote in the grid and
        /// quote-list views, so m_oQuote must be set again before it runs there.
        /// </summary>
        private void ResetOnViewChange()
        {
            ctlGrid.MostRecentlyEditedLine = null;
            m_oQuote = null;
            ctlGrid.QuoteIsDirty = false;
            dpBottomRightButtons.Margin = new Thickness(0, 0, 0, 0);
            SetContentView(null, null);
            UIHelper.HideTouchKeyboard();
        }

        /// <summary>
        /// Sets the five bottom buttons and the header text for the current view, and throws for
        /// any view not listed. The main-menu button style is "MainMenu" plus a suffix: "SlideOut"
        /// everywhere except Presentations, which uses "Back". The ProjectInformation branch leaves
        /// tbQuoteName as the previous view set it.
        /// </summary>
        public void UpdateFloatingButtons()
        {
            string extraBackButtonStyleName = "SlideOut";

            if (m_eCurrentFormView == CurrentFormView.AssessmentLineGrid)
            {
                // In the grid, Cancel appears when the grid is read-only, styled as a close
                // button, or whenever the context is Main. New, Finish and Save appear only when
                // the grid is editable.
                btnBottomCancel.Visibility = (ctlGrid.IsReadOnly || (ApplicationContext == TouchQuoteAssessmentsContext.Main)) ? Visibility.Visible : Visibility.Collapsed;
                btnBottomNew.Visibility = ctlGrid.IsReadOnly ? Visibility.Collapsed : Visibility.Visible;
                btnBottomFinish.Visibility = ctlGrid.IsReadOnly ? Visibility.Collapsed : Visibility.Visible;
                btnBottomSave.Visibility = ctlGrid.IsReadOnly ? Visibility.Collapsed : Visibility.Visible;
                btnBottomAdditional.Visibility = Visibility.Collapsed;
                btnBottomCancel.Style = UIHelper.GetStyle(StyleTarget.Button, ctlGrid.IsReadOnly ? "XClose" : "XCancel", FormStyles);
                // Needs m_oQuote to be non-null whenever the grid view is shown.
                tbQuoteName.Text = m_oQuote.QuotationName;
            }
            else if (m_eCurrentFormView == CurrentFormView.ProjectList)
            {
                btnBottomCancel.Visibility = Visibility.Collapsed;
                btnBottomNew.Visibility = Visibility.Visible;
                btnBottomFinish.Visibility = Visibility.Collapsed;
                btnBottomSave.Visibility = Visibility.Collapsed;
                btnBottomAdditional.Visibility = Visibility.Collapsed;
                tbQuoteName.Text = CenterpointResources.Strings.TQ4WinProjectListHeader;
            }
            else if (m_eCurrentFormView == CurrentFormView.ProjectInformation)
            {
                btnBottomCancel.Style = UIHelper.GetStyle(StyleTarget.Button, "XCancel", FormStyles);
                btnBottomCancel.Visibility = Visibility.Visible;
                btnBottomNew.Visibility = Visibility.Collapsed;
                btnBottomFinish.Visibility = Visibility.Visible;
                btnBottomSave.Visibility = Visibility.Collapsed;
                // The Delete action is offered only when a current project exists, so a project
                // being created gets no trash button.
                btnBottomAdditional.Visibility = m_oCurrentProject != null ? Visibility.Visible : Visibility.Collapsed;
                btnBottomAdditional.IsEnabled = true;
                UpdateAdditionalButtonStyle("Delete", "TouchQuoteTrash.png");
            }
            else if (m_eCurrentFormView == CurrentFormView.QuoteList)
            {
                btnBottomCancel.Visibility = Visibility.Collapsed;
                btnBottomNew.Visibility = Visibility.Visible;
                btnBottomFinish.Visibility = Visibility.Collapsed;
                btnBottomSave.Visibility = Visibility.Collapsed;
                btnBottomAdditional.Visibility = Visibility.Collapsed;
                // The header embeds the current quote's name, so m_oQuote must be set before the
                // quote list view is shown.
                tbQuoteName.Text = string.Format(CenterpointResources.Strings.TQ4WinQuoteListHeader, m_oQuote.QuotationName);
            }
            else if (m_eCurrentFormView == CurrentFormView.Presentations)
            {
                btnBottomCancel.Visibility = Visibility.Collapsed;
                btnBottomNew.Visibility = Visibility.Collapsed;
                btnBottomFinish.Visibility = Visibility.Collapsed;
                btnBottomSave.Visibility = Visibility.Collapsed;
                btnBottomAdditional.Visibility = Visibility.Visible;
                btnBottomAdditional.IsEnabled = true;
                // Presentations reuses the additional button as a refresh action instead of
                // delete.
                UpdateAdditionalButtonStyle("Refresh", "TouchQuoteRefresh.png");
                tbQuoteName.Text = CenterpointResources.Strings.TQ4WinPresentationsHeader;
                extraBackButtonStyleName = "Back";
            }
            else { throw new Exception("Unexpected context: " + m_eCurrentFormView.ToString()); }

            btnMainMenu.Style = UIHelper.GetStyle(StyleTarget.Button, "MainMenu" + extraBackButtonStyleName, FormStyles);
        }

        /// <summary>
        /// Passes null for sender and args, which btnNewObject_Click never reads, so it behaves
        /// like a tap on New in the current view.
        /// </summary>
        public void TriggerNew()
        {
            btnNewObject_Click(null, null);
        }

        /// <summary>
        /// The named style is applied first because the icon is tinted with the foreground brush
        /// that the style sets. A brush that is not a SolidColorBrush, or a null brush, falls back
        /// to white.
        /// </summary>
        private void UpdateAdditionalButtonStyle(string Key, string Image)
        {
            btnBottomAdditional.Style = UIHelper.GetStyle(StyleTarget.Button, Key, FormStyles);
            System.Windows.Media.Brush foreground = btnBottomAdditional.Foreground;
            btnBottomAdditional.ImageSource = TouchQuoteWPFShared.ConstructSingleColorIconFromTransparentBackgroundIcon("pack://application:,,,/CenterpointForm;Component/TouchQuoteForWindowsOS/resources/" + Image, (foreground != null && foreground is System.Windows.Media.SolidColorBrush) ? ((System.Windows.Media.SolidColorBrush)foreground).Color : System.Windows.Media.Colors.White);
        }

        #endregion

        #region WTAS Code

        /// <summary>
        /// Builds a configurator call with the window-and-door configurator info registered in a
        /// hashtable under its own ID. In the ConfiguratorBasic context it also pins that
        /// configurator's version and the form's data access mode. The handle may be IntPtr.Zero,
        /// as in the cross-line changes path.
        /// </summary>
        private CallConfigurator GetCallConfigurator(IntPtr FormHandle, CommonLibrary.Quotation.clsQuotation quote)
        {
            Hashtable oWindowAndDoorHashTable = new Hashtable();
            oWindowAndDoorHashTable.Add(m_oWindowAndDoorConfiguratorInfo.ConfiguratorID, m_oWindowAndDoorConfiguratorInfo);
            CallConfigurator callConf = new CallConfigurator(m_oWindowAndDoorConfiguratorInfo, AppObject, m_oProgrammingPoints, quote, oWindowAndDoorHashTable);
            callConf.WebContext = WebConfiguratorContext.TouchQuote;

            callConf.ParentWindowHandle = FormHandle;

            if (ApplicationContext == TouchQuoteAssessmentsContext.ConfiguratorBasic)
            {
                callConf.gWindowAndDoorNoAppDomain = m_oWindowAndDoorConfiguratorInfo.Version;
                callConf.DataAccessMode = m_eDataAccessMode;
                //Setting this to True fixes several issues having to do with Locked projects and configurations not showing on the Configuratorbody.cs
                callConf.DebugMode = true;
            }

            return callConf;
        }

        /// <summary>
        /// The configure action does nothing when the user passes the security check keyed on
        /// hiding this button. A line with an assessment but no configuration goes to DoBuild. Any
        /// other line is edited synchronously with the configurator, on the UI thread.
        /// </summary>
        public void EditRowConfiguration(object sender, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oExistingLine)
        {
            if (AppObject.User.ValidateSecurity("HideTouchQuoteForWindowsConfigureButton"))
            {
                return;
            }

            if (oExistingLine.HasAssessmentWithoutConfiguration())
            {
                // DoBuild takes a list, so the single line is wrapped in one.
                CommonLibrary.Quotation.LineItemMasterList lims = new CommonLibrary.Quotation.LineItemMasterList();
                lims.Add(oExistingLine);
                DoBuild(lims);
                return;
            }

            CallConfigurator callConf = GetCallConfigurator(this.GetWindowHandle().Handle, m_oQuote);
            CallConfiguratorEditParams iConfiguratorLineInfo = new CallConfiguratorEditParams();
            // Prices are not kept, so the edited configuration is repriced. Multi-select is off,
            // brand change is allowed, and read-only follows the grid.
            iConfiguratorLineInfo.KeepCustomerPrices = false;
            iConfiguratorLineInfo.KeepPrices = false;
            iConfiguratorLineInfo.LineItemMaster = oExistingLine;
            iConfiguratorLineInfo.LockMullType = false;
            iConfiguratorLineInfo.ConfiguratorCalledFromPurchaseView = false;
            iConfiguratorLineInfo.AllowMultiSelect = false;
            iConfiguratorLineInfo.AllowChangeBrandOnEdit = true;
            iConfiguratorLineInfo.ReadOnly = ctlGrid.IsReadOnly;
            if (ApplicationContext == TouchQuoteAssessmentsContext.ConfiguratorBasic)
            {
                iConfiguratorLineInfo.OverrideConfiguratorStruct = m_oWindowAndDoorConfiguratorInfo;
            }

            // Only the Main context lets the configurator update the assessment from the
            // configuration.
            callConf.UpdateAssessmentBasedOnConfiguration = ApplicationContext == TouchQuoteAssessmentsContext.Main;
            bool configuratorResult = false;
            try
            {
                configuratorResult = callConf.CallConfiguratorEditLineItemMaster(iConfiguratorLineInfo);
            }
            catch (Exception ex)
            {
                // A thrown exception is shown in the error dialog and leaves configuratorResult
                // false, so a failed edit skips all post-processing.
                ErrorHandler eh = new ErrorHandler(ex);
                eh.ShowDialog();
            }

            //If the configurator was successfull then evaluate the results of it to make sure it is still in compliance with
            //all of the programing points
            if (configuratorResult)
            {
                AfterConfigureLine(iConfiguratorLineInfo.LineItemMaster);
                UpdateFloatingButtons();
            }
        }

        /// <summary>
        /// Looks the line's ID up in the current quote. If it is absent, the new-line path runs
        /// with a null before-line. If it is present, the edit path runs. The new-line path always
        /// leaves success true; the grid is refreshed only when success is true.
        /// </summary>
        private bool AfterConfigureLine(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster afterLine)
        {
            //Handle New vs. Existing Lines
            bool success = true;
            {
                CommonLibrary.Quotation.clsLineItemMaster oBeforeLIM = m_oQuote.LineItemMasters.GetLineItemMaster(afterLine.LineItemMasterID);
                if (null == oBeforeLIM)
                {
                    HandleNewConfiguration(oBeforeLIM, afterLine);
                }
                else
                {
                    success = HandleEditConfiguration(oBeforeLIM, afterLine);
                }
            }

            if (success)
            {
                ctlGrid.UpdateGridAfterConfigureLine(afterLine);
            }

            return success;
        }

        /// <summary>
        /// Recalculates the edited line's margin before the AfterEditLineItem hook. If the hook
        /// returns false, the quote is left unchanged and false is returned. Otherwise the line is
        /// stored and the brand's lines are repriced with tiered promotion.
        /// </summary>
        private bool HandleEditConfiguration(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster BeforeLine, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster AfterLine)
        {
            bool success = false;
            bool useCustomerListPriceCodes = AppObject.UseCustomerListPriceCodes(m_oQuote.ClientID);

            RecalculateMargin(m_oQuote, AfterLine, useCustomerListPriceCodes, m_oProgrammingPoints, AppObject);

            WeltaRia.ProgrammingPoints.AfterEditLineItemParameters afterEditLineParams
                = new WeltaRia.ProgrammingPoints.AfterEditLineItemParameters(AppObject, m_oQuote, AfterLine, false, false);
            if (m_oProgrammingPoints.AfterEditLineItem(afterEditLineParams))
            {
                m_oQuote.EditLineItemMaster(AfterLine);
                //ofilter out already-update margin lines from this list ...
                CommonLibrary.Quotation.LineItemMasterList linesToRepriceThatHavenotHadMarginUpdated = this.m_oQuote.GetLineItemMastersToReprice(AfterLine.BrandID, true);
                // The edited line's margin was just recalculated, so it is taken out of the list
                // of lines still needing a margin update. It is removed only when it is present.
                if (linesToRepriceThatHavenotHadMarginUpdated.Contains(AfterLine)) { linesToRepriceThatHavenotHadMarginUpdated.Remove(AfterLine); }
                PricingHelper.UpdateMarginWithTieredPromotion(m_oProgrammingPoints, m_oQuote, AppObject, useCustomerListPriceCodes, m_oQuote.GetLineItemMastersToReprice(AfterLine.BrandID), AfterLine.BrandID, true, linesToRepriceThatHavenotHadMarginUpdated);

                // The edited line keeps the before-line's number, so its position in the quote
                // does not change.
                AfterLine.Number = BeforeLine.Number;
                success = true;
            }
            return success;
        }

        /// <summary>
        /// Updates the margin at line-item-master level (no single line item is passed).
        /// BeforeUpdateMargin and AfterUpdateMargin are called around the update, so the
        /// programming points see the line both before and after it.
        /// </summary>
        private static void RecalculateMargin(
          ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote,
          ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster Line,
          bool UseCustomerListPriceCodes,
          WeltaRia.ProgrammingPoints.AProgrammingPoints ProgrammingPoints,
          ZALDETIA.ApplicationObject.clsApplicationObject AppObject)
        {
            BeforeUpdateMarginParameters beforeUpdateParams = new BeforeUpdateMarginParameters(BeforeUpdateMarginParametersTypes.LineItemMaster, Quote, Line, (ZALDETIA.CommonLibrary.Quotation.clsLineItem)null, AppObject, true);
            ProgrammingPoints.BeforeUpdateMargin(beforeUpdateParams);
            AppObject.UpdateMarginFromQuote(Line, Quote, true, UseCustomerListPriceCodes);
            AfterUpdateMarginParameters afterParams = new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.LineItemMaster, Quote, Line, (ZALDETIA.CommonLibrary.Quotation.clsLineItem)null, AppObject);
            ProgrammingPoints.AfterUpdateMargin(afterParams);
        }

        /// <summary>
        /// Fills defaults on each line item: the quote's price adjustment factor, the unit of
        /// measure, the creator and the margin preferences. If AfterNewLineItem returns false, the
        /// line is never added to the quote.
        /// </summary>
        private void HandleNewConfiguration(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster BeforeLine, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster AfterLine)
        {
            AfterLine.CreatedByInternalUser = AppObject.User.Manufacturer;
            AfterLine.TouchQuote.ProductId = ctlGrid.CurrentProduct.ProductId;
            foreach (CommonLibrary.Quotation.clsLineItem li in AfterLine.LineItems)
            {
                li.PriceAdjustmentFactor = m_oQuote.PriceAdjustmentFactor;
                li.SetWindowAndDoorConfiguratorUnitOfMeasure();
                AfterLine.SetCreatedByInternalUser(li, AppObject.User.Manufacturer);

                // Might not have a prefinish matching color in place yet -- set prefinished to true if needed
                if (m_oQuote.PrefinishDefaulted) { li.PreFinished = true; }
                
                //Set default margin preferences
                PricingShared.SetMarginPreferences(m_oQuote, li, true, AppObject, AfterLine.BrandID);
            }

            bool useCustomerListPriceCodes = AppObject.UseCustomerListPriceCodes(m_oQuote.ClientID);
            // The same parameters object is used for both tiered-pricing checks, before and after
            // the line is added.
            ProgrammingPoints.DoesTieredPricingExistForBrandParameters doestieredParams = new DoesTieredPricingExistForBrandParameters(m_oQuote, AfterLine.BrandID);
            // Recalculate the margin if we don't have a tiered discount (if we have a tiered we will recalc after the tiered)
            if (!m_oProgrammingPoints.DoesTieredPricingExistForBrand(doestieredParams))
            {
                // Without tiered pricing the margin is recalculated right away. With tiered
                // pricing it waits until the line is in the quote, so the whole brand is repriced
                // together.
                RecalculateMargin(m_oQuote, AfterLine, useCustomerListPriceCodes, m_oProgrammingPoints, AppObject);
            }

            if (!m_oProgrammingPoints.AfterNewLineItem(m_oQuote, AfterLine, AppObject)) { return; }

            // AfterConfigureLine always passes a null BeforeLine here, so lines arriving that way
            // are added and not edited.
            if (BeforeLine == null) { m_oQuote.AddLineItemMaster(AfterLine); }
            else { m_oQuote.EditLineItemMaster(AfterLine); }

            // now save the margin again, if add, because we might have just 
            // changed the default quantity
            if (m_oProgrammingPoints.DoesTieredPricingExistForBrand(doestieredParams))
            {
                CommonLibrary.Quotation.LineItemMasterList lims = m_oQuote.GetLineItemMastersToReprice(AfterLine.BrandID);
                // The same list serves both as the lines to reprice and as the lines whose margin
                // still needs updating, so every line of the brand is updated.
                PricingHelper.UpdateMarginWithTieredPromotion(m_oProgrammingPoints, m_oQuote, AppObject, useCustomerListPriceCodes, lims, AfterLine.BrandID, true, lims);

            }

            m_oProgrammingPoints.AfterNewLineItemForReal(new WeltaRia.ProgrammingPoints.NewLineItemInfo(AppObject, m_oQuote));
            // Example: a line with one item of quantity 3 takes quantity 3. A line with several
            // items keeps its own quantity.
            if (AfterLine.LineItemCount() == 1) { AfterLine.Quantity = ((CommonLibrary.Quotation.clsLineItem)AfterLine.LineItems[0]).Quantity; }
        }

        /// <summary>
        /// Add a user-control with status while a background operation is going on.
        /// </summary>
        private void SiteBackgroundOperationMessage(string Message)
        {
            // The modal control shares the window's ApplicationStopwatch.
            ucSignificantOperation op = new ucSignificantOperation(FormStyles, ApplicationStopwatch);
            op.SetCurrentState(Message);
            SiteModalUserControl(op);
        }

        /// <summary>
        /// Only oExistingLine is used. The flag passed on says whether the line already has a
        /// stacked-unit assessment configuration.
        /// </summary>
        public void EditMullRow(CommonLibrary.AssessmentTQColumn oTQColumn, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oExistingLine, RowDefinition oExistingRow, List<CommonLibrary.Quotation.clsLineItemMaster> AdditionalCheckedLines, bool mullingWorkflow)
        {
            if (!oExistingLine.TouchQuote.HasAssessmentStackedUnitConfiguration())
            {
                RunAssessmentConfiguratorForMulledLine(oExistingLine, false);
                return;
            }

            RunAssessmentConfiguratorForMulledLine(oExistingLine, true);
        }

        /// <summary>
        /// Shows a modal progress control, clears the previous run's returned line and exception,
        /// and starts the worker. The window handle is read here on the UI thread.
        /// </summary>
        public void EditRow(CommonLibrary.AssessmentTQColumn oTQColumn, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oExistingLine, RowDefinition oExistingRow, List<CommonLibrary.Quotation.clsLineItemMaster> AdditionalCheckedLines, bool mullingWorkflow)
        {
            this.SiteBackgroundOperationMessage(CenterpointResources.Strings.InitializingAssessment);
            ConfiguratorReturnedLine = null;
            ConfiguratorReturnedException = null;
            BackgroundWorker oBWEditLine = new BackgroundWorker();
            oBWEditLine.DoWork += oBWEditLine_DoWork;
            oBWEditLine.RunWorkerCompleted += oBWEditLine_RunWorkerCompleted;
            // The array order must match the indices unpacked in oBWEditLine_DoWork. The last
            // element, the mulling flag, is always false from this path.
            oBWEditLine.RunWorkerAsync(new object[] { oTQColumn, oExistingLine, oExistingRow, this.GetWindowHandle().Handle, AdditionalCheckedLines, false });
        }

        /// <summary>
        /// Runs on the worker thread. Exceptions are caught into ConfiguratorReturnedException
        /// instead of being rethrown, so e.Error stays null in the completion handler. e.Result and
        /// ConfiguratorReturnedLine are set only when the configurator returns true.
        /// </summary>
        private void oBWEditLine_DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                object[] ao = (object[])e.Argument;
                CommonLibrary.AssessmentTQColumn oTQColumn = (CommonLibrary.AssessmentTQColumn)ao[0];
                ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oExistingLine = (ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster)ao[1];
                RowDefinition oExistingRow = (RowDefinition)ao[2];
                IntPtr hWindow = (IntPtr)ao[3];
                List<CommonLibrary.Quotation.clsLineItemMaster> additionalLines = (List<CommonLibrary.Quotation.clsLineItemMaster>)ao[4];
                bool mullingWorkflow = (bool)ao[5];

                CallConfiguratorEditParams vp = new CallConfiguratorEditParams();
                vp.AllowMultiSelect = false;
                vp.AllowChangeBrandOnEdit = true;
                vp.ConfiguratorCalledFromPurchaseView = false;
                vp.LineItemMaster = oExistingLine;
                vp.UpdatePreferences = false;
                // Opens the configurator in assessment mode.
                vp.InAssessmentMode = AssessmentModes.Y;

                if (mullingWorkflow)
                {
                    vp.ReadOnly = this.ctlGrid.IsReadOnly;
                }
                else
                {
                    // Outside mulling, an already configured line becomes read-only when
                    // configured assessments are set to be read-only. A line with an assessment
                    // but no configuration stays editable.
                    vp.ReadOnly = ctlGrid.IsReadOnly || (!oExistingLine.HasAssessmentWithoutConfiguration() && AppObject.AppConfig.TouchQuoteAssessmentsAreReadOnlyOnceConfigured);
                }

                // A tapped column preselects its section. A null column leaves the section unset.
                if (oTQColumn != null)
                {
                    vp.SelectedSectionID = oTQColumn.ColumnID;
                    vp.SelectedSectionName = oTQColumn.Header;
                    vp.SelectedSectionSpecialColumnType = oTQColumn.SpecialColumnType;
                }

                if (ApplicationContext == TouchQuoteAssessmentsContext.ConfiguratorBasic)
                { vp.OverrideConfiguratorStruct = m_oWindowAndDoorConfiguratorInfo; }

                CallConfigurator callConf = this.GetCallConfigurator(hWindow, m_oQuote);
                // Registers this form as the configurator's assessment controller.
                callConf.AssessmentConfiguratorController = this;
                // Tracking of cross-line changes starts only when the edit is writable and other
                // lines were checked. Otherwise UserConfigurationChanges keeps whatever the call
                // object holds.
                if (!vp.ReadOnly && additionalLines != null && additionalLines.Count > 0)
                {
                    callConf.UserConfigurationChanges = UserConfigurationChangesSessionData.InitializeUserConfigurationChanges(
                        UserConfigurationChangeWorkflows.Assessments, AppObject, m_oQuote, true);
                }
                bool result = callConf.CallConfiguratorEditLineItemMaster(vp);

                if (result)
                {
                    // The order [changes, lines] must match the casts in
                    // oBWEditLine_RunWorkerCompleted.
                    e.Result = new object[] { callConf.UserConfigurationChanges, additionalLines };
                    ConfiguratorReturnedLine = vp.LineItemMaster;
                }
            }
            catch (Exception ex)
            {
                ConfiguratorReturnedException = ex;
            }
        }

        /// <summary>
        /// Runs on the UI thread. Results are read only when the worker was not cancelled and
        /// reported no error. AssessmentConfiguratorWorkerCompleted(true) is called in every case,
        /// before any cross-line step. That step runs only when there are suggested assessment
        /// changes and at least one additional checked line.
        /// </summary>
        private async void oBWEditLine_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            UserConfigurationChangeManager oUserChanges = null;
            List<clsLineItemMaster> oAdditionalLinesToApply = null;

            clsLineItemMaster oEditedLIM = null;
            if (!e.Cancelled && e.Error == null)
            {
                object[] oResponse = (object[])e.Result;

                if (oResponse != null)
                {
                    oUserChanges = (UserConfigurationChangeManager)oResponse[0];
                    oAdditionalLinesToApply = (List<clsLineItemMaster>)oResponse[1];
                }

                oEditedLIM = ConfiguratorReturnedLine;
            }
            this.AssessmentConfiguratorWorkerCompleted(true);

            if (oUserChanges != null)
            {
                if (oUserChanges.HasSuggestedChanges(UserConfigurationChangeWorkflows.Assessments) &&
                    oAdditionalLinesToApply != null && oAdditionalLinesToApply.Count > 0)
                {
                    //Log the AssessmentWantsToAssignAdditionalLines stat
                    if (AddPerformanceDataStatic.AddPerformanceDataObject != null)
                    {
                        // Counts one occurrence of an assessment asking to configure additional
                        // lines, and only when a performance-data object exists.
                        AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals((OperationType.AssessmentsRequestingAdditionalConfigurations), true, ConfiguratorTypes.Nonspecific, 1, false);
                    }

                    ucSignificantOperation sitedControl = new ucSignificantOperation(FormStyles, ApplicationStopwatch);
                    sitedControl.SetCurrentState(CenterpointResources.Strings.ApplyingCrossLineConfiguration);
                    this.SiteModalUserControl(sitedControl);

                    List<clsLineItemMaster> changedLIMs = null;
                    // The global-changes work runs on a thread-pool task to keep the UI
                    // responsive. changedLIMs is filled by the out parameter inside the lambda and
                    // read only after the await.
                    var results = await System.Threading.Tasks.Task.Run(() =>
                    {
                        // The assessment's cross-line changes go through 233's global changes workflow,
                        // restricted to the checked lines, so no line selection is asked.
                        GCNewWorkFlow oGC = new GCNewWorkFlow();
                        oGC.Initialize(m_oQuote, m_oProgrammingPoints, AppObject);
                        // A zero window handle is passed because this configurator call is made
                        // off the UI thread.
                        var res = oGC.GlobalChangesAfterEditWorkflowForAssessment(oEditedLIM, oUserChanges.GetSuggestedChanges(UserConfigurationChangeWorkflows.Assessments),
                            oAdditionalLinesToApply, GetCallConfigurator(IntPtr.Zero, m_oQuote), out changedLIMs,
                            (index, totalLines, lineNumber, state) =>
                            {
                                // The progress callback fires on the pool thread, so the dialog
                                // text is updated through Dispatcher.Invoke.
                                Dispatcher.Invoke(new Action(() => UpdateApplyGlobalChangeThreadedDialog(index, totalLines, lineNumber, sitedControl)));
                            },
                            sitedControl, CustomerDiscount);
                        return res;
                    });

                    // The progress control is removed before the changed lines are processed and
                    // before any results dialog opens.
                    this.UnsiteModalUserControl(sitedControl);

                    if (changedLIMs != null)
                    {
                        foreach (clsLineItemMaster oChangedLim in changedLIMs)
                        {
                            // Each changed line goes through the same new/edit path as a single
                            // configured line, so margins and the grid are updated the same way.
                            this.AfterConfigureLine(oChangedLim);
                        }
                    }

                    m_oProgrammingPoints.AfterGlobalChanges(m_oQuote, AppObject);

                    // during assessment configurator evaluation, only "configuration without defaults issues" and "Missing Part Numbers"
                    // are critical issues that will result in an invalid line, so check the results for only those types of properties
                    List<Guid> linesWithCriticalResults = new List<Guid>();
                    // Collects the line IDs whose global-change results include either critical
                    // source type. Only those lines are listed in the results dialog.
                    foreach (KeyValuePair<Guid, GlobalChangesResultInfoList> kvGCResults in results)
                    {
                        if (kvGCResults.Value.Any(r => r.SourceType == GlobalChangeResultSource.ConfigurationWithoutDefaults || r.SourceType == GlobalChangeResultSource.MissingPartNumbers))
                        {
                            linesWithCriticalResults.Add(kvGCResults.Key);
                        }
                    }

                    if (linesWithCriticalResults.Count > 0)
                    {
                        var oDlg = new ucGlobalChangeResults(FormStyles, m_oQuote, linesWithCriticalResults, this);
                        await this.RunModalDialogControlAsync(oDlg);
                    }
                }
            }
        }

        /// <summary>
        /// Formats the progress message with the line number, its index and the total. State must
        /// be the ucSignificantOperation passed to the workflow.
        /// </summary>
        private void UpdateApplyGlobalChangeThreadedDialog(int Index, int Max, int LineNumber, object State)
        {
            ((ucSignificantOperation)State).SetCurrentState(string.Format(CenterpointResources.Strings.ApplyingGlobalChangesToLine, LineNumber, Index, Max));
        }


        /// <summary>
        /// Acts by view. In the grid view, if no line was edited yet, the current product's last
        /// line becomes the template. The BeforeTQNewAssessmentLine hook can veto the new line.
        /// With a template, Yes copies it, No starts blank and Cancel does nothing. The quote list
        /// creates a quote, and the project list opens project information. Other views do nothing.
        /// </summary>
        async private void btnNewObject_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            if (m_eCurrentFormView == CurrentFormView.AssessmentLineGrid)
            {
                // Each null check guards the next lookup, and a product with zero lines leaves no
                // template.
                if (ctlGrid.MostRecentlyEditedLine == null && ctlGrid.m_oProductInfo != null && ctlGrid.CurrentProduct != null && ctlGrid.m_oProductInfo[ctlGrid.CurrentProduct].LineCount() > 0)
                { ctlGrid.MostRecentlyEditedLine = ctlGrid.m_oProductInfo[ctlGrid.CurrentProduct].GetLines().Last<CommonLibrary.Quotation.clsLineItemMaster>(); }
                WeltaRia.ProgrammingPoints.BeforeTQNewAssessmentLineParam beforeTQNewAssessmentLineParams = new ProgrammingPoints.BeforeTQNewAssessmentLineParam(AppObject, m_oQuote);
                if (m_oProgrammingPoints.BeforeTQNewAssessmentLine(beforeTQNewAssessmentLineParams))
                {
                    if (ctlGrid.MostRecentlyEditedLine == null)
                    {
                        // The grid's current brand ID is cast to int for the configurator call.
                        RunAssessmentConfiguratorForNewLine(false, false, false, (int)ctlGrid.CurrentBrandId);
                    }
                    else
                        {
                        DialogResult copyMostRecentlyEditedLineRes = await ShowMessageBoxAsync(WeltaRia.CenterpointResources.Strings.TQ4WinOSCopyTheLastLine, MessageBoxButtons.YesNoCancel);
                        if (copyMostRecentlyEditedLineRes != System.Windows.Forms.DialogResult.Cancel)
                        { RunAssessmentConfiguratorForNewLine(copyMostRecentlyEditedLineRes == System.Windows.Forms.DialogResult.Yes, false, false, (int)ctlGrid.CurrentBrandId); }
                    }
                }
            }
            else if (m_eCurrentFormView == CurrentFormView.QuoteList)
            { await NewQuoteFromQuoteListAsync(); }
            else if (m_eCurrentFormView == CurrentFormView.ProjectList)
            { ShowProjectInformationView(true); }
        }

        /// <summary>
        /// A starter quote on the list supplies the quote and its relationship directly. Otherwise
        /// a fresh quote is generated from the current project. Either way it opens in quote-level
        /// editing with the matching context.
        /// </summary>
        private async System.Threading.Tasks.Task NewQuoteFromQuoteListAsync()
        {
            ucTouchQuoteAssessmentQuotes _ctlQuote3QuoteList = (ucTouchQuoteAssessmentQuotes)ctlProjectQuotes;
            CommonLibrary.Quotation.clsQuotation oQuote;
            QuoteRelationShip oQR;
            EditQuoteContext context;
            if (_ctlQuote3QuoteList.UsingStarterQuote)
            {
                var quoteModel = _ctlQuote3QuoteList.GetSingleQuoteViewModel();
                oQuote = quoteModel.Quote; 
                oQR = quoteModel.Relationship; 
                context = EditQuoteContext.StarterQuote;
            }
            else
            {
                GenerateNewQuote(m_oQuote, out oQuote, out oQR);
                context = EditQuoteContext.NewQuote;
            }

            await DoEditQuoteLevelInfoAsync(oQuote, oQR, context, null);
        }


        #region Quote methods

        /// <summary>
        /// Creates a relationship under a new Guid, then builds the quote from the relationship's
        /// child ID and name, with an empty quote number. It copies the project info, marks the
        /// quote as an Assessment, stamps it with the current user and machine, and links it back
        /// through ParentQuotes.
        /// </summary>
        void GenerateNewQuote(CommonLibrary.Quotation.clsQuotation SourceProject, out CommonLibrary.Quotation.clsQuotation NewQuote, out QuoteRelationShip oNewQR)
        {
            GenerateQuoteRelationshipForNewOrCopyQuote(SourceProject, Guid.NewGuid(), out oNewQR);
            NewQuote = new CommonLibrary.Quotation.clsQuotation()
            {
                QuotationID = oNewQR.ChildID,
                QuotationName = oNewQR.ChildQuoteName,
                QuoteNumber = string.Empty
            };
            BusinessLogic.CopyProjectInfoToQuote(SourceProject, NewQuote);
            NewQuote.TouchQuote.QuoteType = CommonLibrary.TabletQuoteType.Assessment;

            // pit is a value filled field by field before being stored on the quote.
            CommonLibrary.Quotation.PersonalInfoTag pit;
            pit.gUserID = AppObject.User.UserID;
            pit.gMachineID = AppObject.User.MachineID;
            NewQuote.PIT = pit;
            NewQuote.ParentQuotes.Add(oNewQR);

            // Preferences are applied last, after the project info copy and the quote type are
            // set.
            ZALDETIA.ApplicationObject.QuotePreferencesHelper.SetQuotePreferences(NewQuote, AppObject);
        }

        #endregion

        #endregion

    }
}
