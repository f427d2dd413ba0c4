/*
 * Runs Form1's actions on a quote picked from outside the open editing session: starting the
 * integration manager, "update DP", price and PK updates, line item updates, import from the
 * server, removing certification, setting the read-only flag and creating alternates. Most update
 * actions take one of two paths. If the quote is open (present in m_oCQ), it is changed in memory,
 * marked Heavy dirty and redrawn, and its extra pricing and setup charges are recalculated without
 * saving. Otherwise it is loaded through oSQO.LoadQuote, converted, repriced and written back with
 * oSQO.SaveQuote. Programming point hooks run before and after PK updates and before saves. For
 * manufacturers, remote changes follow a fixed order: exclusive lock, change, server-time stamp,
 * download message, unlock.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.UI;
using ZALDETIA.CustomUIFramework;
using WeltaRia.ClientApplication.CustomUI;
using WeltaRia.ProgrammingPoints;
using WeltaRia.CenterpointResources;
using ZALDETIA.RemoteDataAccess;
using ZALDETIA.UpdatePK;

namespace WeltaRia.ClientApplication{
    public partial class Form1 : Form{

        #region Integration Manager

        /// <summary>
        /// Opens the integration manager only when the quote control has no current quote.
        /// Otherwise it asks the user to close the open quote first, with the retail quote system
        /// name in the caption.
        /// </summary>
        void IntegrationManagerMenu_Click(object sender, EventArgs e)
        {
            if (m_oQuoteControl.CurrentQuote == null)
            {
                FormMain criDoPo = new FormMain(AppObject);
                // The handler is attached before ShowDialog, so any QuoteSelected raised by the
                // modal form reaches OnSelectedQuoteIntegrationManager.
                criDoPo.QuoteSelected += OnSelectedQuoteIntegrationManager;
                criDoPo.ShowDialog(this);
            }
            else
                ZALDETIABox.Show(Strings.CloseOpenQuoteBeforeRunningIntegrationManager,
                            string.Format(Strings.OpenQuote,
                                          AppObject.AppConfig.SystemNameRetailQuoteSingularCaps));
        }
        #endregion        

        #region External Quote Operations
        /// <summary>
        /// Runs "update DP" for one quote. An open quote is converted in memory and redrawn but not
        /// saved here. A quote that is not open is loaded, converted, repriced and saved. If the ID
        /// is not open and LoadQuote returns null, nothing happens and no message is shown.
        /// </summary>
        public void OnUpdateDP(Guid QuoteID)
        {
            if (m_oCQ.ContainsKey(QuoteID))
            {

                CurrentQuote cq2 = m_oCQ[QuoteID];
                // Editable means not read-only, or read-only with the user holding
                // ModifyReadOnlyQuotes. Archived quotes are refused even for that user, and any
                // refusal shows the read-only message.
                if ((!cq2.oCurrentOpenQuote.ReadOnly || AppObject.User.ValidateSecurity("ModifyReadOnlyQuotes")) && cq2.oCurrentOpenQuote.Status != QuoteStatus.Archived)
                {
                    // Cancelling this confirmation, or the keep-prices dialog below, returns
                    // before anything is changed.
                    if (ZALDETIABox.Show(Strings.AreYouSureYouWantToUpdateAllLinesInThisQuote, Strings.UpdateQuote, MessageBoxButtons.OKCancel) != DialogResult.OK) return;
                    //User Machine Prefs checkbox keep custom prices and transfer to new PK
                    bool keepCustomPriceMods;
                    bool keepCustomPrices;
                    // The dialog may offer keeping custom page/print overrides only when the user
                    // holds EditDlrPrice or EditCustomPriceMods.
                    bool keepCustomPagePrintOverrides = AppObject.User.ValidateSecurity("EditDlrPrice") || AppObject.User.ValidateSecurity("EditCustomPriceMods");

                    // Fills keepCustomPrices and keepCustomPriceMods from the user's choice. Both
                    // are used only after an OK result.
                    if (FormPriceOverRide.DetermineIfKeepOverridePricesQuote(cq2.oCurrentOpenQuote, AppObject.User.ApplicationPreferences, AppObject.AppConfig, keepCustomPagePrintOverrides, this, false, true, out keepCustomPrices, out keepCustomPriceMods) != DialogResult.OK)
                        return;

                    // The eighth argument is true here because the quote is open, and false in the
                    // closed-quote branch below. Only an OK result continues, and the trailing out
                    // value is discarded.
                    if (PerformUpdatePKConversion(cq2.oCurrentOpenQuote, keepCustomPrices, true, false, keepCustomPriceMods, 
                                                                                            UpdateLocations.UpdateDP, false, true, LineItemsOutOfDateReason.None,
                                                                                            out bool _)
                        ==
                        DialogResult.OK)
                    {

                        // Sets the form-level mbUpdatePricing flag and marks the session entry
                        // Heavy dirty before the redraw. Nothing is saved on this path.
                        mbUpdatePricing = true;
                        cq2.eIsDirty = DirtyStatus.Heavy;
                        Form_UpdateTheWorld(cq2.oCurrentOpenQuote);


                        // Extra pricing may be absent for a quote, so it is null-checked before
                        // LineItemEdited(Guid.Empty) is called. Setup charges are recalculated
                        // either way.
                        if (m_oQuoteControl.GetExtraPricing(cq2.oCurrentOpenQuote.QuotationID) != null)
                        {
                            m_oQuoteControl.GetExtraPricing(cq2.oCurrentOpenQuote.QuotationID).LineItemEdited(Guid.Empty);
                        }
                        m_oQuoteControl.CalculateSetupCharges(cq2.oCurrentOpenQuote.QuotationID);
                        // fire after update PK programming point
                        m_oProgrammingPoints.AfterQuoteUpdatePK(new BeforeAndAfterQuoteUpdatePKInfo(AppObject, cq2.oCurrentOpenQuote, keepCustomPrices));
                    }

                }
                else
                {
                    ShowErrorMessageWithTranslator();
                }
            }
            else
            {
                bool Ok2Procceed = true;
                // The quote is not open, so it is loaded from storage instead. A null result ends
                // the method without a message.
                clsQuotation oq = oSQO.LoadQuote(QuoteID, false, false, AppObject.AppConfig.ApplicationName, false);
                if (oq != null)
                {

                    if ((!oq.ReadOnly || AppObject.User.ValidateSecurity("ModifyReadOnlyQuotes")) && oq.Status != QuoteStatus.Archived)
                    {


                        //check if there are missing PKs...
                        ArrayList MissingPK = new ArrayList();

                        // A line's configurator version is recorded only when CheckForPKVersion
                        // reports its PK version absent locally for that line's brand, the user
                        // may download it, and it is not already listed. For example, three lines
                        // sharing one missing, downloadable version add a single entry.
                        foreach (clsLineItemMaster m_Lineitem in oq.LineItemMasters)
                        {
                            List<int> brandList = new List<int>();
                            brandList.Add(m_Lineitem.BrandID);

                            if (!AppObject.LocalDataAccess.CheckForPKVersion(m_Lineitem.ConfiguratorID, m_Lineitem.ProductKnowledgeVer, false, false, brandList) &&
                                    IHavePermissionToDownloadPK(m_Lineitem.ConfiguratorVersion) &&
                                        !MissingPK.Contains(m_Lineitem.ConfiguratorVersion))
                                MissingPK.Add(m_Lineitem.ConfiguratorVersion);

                        }
                        // Any recorded version blocks the update with an error message. Versions
                        // the user may not download are never recorded, so they do not block it.
                        if (MissingPK.Count > 0)
                        {
                            Ok2Procceed = false;
                        }

                        if (Ok2Procceed)
                        {
                            if (ZALDETIABox.Show(Strings.AreYouSureYouWantToUpdateAllLinesInThisQuote, Strings.UpdateQuote, MessageBoxButtons.OKCancel) != DialogResult.OK) return;
                            //User Machine Prefs checkbox keep custom prices and transfer to new PK
                            bool keepCustomPriceMods;
                            bool keepCustomPrices;
                            bool keepCustomPagePrintOverrides = AppObject.User.ValidateSecurity("EditDlrPrice") || AppObject.User.ValidateSecurity("EditCustomPriceMods");

                            if (FormPriceOverRide.DetermineIfKeepOverridePricesQuote(oq, AppObject.User.ApplicationPreferences, AppObject.AppConfig, keepCustomPagePrintOverrides, this, false, true, out keepCustomPrices, out keepCustomPriceMods) != DialogResult.OK)
                                return;

                            // Only this closed-quote path applies the quote header's settings to
                            // user security, and it does so before conversion.
                            UpdateUserSecurityWithQuoteHeaderSettings(oq, false);
                            if (PerformUpdatePKConversion(oq, keepCustomPrices, true, false, keepCustomPriceMods,
                                                                                            UpdateLocations.UpdateDP, false, false, LineItemsOutOfDateReason.None,
                                                                                            out bool _)
                                ==
                                DialogResult.OK)
                            {
                                // The wait cursor covers repricing, the header refresh (done only
                                // when QuoteHeaderXML exists), both programming points and the
                                // save.
                                Cursor.Current = Cursors.WaitCursor;
                                UpdateQuotePricing(oq);
                                if (oq.QuoteHeader.QuoteHeaderXML != null)
                                {
                                    UpdateQuoteHeaderForPK(oq);
                                }
                                // AfterQuoteUpdatePK fires before BeforeQuoteSaveEvent, and both
                                // fire before SaveQuote. Any change a handler makes to oq is
                                // therefore included in what is saved.
                                m_oProgrammingPoints.AfterQuoteUpdatePK(new BeforeAndAfterQuoteUpdatePKInfo(AppObject, oq, keepCustomPrices));
                                m_oProgrammingPoints.BeforeQuoteSaveEvent(new SaveQuoteInfo(AppObject, oq));

                                // The success message is shown only after SaveQuote returns.
                                oSQO.SaveQuote(oq, true, true);
                                Cursor.Current = Cursors.Default;
                                ZALDETIABox.Show(Strings.QuoteUpdated, Strings.UpdatePK);
                            }
                        }
                        else
                        {
                            ZALDETIABox.Show(Strings.ERRORCannotUpdateQuotePKForSomeOfTheLinesIsMissing, Strings.UpdateQuote);
                        }
                    }
                    else
                    {
                        ShowErrorMessageWithTranslator();
                    }
                }
            }
        }

        /// <summary>
        /// Builds the read-only error text from the default string, formatted with the singular
        /// retail quote system name. When TranslationConfig.ThisQuoteIsReadOnly is non-empty, that
        /// text replaces it entirely.
        /// </summary>
        private void ShowErrorMessageWithTranslator()
        {
            String str = string.Format(Strings.ThisQuoteIsReadOnly2, AppObject.AppConfig.SystemNameRetailQuoteSingular);
            if (!string.IsNullOrEmpty(AppObject.TranslationConfig.ThisQuoteIsReadOnly))
                str = AppObject.TranslationConfig.ThisQuoteIsReadOnly;
            ZALDETIABox.Show(str, Strings.Error);
        }

        /// <summary>
        /// Runs the UpdateQuotePrice programming point on an open quote and returns its result. A
        /// quote that is not open gets a message and false. Read-only status is not checked here.
        /// </summary>
        public Boolean OnUpdatePrice(Guid QuoteID)
        {
            Boolean Success = false;
            if (m_oCQ.ContainsKey(QuoteID))
            {
                clsQuotation oQuote;
                CurrentQuote cq2 = m_oCQ[QuoteID];
                oQuote = m_oCQ[QuoteID].oCurrentOpenQuote;
                // For quotes with a contract date (anything but DateTime.MinValue), price fields
                // are set with (false, true, true) before the programming point and (true, false,
                // true) after it, bracketing the price change.
                if (oQuote.ContractDate != DateTime.MinValue)
                {
                    MasterControlQoute.LockUnlockPriceFieldsForUpdatePK(AppObject, oQuote, false, true, true);
                }
                UpdateQuotePriceInfo updateInfo = new UpdateQuotePriceInfo(oQuote, AppObject);

                // Success comes only from the programming point. If it returns false, the quote is
                // not marked dirty or redrawn, but the price field call after it still runs.
                Success = m_oProgrammingPoints.UpdateQuotePrice(updateInfo);
                if (oQuote.ContractDate != DateTime.MinValue)
                {
                    MasterControlQoute.LockUnlockPriceFieldsForUpdatePK(AppObject, oQuote, true, false, true);
                }
                // The refresh matches OnUpdateDP's open path: Heavy dirty, redraw, extra pricing
                // and setup charges. It differs in one way: mbUpdatePricing is not set here.
                if (Success)
                {
                    cq2.eIsDirty = DirtyStatus.Heavy;
                    Form_UpdateTheWorld(cq2.oCurrentOpenQuote);
                    if (m_oQuoteControl.GetExtraPricing(cq2.oCurrentOpenQuote.QuotationID) != null)
                    {
                        m_oQuoteControl.GetExtraPricing(cq2.oCurrentOpenQuote.QuotationID).LineItemEdited(Guid.Empty);
                    }
                    m_oQuoteControl.CalculateSetupCharges(cq2.oCurrentOpenQuote.QuotationID);
                }
            }
            else
                ZALDETIABox.Show(Strings.YouCannotUpdatePricesForAQuoteThatIsNotOpen, Strings.UpdatePrice);
            return Success;
        }

        /// <summary>
        /// Convert a Quote from a lower version PK to a higher version PK
        /// </summary>
        /// <param name="gQuoteID">Quote GUID</param>
        /// <param name="DisplayUI">Flag to display intermediate user interfaces</param>
        /// <returns>False if the conversion has failed or was not performed due to user intervention</returns>
        public bool OnUpdatePK(Guid gQuoteID, bool DisplayUI)
        {
            // With PKUpdateCustomerPricePromptFromTree on, the request goes entirely to
            // UpdatePKAndLockPricing and DisplayUI is ignored. Otherwise the full overload runs
            // with no legacy quote and both pricing flags false.
            if (AppObject.AppConfig.PKUpdateCustomerPricePromptFromTree)
            {
                // If PKUpdateCustomerPricePromptFromTree programming point is set then we will set UpdateLocations as POWindow
                return UpdatePKAndLockPricing(UpdateLocations.POWindow, gQuoteID);
            }
            return OnUpdatePK(gQuoteID, DisplayUI, false, null, false, false);
        }

        /// <summary>
        /// Convert a Quote from a lower version PK to a higher version PK
        /// </summary>
        /// <param name="gQuoteID">Quote GUID</param>
        /// <param name="DisplayUI">Flag to display intermediate user interfaces</param>
        /// <returns>False if the conversion has failed or was not performed due to user intervention</returns>
        public bool OnUpdatePK(Guid gQuoteID, bool DisplayUI, bool ShowUpdateLinesOnlyOption, clsQuotation oUpdateQuote, bool updateCustomerPrices, bool updatePreview)
        {
            // success stays false on every early return, cancellation or failed conversion. It
            // becomes true on the legacy and closed paths, or takes AfterQuoteUpdatePK's return
            // value on the open path.
            bool success = false;
            DialogResult ret;
            Boolean isUpdatePricing = false;
            // A non-null oUpdateQuote is processed in memory without being looked up in m_oCQ. On
            // that path it is neither saved nor redrawn here.
            Boolean isLegacyQuote = oUpdateQuote != null;
            
            if (m_oCQ.ContainsKey(gQuoteID) || isLegacyQuote)
            {
                // For an open quote, this placeholder is replaced by the m_oCQ entry, and the
                // entry's quote becomes oUpdateQuote.
                var cq = new CurrentQuote();
                if (isLegacyQuote == false)
                {
                    cq = m_oCQ[gQuoteID];
                    oUpdateQuote = cq.oCurrentOpenQuote;
                }

                // VerifyLatestPKVersion must pass first. If it fails, the method returns false
                // without a message of its own.
                if (!VerifyLatestPKVersion(oUpdateQuote, false)) return false;

                AppObject.GetQuoteDirtyData(oUpdateQuote);

                // This first BeforeQuoteUpdatePK call passes null for keep-prices, so a handler
                // can stop the update before any prompt. A second call after the keep-prices
                // dialog passes the chosen value.
                if (m_oProgrammingPoints.BeforeQuoteUpdatePK(new BeforeAndAfterQuoteUpdatePKInfo(
                        AppObject, oUpdateQuote, null)) == false)
                    return false;

                // This check is stricter than OnUpdateDP's: IsQuoteReadonlyForUpdatePK also blocks
                // checked-out quotes for users without ReOrderQuote.
                if (IsQuoteReadonlyForUpdatePK(oUpdateQuote) == false)
                {
                    String errorMessage = String.Empty;
                    // LineItemsOutOfDate decides whether an update is needed and reports whether
                    // it is a downgrade, the reason and an error text. On false, that text is
                    // shown only when DisplayUI is true.
                    if (LineItemsOutOfDate(false, oUpdateQuote, true, UpdateLocations.POWindow,
                        out bool isDowngrading, out var reason, out errorMessage) == true)
                    {
                        // With DisplayUI false the confirmation counts as OK, but the keep-prices
                        // dialog below still appears.
                        if (DisplayUI)
                        {
                            ret = ZALDETIABox.Show(Strings.AreYouSureYouWantToUpdateAllLinesInThisQuote, Strings.UpdatePK2, MessageBoxButtons.OKCancel);
                        }
                        else
                        {
                            ret = DialogResult.OK;
                        }

                        if (ret == DialogResult.OK)
                        {
                            bool keepCustomPriceMods;
                            bool keepCustomPrices;
                            //User Machine Prefs checkbox keep custom prices and transfer to new PK
                            Boolean showCustomPageOverrides = AppObject.User.ValidateSecurity("EditDlrPrice") || AppObject.User.ValidateSecurity("EditCustomPriceMods");
                            if (FormPriceOverRide.DetermineIfKeepOverridePricesQuote(oUpdateQuote, AppObject.User.ApplicationPreferences, AppObject.AppConfig,
                                                                showCustomPageOverrides ,this, false, true, out keepCustomPrices, out keepCustomPriceMods) != DialogResult.OK)
                                return false;
                                                        
                            //If updatePreview is enabled, set Price Field Status accordingly during preview
                            if (updatePreview == true)
                            {
                                // updateCustomerPrices chooses the preview field state: (false,
                                // true, false) when customer prices are updated, (true, false,
                                // false) otherwise. isUpdatePricing records whether a contract
                                // date is set, for restoring the fields later.
                                if (updateCustomerPrices == true)
                                    MasterControlQoute.LockUnlockPriceFieldsForUpdatePK(AppObject, oUpdateQuote, false, true, false);
                                else
                                    MasterControlQoute.LockUnlockPriceFieldsForUpdatePK(AppObject, oUpdateQuote, true, false, false);

                                isUpdatePricing = (oUpdateQuote.ContractDate > DateTime.MinValue);
                            }
                            if (m_oProgrammingPoints.BeforeQuoteUpdatePK(new BeforeAndAfterQuoteUpdatePKInfo(
                                    AppObject, oUpdateQuote, keepCustomPrices)) == false)
                                return false;

                            // The downgrade flag and reason from LineItemsOutOfDate, and
                            // ShowUpdateLinesOnlyOption, are passed straight through. Any result
                            // other than OK leaves success false.
                            if (PerformUpdatePKConversion(oUpdateQuote, keepCustomPrices, isDowngrading, false, keepCustomPriceMods,
                                                            UpdateLocations.POWindow, ShowUpdateLinesOnlyOption, true, reason, out var _)
                                ==
                                DialogResult.OK)
                            {
                                if (isLegacyQuote == false)
                                {
                                    // Marks the session entry Heavy dirty and stores it back under
                                    // gQuoteID before extra pricing and setup charges are
                                    // recalculated.
                                    mbUpdatePricing = true;
                                    cq.eIsDirty = DirtyStatus.Heavy;
                                    m_oCQ[gQuoteID] = cq;
                                    if (m_oQuoteControl.GetExtraPricing(oUpdateQuote.QuotationID) != null)
                                    {
                                        m_oQuoteControl.GetExtraPricing(oUpdateQuote.QuotationID).LineItemEdited(Guid.Empty);
                                    }
                                    m_oQuoteControl.CalculateSetupCharges(oUpdateQuote.QuotationID);

                                    // fire after update PK programming point
                                    success = m_oProgrammingPoints.AfterQuoteUpdatePK(new BeforeAndAfterQuoteUpdatePKInfo(
                                        AppObject, oUpdateQuote, keepCustomPrices));

                                    //If updated from PO Window based on UpdatePKAndLockPricing, reset Price Field to User status
                                    if (updatePreview == true)
                                        MasterControlQoute.LockUnlockPriceFieldsForUpdatePK(AppObject, oUpdateQuote, isUpdatePricing, !isUpdatePricing, true);

                                    // The redraw opens the user's preferred default start tab.
                                    Form_UpdateTheWorld(oUpdateQuote, AppObject.User.ApplicationPreferences.DefaultStartTab);
                                }
                                else
                                {
                                    // Legacy path: reprices, refreshes the header when
                                    // QuoteHeaderXML exists, fires the after-update point and
                                    // reports success. Nothing is saved here.
                                    Cursor.Current = Cursors.WaitCursor;
                                    UpdateQuotePricing(oUpdateQuote);
                                    if (oUpdateQuote.QuoteHeader.QuoteHeaderXML != null)
                                    {
                                        UpdateQuoteHeaderForPK(oUpdateQuote);
                                    }
                                    // fire after update PK programming point
                                    m_oProgrammingPoints.AfterQuoteUpdatePK(new BeforeAndAfterQuoteUpdatePKInfo(
                                        AppObject, oUpdateQuote, keepCustomPrices));
                                    Cursor.Current = Cursors.Default;
                                    success = true;
                                }
                            }
                            else
                            {
                                success = false;
                            }
                        }
                    }
                    else
                    {
                        if (DisplayUI)
                            ZALDETIABox.Show(errorMessage, Strings.PKUpdate);
                    }
                }
                else
                    ShowErrorMessageWithTranslator();
            }
            else
            {
                // Neither open nor passed in, so the quote is loaded and goes through the same
                // checks, then saved. Unlike the open path, the confirmation and the
                // LineItemsOutOfDate error always appear, whatever DisplayUI is.
                clsQuotation oq = oSQO.LoadQuote(gQuoteID, false, false, AppObject.AppConfig.ApplicationName, false);
                if (oq != null)
                {
                    if (!VerifyLatestPKVersion(oq, false)) return false;

                    AppObject.GetQuoteDirtyData(oq);

                    if (m_oProgrammingPoints.BeforeQuoteUpdatePK(new BeforeAndAfterQuoteUpdatePKInfo(
                            AppObject, oq, null)) == false)
                        return false;

                    if (IsQuoteReadonlyForUpdatePK(oq) == false)
                    {
                        if (LineItemsOutOfDate(false, oq, false, UpdateLocations.POWindow,
                                out bool isDowngrading, out var reason, out string errorMessage) == true)
                        {
                            ret = ZALDETIABox.Show(Strings.AreYouSureYouWantToUpdateAllLinesInThisQuote, Strings.UpdatePK2, MessageBoxButtons.OKCancel);
                            if (ret == DialogResult.OK)
                            {
                                bool keepCustomPriceMods;
                                bool keepCustomPrices;
                                //User Machine Prefs checkbox keep custom prices and transfer to new PK
                                Boolean showCustomPageOverrides = AppObject.User.ValidateSecurity("EditDlrPrice") || AppObject.User.ValidateSecurity("EditCustomPriceMods");
                                if (FormPriceOverRide.DetermineIfKeepOverridePricesQuote(oq, AppObject.User.ApplicationPreferences, AppObject.AppConfig,
                                                                 showCustomPageOverrides, this, false, true, out keepCustomPrices,out keepCustomPriceMods) != DialogResult.OK)
                                    return false;

                                if (updatePreview == true)
                                {
                                    if (updateCustomerPrices == true)
                                        MasterControlQoute.LockUnlockPriceFieldsForUpdatePK(AppObject, oq, false, true, false);
                                    else
                                        MasterControlQoute.LockUnlockPriceFieldsForUpdatePK(AppObject, oq, true, false, false);

                                    isUpdatePricing = (oq.ContractDate > DateTime.MinValue);
                                }

                                // Header settings are applied to security, and the header is
                                // refreshed before conversion. It is refreshed again afterwards
                                // when QuoteHeaderXML exists.
                                UpdateUserSecurityWithQuoteHeaderSettings(oq, false);
                                UpdateQuoteHeaderForPK(oq);

                                if (PerformUpdatePKConversion(oq, keepCustomPrices, isDowngrading, false, keepCustomPriceMods, 
                                                            UpdateLocations.POWindow, ShowUpdateLinesOnlyOption, false, 
                                                            reason, out var updateLinesOnlyState)
                                    ==
                                    DialogResult.OK)
                                {
                                    Cursor.Current = Cursors.WaitCursor;
                                    UpdateQuotePricing(oq);
                                    if (oq.QuoteHeader.QuoteHeaderXML != null)
                                    {
                                        UpdateQuoteHeaderForPK(oq);
                                    }
                                    // Here BeforeQuoteSaveEvent fires before AfterQuoteUpdatePK,
                                    // the reverse of OnUpdateDP's order. Both still come before
                                    // SaveQuote.
                                    m_oProgrammingPoints.BeforeQuoteSaveEvent(new SaveQuoteInfo(AppObject, oq));
                                    m_oProgrammingPoints.AfterQuoteUpdatePK(new BeforeAndAfterQuoteUpdatePKInfo(
                                        AppObject, oq, keepCustomPrices));

                                    // Price fields are restored with the same arguments as the
                                    // open path, before the save.
                                    if (updatePreview == true)
                                        MasterControlQoute.LockUnlockPriceFieldsForUpdatePK(AppObject, oq, isUpdatePricing, !isUpdatePricing, true);

                                    oSQO.SaveQuote(oq, true, true);
                                    Cursor.Current = Cursors.Default;
                                    success = true;
                                    ZALDETIABox.Show(Strings.QuoteUpdated, Strings.UpdatePK2);
                                }
                            }
                        }
                        else
                        {
                            ZALDETIABox.Show(errorMessage, Strings.UpdatePK2);
                        }
                    }
                    else
                        ShowErrorMessageWithTranslator();
                }
            }
            return success;
        }
        
        /// <summary>
        /// True when the user may not update the quote, in three cases. The quote is read-only and
        /// the user lacks ModifyReadOnlyQuotes. The quote is archived, whatever the user's rights.
        /// The quote is checked out and the user lacks ReOrderQuote. For example, a checked-out,
        /// non-read-only quote is blocked for a user without ReOrderQuote and allowed for one with
        /// it.
        /// </summary>
        private bool IsQuoteReadonlyForUpdatePK(clsQuotation quote)
        {
            return ((quote.ReadOnly == true && !AppObject.User.ValidateSecurity("ModifyReadOnlyQuotes"))
                || quote.Status == QuoteStatus.Archived
                || (quote.Status == QuoteStatus.CheckedOut && !AppObject.User.ValidateSecurity("ReOrderQuote")));
        }


        /// <summary>
        /// Loads a quote from storage, without checking whether it is open, updates its line items
        /// and saves it. The method returns true only after the save; a null load returns false
        /// with no message.
        /// </summary>
        private Boolean OnUpdateLineItems(Guid gQuoteID)
        {
            Boolean success = false;

            clsQuotation oq = oSQO.LoadQuote(gQuoteID, false, false, AppObject.AppConfig.ApplicationName, false);

            if (oq != null)
            {

                if ((!oq.ReadOnly || AppObject.User.ValidateSecurity("ModifyReadOnlyQuotes")) && oq.Status != QuoteStatus.Archived)
                {

                    //User Machine Prefs checkbox keep custom prices and transfer to new PK
                    bool keepCustomPriceMods;
                    bool keepCustomPrices;
                    Boolean keepCustomPagePrintOverrides = AppObject.User.ValidateSecurity("EditDlrPrice") || AppObject.User.ValidateSecurity("EditCustomPriceMods");
                    // Price fields are set with (false, true, true) before the keep-prices dialog
                    // is shown.
                    MasterControlQoute.LockUnlockPriceFieldsForUpdatePK(AppObject, oq, false, true, true);
                    if (FormPriceOverRide.DetermineIfKeepOverridePricesQuote(oq, AppObject.User.ApplicationPreferences, AppObject.AppConfig, keepCustomPagePrintOverrides, this, false, true, out keepCustomPrices, out keepCustomPriceMods) != DialogResult.OK)
                        return false;
                    UpdateUserSecurityWithQuoteHeaderSettings(oq, false);
                    // Passes the invariant culture's LCID, with null in the slot before it. Only
                    // an OK result leads to repricing and saving. No PK programming points fire
                    // here, only BeforeQuoteSaveEvent.
                    if (PerformUpdateLineItems(oq, keepCustomPrices, false, keepCustomPriceMods, true, false,
                                               false, false, null, CultureInfo.InvariantCulture.LCID) ==
                        DialogResult.OK)
                    {
                        Cursor.Current = Cursors.WaitCursor;
                        UpdateQuotePricing(oq);
                        m_oProgrammingPoints.BeforeQuoteSaveEvent(new SaveQuoteInfo(AppObject, oq));
                        oSQO.SaveQuote(oq, true, true);
                        Cursor.Current = Cursors.Default;
                        success = true;
                    }
                    
                }
                else
                {
                    ShowErrorMessageWithTranslator();
                }
            }

            return success;
        }

        /// <summary>
        /// Imports a quote from the server over any local copy. A quote that is open is refused
        /// outright. Unless SuppressMessage is set, the user must first confirm overwriting.
        /// </summary>
        public void DownloadQuote(Guid gQuoteID, Boolean SuppressMessage, Boolean LoadAllLines, Boolean UseQuoteCache, Boolean suppressErrorMessage)
        {
            if (m_oCQ.ContainsKey(gQuoteID))
            {
                ZALDETIABox.Show(Strings.ThisQuoteIsCurrentlyOpen, Strings.Import, MessageBoxButtons.OK);
                return;
            }

            DialogResult DR = DialogResult.OK;
            String Message = Strings.ThisQuoteIsAlreadyPresentOnYourSystemIfYouChooseToImportThisQuoteYouWillOverwriteTheExistingOneAreYouSureYouWantToImportThisQuote;
            if (!SuppressMessage)
                DR = ZALDETIABox.Show(Message, Strings.Warning, MessageBoxButtons.OKCancel);

            Guid gMachineID;
            int iUserID;
            // For non-manufacturer users who confirmed, a queued background process (an order or
            // another kind) is cleared before import. SuppressMessage clears it without asking,
            // and declining the second prompt ends the method. Manufacturers skip this step.
            var qPendingMode = AppObject.LocalDataAccess.GetQuoteBackgroundProcess(gQuoteID, out gMachineID, out iUserID);
            if (!AppObject.User.Manufacturer && DR == DialogResult.OK)
            {
                if (qPendingMode != QueueBackgroundProcess.None)
                {
                    if (qPendingMode == QueueBackgroundProcess.Order)
                        Message = Strings.ThisQuoteIsQueuedToBeOrderedIfYouChooseToImportThisQuoteTheQuoteWillNoLongerBeOrderedAreYouSureYouWantToImportThisQuote;
                    else
                        Message = Strings.ThisQuoteIsQueuedForABackgroundProcessIfYouChooseToImportThisQuoteTheBackgroundProcessWillNoLongerBePerformedAreYouSureYouWantToImportThisQuote;

                    if (SuppressMessage || ZALDETIABox.Show(Message, Strings.Warning, MessageBoxButtons.OKCancel) == DialogResult.OK)
                        AppObject.LocalDataAccess.SetQuoteBackgroundProcess(gQuoteID, QueueBackgroundProcess.None, Guid.Empty);
                    else
                        return;
                }
            }

            if (DR == DialogResult.OK)
            {
                // intStylesheetID starts as the integer value of RelatedQuotesImportingMode.ASK
                // and, like RelatedQuotesPresent, is passed by reference to ImportQuote.
                Int32 intStylesheetID = Convert.ToInt32(RelatedQuotesImportingMode.ASK);
                Boolean RelatedQuotesPresent = false;
                // SuppressMessage switches related-quote handling from ASK to ALWAYS.
                ImportQuote(gQuoteID, (SuppressMessage ? RelatedQuotesImportingMode.ALWAYS : RelatedQuotesImportingMode.ASK),
                            true, false, LoadAllLines, UseQuoteCache, ref intStylesheetID, ref RelatedQuotesPresent, false, true, suppressErrorMessage);
            }
        }

        #region Certify

        /// <summary>
        /// Removes certification by setting the quote status to None. It runs only for a quote that
        /// is not open and only after a Yes answer.
        /// </summary>
        public void RemoveCertify(Guid gQuoteID)
        {
            if (!m_oCQ.ContainsKey(gQuoteID))
            {
                if (ZALDETIABox.Show(Strings.RemoveCertification, Strings.Certify, MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    if (fIsManufacturer)
                    {
                        // The manufacturer path works on the remote database: exclusive lock for
                        // this user, status set to None, server-time stamp tagged "RemoveCertify",
                        // download message posted, then unlock. If the lock fails nothing is
                        // changed and an error is shown.
                        if (AppObject.RemoteDataAccessSQL.LockQuoteExclusive(gQuoteID, AppObject.User.UserID))
                        {
                            AppObject.RemoteDataAccessSQL.UpdateQuoteStatus(gQuoteID, QuoteStatus.None);
                            AppObject.RemoteDataAccessSQL.SetLastUpdateTime(gQuoteID, AppObject.RemoteDataAccessSQL.GetServerTime(), "RemoveCertify");
                            AppObject.RemoteDataAccessSQL.PostDownloadQuoteMessage(gQuoteID);
                            AppObject.RemoteDataAccessSQL.UnlockQuote(gQuoteID, AppObject.User.UserID);
                            projectControl1.UpdateQuote(gQuoteID);
                        }
                        else
                            ZALDETIABox.Show(Strings.ThisQuoteIsCurrentlyLockedByAnotherUserOrForProcessingAndCannotBeChanged, Strings.Error);
                    }
                    else
                    {
                        // Other users change the status through DataAccess and mark the local copy
                        // dirty as Updated.
                        AppObject.DataAccess.UpdateQuoteStatus(gQuoteID, QuoteStatus.None);
                        AppObject.LocalDataAccess.UpdateQuoteDirtyBit(gQuoteID, LocalQuoteDirtyBit.Updated);
                    }
                    // The project tree entry is refreshed after either path.
                    projectControl1.UpdateQuote(gQuoteID);
                }
            }
            else
                ZALDETIABox.Show(Strings.CannotRemoveCertificationForACurrentlyOpenedQuote, Strings.Error);
        }
        #endregion

        /// <summary>
        /// Sets or clears the read-only flag. It acts only for manufacturers and does nothing for
        /// other users. An open quote is refused, and otherwise the same lock, update, stamp
        /// ("QuoteReadOnly"), post and unlock order as RemoveCertify is used.
        /// </summary>
        public void QuoteReadOnly(Guid gQuoteID, Boolean ReadOnly)
        {
            if (fIsManufacturer)
            {
                if (m_oCQ.ContainsKey(gQuoteID))
                {
                    ZALDETIABox.Show(Strings.ThisQuoteIsCurrentlyOpen, Strings.ReadOnly, MessageBoxButtons.OK);
                }
                else
                {
                    PersonalInfoTag info;
                    info.gUserID = AppObject.User.UserID;
                    info.gMachineID = AppObject.User.MachineID;
                    clsQuotation oQuote = new clsQuotation(info);

                    // If the exclusive lock cannot be taken, the flag is left unchanged and an
                    // error is shown.
                    if (AppObject.RemoteDataAccessSQL.LockQuoteExclusive(gQuoteID, AppObject.User.UserID))
                    {

                        AppObject.RemoteDataAccessSQL.UpdateReadOnlyFlag(gQuoteID, ReadOnly);
                        AppObject.RemoteDataAccessSQL.SetLastUpdateTime(gQuoteID,AppObject.RemoteDataAccessSQL.GetServerTime(), "QuoteReadOnly");
                        AppObject.RemoteDataAccessSQL.PostDownloadQuoteMessage(gQuoteID);
                        AppObject.RemoteDataAccessSQL.UnlockQuote(gQuoteID, AppObject.User.UserID);
                        projectControl1.UpdateQuote(gQuoteID); 
                    }
                    else
                    {
                        ZALDETIABox.Show(Strings.ThisQuoteIsCurrentlyLockedByAnotherUserOrForProcessingAndCannotBeChanged, Strings.Error);
                    }
                }   
            }
        }
        /// <summary>
        /// Creates an alternate with no options and returns the result of
        /// OnCreateAlternateWithOptions.
        /// </summary>
        public Boolean OnCreateAlternate(Guid quoteID) {
            return OnCreateAlternateWithOptions(quoteID, null);
        }

        /// <summary>
        /// Handles the custom UI event: it passes the event's original quote ID and options, and
        /// writes the outcome into args.Result for the code that raised it.
        /// </summary>
        private void OnCreateAlternateFromCustomUI(CreateAlternateFromCustomRegionEventArgs args) {
            args.Result = OnCreateAlternateWithOptions(args.OriginalQuoteID, args.Options);
        }
        #endregion



    }



}
