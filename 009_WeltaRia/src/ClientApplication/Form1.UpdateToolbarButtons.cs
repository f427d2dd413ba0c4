/*
 * Recomputes the enabled state, visibility and captions of the main form's toolbar buttons for the
 * quote passed in, or for no quote when it is null, and copies the result into the quote control's
 * context-menu flags. Settings shared by both cases come first. Then one of two paths runs: a
 * short one for no quote, or one for an open quote that weighs dirty state, lock status, quote
 * status, line items, configuration and user security keys. Each path snapshots the buttons it
 * left enabled with BuildEnabledButtonList and hands that list to a programming-point hook, which
 * can name buttons to enable, disable or hide. The form applies those lists and only then mirrors
 * the toolbar into the context menu. Later assignments override earlier ones throughout, so the
 * order of steps decides the final state.
 */
using System;
using System.Collections.Generic;
using System.Configuration.Assemblies;
using System.ComponentModel;
using System.Drawing;
using System.Runtime;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Runtime.InteropServices;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;
using System.Security.Cryptography;

using System.Diagnostics.Eventing.Reader;

using ZALDETIA.CommonLibrary.Quotation;
using UTILMSMQ = ZALDETIA.CommonLibrary;
using ZALDETIA.HelperClasses;
using ZALDETIA.LocalDataAccess;


namespace WeltaRia.ClientApplication
{
    #region Form1
    /// <summary>
    /// Main Form.
    /// </summary>
    public partial class Form1 : System.Windows.Forms.Form
    {
        #region Form Event

        #region UpdateToolbarButtons
        /// <summary>
        /// Any changes in quote behavior for corresponding toolbar button.
        /// </summary>
        /// <param name="oQuote"></param>
        void Current_UpdateToolbarButtons(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote)
        {
            //Check for ApplicationDisabled property/SixDigitPartNumber expiry
            bool bAppDisabled = AppObject.ApplicationDisabled;
            // The always-present quote actions depend only on the application-wide disabled flag.
            // Later checks such as DisableNewQuote can still turn them off.
            this.toolBarButtonNewQuote.Enabled = !bAppDisabled;
            this.toolBarButtonNewReturn.Enabled = !bAppDisabled;
            this.toolBarButtonCreatePO.Enabled = !bAppDisabled;
            this.toolStripButtonQuotes.Enabled = !bAppDisabled;

            // The programming point has to agree as well as the application being enabled. The
            // caption and tooltip below are refreshed even when the button ends up disabled.
            this.toolBarButtonCustomIntegration.Enabled =
                !bAppDisabled && m_oProgrammingPoints.CustomIntegrationButtonEnabled(AppObject, oQuote);
            this.toolBarButtonCustomIntegration.Text = m_oProgrammingPoints.CustomIntegrationButtonCaption(AppObject, oQuote);
            this.toolBarButtonCustomIntegration.ToolTipText = m_oProgrammingPoints.CustomIntegrationButtonToolTip(AppObject, oQuote);

            //create object to pass to programming point
            ProgrammingPoints.InitCustomToolbarButtonParams oParams = new ProgrammingPoints.InitCustomToolbarButtonParams(AppObject);
            // The hook fills the same params object it is given, so its Visible, Enabled,
            // ButtonText and ButtonImage are read back from oParams after the call.
            oParams.Quote = oQuote;
            m_oProgrammingPoints.InitCustomToolbarButton1(oParams);
            //set initial values of button params
            this.toolBarButtonCustom1.Visible = oParams.Visible;
            // When the hook hides the custom button, its Enabled, Text and Image are not touched
            // and keep whatever an earlier call left.
            if (oParams.Visible)
            {
                // These are copied only for a visible button.
                this.toolBarButtonCustom1.Enabled = oParams.Enabled;
                this.toolBarButtonCustom1.Text = oParams.ButtonText;
                this.toolBarButtonCustom1.Image = oParams.ButtonImage;
            }

            // This security key works as a restriction: a true result from ValidateSecurity
            // removes the ability, unlike keys such as "certify" further down, which grant it.
            this.toolbarButtonCreateQuoteFromOpportunity.Enabled =
                !bAppDisabled && !AppObject.User.ValidateSecurity("CannotImportOpportunity");
            this.toolBarButtonContractAdjustment.Enabled = !bAppDisabled;
            // Visibility comes from a separate helper, while enabling still follows the disabled
            // flag.
            this.toolBarButtonContractAdjustment.Visible = ContractAdjustmentButtonVisible();

            // The service-order action needs a network connection as well as an enabled
            // application.
            this.toolBarButtonServiceOrder.Enabled =
                !bAppDisabled && AppObject.NetworkIsAvailable;
            this.toolBarButtonReleaseScreens.Enabled = !bAppDisabled;

            // The visibility flags in this group come straight from configuration. Send Quote is
            // also hidden for users holding the CannotSendQuote restriction.
            this.toolBarButtonSaveQuoteAs.Visible = AppObject.AppConfig.ShowSaveAsButton;
            this.toolBarButtonSendQuote.Visible =
                AppObject.AppConfig.ShowSendQuoteButton && !AppObject.User.ValidateSecurity("CannotSendQuote");
            this.toolBarButtonOpenQuote.Visible = AppObject.AppConfig.ShowOpenQuoteButton;
            // Creating from an opportunity is shown only when configuration allows it and the
            // network is up. Its Enabled state was already set above from the security
            // restriction.
            this.toolbarButtonCreateQuoteFromOpportunity.Visible =
                AppObject.AppConfig.AllowCreateQuoteFromOpportunity &&
                AppObject.NetworkIsAvailable;

            //always turn the create template button off by default.  It's only used
            //on contract quotes with no children - set later on for that situation
            this.toolBarButtonCreateTemplate.Enabled = false;
            // The caption is a resource format string filled with the configured singular template
            // name. The quote path may later replace it with the add-option caption for contract
            // quotes.
            this.toolBarButtonCreateTemplate.Text = String.Format(WeltaRia.CenterpointResources.Strings.CreateTemplateButton, AppObject.AppConfig.SystemNameTemplateSingular);

            // This restriction comes after the enable at the top of the method, so it wins. It
            // also hides the button, which the disabled-flag check does not do.
            if (AppObject.User.ValidateSecurity("DisableNewQuote"))
            {
                this.toolBarButtonNewQuote.Enabled = false;
                this.toolBarButtonNewQuote.Visible = false;
            }

            // Showing the create-from-template button depends only on the templates setting. Its
            // Enabled state is decided separately in each path below.
            this.toolStripButtonCreateQuoteFromTemplate.Visible = AppObject.AppConfig.UseQuoteTemplates;

            // With no quote open, every quote-specific action is turned off. Only the printing,
            // close/copy/alternate and programming-point rules can bring anything back.
            if (oQuote == null)
            {
                this.toolBarButtonSaveQuote.Enabled = false;
                this.toolBarButtonSaveQuoteAs.Enabled = false;
                this.toolBarButtonSendQuote.Enabled = false;
                this.toolBarButtonLeadTime.Enabled = false;
                this.toolBarButtonCertify.Enabled = false;
                this.toolBarButtonOrder.Enabled = false;
                this.toolBarButtonStartWorkflow.Enabled = false;
                this.toolStripButtonCreateQuoteFromTemplate.Enabled = false;

                // Printing is switched off first and switched back on for users with the
                // MultipleQuotePrinting right. This lets them print several quotes without one
                // being open.
                this.EnablePrinting(false);
                if (AppObject.User.ValidateSecurity("MultipleQuotePrinting"))
                {
                    this.EnablePrinting(true);
                }

                this.toolBarButtonEngineering.Enabled = false;
                this.toolBarButtonContractBook.Enabled = false;

                // The close, copy and alternate buttons are disabled unless the start page tab has
                // been removed under the HideStartPageTabForOpenQuote setting. In that case they
                // keep their current state.
                if (!(AppObject.AppConfig.HideStartPageTabForOpenQuote && m_oQuoteControl.StartRemoved))
                {
                    this.toolBarButtonCloseQuote.Enabled = false;
                    this.toolBarButtonCopyQuote.Enabled = false;
                    this.toolBarButtonCreateAlternate.Enabled = false;
                }

                this.toolBarButtonOrderIntegration.Visible = false;
                // Visibility for copy needs the configuration flag and the copy-quote workflow
                // helper to agree. The quote path repeats the same rule.
                this.toolBarButtonCopyQuote.Visible = AppObject.AppConfig.ShowCopyQuoteButton && ZALDETIA.HelperClasses.CopyQuoteHelper.ShowCopyQuoteWorkflow(AppObject);
                this.toolBarButtonCreateAlternate.Visible = AppObject.AppConfig.ShowAlternateQuoteButton;

                // Save to SKU only applies to an open contract quote, so it is hidden and disabled
                // here.
                this.toolBarButtonSaveToSKU.Visible = false;
                this.toolBarButtonSaveToSKU.Enabled = false;



                //programming point to configure the toolbar buttons
                List<ProgrammingPoints.ToolBarButtonTypesForPP> oEnabledList = BuildEnabledButtonList();

                // Both output lists start empty for the hook to fill. The quote is null here, and
                // the two trailing flags are false because a missing quote has no dirty or ordered
                // state.
                ProgrammingPoints.BeforeEnableToolBarButtonsInfo oEnableInfo =
                    new ProgrammingPoints.BeforeEnableToolBarButtonsInfo(new List<ProgrammingPoints.ToolBarButtonTypesForPP>(), new List<ProgrammingPoints.ToolBarButtonTypesForPP>(),
                        oEnabledList, oQuote, AppObject, false, false);
                    
                // The no-quote path calls its own hook variant; the quote path calls
                // BeforeEnableToolBarButtons.
                this.m_oProgrammingPoints.BeforeEnableToolBarButtonsWithNoQuote(oEnableInfo);
                // Here the visibility list is applied before the disable list, while the quote
                // path applies disable before hide. Both run after the enable list, so a button
                // named in both the enable and disable lists is handled last by the disable pass.
                EnableToolBarButtons(oEnableInfo.ButtonsToEnable);
                  HideToolBarButtons(oEnableInfo.ButtonsVisibility);
                DisableToolBarButtons(oEnableInfo.ButtonsToDisable);
                // This runs after the hook's lists have been applied, so the context menu matches
                // the final toolbar and not the pre-hook state.
                this.UpdateContextMenuItemsFromToolbarButtons();

                
            }
            else
            {
                //Updated so we can use a precise way to determine when a quote is dirty
                CurrentQuote oCQt = m_oCQ[oQuote.QuotationID];
                // For ordering, a quote counts as dirty after heavy edits, after a save that was
                // not ordered, when it has lines that were never ordered, or when it is listed as
                // an ordered quote with saved but unordered changes. This is a different test from
                // the flag passed to the programming point later, which is any state other than
                // None.
                bool bQuoteIsDirty = oCQt.eIsDirty == DirtyStatus.Heavy ||
                                     oCQt.eIsDirty == DirtyStatus.SavedButUnordered ||
                                     oQuote.HasLinesThatHaveNeverBeenOrdered ||
                                     m_lOrderedQuotesWithSavedButUnOrderedChanges.Contains(oQuote.QuotationID);

                // This is filled by the ordering helper and later passed to the programming point.
                bool bOrderedAlready;

                // Besides the Order button's state, the helper returns through out parameters
                // whether reordering is allowed and whether the quote was ordered before.
                // m_bReOrderEnabled is kept in a field and drives the lead-time button for reorder
                // quotes further down.
                toolBarButtonOrder.Enabled = 
                    SubmitOrderHelper.QuoteCanBeOrderedProactive(AppObject, oQuote, bAppDisabled, 
                    bQuoteIsDirty, oCQt.eOpenedLockStatus, out m_bReOrderEnabled, out bOrderedAlready);
                // Saving is decided from the quote's read-only flag, status, cancellation fields
                // and how the quote was opened with respect to locks.
                toolBarButtonSaveQuote.Enabled = 
                    QuoteHelper.QuoteCanBeSavedProactive(AppObject, oQuote.ReadOnly, oQuote.Status, 
                    oQuote.PreviousCancelledStatus, oQuote.Cancled, oCQt.eOpenedLockStatus);

                // Engineering is decided the same way by its own helper, also taking the disabled
                // flag and lock status into account.
                toolBarButtonEngineering.Enabled = 
                    SubmitEngineeringHelper.QuoteCanBeEngineeredProactive(AppObject, oQuote, bAppDisabled,
                    oCQt.eOpenedLockStatus);

                // With a quote open, close, Save As, copy and alternate start enabled. The
                // blocked-save and status rules below can still narrow Save As.
                this.toolBarButtonCloseQuote.Enabled = true;
                this.toolBarButtonSaveQuoteAs.Enabled = true;
                this.toolBarButtonCopyQuote.Enabled = true;
                this.toolBarButtonCreateAlternate.Enabled = true;
                this.toolBarButtonCopyQuote.Visible = AppObject.AppConfig.ShowCopyQuoteButton && ZALDETIA.HelperClasses.CopyQuoteHelper.ShowCopyQuoteWorkflow(AppObject);
                this.toolBarButtonCreateAlternate.Visible = AppObject.AppConfig.ShowAlternateQuoteButton;

                //start workflow button enabling code
                bool bStartWorkflow = true;

                // Starting a workflow is refused when the quote already has a positive workflow
                // queue status or the user lacks the WorkflowCanStartWorkflow right.
                if (oQuote.WorkflowQueueQuoteStatus > 0)
                {
                    bStartWorkflow = false;
                }
                else if (! AppObject.User.ValidateSecurity("WorkflowCanStartWorkflow"))
                {
                    bStartWorkflow = false;
                }
                else if (AppObject.AppConfig.EnableWFQ && AppObject.User.UserContext == ZALDETIA.CommonLibrary.UserContexts.SalesPerson)
                {
                    // With workflow queues on and a salesperson signed in, the quote's client also
                    // needs a workflow license. A license ID of zero or less counts as unlicensed.
                    if(AppObject.DataAccess.GetLicenseIDForClient(oQuote.ClientID, 
                        ZALDETIA.CommonLibrary.LicensedModules.Workflow.ToString()) <= 0)
                    {
                        bStartWorkflow = false;
                    }
                }

                //OrderIntegrationExport Button Display Logic
                if (oQuote.ClientID != Guid.Empty && AppObject.User.ValidateSecurity("OrderIntegrationExport"))
                {                  

                    // Order-integration settings are cached per client on AppObject. The cache is
                    // reused only when it belongs to this quote's client; otherwise it is fetched
                    // again below.
                    if (AppObject.CachedClientOrderIntegrationData != null &&
                        AppObject.CachedClientOrderIntegrationData.ClientID == oQuote.ClientID)
                    {
                        // The export button is offered only when both the integration assembly and
                        // class names are non-empty. m_bOrderIntegrationExport records the outcome
                        // for the rest of the form.
                        if (AppObject.CachedClientOrderIntegrationData.OrderIntegrationAssembly != null &&
                            AppObject.CachedClientOrderIntegrationData.OrderIntegrationClass != null &&
                            AppObject.CachedClientOrderIntegrationData.OrderIntegrationAssembly.Length > 0 &&
                            AppObject.CachedClientOrderIntegrationData.OrderIntegrationClass.Length > 0)
                        {
                            m_bOrderIntegrationExport = true;
                            this.toolBarButtonOrderIntegration.Visible = true;

                            // The client's own caption is preferred, and an empty or missing one
                            // falls back to the configured default caption.
                            if (AppObject.CachedClientOrderIntegrationData.OrderIntegrationCaption != null &&
                                AppObject.CachedClientOrderIntegrationData.OrderIntegrationCaption.Length > 0)
                            {
                                this.toolBarButtonOrderIntegration.Text =
                                    AppObject.CachedClientOrderIntegrationData.OrderIntegrationCaption;
                            }
                            else
                            {
                                this.toolBarButtonOrderIntegration.Text =
                                    AppObject.AppConfig.OrderIntegrationExportCaption;
                            }
                        }
                        else
                        {
                            this.toolBarButtonOrderIntegration.Visible = false;
                            m_bOrderIntegrationExport = false;
                        }
                    }
                    else
                    {
                        // The fetched data replaces the cache, so the next quote for the same
                        // client skips the data-access call. The same assembly, class and caption
                        // rules then apply as in the cached branch.
                        AppObject.CachedClientOrderIntegrationData =
                            AppObject.DataAccess.GetClientOrderIntegrationData(oQuote.ClientID);
                        if (AppObject.CachedClientOrderIntegrationData.OrderIntegrationAssembly != null &&
                            AppObject.CachedClientOrderIntegrationData.OrderIntegrationClass != null &&
                            AppObject.CachedClientOrderIntegrationData.OrderIntegrationAssembly.Length > 0 &&
                            AppObject.CachedClientOrderIntegrationData.OrderIntegrationClass.Length > 0)
                        {
                            m_bOrderIntegrationExport = true;
                            this.toolBarButtonOrderIntegration.Visible = true;

                            if (AppObject.CachedClientOrderIntegrationData.OrderIntegrationCaption != null &&
                                AppObject.CachedClientOrderIntegrationData.OrderIntegrationCaption.Length > 0)
                            {
                                this.toolBarButtonOrderIntegration.Text =
                                    AppObject.CachedClientOrderIntegrationData.OrderIntegrationCaption;
                            }
                            else
                            {
                                this.toolBarButtonOrderIntegration.Text =
                                    AppObject.AppConfig.OrderIntegrationExportCaption;
                            }
                        }
                        else
                        {
                            this.toolBarButtonOrderIntegration.Visible = false;
                            m_bOrderIntegrationExport = false;
                        }
                    }
                }
                else if (BaseCampOnDemandIntegrationVisible)
                {
                    // With no client or no export right, the BaseCamp on-demand integration can
                    // still show the same button under its own caption. This branch leaves
                    // m_bOrderIntegrationExport unchanged.
                    this.toolBarButtonOrderIntegration.Visible = true;
                    this.toolBarButtonOrderIntegration.Text = AppObject.AppConfig.BaseCampOrderIntegrationExportCaption;
                }
                else
                {
                    this.toolBarButtonOrderIntegration.Visible = false;
                }

                //apply start workflow button enabling code
                toolBarButtonStartWorkflow.Enabled = bStartWorkflow;

                // && binds tighter than ||, so this reads (read-only or opened read-only for PO
                // creation, and no ModifyReadOnlyQuotes right) or pending PO. For example, a
                // pending-PO quote blocks saving even for a user who may modify read-only quotes.
                bool bBlockSave = (oQuote.ReadOnly || oCQt.eOpenedLockStatus == OpenedLockStatus.OpenedReadOnlyBecauseOfPOCreationQLS) &&
                    !AppObject.User.ValidateSecurity("ModifyReadOnlyQuotes") || oQuote.Status == QuoteStatus.qsPendingPO;

                // The CannotSaveQuotes restriction takes the same blocked path as a read-only
                // quote.
                if (bBlockSave || AppObject.User.ValidateSecurity("CannotSaveQuotes"))
                {
                    // The read-only-properties save is attempted only when the status and warranty
                    // checks before it pass, because && short-circuits. The quote is passed by
                    // ref, so the call can change which object oCurrentOpenQuote refers to.
                    if (oCQt.oCurrentOpenQuote.Status != QuoteStatus.qsOrderDraft &&
                        oCQt.oCurrentOpenQuote.Status != QuoteStatus.Canceled &&
                        ZALDETIA.HelperClasses.QuoteHelper.QuoteIsWarrantyOrder(oCQt.oCurrentOpenQuote) &&
                        m_oQuoteBusinessLogic.SaveQuoteReadOnlyProperties(ref oCQt.oCurrentOpenQuote, this.oQuoteCopy))
                    {
                        // If we're dealing with a read-only warranty order, enable ordering, since it's enabled in the programming point
                        // when the quote is read-only.
                        toolBarButtonOrder.Enabled = true;
                    }

                    // In the blocked path, printing is allowed only for an unmodified quote or one
                    // pending a PO.
                    this.EnablePrinting(oCQt.eIsDirty == DirtyStatus.None || oCQt.oCurrentOpenQuote.Status == QuoteStatus.qsPendingPO);

                    toolBarButtonSendQuote.Enabled = false;
                    toolBarButtonCreateTemplate.Enabled = false;

                    toolBarButtonCertify.Enabled = false;
                    toolBarButtonContractBook.Enabled = false;
                    toolBarButtonLeadTime.Enabled = false;

                    // The caption is chosen by whether a contract date has been set.
                    // BuildEnabledButtonList and the quote control's booking/contract visibility
                    // later rely on this caption to tell Book from Contract.
                    if (oQuote.ContractDate != DateTime.MinValue)
                    {
                        toolBarButtonContractBook.Text = AppObject.AppConfig.BookingButtonName;
                        toolBarButtonContractBook.Image = Properties.Resources.XPBooking;
                    }
                    else
                    {
                        toolBarButtonContractBook.Text = AppObject.AppConfig.ContractingButtonName;
                        toolBarButtonContractBook.Image = Properties.Resources.XPContract;
                    }
                    // Save As stays available when saving in place is blocked, so a read-only
                    // quote can still be copied to a new one.
                    toolBarButtonSaveQuoteAs.Enabled = true;
                }
                else
                {

                    // In the editable path, printing starts enabled and is narrowed below by
                    // status and line count.
                    this.EnablePrinting(true);

                    // With DisableReSaveOrderHeldQuote set, an order-held quote cannot be saved
                    // under a new name.
                    if (AppObject.AppConfig.DisableReSaveOrderHeldQuote &&
                        oCQt.oCurrentOpenQuote.Status == QuoteStatus.OrderHeld)
                        toolBarButtonSaveQuoteAs.Enabled = false;
                    else
                        toolBarButtonSaveQuoteAs.Enabled = true;

                    // These three are reset here and re-enabled only by the status checks that
                    // follow.
                    this.toolBarButtonLeadTime.Enabled = false;
                    this.toolBarButtonCertify.Enabled = false;
                    this.toolBarButtonCreateTemplate.Enabled = false;

                    this.toolBarButtonSendQuote.Enabled = true;
                    this.toolStripButtonCreateQuoteFromTemplate.Enabled = false;

                    // Decide whether Contracting and/or Ordering buttons are enabled here
                    if (!AppObject.ApplicationDisabled)
                    {
                        // Quotes that started as purchase orders never show the contract/book
                        // button. When it is shown it defaults to the Contracting caption and
                        // image, and the status switch may change them.
                        if (!AppObject.AppConfig.ShowContractingBookingButton || oQuote.StartedAsPO)
                        {
                            this.toolBarButtonContractBook.Visible = false;
                        }
                        else
                        {
                            this.toolBarButtonContractBook.Visible = true;
                            this.toolBarButtonContractBook.Text = AppObject.AppConfig.ContractingButtonName;
                            this.toolBarButtonContractBook.Image = Properties.Resources.XPContract;

                            // Contract/book state is decided only for quotes with at least one
                            // line item.
                            if ( oQuote.LineItemMasters.Count > 0 )
                            {
                                QuoteStatus eStatus = oQuote.Status;
                                switch (eStatus)
                                {
                                    case QuoteStatus.qsDraft:
                                    case QuoteStatus.Certified:
                                    case QuoteStatus.None:
                                        // Draft, certified and status-less quotes can be
                                        // contracted unless an assessment line still lacks
                                        // configuration. A draft that does not come from a
                                        // template may also become a template if templates are in
                                        // use, the user may create them and the network is up.
                                        this.toolBarButtonContractBook.Enabled = !oQuote.HasAssessmentLineWithoutConfiguration();
                                        if (oQuote.Status == QuoteStatus.qsDraft && (AppObject != null) && (AppObject.AppConfig != null) &&
                                            AppObject.AppConfig.UseQuoteTemplates && AppObject.User.ValidateSecurity("CanCreateTemplates") &&
                                            oQuote.QuoteTemplateID == 0)
                                            toolBarButtonCreateTemplate.Enabled = AppObject.NetworkIsAvailable;
                                        else
                                            toolBarButtonCreateTemplate.Enabled = false;
                                        break;
                                    // A contracted quote moves on to booking, which needs the
                                    // network.
                                    case QuoteStatus.Contracted:
                                        this.toolBarButtonContractBook.Enabled = AppObject.NetworkIsAvailable;
                                        this.toolBarButtonContractBook.Text = AppObject.AppConfig.BookingButtonName;
                                        this.toolBarButtonContractBook.Image = Properties.Resources.XPBooking;
                                        break;
                                    // eTs100 is one minute. Booking is offered again when the
                                    // quote has unsaved changes, or when it is clean but the
                                    // server updated it more than a minute after booking and the
                                    // user may reorder. For example, booked at 10:00:00 and
                                    // updated at 10:02:00 gives two minutes, so it is enabled;
                                    // updated at 10:00:45 gives 45 seconds, so it stays disabled.
                                    case QuoteStatus.PendingOrder:
                                        TimeSpan eTSslt = oQuote.LastServerUpdate - oQuote.BookDate;
                                        TimeSpan eTs100 = new TimeSpan(0, 0, 1, 0, 0);
                                        if (oCQt.eIsDirty != DirtyStatus.None ||
                                            (oCQt.eIsDirty == DirtyStatus.None && oQuote.BookDate != oQuote.LastServerUpdate && eTSslt > eTs100
                                          && this.AppObject.User.ValidateSecurity("ReOrderQuote")))
                                        {
                                            this.toolBarButtonContractBook.Enabled = AppObject.NetworkIsAvailable;
                                            this.toolBarButtonContractBook.Text = AppObject.AppConfig.BookingButtonName;
                                            this.toolBarButtonContractBook.Image = Properties.Resources.XPBooking;
                                        }
                                        else
                                        {
                                            this.toolBarButtonContractBook.Enabled = false;
                                            this.toolBarButtonContractBook.Text = AppObject.AppConfig.BookingButtonName;
                                            this.toolBarButtonContractBook.Image = Properties.Resources.XPBooking;
                                            
                                        }
                                        break;
                                    // A reorder quote offers booking only when the server update
                                    // differs from the order date and the user may reorder.
                                    // Otherwise the button keeps the Contracting caption set
                                    // above.
                                    case QuoteStatus.qsReOrder:
                                        if (oQuote.OrderDate != oQuote.LastServerUpdate &&
                                            this.AppObject.User.ValidateSecurity("ReOrderQuote"))
                                        {
                                            this.toolBarButtonContractBook.Enabled = AppObject.NetworkIsAvailable;
                                            this.toolBarButtonContractBook.Text = AppObject.AppConfig.BookingButtonName;
                                            this.toolBarButtonContractBook.Image = Properties.Resources.XPBooking;
                                        }
                                        break;
                                    // Contract quotes cannot be contracted, certified or turned
                                    // into templates from here. A contract that is not a child
                                    // quote can spawn new quotes from its template when the
                                    // network is up.
                                    case QuoteStatus.qsContract:
                                        this.toolBarButtonContractBook.Enabled = false;
                                        this.toolBarButtonCertify.Enabled = false;
                                        this.toolBarButtonCreateTemplate.Enabled = false;
                                        if (oQuote.ChildType == ChildQuoteTypes.None && AppObject.NetworkIsAvailable)
                                            toolStripButtonCreateQuoteFromTemplate.Enabled = true;
                                        break;
                                    default:
                                        this.toolBarButtonContractBook.Enabled = false;
                                        break;
                                }
                            }
                        }

                        // This second status switch sets lead time, certify, template and Save As.
                        // It runs whether or not the contract/book button is shown, and its
                        // template decision for drafts replaces the one made in the first switch.
                        if (oQuote.LineItemMasters.Count > 0)
                        {
                            QuoteStatus eStatus = oQuote.Status;
                            switch (eStatus)
                            {
                                // Statuses past ordering keep the lead-time, certify and template
                                // resets made above.
                                case QuoteStatus.Ordered:
                                case QuoteStatus.qsPartialShipped:
                                case QuoteStatus.Shipped:
                                case QuoteStatus.Invoiced:
                                case QuoteStatus.qsArchived:
                                    break;
                                case QuoteStatus.qsDraft:
                                    if (this.AppObject.User.ValidateSecurity("leadtime"))
                                        this.toolBarButtonLeadTime.Enabled = true;
                                    if (this.AppObject.User.ValidateSecurity("certify"))
                                        this.toolBarButtonCertify.Enabled = true;

                                    if ((AppObject != null) && (AppObject.AppConfig != null) &&
                                        AppObject.AppConfig.UseQuoteTemplates && AppObject.User.ValidateSecurity("CanCreateTemplates"))
                                    {
                                        if (oQuote.QuoteTemplateID == 0)
                                            toolBarButtonCreateTemplate.Enabled = AppObject.NetworkIsAvailable;
                                        else
                                            toolBarButtonCreateTemplate.Enabled = false;
                                    }
                                    else
                                    {
                                        toolBarButtonCreateTemplate.Enabled = false;
                                    }
                                    break;
                                // A quote awaiting order approval cannot be saved under a new
                                // name.
                                case QuoteStatus.qsOrderApproval:
                                    this.toolBarButtonSaveQuoteAs.Enabled = false;
                                    break;
                                case QuoteStatus.Rejected:
                                    if (this.AppObject.User.ValidateSecurity("leadtime"))
                                        this.toolBarButtonLeadTime.Enabled = true;
                                    break;
                                // A quote with no status gets certify and lead time according to
                                // the user's rights, the same as a draft apart from templates.
                                case QuoteStatus.None:
                                    {
                                        if (this.AppObject.User.ValidateSecurity("certify"))
                                            toolBarButtonCertify.Enabled = true;
                                        if (this.AppObject.User.ValidateSecurity("leadtime"))
                                            this.toolBarButtonLeadTime.Enabled = true;
                                        break;
                                    }
                                // A submitted order stays printable only when configuration allows
                                // printing pending orders or the user holds MultipleQuotePrinting;
                                // otherwise printing is turned off.
                                case QuoteStatus.qsOrderSubmitted:
                                    if (AppObject.AppConfig.AllowPrintingOfPendingOrders || AppObject.User.ValidateSecurity("MultipleQuotePrinting"))
                                    {
                                        break;
                                    }
                                    EnablePrinting(false);
                                    break;
                                // For reorder quotes, lead time follows the reorder flag returned
                                // by the ordering helper, and only for users with the leadtime
                                // right.
                                case QuoteStatus.qsReOrder:
                                    this.AppObject.User.ValidateSecurity("ReOrderQuote");
                                    if (this.AppObject.User.ValidateSecurity("leadtime"))
                                        this.toolBarButtonLeadTime.Enabled = this.m_bReOrderEnabled;
                                    break;
                                // A quote cancelled while still quoted, with no action taken,
                                // cannot be saved under a new name.
                                case QuoteStatus.Canceled:
                                    if (oQuote.PreviousCancelledStatus == CanceledStatus.QuotedNoActionTaken
                                        && oQuote.Cancled == CanceledStatus.Enabled)
                                        this.toolBarButtonSaveQuoteAs.Enabled = false;
                                    break;
                                default:
                                    break;
                            }
                        }

                        // An empty quote has nothing to print, whatever the status rules above
                        // decided.
                        if (oQuote.LineItemMasters.Count <= 0)
                        {
                            this.EnablePrinting(false);
                        }


                        // On an editable contract quote the template button is repurposed: users
                        // who may edit templates can add an option to it, under the add-option
                        // caption. This overrides the disable in the first switch.
                        if (oQuote.Status == QuoteStatus.qsContract && !bBlockSave && AppObject.AppConfig.EnableContractQuoting
                            && AppObject.AppConfig.UseQuoteTemplates && AppObject.NetworkIsAvailable)
                        {
                            if (AppObject.User.ValidateSecurity("CanEditTemplates"))
                            {
                                toolBarButtonCreateTemplate.Enabled = true;
                                toolBarButtonCreateTemplate.Text = WeltaRia.CenterpointResources.Strings.AddOptionButton;
                            }
                        }

                        // This enables create-from-template for non-child contract quotes even
                        // when the contract/book button is hidden, where the switch above does not
                        // run. Unlike that switch, it also requires templates to be in use.
                        if (oQuote.Status == QuoteStatus.qsContract && oQuote.ChildType == ChildQuoteTypes.None
                            && AppObject.NetworkIsAvailable && AppObject.AppConfig.UseQuoteTemplates)
                        {
                            toolStripButtonCreateQuoteFromTemplate.Enabled = true;
                        }
                    }
                }

                // The helper combines the allowed actions of all line stop types as bit flags. If
                // the Certify bit is clear, certify is disabled. For example, if only ordering is
                // allowed, masking with Certify gives None and certify turns off. This applies in
                // both the blocked and the editable path.
                if ((SubmitOrderHelper.DetermineAllowableSendInActionsFromLIMStopTypes(oQuote) &
                    ZALDETIA.CommonLibrary.StopTypeAllowableAction.Certify) == ZALDETIA.CommonLibrary.StopTypeAllowableAction.None)
                {
                    this.toolBarButtonCertify.Enabled = false;
                }


                // Change the Engineering caption to user-specified caption.
                // Resize engineering button accordingly.
                if (AppObject.AppConfig.EngineeringButtonCaption != null &&
                    AppObject.AppConfig.EngineeringButtonCaption.Length > 0)
                {
                    toolBarButtonEngineering.Text = AppObject.AppConfig.EngineeringButtonCaption;
                    Graphics graphics = mainMenu1.CreateGraphics();
                    SizeF sizeF = graphics.MeasureString(toolBarButtonEngineering.Text, toolBarButtonEngineering.Font);
                    toolBarButtonEngineering.Width = (int)sizeF.Width;
                }

                // Canceled engineering lines block certification unless configuration allows
                // re-engineering them. The non-short-circuit & gives the same result as && here
                // because both sides are plain booleans.
                bool bHasCanceledEngineeringLines = false;
                bHasCanceledEngineeringLines = 
                    ZALDETIA.HelperClasses.SubmitOrderHelper.QuoteHasCanceledEngineeringLines(oQuote, AppObject);
                if (!AppObject.AppConfig.AllowReEngineerCanceledLines & bHasCanceledEngineeringLines)
                {
                    this.toolBarButtonCertify.Enabled = false;
                }

                //programming point to configure the toolbar buttons
                List<ProgrammingPoints.ToolBarButtonTypesForPP> oEnabledList = BuildEnabledButtonList();
                // The dirty argument is true for every state other than None, including
                // SavedButUnordered.
                ProgrammingPoints.BeforeEnableToolBarButtonsInfo oEnableInfo =
                    new ProgrammingPoints.BeforeEnableToolBarButtonsInfo(new List<ProgrammingPoints.ToolBarButtonTypesForPP>(),
                        new List<ProgrammingPoints.ToolBarButtonTypesForPP>(),
                        oEnabledList, oQuote, AppObject, (oCQt.eIsDirty != DirtyStatus.None), bOrderedAlready);
                // Unlike the no-quote path, the disable list is applied before the visibility list
                // here.
                this.m_oProgrammingPoints.BeforeEnableToolBarButtons(oEnableInfo);
                EnableToolBarButtons(oEnableInfo.ButtonsToEnable);
                DisableToolBarButtons(oEnableInfo.ButtonsToDisable);
                HideToolBarButtons(oEnableInfo.ButtonsVisibility);
                // Mirroring into the context menu comes after the hook so both surfaces agree.
                this.UpdateContextMenuItemsFromToolbarButtons();

                // The quote control's booking and contract entries follow the toolbar button's
                // final caption, so exactly one of them is visible whenever the button may be
                // shown.
                if (!AppObject.AppConfig.ShowContractingBookingButton || oQuote.StartedAsPO)
                {
                    this.m_oQuoteControl.BookingVisible = false;
                    this.m_oQuoteControl.ContractVisible = false;
                }
                else
                {
                    this.m_oQuoteControl.BookingVisible = (this.toolBarButtonContractBook.Text == AppObject.AppConfig.BookingButtonName);
                    this.m_oQuoteControl.ContractVisible = (this.toolBarButtonContractBook.Text != AppObject.AppConfig.BookingButtonName);
                }


                //Handle reject button visibility
                if (AppObject.AppConfig.RejectLines && AppObject.User.ValidateSecurity("RejectLines"))
                {
                    toolBarButtonReject.Visible = true;
                    // Once a PO has been started, lines can no longer be rejected.
                    if (oQuote.Status == QuoteStatus.qsPOStarted)
                    {
                        //stop rejecting lines if PO has been started
                        this.toolBarButtonReject.Enabled = false;
                    }
                    else
                    {
                        // The button is enabled only when at least one line is already marked
                        // rejected. A quote with no lines, or none rejected, leaves it disabled.
                        bool bThereAreRejectedLines = false;
                        foreach (clsLineItemMaster oLim in oQuote.LineItemMasters)
                        {
                            if (oLim.Rejected)
                            {
                                bThereAreRejectedLines = true;
                                break;
                            }
                        }
                        this.toolBarButtonReject.Enabled = bThereAreRejectedLines;
                    }
                }
                else
                {
                    toolBarButtonReject.Visible = false;
                }

                //Handle Save To SKU button visibility
                if (AppObject.NetworkIsAvailable && AppObject.AppConfig.ProductBuilderConfiguration.UseProductionBuilder)
                {
                    if (oQuote.Status == QuoteStatus.qsContract)
                    {
                        this.toolBarButtonSaveToSKU.Enabled = true;
                        this.toolBarButtonSaveToSKU.Visible = true;
                    }
                    else
                    {
                        this.toolBarButtonSaveToSKU.Enabled = false;
                        this.toolBarButtonSaveToSKU.Visible = false;
                    }
                }
            }

        // This runs after both paths and after the programming point, so the CannotPrintQuote
        // restriction overrides every earlier printing decision.
        if (AppObject.User.ValidateSecurity("CannotPrintQuote"))
            EnablePrinting(false);

            // Turn on corresponding Workflow Toolbar if the workflow buttons are visible
            if (this.toolBarButtonLeadTime.Visible
                || this.toolBarButtonEngineering.Visible || this.toolBarButtonCertify.Visible
                || this.toolBarButtonContractBook.Visible || this.toolBarButtonOrder.Visible
                || this.toolBarButtonOrderIntegration.Visible || this.toolBarButtonStartWorkflow.Visible
                || this.toolBarButtonCreateTemplate.Visible)
            {
                this.toolBarButton15.Visible = true;
            }                
            else
            {
                this.toolBarButton15.Visible = false;
            }

            // This only hides the item; nothing in this method shows it again when printing
            // becomes visible.
            if (!IsPrintingVisible)
            {
                this.toolBarButton6.Visible = false;
            }
            
        }

        /// <summary>
        /// Builds the snapshot of enabled buttons handed to the programming point. It reads the
        /// controls' current Enabled state, plus IsPrintingEnabled for printing, so it has to be
        /// called after the built-in rules have run. Buttons not listed here, such as Send Quote,
        /// never appear in the snapshot.
        /// </summary>
        private List<ProgrammingPoints.ToolBarButtonTypesForPP> BuildEnabledButtonList()
        {
            //used in the programming point to enable/disable the buttons
            List<ProgrammingPoints.ToolBarButtonTypesForPP> oEnabledList1 =
                new List<ProgrammingPoints.ToolBarButtonTypesForPP>();
            // Each enabled button adds its own type once. Disabled ones are left out rather than
            // listed as false.
            if (this.toolBarButtonSaveQuote.Enabled)
                oEnabledList1.Add(ProgrammingPoints.ToolBarButtonTypesForPP.SaveQuote);
            if (this.toolBarButtonSaveQuoteAs.Enabled)
                oEnabledList1.Add(ProgrammingPoints.ToolBarButtonTypesForPP.SaveQuoteAs);
            if (this.toolBarButtonLeadTime.Enabled)
                oEnabledList1.Add(ProgrammingPoints.ToolBarButtonTypesForPP.LeadTime);
            if (this.toolBarButtonOrder.Enabled)
                oEnabledList1.Add(ProgrammingPoints.ToolBarButtonTypesForPP.Order);
            if (this.toolBarButtonCertify.Enabled)
                oEnabledList1.Add(ProgrammingPoints.ToolBarButtonTypesForPP.Certify);
            if (this.IsPrintingEnabled)
                oEnabledList1.Add(ProgrammingPoints.ToolBarButtonTypesForPP.Print);
            if (this.toolBarButtonEngineering.Enabled)
                oEnabledList1.Add(ProgrammingPoints.ToolBarButtonTypesForPP.Engineering);
            if (this.toolBarButtonContractBook.Enabled)
            {
                // The list distinguishes Book from Contract only by the caption. The caption
                // must be set before this list is built.
                if (this.toolBarButtonContractBook.Text == AppObject.AppConfig.BookingButtonName)
                {
                    oEnabledList1.Add(ProgrammingPoints.ToolBarButtonTypesForPP.Book);
                }
                else
                {
                    oEnabledList1.Add(ProgrammingPoints.ToolBarButtonTypesForPP.Contract);
                }
            }
            // Close is listed too, so the hook can see whether a quote can currently be closed.
            if (this.toolBarButtonCloseQuote.Enabled)
                oEnabledList1.Add(ProgrammingPoints.ToolBarButtonTypesForPP.CloseQuote);
            return oEnabledList1;
        }

        /// <summary>
        /// Copies the toolbar's current state into the quote control so its context menu offers the
        /// same actions. It must run after the programming-point lists have been applied, as both
        /// callers above do.
        /// </summary>
        private void UpdateContextMenuItemsFromToolbarButtons()
        {
            this.m_oQuoteControl.SaveEnabled = this.toolBarButtonSaveQuote.Enabled;
            this.m_oQuoteControl.SaveAsEnabled = this.toolBarButtonSaveQuoteAs.Enabled;
            this.m_oQuoteControl.SendQuoteEnabled = this.toolBarButtonSendQuote.Enabled;
            this.m_oQuoteControl.EngineeringVisible = this.toolBarButtonSaveQuote.Visible;
            this.m_oQuoteControl.EngineeringEnabled = this.toolBarButtonSaveQuote.Enabled;
            this.m_oQuoteControl.CertifyVisible = this.toolBarButtonCertify.Visible;
            this.m_oQuoteControl.CertifyEnabled = this.toolBarButtonCertify.Enabled;
            // Contract and Booking share the one toolbar button's Enabled state. Which of them is
            // visible is set separately from the caption.
            this.m_oQuoteControl.ContractEnabled = this.toolBarButtonContractBook.Enabled;
            this.m_oQuoteControl.BookingEnabled = this.toolBarButtonContractBook.Enabled;
            this.m_oQuoteControl.OrderVisible = this.toolBarButtonOrder.Visible;
            this.m_oQuoteControl.OrderEnabled = this.toolBarButtonOrder.Enabled;
            this.m_oQuoteControl.EngineeringEnabled = this.toolBarButtonEngineering.Enabled;
            this.m_oQuoteControl.EngineeringVisible = this.toolBarButtonEngineering.Visible;
            // Printing goes through the form's aggregate printing properties rather than a single
            // button.
            this.m_oQuoteControl.PrintEnabled = this.IsPrintingEnabled;
            this.m_oQuoteControl.PrintVisible = this.IsPrintingVisible;
            this.m_oQuoteControl.LeadTimeEnabled = this.toolBarButtonLeadTime.Enabled;
            this.m_oQuoteControl.LeadTimeVisible = this.toolBarButtonLeadTime.Visible;
        }

        /// <summary>
        /// Thin wrapper that enables every button named in the list through the shared
        /// enable/disable helper.
        /// </summary>
        private void EnableToolBarButtons(List<ProgrammingPoints.ToolBarButtonTypesForPP> oListToEnable)
        {
            EnableDisableToolBarButtons(oListToEnable, true);
        }
        /// <summary>
        /// Mirror of EnableToolBarButtons that passes false to the same helper.
        /// </summary>
        private void DisableToolBarButtons(List<ProgrammingPoints.ToolBarButtonTypesForPP> oListToDisable)
        {
            EnableDisableToolBarButtons(oListToDisable, false);
        }
        #endregion

        #endregion
    }
    #endregion
}
