/*
 * Carries out quote requests sent by a vendor host: copying one line from one quote to another,
 * applying templates and quantity changes, creating a new quote, editing an existing one, changing
 * a PO number, and making sure a quote is stored locally and then uploaded. The quote methods
 * share one pattern. A quote is opened or created and then looked up in m_oCQ, the dictionary of
 * open quotes keyed by quote ID. It is changed through m_oQuoteControl, saved and closed. On
 * failure the user is either offered the quote in a prompt, or the reason goes to m_oVendorHost
 * followed by FireEmptyQuoteClosedEvent and HideMe, so the vendor always gets an answer. The rest
 * of the file updates network-dependent toolbar and menu items, warms up the quote grid on a
 * hidden off-screen form on its own STA thread, and sets up the training module and its help
 * button.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.User;
using ZALDETIA.Contacts;
using ZALDETIA.LocalDataAccess;
using WeltaRia.ProgrammingPoints;
using WeltaRia.TalbeNor;
using WeltaRia.CenterpointResources;
using DorroTo.LineItemControl;

namespace WeltaRia.ClientApplication
{
    /// <summary>
    /// Mainform for the Client Application
    /// </summary>
    public partial class Form1 : Form
    {
        #region Private Private Methods

        /// <summary>
        /// Copy a line from one quote to another based on vendor request
        /// </summary>
        /// <param name="originID">The quote that holds the line to be copied.</param>
        /// <param name="targetID">The quote to copy the line to</param>
        /// <param name="options"></param>
        /// <returns></returns>
        private bool CopyLineAcrossQuoteLogic(Guid originID, Guid targetID, QuoteCopyOptions options)
        {
            // Starts true and every failure branch sets it false; it is both the return value and
            // the flag that decides whether the report block at the end sends a message and the
            // closed event.
            bool InputDataPerformed = true;
            string sPerformRequestMessage = string.Empty;

            clsLineItemMaster copiedLine = null;

            try
            {
                clsQuotation curOpenOriginQuote = new clsQuotation();
                CurrentQuote curOpenOrigin = new CurrentQuote();

                // The origin quote is loaded into its own local objects rather than opened through
                // m_oCQ, so it stays apart from the target opened below; if it cannot be loaded
                // nothing is opened and the vendor gets the origin message.
                if (Form_LoadQuote(originID, out curOpenOriginQuote, true, true, ref curOpenOrigin))
                {
                    // Only the first entry of LIMsToCopy is copied; an empty list throws here, and
                    // the catch then reports the failure to the vendor and returns false.
                    Guid liMasterID = options.LIMsToCopy[0];

                    // Guid.Empty asks for a copy onto a new quote: the window is shown and a fresh
                    // ID is generated and stored back into targetID, so the m_oCQ lookups below
                    // and the catch block all use the new quote's ID.
                    if (targetID.Equals(Guid.Empty))
                    {
                        //this is a new quote
                        this.ShowMe();//show window
                        targetID = Guid.NewGuid();
                        Current_NewQuote(targetID, true);
                    }
                    else
                    {
                        // Success is not read from this call; the target counts as opened only if
                        // it then appears in m_oCQ.
                        Current_OpenQuote(targetID, true, this.AppObject.User.ApplicationPreferences.DefaultStartTab,
                            true, true, false, false, true, string.Empty, false);
                    }

                    if (m_oCQ.ContainsKey(targetID))
                    {
                        clsQuotation targetQuote = m_oCQ[targetID].oCurrentOpenQuote;

                        // A negative index means the requested master is not on the origin quote;
                        // that case and a null result from the copy both end with the same "could
                        // not be found" message.
                        int liMasterIndex = curOpenOriginQuote.FindLineItemMasterIndex(liMasterID);
                        if (liMasterIndex >= 0)
                        {
                            // The new master is built from the origin's master for the target
                            // quote, carrying over the origin quote's markup type.
                            copiedLine = CopyLIToQuoteShared.CopyLineItemMaster(curOpenOriginQuote.LineItemMasters[liMasterIndex], targetID,
                                targetQuote.QuoteNumber, targetQuote, curOpenOriginQuote.MarkupType,
                                curOpenOriginQuote, AppObject, null, null, m_oProgrammingPoints, this, null, false);

                            // The target is displayed in the quote control before the edit request
                            // and the save, which both go through m_oQuoteControl.
                            m_oQuoteControl.DisplayQuote(targetID, null);

                            if (copiedLine != null)
                            {
                                // The request tells the quote control this is a CopyLine edit and
                                // carries the target ID, the origin ID and the vendor's copy
                                // options along with the copied line.
                                QuoteInputData InputData = new QuoteInputData();
                                InputData.LineEditRequest = LineEditRequestType.CopyLine;
                                InputData.QuoteID = targetID;
                                InputData.OriginQuoteID = originID;
                                InputData.QuoteCopyOptions = options;

                                InputDataPerformed = m_oQuoteControl.PerformEditRequest(
                                    targetQuote.QuotationID, copiedLine, InputData,
                                    ref sPerformRequestMessage, DateTime.Now);

                                // The save runs only after a successful edit, so a failed edit is
                                // not written before the prompt; a failed save still sends the
                                // user to the prompt.
                                if (InputDataPerformed)
                                    InputDataPerformed &= Current_SaveQuote(m_oQuoteControl.CurrentQuote,
                                        false, true, true, true, true, false, false, false, false, false,
                                        false, QuoteSaveContext.Modification, false);

                                // On failure the user decides. "Open Quote" turns the result into
                                // success, keeps the target open and brings this window forward;
                                // "Cancel" closes the target. Either way the message is cleared,
                                // so after a cancel the report block below sends only the closed
                                // event. Example: the edit fails and the user cancels, so the
                                // method returns false and the vendor sees the closed event with
                                // no text.
                                if (!InputDataPerformed)
                                {
                                    if (VendorEditPrompt(sPerformRequestMessage))
                                    {
                                        InputDataPerformed = true;
                                        ShowMe();
                                        SetFocusToOurProcess();
                                    }
                                    else
                                        Current_CloseQuote(true);

                                    sPerformRequestMessage = string.Empty;
                                }
                                else
                                    Current_CloseQuote(true);
                            }
                            else
                            {
                                InputDataPerformed = false;
                                sPerformRequestMessage = "The selected line could not be found on the vendor quote.";
                            }
                        }
                        else
                        {
                            InputDataPerformed = false;
                            sPerformRequestMessage = "The selected line could not be found on the vendor quote.";
                        }
                    }
                    else
                    {
                        InputDataPerformed = false;
                        sPerformRequestMessage = "The target vendor quote could not be opened.";
                    }
                }
                else
                {
                    InputDataPerformed = false;
                    sPerformRequestMessage = "The original vendor quote for the selected line could not be opened.";
                }

                // Failures that still carry a message are reported to the vendor host, and the
                // closed event is fired before the window is hidden. A prompt answered with "Open
                // Quote" set the flag back to true, so it skips this block and the window stays
                // visible.
                if (!InputDataPerformed)
                {
                    if (!string.IsNullOrEmpty(sPerformRequestMessage))
                        m_oVendorHost.AddMessage(sPerformRequestMessage);
                    m_oVendorHost.FireEmptyQuoteClosedEvent();
                    HideMe();
                }
            }
            catch (Exception except)
            {
                // An exception closes the target quote, reports the error to the vendor and
                // marks the request as failed.
                InputDataPerformed = false;
                m_oVendorHost.AddMessage(
                    "An error occurred while trying to perform the edit: " +
                    except.Message);
                // targetID may already hold a newly generated ID, so a quote created before the
                // exception is found here and closed as well.
                if (m_oCQ.ContainsKey(targetID))
                    Current_CloseQuote(true, false, m_oCQ[targetID].oCurrentOpenQuote);
                m_oVendorHost.FireEmptyQuoteClosedEvent();
                HideMe();
            }

            return InputDataPerformed;
        }

        /// <summary>
        /// Manage the re-creation of a template based on vendor request
        /// </summary>
        /// <param name="QuoteID"></param>
        /// <param name="TemplatesToCopy"></param>
        /// <param name="TemplateQuantityChanges"></param>
        /// <returns></returns>
        private bool TemplateChangesLogic(Guid QuoteID, List<Guid> TemplatesToCopy, TemplateLineItemInfoList TemplateQuantityChanges)
        {
            // Same result flag as in the copy method: true until a step fails, then it drives the
            // prompt and the final report.
            bool InputDataPerformed = true;
            string sMessage = string.Empty;

            try
            {
                // Guid.Empty creates a new quote under a fresh ID. Otherwise a quote that is not
                // stored locally is imported first, so that Current_OpenQuote can find it.
                if (QuoteID.Equals(Guid.Empty))
                {
                    //this is a new quote
                    this.ShowMe();//show window
                    QuoteID = Guid.NewGuid();
                    Current_NewQuote(QuoteID, true);
                }
                else
                {
                    if (!AppObject.LocalDataAccess.QuoteExists(QuoteID))
                    {
                        //quote must be opened on the server first.
                        ImportQuote(QuoteID);
                    }
                    Current_OpenQuote(QuoteID, true, this.AppObject.User.ApplicationPreferences.DefaultStartTab,
                        true, true, false, false, true, string.Empty, false);
                }

                if (m_oCQ.ContainsKey(QuoteID))
                {
                    clsQuotation curQuote = m_oCQ[QuoteID].oCurrentOpenQuote;

                    #region Add lines to the template

                    // Every line item master of each listed template is cloned onto the quote in
                    // template order. Each template is imported first if it is not local. A
                    // template that fails to load is skipped without marking the request as
                    // failed.
                    if (TemplatesToCopy != null)
                    {
                        foreach (Guid templateID in TemplatesToCopy)
                        {
                            //make sure that both quotes are downloaded
                            if (!AppObject.LocalDataAccess.QuoteExists(templateID))
                            {
                                //quote must be opened on the server first.
                                ImportQuote(templateID);
                            }

                            clsQuotation curTemplate = new clsQuotation();
                            CurrentQuote curQuotePrice = new CurrentQuote();

                            if (Form_LoadQuote(templateID, out curTemplate, true, true, ref curQuotePrice))
                            {
                                foreach (clsLineItemMaster oLIMaster in curTemplate.LineItemMasters)
                                {
                                    // Choosing the clone's number: with manual renumbering on,
                                    // numbering continues from the quote, so an empty quote starts
                                    // at LineNumberStart and otherwise NextLineItemMasterNumber is
                                    // used; with it off the template's own number is kept and the
                                    // quote is renumbered after pruning.
                                    int iNewLIMNumber = oLIMaster.Number;

                                    if (clsQuotation.AllowManualLineRenumbering)
                                    {
                                        if (curQuote.LineItemMasters.Count == 0)
                                            iNewLIMNumber = clsQuotation.LineNumberStart;
                                        else
                                            iNewLIMNumber = curQuote.NextLineItemMasterNumber;
                                    }

                                    clsLineItemMaster newLineItemMaster =
                                        oLIMaster.SmartClone(iNewLIMNumber);
                                    newLineItemMaster.isFromQuoteTemplate = true;

                                    curQuote.AddLineItemMaster(newLineItemMaster);
                                }
                            }
                        }
                    }

                    #endregion

                    #region Adjust Current line quantities.

                    // Each change names a master ID, a line index within that master and a signed
                    // quantity to add.
                    if (TemplateQuantityChanges != null)
                    {
                        foreach (TemplateLineItemInfo info in TemplateQuantityChanges)
                        {
                            clsLineItemMaster curLIM = null;

                            clsLineItem curLI = null;
                            // The master is looked up by its own ID first; if none matches, the
                            // first master whose OriginalLineItemMasterID equals the given ID is
                            // used instead.
                            curLIM = curQuote.GetLineItemMaster(info.QuoteLineItemMasterID);

                            if (curLIM != null)
                            {
                                curLI = (clsLineItem)curLIM.LineItems[info.QuoteLineItemIndex];
                            }
                            else
                            {
                                foreach (clsLineItemMaster oLIM in curQuote.LineItemMasters)
                                {
                                    if (oLIM.OriginalLineItemMasterID.Equals(info.QuoteLineItemMasterID))
                                    {
                                        curLIM = oLIM;
                                        curLI = (clsLineItem)oLIM.LineItems[info.QuoteLineItemIndex];
                                        break;
                                    }
                                }
                            }

                            if (curLI != null)
                            {
                                // The quantity is a delta. Example: a line at 3 with info.Quantity
                                // of -3 drops to 0; with ContractAdjustment it is hidden and kept,
                                // and without it the line stays visible at 0 and is deleted by the
                                // pruning below. Any nonzero result makes the line visible again.
                                curLI.Quantity += info.Quantity;//Adjusts given line by the revision set.
                                if (curLI.Quantity == 0 && info.ContractAdjustment)
                                {
                                    curLI.HiddenLine = true;
                                }
                                else
                                {
                                    curLI.HiddenLine = false;
                                }
                            }
                            else
                            {
                                // A change whose line cannot be found marks the request as failed,
                                // but the loop keeps applying the remaining changes; the failure
                                // then skips the pruning and the save.
                                InputDataPerformed = false;
                                sMessage = "Unable to make adjustments to vendor quote";
                            }

                        }
                    }

                    #endregion

                    #region Prune Excess Empty

                    // Pruning and saving run only when every quantity change found its line.
                    if (InputDataPerformed)
                    {
                        List<clsLineItem> deletedLines = new List<clsLineItem>();
                        List<clsLineItemMaster> deletedMasters = new List<clsLineItemMaster>();

                        foreach (clsLineItemMaster oLIM in curQuote.LineItemMasters)
                        {
                            // Stays true only if every line of the master is marked deleted; a
                            // master with no lines at all also keeps it true and is removed.
                            bool bEraseMasterBin = true;
                            foreach (clsLineItem li in oLIM.LineItems)
                            {
                                // Only visible zero-quantity lines are deleted. A hidden zero
                                // line, left by a contract adjustment, is kept and keeps its
                                // master alive.
                                if(li.Quantity == 0 && li.HiddenLine == false)
                                {
                                    li.Deleted = true;
                                }
                                else
                                {
                                    bEraseMasterBin = false;
                                }
                            }
                            deletedLines.Clear();

                            if (bEraseMasterBin)
                            {
                                // Masters are gathered first and deleted after the loop, so
                                // LineItemMasters is not changed while it is being enumerated.
                                deletedMasters.Add(oLIM);
                            }
                            else
                            {
                                // A surviving master takes its price quantity from its first line
                                // item, cast to clsLineItem.
                                oLIM.SetPricesQuantity(((clsLineItem)oLIM.LineItems[0]).Quantity, true, true);
                            }
                        }
                        foreach (clsLineItemMaster deadoLIM in deletedMasters)
                        {
                            curQuote.DeleteLineItemMaster(deadoLIM);
                        }

                        // Line numbers are reset after the deletions, once the final set of
                        // masters is known.
                        curQuote.ResetLineItemMasterNumber();

                        // The flag is true on entry here, so after the &= it equals the save
                        // result.
                        InputDataPerformed &= Current_SaveQuote(m_oQuoteControl.CurrentQuote,
                                   false, true, true, true, true, false, false, false, false, false,
                                   false, QuoteSaveContext.Modification, false);
                    }

                    #endregion

                    // When only the save failed, sMessage is still empty and the prompt shows
                    // "Unknown error"; as in the copy method, "Open Quote" turns the result into
                    // success and "Cancel" closes the quote.
                    if (!InputDataPerformed)
                    {
                        if (VendorEditPrompt(sMessage))
                        {
                            InputDataPerformed = true;
                            ShowMe();
                            SetFocusToOurProcess();
                        }
                        else
                            Current_CloseQuote(true);

                        sMessage = string.Empty;
                    }
                    else
                        Current_CloseQuote(true);
                }
                else
                {
                    InputDataPerformed = false;
                    sMessage = "The vendor quote could not be opened.";
                }

                if (!InputDataPerformed)
                {
                    if (!string.IsNullOrEmpty(sMessage))
                        m_oVendorHost.AddMessage(sMessage);
                    m_oVendorHost.FireEmptyQuoteClosedEvent();
                    HideMe();
                }
            }
            catch (Exception except)
            {
                InputDataPerformed = false;
                m_oVendorHost.AddMessage(
                    "An error occurred while trying to perform the edit: " +
                    except.Message);
                // QuoteID may already be the newly generated ID, so a new quote created before the
                // exception is closed too.
                if (m_oCQ.ContainsKey(QuoteID))
                    Current_CloseQuote(true, false, m_oCQ[QuoteID].oCurrentOpenQuote);
                m_oVendorHost.FireEmptyQuoteClosedEvent();
                HideMe();
            }

            return InputDataPerformed;
        }

        /// <summary>
        /// Retrive security string from this current paradigm instance
        /// </summary>
        /// <param name="VendorID"></param>
        /// <returns></returns>
        private string VendorRemoteHost_GetSecurity(int VendorID)
        {
            // VendorID is not used; any vendor gets the security XML of the user signed in to this
            // application.
            return this.AppObject.User.SecurityXML;
        }

        /// <summary>
        /// Destroy vendor host events, listeners, and object
        /// </summary>
        private void DestoryVendorHostObject()
        {
            // The handlers are removed before the host is disposed, so VendorRemoteHost no longer
            // calls into this form; afterwards m_oVendorHost is null.
            VendorRemoteHost.ShutdownApplication -= VendorRemoteHost_ShutdownApplication;
            VendorRemoteHost.CreateNewQuote -= VendorRemoteHost_CreateNewQuote;
            VendorRemoteHost.EditQuote -= VendorRemoteHost_EditQuote;
            VendorRemoteHost.QuoteAction -= VendorRemoteHost_QuoteAction;
            VendorRemoteHost.GetSecurity -= VendorRemoteHost_GetSecurity;

            m_oVendorHost.Dispose();
            m_oVendorHost = null;
        }

        /// <summary>
        /// Logic for creating a new quote from a vendor remote host request
        /// </summary>
        /// <param name="InputData"></param>
        private void NewItemVendorLogic(QuoteInputData InputData)
        {
            // Kept outside the try so the catch can close a quote created under this ID.
            Guid targetQuoteID = Guid.Empty;
            string sPerformRequestMessage = string.Empty;

            try
            {
                this.ShowMe();
                targetQuoteID = InputData.QuoteID;
                // A missing project or quote name in the request falls back to the configured
                // defaults; the new quote is created under the ID given by the vendor.
                Current_NewQuote(InputData.ProjectName ?? this.AppObject.AppConfig.DefaultProjectName,
                                 InputData.QuoteName ?? this.AppObject.AppConfig.DefaultQuoteName, false, ChildQuoteTypes.None, targetQuoteID, true, Guid.Empty);

                if (m_oCQ.ContainsKey(targetQuoteID))
                {
                    // Header and pricing fields are written onto the open quote object before it
                    // is put back into m_oCQ.
                    CurrentQuote newQuote = this.m_oCQ[targetQuoteID];

                    /* Apply Edit Request specific field updates to the quote */
                    newQuote.oCurrentOpenQuote.PONumber = InputData.PONumber.ToString();

                    /* Apply Input Global Pricing / Tax Changes to the quote */
                    newQuote.oCurrentOpenQuote.Preferences = clsQuotation.GeneratePreferencesXML(newQuote.oCurrentOpenQuote.ConfiguratorPreferences, InputData.PricingPreferences.MarginAmt, InputData.PricingPreferences.MarginPct,
                                                                    InputData.PricingPreferences.Tax1, InputData.PricingPreferences.Tax2, InputData.PricingPreferences.FreightPct, InputData.PricingPreferences.FreightAmt,
                                                                    InputData.PricingPreferences.LaborAmt, InputData.PricingPreferences.LaborPct, InputData.PricingPreferences.FreightTaxable,
                                                                    InputData.PricingPreferences.LaborTaxable, newQuote.oCurrentOpenQuote.DisclaimerPreference, InputData.PricingPreferences.TwoStepMarkupAmt,
                                                                    InputData.PricingPreferences.TwoStepMarkupPct, newQuote.oCurrentOpenQuote.DiscountCodePreferences, 
                                                                    newQuote.oCurrentOpenQuote.CustomerListPriceCodePreferences, InputData.PricingPreferences.CPCMarkupAmt, InputData.PricingPreferences.CPCMarkupPct,
                                                                    newQuote.oCurrentOpenQuote.TouchTimePreferences, InputData.PricingPreferences.MarkupTypeFromDealerPoint, null);

                    // Update the Master copy of the Quote so the changes picked up are saved.
                    m_oCQ.Remove(targetQuoteID);
                    m_oCQ.Add(targetQuoteID, newQuote);

                    // The header control is refreshed so the new PO number and pricing preferences
                    // show on screen.
                    this.m_oQuoteControl.UpdateQuoteHeaderControl1(targetQuoteID);

                    // Neither the result nor the message from the edit request below is checked,
                    // and the quote is neither saved nor closed here; it stays open in the shown
                    // window for the user.
                    SetFocusToOurProcess();

                    // Only NewLine requests run a line edit on a new quote; other request
                    // types just create the quote with its header and pricing set.
                    if (InputData.LineEditRequest == LineEditRequestType.NewLine)
                    {
                        /* Perform Line Item Edit Request Actions for the Quote */
                        this.m_oQuoteControl.PerformEditRequest(targetQuoteID, null, InputData, ref sPerformRequestMessage, DateTime.Now);
                    }
                }
                else if (this.m_oVendorHost != null)
                {
                    // When the quote did not appear in m_oCQ, the vendor gets the closed event
                    // without a message; this branch and the catch check m_oVendorHost for null
                    // before using it.
                    m_oVendorHost.FireEmptyQuoteClosedEvent();
                    HideMe();
                }
            }
            catch (Exception except)
            {
                if (this.m_oVendorHost != null)
                    m_oVendorHost.AddMessage(
                        "An error occurred while trying to create the quote: " +
                        except.Message);

                // The Guid.Empty check skips closing when no request ID had been read yet.
                if (targetQuoteID != Guid.Empty && m_oCQ.ContainsKey(targetQuoteID))
                    Current_CloseQuote(true, false, m_oCQ[targetQuoteID].oCurrentOpenQuote);

                if (this.m_oVendorHost != null)
                    m_oVendorHost.FireEmptyQuoteClosedEvent();

                HideMe();
            }
        }

        /// <summary>
        /// Logic for Editing an existing quote (or lines of that quote) from a vendor host request
        /// </summary>
        /// <param name="InputData"></param>
        private void EditItemVendorLogic(QuoteInputData InputData)
        {
            bool InputDataPerformed = true;
            string sPerformRequestMessage = string.Empty;

            try
            {
                // Every listed request type goes through the same open, apply, edit and save
                // sequence; any other value falls through to the default branch, which only opens
                // the quote for the user.
                switch (InputData.LineEditRequest)
                {
                    case LineEditRequestType.Configure:
                    case LineEditRequestType.CopyLine:
                    case LineEditRequestType.DeleteLine:
                    case LineEditRequestType.NewLine:
                    case LineEditRequestType.EditLine:
                    case LineEditRequestType.GlobalChange:
                    case LineEditRequestType.DeleteMove:
                    case LineEditRequestType.LineMasterLabourChange:
                        // As in the other methods, success is judged by whether the quote then
                        // appears in m_oCQ.
                        Current_OpenQuote(InputData.QuoteID, true, this.AppObject.User.ApplicationPreferences.DefaultStartTab,
                            true, true, false, false, true, string.Empty, false);
                        if (this.m_oCQ.ContainsKey(InputData.QuoteID))
                        {
                            clsQuotation openQuote = this.m_oCQ[InputData.QuoteID].oCurrentOpenQuote;

                            #region Apply Input Global Pricing / Tax Changes to the quote

                            // The pricing and tax preferences are rebuilt from the request; the
                            // disclaimer, discount code, customer list price code and touch time
                            // preferences are taken from the quote itself.
                            openQuote.Preferences = clsQuotation.GeneratePreferencesXML(openQuote.ConfiguratorPreferences, InputData.PricingPreferences.MarginAmt, InputData.PricingPreferences.MarginPct,
                                                                InputData.PricingPreferences.Tax1, InputData.PricingPreferences.Tax2, InputData.PricingPreferences.FreightPct, InputData.PricingPreferences.FreightAmt,
                                                                InputData.PricingPreferences.LaborAmt, InputData.PricingPreferences.LaborPct, InputData.PricingPreferences.FreightTaxable,
                                                                InputData.PricingPreferences.LaborTaxable, openQuote.DisclaimerPreference, InputData.PricingPreferences.TwoStepMarkupAmt,
                                                                InputData.PricingPreferences.TwoStepMarkupPct, openQuote.DiscountCodePreferences, openQuote.CustomerListPriceCodePreferences,
                                                                InputData.PricingPreferences.CPCMarkupAmt, InputData.PricingPreferences.CPCMarkupPct, 
                                                                openQuote.TouchTimePreferences, InputData.PricingPreferences.MarkupTypeFromDealerPoint, null);

                            #endregion
                            
                            #region Perform Special quote tax changes not caught by above.

                            // A header tax change is applied only when both the field type and the
                            // field data are present, and only to the masters listed in
                            // AffectedLIMs; the others keep their taxes.
                            if (InputData.ModifiedQuoteHeaderFieldType.HasValue &&
                                InputData.ModifiedQuoteHeaderField != null)
                            {
                                if (InputData.ModifiedQuoteHeaderFieldType.Value == QuoteHeaderFieldTypes.HeaderTaxes)
                                {
                                    foreach (clsLineItemMaster quoteLineNode in openQuote.LineItemMasters)
                                    {
                                        if (InputData.ModifiedQuoteHeaderField.AffectedLIMs.Contains(quoteLineNode.LineItemMasterID))
                                            // only update the affected lines
                                        {
                                            Pricing.UpdateTaxes(new List<KeyValuePair<TaxFieldTypes, double>>
                                                        {new KeyValuePair<TaxFieldTypes, double>(TaxFieldTypes.CustomerTax1,
                                                            InputData.ModifiedQuoteHeaderField.Tax1),
                                                            new KeyValuePair<TaxFieldTypes, double>(TaxFieldTypes.CustomerTax2,
                                                            InputData.ModifiedQuoteHeaderField.Tax2)}, false,
                                                            openQuote, quoteLineNode.LineItemMasterID, 0,
                                                            AppObject.AppConfig.InstallationLinesEnabled, AppObject.AppConfig.ServiceOrderEnabled, false, false, false);
                                        }
                                    }
                                }
                            }

                            #endregion

                            #region Apply Global Changes

                            // Global pricing changes run after the preferences and taxes are set,
                            // so they see the updated quote.
                            if (InputData.PricingGlobalChanges != null)
                            {
                                m_oQuoteControl.RunGlobalChangesPricingLogic(openQuote.QuotationID, InputData.PricingGlobalChanges);
                            }

                            #endregion

                            #region Get the target line

                            clsLineItemMaster targetLineMaster = null;

                            // An empty master ID means no target line and null is passed on to the
                            // edit request. A non-empty ID that is not on the quote closes the
                            // quote and reports that the line was not found.
                            if (InputData.LineItemMasterID != Guid.Empty)
                            {
                                targetLineMaster = openQuote.GetLineItemMaster(InputData.LineItemMasterID);
                                if (targetLineMaster == null)
                                {
                                    InputDataPerformed = false;
                                    sPerformRequestMessage = "The selected line could not be found on the vendor quote.";

                                    Current_CloseQuote(true);

                                    // This break leaves the whole switch, skipping the edit
                                    // request; the report block after the switch then sends the
                                    // message and the closed event.
                                    break;
                                }
                            }

                            #endregion

                            // The edit request's result replaces the flag, and its message comes
                            // back through sPerformRequestMessage.
                            InputDataPerformed = m_oQuoteControl.PerformEditRequest(openQuote.QuotationID, targetLineMaster, InputData, ref sPerformRequestMessage, DateTime.Now);

                            if (!InputDataPerformed)
                            {
                                // Unlike the copy and template methods, the prompt appears only
                                // when the failure came with a message; a failure without one
                                // closes the quote straight away.
                                if (!string.IsNullOrEmpty(sPerformRequestMessage) && VendorEditPrompt(sPerformRequestMessage))
                                {
                                    InputDataPerformed = true;
                                    ShowMe();
                                    SetFocusToOurProcess();
                                }
                                else
                                    Current_CloseQuote(true);

                                sPerformRequestMessage = string.Empty;
                            }
                            else
                            {
                                // After a successful edit the quote is saved and closed, and the
                                // save result decides the return state.
                                InputDataPerformed &= Current_SaveQuote(m_oQuoteControl.CurrentQuote,
                                        false, true, false, true, true, false, false, false, false, false,
                                        false, QuoteSaveContext.Modification, false);
                                Current_CloseQuote(true);
                            }
                        }
                        else
                        {
                            InputDataPerformed = false;
                            sPerformRequestMessage = "The vendor quote could not be opened.";
                        }
                        break;
                    default:
                        // Version Compatibility Fallback (If no Edit Request specified, default to Opening the quote)

                        ShowMe();

                        // The quote is opened for the user in the shown window with no edit, save
                        // or close; the flag stays true, so no closed event is fired.
                        Current_OpenQuote(InputData.QuoteID, true, this.AppObject.User.ApplicationPreferences.DefaultStartTab,
                            true, true, false, false, true, string.Empty, false);

                        SetFocusToOurProcess();

                        break;
                }

                // Same report as the other vendor methods: message if any, then the closed event
                // and hiding the window.
                if (!InputDataPerformed)
                {
                    if (!string.IsNullOrEmpty(sPerformRequestMessage))
                        m_oVendorHost.AddMessage(sPerformRequestMessage);//send through dispatcher
                    m_oVendorHost.FireEmptyQuoteClosedEvent();
                    HideMe();
                }
            }
            catch (Exception except)
            {
                // The exception text is reported to the vendor and the closed event is fired, so
                // the vendor is not left waiting.
                m_oVendorHost.AddMessage(
                    "An error occurred while trying to perform the edit: " +
                    except.Message);
                // The open quote is closed only if it had reached m_oCQ before the exception.
                if (m_oCQ.ContainsKey(InputData.QuoteID))
                    Current_CloseQuote(true, false, m_oCQ[InputData.QuoteID].oCurrentOpenQuote);
                m_oVendorHost.FireEmptyQuoteClosedEvent();
                HideMe();
            }
        }

        /// <summary>
        /// Shows a two-button message box with the failure text, or "Unknown error" when the text
        /// is empty, and returns true only when the user picks "Open Quote"; any other returned
        /// value gives false.
        /// </summary>
        private bool VendorEditPrompt(string sMessage)
        {
            var oWMB = new FENMEROMessageBox
            {
                Caption = "Unsuccessful Edit"
            };

            string sText = "Failure message: ";
            if (!string.IsNullOrEmpty(sMessage))
                sText += sMessage;
            else
                sText += "Unknown error";

            sText += System.Environment.NewLine +
                "Click \"Open Quote\" to try changing the vendor quote directly or click \"Cancel\" to return without making changes.";
            oWMB.Text = sText;

            var oButton = new FENMEROMessageBoxButton();
            oButton.IsCancelButton = false;
            oButton.Text = "Open Quote";
            oButton.Value = "Edit";
            oButton.HelpText = Strings.ClickThisButtonToViewTheVendorQuoteAndMakeAdditionalChanges;
            oWMB.AddButton(oButton);

            var oButton2 = new FENMEROMessageBoxButton();
            oButton2.IsCancelButton = false;
            oButton2.Text = "Cancel ";
            oButton2.Value = "Cancel ";
            oButton2.HelpText = Strings.ClickThisButtonToReturnTheMainSystem;
            oWMB.AddButton(oButton2);

            // Show returns the Value of the chosen button, so the choice is detected by comparing
            // with the "Open Quote" button's Value.
            string nResult = oWMB.Show();

            if (nResult == oButton.Value)
                return true;
            return false;
        }

        /// <summary>
        /// Update the PO Number on a vendor quote
        /// </summary>
        /// <param name="QuoteID">ID of quote to update</param>
        /// <param name="PONumber">PO Number Value</param>
        private void UpdateVendorPONumber(Guid QuoteID, int PONumber)
        {
            // Unlike the other vendor edits, this method returns nothing and does not hide the
            // window on failure; the vendor learns of a failure only through the message and the
            // closed event.
            bool InputDataPerformed = true;
            string sPerformRequestMessage = string.Empty;

            try
            {
                Current_OpenQuote(QuoteID, true, this.AppObject.User.ApplicationPreferences.DefaultStartTab, true, true, false, false, true, string.Empty, false);

                // The quote must be in m_oCQ and have an open quote object before the PO number is
                // written.
                if (this.m_oCQ.ContainsKey(QuoteID) && this.m_oCQ[QuoteID].oCurrentOpenQuote != null)
                {
                    this.m_oCQ[QuoteID].oCurrentOpenQuote.PONumber = PONumber.ToString();

                    this.m_oQuoteControl.UpdateQuoteHeaderControl1(QuoteID);

                    // The PO number is stored as text, the quote is saved and then closed; a
                    // failed save leaves no message but still fires the closed event.
                    InputDataPerformed &= Current_SaveQuote(this.m_oCQ[QuoteID].oCurrentOpenQuote, false, true, true, false, false, false, false, false, false, false, false, QuoteSaveContext.Modification, false);

                    this.Current_CloseQuote(true);
                }
                else
                {
                    InputDataPerformed = false;
                    sPerformRequestMessage = Strings.TheVendorQuoteForPONumber + PONumber.ToString() + Strings.CouldNotBeUpdated;
                }

                if (!InputDataPerformed)
                {
                    if (!string.IsNullOrEmpty(sPerformRequestMessage))
                        m_oVendorHost.AddMessage(sPerformRequestMessage);
                    m_oVendorHost.FireEmptyQuoteClosedEvent();
                }
            }
            catch
            {
                // On an exception the open quote is closed, and the vendor gets a message and a
                // closed event.
                m_oVendorHost.AddMessage(Strings.TheVendorQuoteForPONumber + PONumber.ToString() + Strings.CouldNotBeUpdated);
                // The exception details are dropped, and the vendor gets the same generic PO
                // message as for a quote that could not be opened.
                if (this.m_oCQ.ContainsKey(QuoteID) && this.m_oCQ[QuoteID].oCurrentOpenQuote != null)
                    Current_CloseQuote(true);
                m_oVendorHost.FireEmptyQuoteClosedEvent();
            }
        }

        /// <summary>
        /// Prepare the Quote Specified by the QuoteID passed in for use.  Downloads if not present.
        /// </summary>
        /// <param name="QuoteID"></param>
        /// <returns></returns>
        private bool VendorQuoteExists(Guid QuoteID, bool SuppressUI)
        {
            // Manufacturer users and quotes already stored locally return true at once without any
            // import; only other users with a missing quote go on to the download.
            if (!this.AppObject.User.Manufacturer &&
                !AppObject.LocalDataAccess.QuoteExists(QuoteID))
            {
                // Without a network the import is not attempted; the vendor is told why and gets
                // the closed event, and the method returns false.
                if (!AppObject.NetworkIsAvailable)
                {
                    this.m_oVendorHost.AddMessage("The quote cannot be imported from the server without a network connection.");
                    this.m_oVendorHost.FireEmptyQuoteClosedEvent();
                    return false;
                }
                //quote must be opened on the server first.
                if (!SuppressUI)
                {
                    // BeginInvoke queues ShowMe on the UI thread without waiting; SuppressUI only
                    // skips this step and does not stop the import.
                    NoParmDelegate oDelegate = new NoParmDelegate(this.ShowMe);
                    this.BeginInvoke(oDelegate);
                }

                // Invoke runs ImportQuote on the UI thread and blocks until it returns, so the
                // calling thread gets ImportQuote's bool result.
                GuidDelegateReturnBool importDelegate = new GuidDelegateReturnBool(ImportQuote);
                if (!(bool)this.Invoke(importDelegate, new object[] { QuoteID }))
                {
                    this.m_oVendorHost.AddMessage("Unable to find quote locally or import quote from server");
                    this.m_oVendorHost.FireEmptyQuoteClosedEvent();
                    HideMe();
                    return false;
                }
                // The window is hidden after the import whether or not it was shown, and the
                // method returns true.
                HideMe();
            }
            return true;
        }

        /// <summary>
        /// Process to upload the given quote
        /// </summary>
        /// <param name="QuoteID"></param>
        /// <returns></returns>
        private bool SaveVendorQuote(Guid QuoteID, bool TrackErrors)
        {
            bool SuccessfulExit = true;

            // The upload runs only when this is not a new application version, the network is up
            // and the quote's dirty bit is 1; otherwise nothing is uploaded and the result stays
            // true.
            if (!AppObject.NewApplicationVersion &&
                AppObject.NetworkIsAvailable &&
                AppObject.LocalDataAccess.GetQuoteDirtyBit(QuoteID) == 1)
            {
                UploadQuoteThread oUploadThread = new UploadQuoteThread(AppObject,
                                                                        m_oProgrammingPoints, true);
                // The finally disposes the upload object even if DoProcessQuote throws; the
                // exception itself is not caught here and passes to the caller.
                try
                {
                    if (!oUploadThread.DoProcessQuote(QuoteID, TrackErrors))
                    {
                        m_oVendorHost.AddMessages(oUploadThread.ErrorMessages);
                        SuccessfulExit = false;
                    }
                }
                finally
                {
                    oUploadThread.Dispose();
                }
            }
            // The vendor is told the quote was uploaded in every case that reaches here, including
            // a skipped or failed upload.
            m_oVendorHost.QuoteIsUploaded(QuoteID);//inform Vendor app that quote was uploaded

            return SuccessfulExit;
        }

        /// <summary>
        /// Refreshes the network dependent UI when the network status changes
        /// </summary>
        /// <param name="NetWorkRunning"></param>
        /// <returns></returns>
        bool AppObject_NetworkStatusChanged(bool NetWorkRunning)
        {
            // The NetWorkRunning argument is not used; the UI update reads
            // AppObject.NetworkIsAvailable itself. Returns true only when the form is loaded and
            // the update was marshalled to the UI thread; before loading, or on any exception, it
            // returns false.
            bool result = false;

            try
            {
                if (m_bLoaded)
                {
                    this.Invoke(new BoolDelegate(UpdateNetworkAvailabilityDependentUI), new object[] { true });
                    result = true;
                }
            }
            catch
            {
            }

            return result;
        }

        /// <summary>
        /// Update UI based on cloud status.
        /// </summary>
        private void UpdateNetworkAvailabilityDependentUI(bool UpdateToolbarButtons)
        {
            // The application counts as online only when the network is up and the application is
            // not disabled; every item below keys off this one value.
            bool NetworkAvailable = AppObject.NetworkIsAvailable && !AppObject.ApplicationDisabled;

            toolStripStatusLabelNetworkStatus.Text = NetworkAvailable ? Strings.Online : Strings.Offline;

            clsApplicationConfiguration appConfig = AppObject.AppConfig;
            clsUser curUser = AppObject.User;
            bool bIsManufacturer = curUser.Manufacturer;

            // Update UI elements

            this.toolbarButtonCreateQuoteFromOpportunity.Visible = NetworkAvailable && appConfig.AllowCreateQuoteFromOpportunity;

            // These menu items may be null here, so each one is checked before its visibility is
            // set.
            if (toolStripMenuItemWorkflowQ != null)
            {
                this.toolStripMenuItemWorkflowQ.Visible = NetworkAvailable;
            }

            this.toolBarButtonStartWorkflow.Visible = NetworkAvailable && appConfig.EnableWFQ &&
                    curUser.ValidateSecurity("WorkflowCanStartWorkflow");

            // Because && short-circuits, the access check is made only when the network is
            // available and the module is on. Manufacturers are checked through
            // RemoteDataAccessSQL and other users through RemoteDataAccess.
            this.toolBarButtonResourceScheduling.Visible = NetworkAvailable && appConfig.ResourceScheduleModule
                && (bIsManufacturer ? AppObject.RemoteDataAccessSQL.CheckUserAccessToResourceSchedules(AppObject.User.UserID) : AppObject.RemoteDataAccess.CheckUserAccessToResourceSchedules(AppObject.User.UserID));

            if (this.toolStripMenuItemInstallationCharges != null)
            {
                this.toolStripMenuItemInstallationCharges.Visible = IsShowInstallationCharges();
            }

            if (mnuTouchTimes != null)
            {
                this.mnuTouchTimes.Visible = NetworkAvailable;
            }

            if (menuResourceScheduling != null)
            {
                this.menuResourceScheduling.Visible = NetworkAvailable;
            }

            if (mnuTraining != null)
            {
                this.mnuTraining.Visible = NetworkAvailable;
            }

            if (mnuPurchaseOrderSearch != null)
            {
                this.mnuPurchaseOrderSearch.Visible = NetworkAvailable;
            }

            this.toolBarButtonPurchaseOrders.Enabled = NetworkAvailable;

            // Training help is offered only online and only to users without the HideHowToTraining
            // security setting.
            this.UpdateTrainingAvailibility(NetworkAvailable && !curUser.ValidateSecurity("HideHowToTraining"));
            this.toolBarButtonCreateTemplate.Enabled = NetworkAvailable;

            // This method only ever disables the order button, when the application is offline and
            // offline orders are not allowed; it never sets Enabled back to true.
            if (!appConfig.AllowOffLineOrder)
            {
                if (!NetworkAvailable)
                {
                    this.toolBarButtonOrder.Enabled = false;
                }
            }

            if (mnuToolsAttributeSignOffDisclaimer != null)
            {
                this.mnuToolsAttributeSignOffDisclaimer.Visible = NetworkAvailable;
            }

            // The toolbar refresh is passed null when no quote control exists yet.
            if (UpdateToolbarButtons)
            {
                Current_UpdateToolbarButtons(m_oQuoteControl == null ? null : m_oQuoteControl.CurrentQuote);
            }

        }

        /// <summary>
        /// This is a launcher for the Quote Control preload thread. Avoid running in a service. For a CLIENT application, typically not needed
        /// on a server level machine. Creates a quote control and builds a minimal amount of it. The goal is to get in the load for datagrid xaml,
        /// datagrid, timercount, context menu, some in lineitem control. Done only to make the line grid faster on first open in this instance.
        /// </summary>
        /// <param name="Argument"></param>
        private void PreLoadDisplayQuoteThread(object Argument)
        {
            try
            {
                // The background thread works on a clone of the application object rather than the
                // form's own instance.
                clsApplicationObject appobject = ((clsApplicationObject)Argument).Clone();

                // Software rendering is forced when either the user preference or the
                // ForceLineItemControlSoftwareRender security setting asks for it.
                WPFLineItemContainer.BuildStyleDictionary(appobject.User.ApplicationPreferences.ForceLineItemControlSoftwareRenderMode ||
                                                          appobject.User.ValidateSecurity("ForceLineItemControlSoftwareRender"), true, AppObject.AppConfig.DebugAppPath);

                using (FormQuotePreload frmpreload = new FormQuotePreload())
                {
                    // A quote with one master holding one line gives the preload form a row to
                    // build, so the line grid code actually runs.
                    clsQuotation resx = new clsQuotation();
                    clsLineItemMaster resxlim = new clsLineItemMaster();
                    clsLineItem resxli = new clsLineItem();
                    resxlim.AddLineItem(resxli);
                    resx.AddLineItemMaster(resxlim);
                    // The form is placed far off screen, minimized, kept out of the taskbar and
                    // disabled, so the user never sees or uses it; the using block disposes it
                    // once Show returns.
                    frmpreload.StartPosition = FormStartPosition.Manual;
                    frmpreload.Left = -10000;
                    frmpreload.ShowInTaskbar = false;
                    frmpreload.Size = new Size(1000, 1000);
                    frmpreload.WindowState = FormWindowState.Minimized;

                    var programpoints = ProgrammingPointsHelper.CreateProgrammingPoints(appobject.AppConfig);
                    programpoints.RunningPreload = true;
                    frmpreload.Initialize(appobject, programpoints, resx);
                    frmpreload.Enabled = false;
                    frmpreload.DesktopBounds = new System.Drawing.Rectangle(-10000, -10000, 1000, 1000);
                    frmpreload.DesktopLocation = new System.Drawing.Point(-10000, -10000);
                    // The handle is created before Show if it does not exist yet.
                    if (!frmpreload.IsHandleCreated)
                    {
                        frmpreload.CreateControl();
                    }
                    frmpreload.Show();
                }
            }
            catch (ThreadAbortException)
            {
                // EAT IT
            }
            catch (Exception oe)
            {
                // Any other error is logged; a failure while logging is swallowed so the thread
                // ends quietly.
                try
                {
                    ZALDETIA.Errorhandler.ErrorLogging.WriteToErrorLog(oe);
                }
                catch
                {
                    //no appobject.....eat the error
                }
            }
        }

        /// <summary>
        /// Perform a preload of the Quote Control on a background thread
        /// </summary>
        /// <param name="appobject"></param>
        private void PreLoadDisplayQuote(clsApplicationObject appobject)
        {
            // The thread is kept in m_oPreLoadDisplayQuote and is not set as a background thread,
            // so the process does not end before it finishes.
            m_oPreLoadDisplayQuote = new Thread(PreLoadDisplayQuoteThread);
            m_oPreLoadDisplayQuote.Name = "PreloadQuoteControls";
            // The preload builds WinForms and WPF controls on this thread, which requires a
            // single-threaded apartment, and the apartment must be set before Start.
            m_oPreLoadDisplayQuote.SetApartmentState(ApartmentState.STA);
            // Both cultures follow the application culture, so controls built during preload
            // format text as the main UI does.
            m_oPreLoadDisplayQuote.CurrentCulture = appobject.AppConfig.ApplicationCulture;
            m_oPreLoadDisplayQuote.CurrentUICulture = appobject.AppConfig.ApplicationCulture;
            m_oPreLoadDisplayQuote.Start(appobject);
        }

        private void InitializeTrainingModule(clsApplicationObject AppObject)
        {
            try
            {
                // The parameter hides the form's AppObject property, so every value here comes
                // from the object passed in; the training areas are read from local data.
                TrainingHelper.Initialize(new TrainingData
                    {
                        DefaultEmail = AppObject.AppConfig.DefaultTrainingEmail,
                        TrainingTitle = AppObject.AppConfig.TrainingModuleName,
                        ApplicationPath = AppObject.AppPath,
                        Areas = AppObject.LocalDataAccess.LoadTrainingAreas()
                    });

                // The help button is updated on the UI thread only once the form is loaded and not
                // disposed. It is shown only when training initialized and the network is
                // available, and any error is ignored.
                if (m_bLoaded && !this.IsDisposed)
                {
                    this.Invoke(new BoolDelegate(UpdateTrainingAvailibility), new object[] { TrainingHelper.IsInitialized && AppObject.NetworkIsAvailable });
                }
            }
            catch
            {
                // EAT IT SINCE IT'S JUST FOR TRAINING
            }
        }


        private void UpdateTrainingAvailibility(bool Available)
        {
            toolStripButtonHelp.Visible = Available;
        }

        /// <summary>
        /// Training background worker completed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void bwTraining_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // An error is posted to the error log and any failure while posting is ignored.
            // Cancelled is checked before Result is read, because reading Result on a cancelled
            // run throws.
            if (e.Error != null)
            {
                try { AppObject.ErrorLog.PostMessage(e.Error); }
                catch { }
            }
            else if (!e.Cancelled && e.Result is bool)
            {
                // Only a bool result changes the help button; any other result leaves it as it
                // was.
                toolStripButtonHelp.Visible = Convert.ToBoolean(e.Result);
            }
        }

        private void mnuTraining_Click(object sender, EventArgs e)
        {
            // The training editor opens as a modal dialog owned by this form and uses the form's
            // icon.
            Form oTraining = new ZALDETIA.AdministrativeUI.EditTrainingModule(AppObject);
            oTraining.Icon = Icon;
            oTraining.ShowDialog(this);
        }

        #endregion
    }
}
