/*
 * Helper members of the main form that gate and carry out quote actions. They check open-quote
 * limits against m_oCQ, route a custom toolbar button through programming-point hooks, toggle the
 * printing controls and save quotes for SKU use. Most decisions read AppObject and its User and
 * AppConfig. A blocked action shows a message box and then returns false or returns early, so
 * callers should stop when they get false.
 */
#pragma warning disable IDE1006 // Naming Styles

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;
using WeltaRia.CenterpointQuoteControls;
using WeltaRia.ProgrammingPoints;
using WeltaRia.CenterpointResources;
using ZALDETIA.UserManagement;
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using MessageBox = System.Windows.Forms.MessageBox;

namespace WeltaRia.ClientApplication
{
    /// <summary>
    /// Summary description for Form1.
    /// </summary>
    public partial class Form1 : System.Windows.Forms.Form
    {
#region " Class-Level Variables "

        /// <summary>
        /// Static, so one value is shared by every Form1 instance; the name starts empty and the
        /// salt and hashed password start null.
        /// </summary>
        private static string m_sUserName = "";
        private static byte[] m_btSalt = null;
        private static byte[] m_btHashedPassword = null;

        /// <summary>
        /// Outcome codes for a login attempt; the values are the defaults 0 to 3 in declaration
        /// order.
        /// </summary>
        private enum LoginResult
        {
            Success,
            Cancel,
            RunAutoloader,
            AutoloaderUpdatesNeeded
        }

#endregion

#region " Nested Types "

        /// <summary>
        /// Choices for saving when a quote is printed; None is 0 and the three save variants
        /// follow.
        /// </summary>
        private enum AutoSaveOnPrintQuoteType
        {
            None,
            AutoSaveYesNoHard,
            AutoSaveYesNoSoft,
            AutoSave
        }

        /// <summary>
        /// Results of submitting an order; OrderUnsuccessful is first and so is the default value
        /// 0.
        /// </summary>
        private enum OrderSubmittalResult
        {
            OrderUnsuccessful,
            OrderSuccessful,
            OrderQueued
        }

        /// <summary>
        /// Delegate types that name each method signature the form passes as a delegate, such as a
        /// quote ID with copy options.
        /// </summary>
        private delegate void BoolDelegate(bool boolvalue);
        private delegate bool CopyLineAcrossQuotesDelegate(System.Guid originID, System.Guid targetID, QuoteCopyOptions options);
        private delegate System.Guid CopyQuoteDelegate(System.Guid guid, QuoteCopyOptions Options);
        private delegate void CreateQuoteDelegate(QuoteInputData InputData);
        private delegate void EditLineDelegate(QuoteInputData InputData);
        private delegate bool GuidBoolDelegateReturnBool(System.Guid guid, bool b);
        private delegate void GuidDelegate(System.Guid guid);
        private delegate bool GuidDelegateReturnBool(System.Guid guid);
        private delegate void NoParmDelegate();
        public delegate void OnAfterRecieveMessageFromThread();
        private delegate void OpenQuoteDelegate(System.Guid guid, bool b);
        private delegate bool TemplateChangesDelegate(System.Guid QuoteID, List<System.Guid> TemplatesToCopy, TemplateLineItemInfoList TemplateQuantityChanges);
        private delegate void UpdatePODelegate(System.Guid QuoteID, int PONumber);
        private delegate void UpdateStatusPanelDelegate(string Text);

#endregion

        /// <summary>
        /// Returns false when another quote may not be opened, after telling the user why. The
        /// limit is the user's OpenQuoteLimit when it is above zero and below the configured limit;
        /// otherwise it is the configured limit. The configured limit is TerminalQuoteOpenLimit in
        /// a terminal session and QuoteOpenLimit otherwise. Example: a user limit of 3 with a
        /// configured limit of 5 gives 3, and 3 open quotes hits it. A user limit of 0 or 7 with a
        /// configured limit of 5 gives 5. Vendor mode also hits the limit as soon as one quote is
        /// open.
        /// </summary>
        private bool CanOpenQuote()
        {
            // check for quote limit
            if ((!ZALDETIA.CommonLibrary.TerminalServer.TerminalServer.IsTerminalSession()
                && (AppObject.User.ApplicationPreferences.OpenQuoteLimit > 0
                && AppObject.User.ApplicationPreferences.OpenQuoteLimit < AppObject.AppConfig.QuoteOpenLimit
                    ? AppObject.User.ApplicationPreferences.OpenQuoteLimit
                    : AppObject.AppConfig.QuoteOpenLimit) <= m_oCQ.Count)
                || (ZALDETIA.CommonLibrary.TerminalServer.TerminalServer.IsTerminalSession()
                    && (AppObject.User.ApplicationPreferences.OpenQuoteLimit > 0
                    && AppObject.User.ApplicationPreferences.OpenQuoteLimit < AppObject.AppConfig.TerminalQuoteOpenLimit
                        ? AppObject.User.ApplicationPreferences.OpenQuoteLimit
                        : AppObject.AppConfig.TerminalQuoteOpenLimit) <= m_oCQ.Count)
                || (AppObject.VendorMode && m_oCQ.Count == 1))
            {
                // Vendor mode is tested first, so a vendor never gets the auto-close path below.
                if (AppObject.VendorMode)
                {
                    MessageBox.Show(System.String.Format(
                        Strings.ThereIsCurrentlyAQuoteOpenUnableToAddMoreQuotesWhenRunningAsAVendor,
                        AppObject.AppConfig.SystemNameRetailQuoteSingular, AppObject.AppConfig.SystemNameRetailQuotePlural),
                        System.String.Format(Strings.QuoteLimitReached, AppObject.AppConfig.SystemNameRetailQuoteSingularCaps),
                        MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return false;
                }
                else if (m_oCQ.Count == 1)
                {
                    // With exactly one quote open, the limit is met by closing that quote quietly
                    // instead of refusing. Only the first key is visited, and a successful close
                    // falls through to return true.
                    foreach (System.Guid guid in m_oCQ.Keys)
                    {
                        if (!Current_CloseQuote(false, false, m_oCQ[guid].oCurrentOpenQuote))
                            return false;
                        else
                            break;
                    }
                }
                else
                {
                    string sCaption = System.String.Format(Strings.QuoteLimitReached, AppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
                    string sMessage = System.String.Empty;

                    // A translated message from TranslationConfig wins when non-empty; it is
                    // formatted with the count only, while the fallback also gets the plural quote
                    // name.
                    if (!System.String.IsNullOrEmpty(AppObject.TranslationConfig.ThereAreCurrentlyCountOpenQuotesCloseSomeQuotesThenTryAgain))
                        sMessage = System.String.Format(
                            AppObject.TranslationConfig.ThereAreCurrentlyCountOpenQuotesCloseSomeQuotesThenTryAgain, m_oCQ.Count);
                    else
                        sMessage = System.String.Format(
                            Strings.ThereAreCurrentlyCountOpenQuotesCloseSomeQuotesThenTryAgain, m_oCQ.Count,
                            AppObject.AppConfig.SystemNameRetailQuotePlural);

                    MessageBox.Show(sMessage, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Handles the mnuToolsSupportUser Menu item click.
        /// </summary>
        private void mnuToolsSupportUser_Click(object sender, EventArgs e)
        {
            FormImpersonateUser oFormImpersonateUser = new FormImpersonateUser();
            oFormImpersonateUser.Initialize(AppObject.AppConfig, AppObject.User);

            if (oFormImpersonateUser.ShowDialog(this) == DialogResult.OK)
            {
                // Only an OK result acts; the chosen user's name, salt and hashed password go to
                // Current_LogOff with the last flag true.
                this.Current_LogOff(oFormImpersonateUser.ImpersonateUserName, oFormImpersonateUser.ImpersonateUserSalt, oFormImpersonateUser.ImpersonateUserHashedPassword, true);
            }
        }

        /// <summary>
        /// This method will enable or disable the PrintQuote UI
        /// </summary>
        /// <param name="bEnable"></param>
        private void EnablePrinting(bool bEnable)
        {
            // enable or disable the UI for the PrintQuote function
            this.toolBarButtonPrint.Enabled = bEnable;
            // All three print controls change together; IsPrintingEnabled below reads only the two
            // toolbar buttons and counts either one being enabled.
            this.toolBarButtonPrintNoDropdown.Enabled = bEnable;
            this.mnuPrintReport.Enabled = bEnable;
        }

        /// <summary>
        /// Tells if the PrintQuote function is currently enabled
        /// </summary>
        private bool IsPrintingEnabled => this.toolBarButtonPrint.Enabled || this.toolBarButtonPrintNoDropdown.Enabled;

        /// <summary>
        /// Tells if the PrintQuote UI is visible
        /// </summary>
        private bool IsPrintingVisible => this.toolBarButtonPrint.Visible || this.toolBarButtonPrintNoDropdown.Visible;

        /// <summary>
        /// Runs the first custom toolbar button through two programming-point hooks. The
        /// before-hook's flags can demand the open-quote check and a consistency check, and either
        /// one ends the click when it fails. The main hook then sets a ReturnCode that picks the
        /// follow-up action.
        /// </summary>
        private void toolBarButtonCustom1_Click(object sender, EventArgs e)
        {
            // The finally block restores the default cursor, so every early return puts it back.
            Cursor.Current = Cursors.WaitCursor;

            try
            {
                // Begin Extension point code
                BeforeCustomToolbarButtonClickParams oBeforeCustomToolbarButtonClickParams = new(AppObject);

                this.m_oProgrammingPoints.BeforeCustomToolbarButton1Click(oBeforeCustomToolbarButtonClickParams);

                if (oBeforeCustomToolbarButtonClickParams.PerformCheckForCanOpenQuote)
                {
                    if (!CanOpenQuote())
                    {
                        return;
                    }
                }

                // If we need to perform the consistency check
                if (oBeforeCustomToolbarButtonClickParams.RunConsistencyCheck)
                {
                    // If the configurator setting or the user security setting to use the attribute sign off form are turned on
                    if (this.AppObject.AppConfig.UseAttributeDisplaySignOffForm || AppObject.User.ValidateSecurity("UseAttributeDisplaySignOffForm"))
                    {
                        // Passing true asks CheckConsistency for the sign-off form; it is chosen
                        // when either the configuration or the user's security setting enables it.
                        if (!this.CheckConsistency(m_oQuoteControl.CurrentQuote, true))
                        {
                            return;
                        }
                        else
                        {
                            // m_bAttributeConsistencyChecked is set only after a passing check and
                            // is never cleared here.
                            this.m_bAttributeConsistencyChecked = true;
                        }
                    }
                    else
                    {
                        if (!this.CheckConsistency(m_oQuoteControl.CurrentQuote, false))
                        {
                            return;
                        }
                        else
                        {
                            this.m_bAttributeConsistencyChecked = true;
                        }
                    }
                }

                CustomToolbarButtonClickParams oCustomToolbarButtonClickParams = new(AppObject);
                // The main hook sees the project list and the current quote; it returns its
                // request in ReturnCode and, for new quotes, the names in QuoteInformation.
                oCustomToolbarButtonClickParams.ProjectList = projectControl1.Projects;
                oCustomToolbarButtonClickParams.Quote = m_oQuoteControl.CurrentQuote;

                this.m_oProgrammingPoints.CustomToolbarButton1Click(oCustomToolbarButtonClickParams);

                // Codes not listed leave the form as it is. The two new-quote codes differ only in
                // the third argument, which is true for the clone variant. Neither calls
                // CanOpenQuote here; the only such check is the earlier one requested by the
                // before-hook.
                switch (oCustomToolbarButtonClickParams.ReturnCode)
                {
                    case CustomActionCode.PerformCheckForCanOpenQuoteAndCallNewQuote:
                        this.Current_NewQuote(oCustomToolbarButtonClickParams.QuoteInformation.ProjectName,
                            oCustomToolbarButtonClickParams.QuoteInformation.QuoteName, false, new ChildQuoteTypes(), System.Guid.Empty, true, System.Guid.Empty);
                        break;
                    case CustomActionCode.PerformCheckForCanOpenQuoteAndCallNewQuoteUsingClone:
                        this.Current_NewQuote(oCustomToolbarButtonClickParams.QuoteInformation.ProjectName,
                            oCustomToolbarButtonClickParams.QuoteInformation.QuoteName, true, new ChildQuoteTypes(), System.Guid.Empty, true, System.Guid.Empty);
                        break;
                    case CustomActionCode.RefreshLinesForCurrentQuote:
                        // The lines are refreshed first, then the quote is flagged dirty, passing
                        // itself as the quote argument.
                        m_oQuoteControl.RefreshLines(m_oQuoteControl.CurrentQuote);
                        m_oQuoteControl.CurrentQuote.OnSetQuoteDirty(true, m_oQuoteControl.CurrentQuote);
                        break;
                    case CustomActionCode.CloseCurrentQuote:
                        // Called with no arguments, unlike the three-argument call in
                        // CanOpenQuote.
                        this.Current_CloseQuote();
                        break;
                }
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
        }

        //IsShowInstallationCharges
        private bool IsShowInstallationCharges()
        {
            // Starts from network availability. OptOut, or any method other than OptIn, leaves
            // that value as it is. OptIn also requires fIsManufacturer to be false, so an
            // available network with OptIn and a manufacturer gives false.
            bool bIsShowInstallationCharges = AppObject.NetworkIsAvailable;
            if (AppObject.AppConfig.LineLevelInstallChargeMethod == InstallationChargeMethod.OptOut)
            {
            }
            else if (AppObject.AppConfig.LineLevelInstallChargeMethod == InstallationChargeMethod.OptIn)
            {
                bIsShowInstallationCharges &= !fIsManufacturer; // Not fIsManufacturer
            }
            return bIsShowInstallationCharges;
        }

        /// <summary>
        /// True only for a user who is neither a manufacturer nor in vendor mode, when the
        /// configuration enables the TouchQuote application and the user passes the named security
        /// check.
        /// </summary>
        private bool UseTouchQuoteForWindows() =>
            !(AppObject.User.Manufacturer || AppObject.VendorMode) &&
            AppObject.AppConfig.UseTouchQuoteForWindowsApplication &&
            AppObject.User.ValidateSecurity("UseTouchQuoteForWindowsAndCenterpointApplications");

        /// <summary>
        /// Saves the quote, then validates it for SKU use. Only if both succeed does it gather up
        /// to four filter values through the programming points and store them. Manufacturers store
        /// through RemoteDataAccessSQL and other users through RemoteDataAccess. Storing the
        /// filters does not change the returned result, which is false when the save or the
        /// validation fails.
        /// </summary>
        private bool SaveQuoteToSKU(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote)
        {
            bool result = false;
            result = Current_SaveQuote(quote);

            if (result)
            {
                var getParameters = new ValidateQuoteForSKUSaveParameters(AppObject, quote);
                result = QuoteHelper.ValidateQuoteForSKUSave(getParameters, m_oProgrammingPoints);

                // An error message is shown whenever one is set, even when validation returned
                // true.
                if (!string.IsNullOrEmpty(getParameters.ErrorMessage))
                {
                    System.Windows.Forms.MessageBox.Show(getParameters.ErrorMessage);
                }
            }

            if (result)
            {
                var getParameters = new GetConfigurableFilterValuesForProductBuilderParameters(AppObject, quote);
                QuoteHelper.GetConfigurableFilterValuesForProductBuilder(getParameters, m_oProgrammingPoints);

                if (AppObject.User.Manufacturer)
                {
                    AppObject.RemoteDataAccessSQL.SaveSKUFilteringInformation(quote, getParameters.FilterOption1, getParameters.FilterOption2, getParameters.FilterOption3, getParameters.FilterOption4);
                }
                else
                {
                    AppObject.RemoteDataAccess.SaveSKUFilteringInformation(quote, getParameters.FilterOption1, getParameters.FilterOption2, getParameters.FilterOption3, getParameters.FilterOption4);
                }
            }
            return result;
        }

        /// <summary>
        /// Borderless black form that fills the screen above other windows; the constructor calls
        /// Show, so creating one displays it at once.
        /// </summary>
        private class Effect : Form
        {
            public Effect()
            {
                this.WindowState = FormWindowState.Maximized;
                this.BackColor = System.Drawing.Color.Black;
                this.FormBorderStyle = FormBorderStyle.None;
                this.TopMost = true;
                this.Show();
            }

        }
    }
}
#pragma warning restore IDE1006 // Naming Styles
