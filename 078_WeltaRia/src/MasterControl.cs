/*
 * Hosts the tabbed editor for one quotation. It owns the required-data and sold-to header
 * controls, the line item control and a set of optional tabs, and relays events between them and
 * out to the hosting form. Initialize must run first: it stores the application object,
 * programming points and quote, creates optional helpers and sets m_bInitializationComplete. After
 * that, DisplayQuote builds the tab set on its first call and only refreshes child controls on
 * later calls. Changes raised by child controls come back through handlers here, which reprice
 * from the required-data header's discount and taxes, raise the static QuoteSetDirty event and
 * redisplay lines. Many outward events are static and so shared by every instance, which is why
 * several handlers compare the incoming quote with m_oQuote before acting.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.ApplicationObject;
using ZALDETIA.Contacts;
using System.Collections;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Purchasing;
using IASIQuoteHeader = ZALDETIA.IASIQuoteHeader;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CenterpointUI;
using ZALDETIA.HelperClasses;
using WeltaRia.ExtraPricing;
using WeltaRia.WebCommon;
using ZALDETIA.QuoteDataControl;

namespace WeltaRia
{
    public partial class MasterControl : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Read only by Initialize, and only when UsePreloadedQuoteHeader is true; Initialize then
        /// hands it to the required-data header control. Both values must therefore be set before
        /// Initialize runs. PreloadBaseQuoteHeader is what fills it.
        /// </summary>
        public BaseQuoteHeader PreloadedBaseQuoteHeader { get; set; }
        public bool UsePreloadedQuoteHeader { get; set; }
        /// <summary>
        /// Static, so every instance's DoProjectSearch raises the same subscriber list. With no
        /// subscriber, DoProjectSearch returns false and leaves its ref arguments as they came in.
        /// </summary>
        public static event OnProjectSearchHandler ProjectSearch;
        public delegate void OnQuoteSetDirtyHandler(bool fHeavy, clsQuotation oQuote);
        /// <summary>
        /// Static event that carries the quote that changed. The flag is passed as true after
        /// repricing, client changes, markup changes and line deletions. It is passed as false for
        /// project data edits, custom items changes and line item additional info updates.
        /// </summary>
        public static event OnQuoteSetDirtyHandler QuoteSetDirty;
        public delegate void OnValidationErrorHandler(clsQuotation oQuote, baseMainControl.ValidationType eValidationType, ref bool bIgnoreError);
        /// <summary>
        /// Instance event raised by ValidateCertify and ValidateCashDeposit only after their check
        /// fails. The result is passed by ref, so a handler that sets it back to true makes the
        /// check pass.
        /// </summary>
        public event OnValidationErrorHandler OnValidationError;
        public static event System.EventHandler PrintQuote;
        public delegate void ShippingName8Up(string shname, clsQuotation oQuote);
        public static event ShippingName8Up ShippingName7Up;
        /// <summary>
        /// Raised by OnProjectDataChanged and by ChangeProject when the project tab is enabled,
        /// with the project and the quote ID.
        /// </summary>
        public event ZALDETIA.CommonLibrary.Quotation.ProjectData.OnProjectDataChangedHandler ProjectDataChanged;
        /// <summary>
        /// Returns project data. ChangeProject replaces its working project with whatever the
        /// subscriber returns, so a subscriber can substitute an already open project. With several
        /// subscribers, the last one's return value is used.
        /// </summary>
        public event ProjectData.OnGetOpenProjectHandler GetOpenProject;
        public delegate void OnChangeClientHandler(clsQuotation Quote);
        public static event OnChangeClientHandler ChangeClient;

        public delegate void OnUpdateServiceOrderHandler(clsQuotation Quote);
        public static event OnUpdateServiceOrderHandler UpdateServiceOrder;

        /// <summary>
        /// OnOrderQuote returns false when nothing is attached. With several handlers, the last
        /// handler's return value is the one used.
        /// </summary>
        public delegate bool OnOrderQuoteHandler(System.Guid quoteID);
        public static event OnOrderQuoteHandler OrderQuote;
        /// <summary>
        /// Raised when the purchase orders tab asks for a purchase order to be shown; the flag is
        /// passed through unchanged.
        /// </summary>
        public event Action<POLimitedInfo, bool> DisplayPurchaseOrder;
        public event Action<string, POLimitedInfoList> LoadPurchaseOrdersForQuote;
        public delegate void OnGetParentQuoteHandler(System.Guid QuoteID, ref clsQuotation Quote);
        public static event OnGetParentQuoteHandler GetParentQuote;
        public delegate void OnLaunchTrackingHandler(String quoteNumber, String workOrderNumber);
        public static event OnLaunchTrackingHandler LaunchTracking;
        public delegate void OnOpenAssessmentFormHandler(Guid QuoteID, bool IsReadOnly, float CustomerDiscount, ref ZALDETIA.CommonLibrary.AssessmentFormFinishStatus AnyChanges);
        public static event OnOpenAssessmentFormHandler OpenAssessmentForm;
        public delegate void OnOpenMyBuildForm(Guid quoteId);
        public static event OnOpenMyBuildForm OpenMyBuildForm;
        /// <summary>
        /// Static; OnSaveQuote forwards save requests from both the line control and the
        /// required-data header here, keeping the original sender.
        /// </summary>
        public static event System.EventHandler<SaveQuoteEventArgs> SaveQuote;
        public static event SpecialOrder.OnQuoteReadyForOrder EngineerOrderDelegate;
        public static event SetFocusToThisProcess OnSetFocusToThisProcess;
        public delegate void LineItemCancelledStatusChange(Guid quoteID, clsLineItemMaster affectedLIM, CanceledStatus status);
        public static event LineItemCancelledStatusChange ChangeLineItemCancelledStatus;
        public static event OnSaveCurrentQuote SaveCurrentQuote;
        public delegate void LineItemsChangedRefreshQuoteHeaderDelegate();
        public delegate void UpdateControlDelegate(clsQuotation oQuote);

        /// <summary>
        /// Client-coordinate point of the last left-button press on the tab strip. MouseMove
        /// compares the pointer with a drag-size box around this point before it starts dragging a
        /// tab.
        /// </summary>
        private System.Drawing.Point m_pointDragStartPosition = System.Drawing.Point.Empty;

        /// <summary>
        /// Holds the pricing, tax and payment fields that a client change may overwrite.
        /// ChangeTabClient fills it before reading the new client's defaults, and
        /// RestoreOtherClientChangeFields writes the values back when the change is cancelled or
        /// rejected.
        /// </summary>
        private class OtherClientChangeFields
        {
            public float OldPriceAdjFactor { get; set; }
            public int OldPriceBookID { get; set; }
            public string OldPriceBookBackendName { get; set; }
            public int OldCustomerTaxCodeID { get; set; }
            public int OldCustomerPaymentTermsID { get; set; }
        }

        /// <summary>
        /// Attaches the validation handler before InitializeComponent creates the children, then
        /// subscribes to each child event this class relays. Dispose removes these subscriptions
        /// with newly built delegates, which works because delegates compare equal on target and
        /// method. Keep both lists in step when adding a subscription.
        /// </summary>
        public MasterControl(OnValidationErrorHandler dDisplayValidationErrors)
        {
            OnValidationError += dDisplayValidationErrors;
            InitializeComponent();
            // Stays false until Initialize finishes. ChangeTabClient checks it and does not
            // redisplay the quote while initialization is still under way.
            this.m_bInitializationComplete = false;

            this.quoteHeaderControl1.QuoteUpdatePricing += new QuoteHeaderControl.OnUpdatePricingHandler(OnUpdatePricing);
            this.quoteHeaderControl21.QuoteUpdatePricing += new QuoteHeaderControl2.OnUpdatePricingHandler(OnUpdatePricing);
            this.quoteHeaderControl21.RefreshLines += new QuoteHeaderControl2.OnRefreshLinesHandler(this.OnRefreshLines);

            this.quoteHeaderControl1.RefreshLineItems += new QuoteHeaderControl.OnRefreshLinesHandler(this.OnRefreshLines);
            this.quoteHeaderControl1.SetQuoteNote += new QuoteHeaderControl.OnSetQuoteNoteHandler(this.quoteHeaderControl1_SetQuoteNote);
            this.quoteHeaderControl1.RefreshInstall += new QuoteHeaderControl.OnRefreshInstallationHandler(this.OnRefreshInstallation);
            this.quoteHeaderControl1.ProjectChanged += new CommonLibrary.Quotation.ProjectData.OnChangeProjectHandler(this.ChangeProject);
            this.quoteHeaderControl1.ProjectSearch += new OnProjectSearchHandler(DoProjectSearch);
            this.quoteHeaderControl1.ShippingName5Up += new QuoteHeaderControl.ShippingName6Up(ShippingName7Ups);
            this.quoteHeaderControl21.ContactChanged += new QuoteHeaderControl2.OnContactChangedHandler(this.ContactChanged);
            this.quoteHeaderControl21.SetRequiredDataValue += new QuoteHeaderControl2.OnSetRequiredDataValue(SetRequiredDataValue);

            this.setupChargesControl1.RefreshLines += new SetupChargesControl.OnRefreshLinesHandler(this.OnRefreshLines2);
            this.setupChargesControl1.QuoteSetDirty += new SetupChargesControl.OnQuoteSetDirtyHandler(OnSetQuoteDirty);
            this.setupChargesControl1.UpdateSetupChargesCount += new SetupChargesControl.OnUpdateSetupChargesCountHandler(this.SetupChargeCount);

            this.quoteHeaderControl21.ChangeClient += new QuoteHeaderControl2.OnChangeClientHandler(this.ChangeTabClient);
            this.quoteHeaderControl1.ChangeClient += new IASIQuoteHeader.OnChangeClientHandler(this.ChangeTabClient);
            this.quoteHeaderControl21.OpportunitySet += new QuoteHeaderControl2.OnOpportunitySetHandler(this.Opportunity_Set);
            this.quoteHeaderControl21.CustomerSet += new QuoteHeaderControl2.OnCustomerSetHandler(this.Customer_Set);
            this.quoteHeaderControl21.ProjectOwnerSet += new QuoteHeaderControl2.OnProjectOwnerSetHandler(this.ProjectOwner_Set);
            this.quoteHeaderControl1.BusinessSegmentChanged += new IASIQuoteHeader.OnChangeBusinessSegmentHandler(this.OnBusinessSegmentChanged);
            this.quoteHeaderControl21.DiscountForQuoteheaderChange += new QuoteHeaderControl2.OnDiscountForQuoteHeaderChangedHandler(this.ChangeDiscountForQuoteHeader);
            // Copies the sold-to control's EnableJobInfo value into the required-data control, so
            // both start with the same value.
            this.quoteHeaderControl1.EnableJobInfo = this.quoteHeaderControl21.EnableJobInfo;

            this.masterControlQoute1.LineItemAdded += new MasterControlQoute.OnLineItemAddedHandler(this.OnLineItemAdd);
            this.masterControlQoute1.LineItemAddedValueAdd += new MasterControlQoute.OnLineItemAddedValueAddHandler(this.OnLineItemAddValueAdd);
            this.masterControlQoute1.LineItemDeleted += new MasterControlQoute.OnLineItemDeletedHandler(this.OnLineItemDelete);
            this.masterControlQoute1.LineItemEdited += new MasterControlQoute.OnLineItemEditedHandler(this.OnLineItemEdit);
            this.masterControlQoute1.LineItemQtyChanged += new MasterControlQoute.OnLineItemQtyChangedHandler(this.OnLineItemQty);
            this.masterControlQoute1.UpdateAllLineItems += new MasterControlQoute.OnUpdateAllLineItemsHandler(this.UpdateAllLineItems);
            this.masterControlQoute1.UpdateLineItemMasters += new MasterControlQoute.OnUpdateLineItemMasterHandler2(this.UpdateLineItemMaster);
            this.masterControlQoute1.OrderTypeChanged += new MasterControlQoute.OnOrderTypeChanged(OrderTypeChanged);

            this.masterControlQoute1.LaunchTracking += new MasterControlQoute.OnLaunchTrackingHandler(this.masterControlQoute1_LaunchTracking);
            // A delegate property, not an event: assigning it replaces any earlier value instead
            // of adding to it.
            this.masterControlQoute1.OnRefreshLines = OnRefreshLines;
            this.masterControlQoute1.QuoteMarkupTypeEdited += new MasterControlQoute.OnQuoteMarkupTypeEditedHandler(this.OnQuoteMarkupTypeEdited);
            this.quoteHeaderControl21.QuoteMarkupTypeEdited += new QuoteHeaderControl2.OnQuoteMarkupTypeEditedHandler(this.OnQuoteMarkupTypeEdited);

            this.masterControlQoute1.VendorLineEditRequest += new MasterControlQoute.OnVendorLineEditRequestHandler(this.OnVendorLineEditRequest);
            this.masterControlQoute1.VendorNewLineRequest += new MasterControlQoute.OnVendorNewLineRequestHandler(this.OnVendorNewLineRequest);
            this.masterControlQoute1.VendorCopyLineRequest += new MasterControlQoute.OnVendorCopyLineRequestHandler(this.OnVendorCopyLineRequest);
            this.masterControlQoute1.OnVendorQuotePricingPreferencesChangedRequest += new VendorQuotePricingPreferencesChangedRequest(VendorQuotePricingPreferencesChanged);
            this.masterControlQoute1.OnVendorPricingGlobalChangesRequest += new DorroTo.LineItemControl.LineItemMasterContainer.VendorPricingGlobalChangesRequest(VendorPricingGlobalChangesRequest);
            this.masterControlQoute1.OnSetFocusToThisProcess += new SetFocusToThisProcess(SetFocusToVendorProcess);

            this.masterControlQoute1.UpdateServiceOrder += new MasterControlQoute.OnUpdateServiceOrderHandler(OnUpdateServiceOrder);
            this.masterControlQoute1.GetParentQuote += new MasterControlQoute.OnGetParentQuoteHandler(OnGetParentQuote);
            this.masterControlQoute1.SaveQuote += new EventHandler<SaveQuoteEventArgs>(OnSaveQuote);
            this.quoteHeaderControl1.SaveQuote += new EventHandler<SaveQuoteEventArgs>(OnSaveQuote);
            this.masterControlQoute1.CashDeposit += new MasterControlQoute.OnAddCashDepositHandler(ValidateCashDeposit);
            this.masterControlQoute1.ChangeLineItemCancelledStatus += new MasterControlQoute.LineItemCancelledStatusChange(OnLineItemCancelledStatusChange);
            this.quoteHeaderControl1.SaveCurrentQuote += new OnSaveCurrentQuote(SaveCurrentQuoteHandler);
            this.quoteHeaderControl1.OnQuoteHeaderFieldChanged += new ZALDETIA.CommonLibrary.Quotation.QuoteHeaderFieldChanged(QuoteHeaderFieldChanged);
            m_eLastModifiedQuoteNotesLocation = ZALDETIA.CommonLibrary.QuoteNoteControlLocation.None;
            quoteHeaderControl21.AfterUpdateQuotePricingPreferences += new Action(AfterUpdateQuotePricingPreferences);
            masterControlQoute1.OpenAssessmentForm += new MasterControlQoute.OnOpenAssessmentForm(masterControlQoute1_OpenAssessmentForm);
            masterControlQoute1.OpenMyBuildForm += new MasterControlQoute.OnOpenMyBuildForm(this.masterControlQoute1_OpenMyBuildForm);
            // Static event on the custom items control type, so a change made in any instance sets
            // bLineItemEditFromQuoteCustomItems here. The tab-change handler consumes that flag
            // the next time the line items tab is selected.
            CustomItemsControl.CustomItemsLineItemChanged += OnCustomItemsLineItemChanged;
        }

        /// <summary>
        /// Forwards the line control's request through the static OpenMyBuildForm event. Nothing
        /// happens when no handler is attached.
        /// </summary>
        private void masterControlQoute1_OpenMyBuildForm(System.Guid quoteId)
        {
            OpenMyBuildForm?.Invoke(quoteId);
        }

        /// <summary>
        /// Runs after the line control changes a master's cancelled status. It notifies outside
        /// listeners with the quote ID and lets extra pricing react. When those features are
        /// configured, it then refreshes the setup charge tab's title and contents and reapplies
        /// ship date limits.
        /// </summary>
        private void OnLineItemCancelledStatusChange(clsLineItemMaster affectedLIM, CanceledStatus newStatus)
        {
            if (ChangeLineItemCancelledStatus != null)
                    ChangeLineItemCancelledStatus(m_oQuote.QuotationID, affectedLIM, newStatus);
            if (oExtraPricing != null)
                oExtraPricing.LineItemCancelStatusChanged(affectedLIM.LineItemMasterID);
            if (this.oAppObject.AppConfig.ShowSetupChargesTab)
            {
                SetupChargeCount();
                setupChargesControl1.UpdateMe(quoteHeaderControl1.CustomerDiscount);
            }
            if (oAppObject != null && oAppObject.AppConfig != null && oAppObject.AppConfig.UseShipDateRestrictions)
            {
                SetShipDateRestrictions();
            }
        }

        /// <summary>
        /// Passes the line control's focus request to the static OnSetFocusToThisProcess event, if
        /// anything is attached.
        /// </summary>
        public void SetFocusToVendorProcess()
        {
            if (OnSetFocusToThisProcess != null)
                OnSetFocusToThisProcess();
        }

        /// <summary>
        /// Returns the base header owned by the required-data control at the moment of the call;
        /// nothing is cached here.
        /// </summary>
        public BaseQuoteHeader BaseCenterpointHeader
        {
            get
            {
                return quoteHeaderControl1.BaseCenterpointHeader;
            }
        }

        /// <summary>
        /// Dispatches header field notifications. For the HeaderTabControl type the payload is a
        /// string of pipe-wrapped markers, and each marker found triggers its own step. A payload
        /// holding both "|SetupChargeChanged|" and "|RefreshLines|" therefore runs OnRefreshLines2
        /// twice. Dealer notifications reach the vendor quotes control only once that tab has been
        /// created.
        /// </summary>
        private void QuoteHeaderFieldChanged(ZALDETIA.CommonLibrary.QuoteHeaderFieldTypes fieldType, string serializedData)
        {
            switch (fieldType)
            {
                case CommonLibrary.QuoteHeaderFieldTypes.HeaderTabControl:
                    {
                        if (serializedData.Contains("|SetupChargeChanged|"))
                            OnRefreshLines2(false);
                        if (serializedData.Contains("|RefreshLines|"))
                            OnRefreshLines2(false);
                        if (serializedData.Contains("|ContactChanged|"))
                            quoteHeaderControl21.SetContact(m_oQuote.clientinfo);
                        if (serializedData.Contains("|ProjectOwnerChanged|"))
                            quoteHeaderControl21.SetProjectOwner(m_oQuote.ProjectOwner, false);
                        break;
                    }
                case CommonLibrary.QuoteHeaderFieldTypes.Dealer:
                    {
                        if (ctlQuoteDealerVendorDisplay != null)
                            ctlQuoteDealerVendorDisplay.QuoteHeaderFieldChanged(fieldType, serializedData);
                        break;
                    }
            }
        }
        /// <summary>
        /// Records where notes were last edited. AcquireDirtyData and the tab-change handler read
        /// this value to decide which notes editor is copied into the quote and which one is
        /// reloaded from it. It is subscribed only to the order verification control.
        /// </summary>
        private void QuoteNotesControlChanged(QuoteNoteControlLocation noteLocation)
        {
            m_eLastModifiedQuoteNotesLocation = noteLocation;
        }
        /// <summary>
        /// Forwards to the vendor quotes control; it does nothing until AddVendorQuotesTab has
        /// created that control.
        /// </summary>
        private void VendorQuotePricingPreferencesChanged()
        {
            if (ctlQuoteDealerVendorDisplay != null)
                ctlQuoteDealerVendorDisplay.VendorQuotePricingPreferencesChangedRequest();
        }

        /// <summary>
        /// Sends global pricing changes to the vendor quotes control when that tab exists;
        /// otherwise the request is dropped.
        /// </summary>
        private void VendorPricingGlobalChangesRequest(PricingGlobalChangesParam globalChanges)
        {
            if (ctlQuoteDealerVendorDisplay != null)
                ctlQuoteDealerVendorDisplay.VendorGlobalChangesPricingRequest(globalChanges);
        }

        /// <summary>
        /// Runs the global pricing logic in the line control and returns that control's result
        /// unchanged.
        /// </summary>
        public bool RunGlobalChangesPricingLogic(PricingGlobalChangesParam globalChangesInfo)
        {
            return masterControlQoute1.RunGlobalChangesPricingLogic(globalChangesInfo);
        }

        /// <summary>
        /// Bridges the required-data control's search to the static ProjectSearch event. The ref
        /// values are whatever the subscriber leaves in them, and the return value says whether a
        /// project was created.
        /// </summary>
        private bool DoProjectSearch(ref int projectID, ref string projectName, ref string opportunityID)
        {
            bool bProjectCreated = false;

            if (ProjectSearch != null)
            {
                bProjectCreated = ProjectSearch(ref projectID, ref projectName, ref opportunityID);
            }
            return bProjectCreated;
        }

        /// <summary>
        /// Switches the quote to another project. It loads the new project, keeps a copy of the one
        /// shown before, carries the old answers forward and raises ProjectDataChanged. It may
        /// release the previous project, and finally marks and redisplays the project tab.
        /// </summary>
        public void ChangeProject(ProjectData projectData)
        {
            // m_oProjectsDataControl exists only when this same setting is on, so the early return
            // also protects the calls below that use that control.
            if (oAppObject.AppConfig.UseProjectLevelData == false)
                return;


            ProjectsDataControlBusinessLogic.LoadProject(this.AppObject, ref projectData);
            // Takes the shown project before anything replaces it, so that its answers can be
            // carried over and it can be considered for release further down.
            CommonLibrary.Quotation.ProjectData previousProjectInfo = new CommonLibrary.Quotation.ProjectData(m_oProjectsDataControl.ProjectInfo);
            // A subscriber may hand back a different project, for example one already open in
            // another quote, and that result replaces the loaded data.
            if (this.GetOpenProject != null)
                projectData = this.GetOpenProject(m_oQuote.QuotationID, projectData);
            if (ProjectsDataControlBusinessLogic.ProjectTabEnabled(oAppObject, m_oQuote))
            {
                // The incoming project starts with the previous project's answers, so answers
                // typed before the switch remain after it.
                projectData.Answers = new ProjectAnswerList(previousProjectInfo.Answers);
                if (this.ProjectDataChanged != null)
                    this.ProjectDataChanged(projectData, m_oQuote.QuotationID);
            }


            // A read-only project control never releases anything. With a GetOpenProject
            // subscriber, the previous project's name is blanked and the subscriber is asked about
            // it; if the name comes back empty, ReleaseProject runs. Without a subscriber, release
            // happens only if the name was already empty.
            if (m_oProjectsDataControl.ReadOnly == false)
            {
                if (this.GetOpenProject != null)
                {
                    previousProjectInfo.ProjectName = string.Empty;
                    previousProjectInfo = this.GetOpenProject(m_oQuote.QuotationID, previousProjectInfo);
                }
                if (string.IsNullOrEmpty(previousProjectInfo.ProjectName))
                    ProjectsDataControlBusinessLogic.ReleaseProject(previousProjectInfo, this.AppObject);
            }

            // Adds the asterisk marker to the project tab title and shows the new project.
            UpdateProjectTab(projectData);
        }

        /// <summary>
        /// Relays the line control's tracking request to the static LaunchTracking event without
        /// changing the arguments.
        /// </summary>
        private void masterControlQoute1_LaunchTracking(string quoteNumber, string workOrderNumber)
        {
            if (LaunchTracking != null)
                LaunchTracking(quoteNumber, workOrderNumber);
        }

        /// <summary>
        /// Forwards the request with AnyChanges passed by ref, so the outside handler's result
        /// reaches the line control that raised it.
        /// </summary>
        private void masterControlQoute1_OpenAssessmentForm(Guid QuoteID, bool IsReadOnly, float CustomerDiscount, ref ZALDETIA.CommonLibrary.AssessmentFormFinishStatus AnyChanges)
        {

            if (OpenAssessmentForm != null)
                OpenAssessmentForm(QuoteID, IsReadOnly, CustomerDiscount, ref AnyChanges);

        }


        /// <summary>
        /// Writes the note into the quote status notes control and, when the order verification tab
        /// has been created, into that control's notes as well, so both editors hold the same text.
        /// </summary>
        private void quoteHeaderControl1_SetQuoteNote(int NoteBox, string Note)
        {
            this.notesControl1.SetNote(NoteBox, Note);

            if (m_oOrderVerificationControl != null)
            {
                m_oOrderVerificationControl.SetNote(NoteBox, Note);
            }
        }

        /// <summary>
        /// The outward event is static and shared by all instances, so notifications about another
        /// instance's quote are ignored here.
        /// </summary>
        private void ShippingName7Ups(string shname, clsQuotation oQuote)
        {
            if (oQuote != m_oQuote)
                return;

            if (ShippingName7Up != null)
                ShippingName7Up(shname, oQuote);
        }

        /// <summary>
        /// Handed as the RefreshSetupCharges delegate to both headers, the line control and the
        /// vendor quotes control. It redraws setup charges with the current customer discount from
        /// the required-data header.
        /// </summary>
        private void RefreshSetupCharges()
        {
            this.setupChargesControl1.UpdateMe(this.quoteHeaderControl1.CustomerDiscount);
        }

        /// <summary>
        /// Recalculates setup charges through the quote-based pricing helper that Initialize
        /// creates. The header controls and the line control receive this method as their
        /// CalculateSetupCharges delegate, and ChangeTabClient also passes it to the
        /// AfterClientChange programming point.
        /// </summary>
        private void CalculateSetupCharges()
        {
            oExtraPricingQuote.CalculateSetupCharges();
        }

        /// <summary>
        /// Wraps the static update routine in the before and after programming points. The result
        /// is OK when the before hook turns the update off, so callers then go on as if the update
        /// had succeeded.
        /// </summary>
        private DialogResult RunUpdatePK(clsQuotation quote, List<Guid> lineItemMasterIDs, bool keepDealerCustomPricing, bool keepCustomerCustomPricing)
        {
            bool doUpdatePK = true;

            BeforeUpdateBtnActionParam beforeUpdateParams = new BeforeUpdateBtnActionParam(this.oAppObject, quote, lineItemMasterIDs, keepDealerCustomPricing, keepCustomerCustomPricing, doUpdatePK);
            // The before hook can change KeepCustomerCustomPricing and turn the update off through
            // UpdatePK; both values are read back from the parameter object after the call.
            this.m_oProgrammingPoints.BeforeUpdateBtnAction(beforeUpdateParams);
            keepCustomerCustomPricing = beforeUpdateParams.KeepCustomerCustomPricing;
            doUpdatePK = beforeUpdateParams.UpdatePK;
            DialogResult eResults = DialogResult.OK;
            if (doUpdatePK)
            {
                eResults = ZALDETIA.UpdatePK.UpdatePKStatic.RunUpdatePK(quote, lineItemMasterIDs, this.oAppObject, this.m_oProgrammingPoints,
                                                          keepDealerCustomPricing, keepCustomerCustomPricing, false, true,
                                                          this);
                // Ship date limits are reapplied only after an update that returned OK, since the
                // line data may have changed.
                if (eResults == DialogResult.OK && oAppObject != null && oAppObject.AppConfig != null
                    && oAppObject.AppConfig.UseShipDateRestrictions)
                {
                    SetShipDateRestrictions();
                }
            }

            // The after hook runs whether or not the update itself ran, and it sees the keep flags
            // as they stood after the before hook.
            AfterUpdateBtnActionParam afterUpdateParams = new AfterUpdateBtnActionParam(this.oAppObject, quote, lineItemMasterIDs, keepDealerCustomPricing, keepCustomerCustomPricing);
            this.m_oProgrammingPoints.AfterUpdateBtnAction(afterUpdateParams);
            keepCustomerCustomPricing = afterUpdateParams.KeepCustomerCustomPricing;
            return eResults;
        }

        /// <summary>
        /// Removes every subscription this control made, including those on lazily created tab
        /// controls and the static custom items event. It then drops its references to shared
        /// objects and disposes each child control before the base class finishes.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (oExtraPricing != null)
                {
                    // Matches the subscription added in Initialize when extra pricing was created.
                    this.oExtraPricing.RefreshLineItems -= new AExtraPricing.OnRefreshLinesHandler(this.OnRefreshLines);
                }
                if (this.quoteHeaderControl1 != null)
                {
                    this.quoteHeaderControl1.QuoteUpdatePricing -= new QuoteHeaderControl.OnUpdatePricingHandler(OnUpdatePricing);
                    this.quoteHeaderControl1.RefreshLineItems -= new QuoteHeaderControl.OnRefreshLinesHandler(this.OnRefreshLines);
                    this.quoteHeaderControl1.SetQuoteNote -= new QuoteHeaderControl.OnSetQuoteNoteHandler(this.quoteHeaderControl1_SetQuoteNote);
                    this.quoteHeaderControl1.ShippingName5Up -= new QuoteHeaderControl.ShippingName6Up(ShippingName7Ups);
                    this.quoteHeaderControl1.ChangeClient -= new IASIQuoteHeader.OnChangeClientHandler(this.ChangeTabClient);
                    this.quoteHeaderControl1.CalculateSetupCharges = null;
                    this.quoteHeaderControl1.RefreshSetupCharges = null;
                    this.quoteHeaderControl1.SaveQuote -= new EventHandler<SaveQuoteEventArgs>(OnSaveQuote);
                    this.quoteHeaderControl1.SaveCurrentQuote -= new OnSaveCurrentQuote(SaveCurrentQuoteHandler);
                    this.quoteHeaderControl1.OnQuoteHeaderFieldChanged -= QuoteHeaderFieldChanged;
                    this.quoteHeaderControl1.BusinessSegmentChanged -= new IASIQuoteHeader.OnChangeBusinessSegmentHandler(OnBusinessSegmentChanged);
                }

                if (this.quoteHeaderControl21 != null)
                {
                    this.quoteHeaderControl21.QuoteUpdatePricing -= new QuoteHeaderControl2.OnUpdatePricingHandler(OnUpdatePricing);
                    this.quoteHeaderControl21.RefreshLines -= new QuoteHeaderControl2.OnRefreshLinesHandler(this.OnRefreshLines);
                    this.quoteHeaderControl21.ChangeClient -= new QuoteHeaderControl2.OnChangeClientHandler(this.ChangeTabClient);
                    this.quoteHeaderControl21.DiscountForQuoteheaderChange -= new QuoteHeaderControl2.OnDiscountForQuoteHeaderChangedHandler(this.ChangeDiscountForQuoteHeader);
                    this.quoteHeaderControl21.QuoteMarkupTypeEdited -= new QuoteHeaderControl2.OnQuoteMarkupTypeEditedHandler(this.OnQuoteMarkupTypeEdited);
                    this.quoteHeaderControl21.CalculateSetupCharges = null;
                    this.quoteHeaderControl21.RefreshSetupCharges = null;

                    // PaymentTermChange is attached in DisplayQuote only when the billing control
                    // exists, so it is detached under the same condition.
                    if (masterControlQuoteBillingInfo1 != null)
                        this.quoteHeaderControl21.PaymentTermChange -= new QuoteHeaderControl2.OnPaymentTermChangedHandler(masterControlQuoteBillingInfo1.SetPayTerm);
                    this.quoteHeaderControl21.ContactChanged -= new QuoteHeaderControl2.OnContactChangedHandler(this.ContactChanged);
                    this.quoteHeaderControl21.SetRequiredDataValue -= new QuoteHeaderControl2.OnSetRequiredDataValue(SetRequiredDataValue);
                    this.quoteHeaderControl21.AfterUpdateQuotePricingPreferences -= new Action(AfterUpdateQuotePricingPreferences);
                }
                if (setupChargesControl1 != null)
                {
                    this.setupChargesControl1.RefreshLines -= new SetupChargesControl.OnRefreshLinesHandler(this.OnRefreshLines2);
                    this.setupChargesControl1.QuoteSetDirty -= new SetupChargesControl.OnQuoteSetDirtyHandler(OnSetQuoteDirty);
                    this.setupChargesControl1.UpdateSetupChargesCount -= new SetupChargesControl.OnUpdateSetupChargesCountHandler(this.SetupChargeCount);
                }

                if (m_oOrderVerificationControl != null)
                {
                    this.m_oOrderVerificationControl.QuoteNotesChanged -= new NotesControl.OnQuoteNotesControlDataChanged(QuoteNotesControlChanged);
                    this.m_oOrderVerificationControl.SaveCurrentQuote -= new OnSaveCurrentQuote(SaveCurrentQuoteHandler);
                    this.m_oOrderVerificationControl.OrderVerificationScheduled -= new CustomOrderVerificationControl.OnOrderVerificationScheduled(OrderVerificationScheduled);
                }
                if ((masterControlQoute1 != null))
                {
                    this.masterControlQoute1.LineItemAdded -= new MasterControlQoute.OnLineItemAddedHandler(this.OnLineItemAdd);
                    this.masterControlQoute1.LineItemAddedValueAdd -= new MasterControlQoute.OnLineItemAddedValueAddHandler(this.OnLineItemAddValueAdd);
                    this.masterControlQoute1.LineItemDeleted -= new MasterControlQoute.OnLineItemDeletedHandler(this.OnLineItemDelete);
                    this.masterControlQoute1.LineItemEdited -= new MasterControlQoute.OnLineItemEditedHandler(this.OnLineItemEdit);
                    this.masterControlQoute1.LineItemQtyChanged -= new MasterControlQoute.OnLineItemQtyChangedHandler(this.OnLineItemQty);
                    this.masterControlQoute1.UpdateAllLineItems -= new MasterControlQoute.OnUpdateAllLineItemsHandler(this.UpdateAllLineItems);
                    this.masterControlQoute1.UpdateLineItemMasters -= new MasterControlQoute.OnUpdateLineItemMasterHandler2(this.UpdateLineItemMaster);

                    // The return-form callback was assigned in Initialize; clearing it means the
                    // line control no longer points back to the host's callback.
                    this.masterControlQoute1.DisplayReturnFormCallback = null;

                    this.masterControlQoute1.LaunchTracking -= new MasterControlQoute.OnLaunchTrackingHandler(this.masterControlQoute1_LaunchTracking);
                    this.masterControlQoute1.QuoteMarkupTypeEdited -= new MasterControlQoute.OnQuoteMarkupTypeEditedHandler(this.OnQuoteMarkupTypeEdited);

                    this.masterControlQoute1.VendorLineEditRequest -= new MasterControlQoute.OnVendorLineEditRequestHandler(this.OnVendorLineEditRequest);
                    this.masterControlQoute1.VendorNewLineRequest -= new MasterControlQoute.OnVendorNewLineRequestHandler(this.OnVendorNewLineRequest);
                    this.masterControlQoute1.VendorCopyLineRequest -= new MasterControlQoute.OnVendorCopyLineRequestHandler(this.OnVendorCopyLineRequest);
                    this.masterControlQoute1.OnVendorQuotePricingPreferencesChangedRequest -= new VendorQuotePricingPreferencesChangedRequest(this.VendorQuotePricingPreferencesChanged);
                    this.masterControlQoute1.OnVendorPricingGlobalChangesRequest -= new DorroTo.LineItemControl.LineItemMasterContainer.VendorPricingGlobalChangesRequest(VendorPricingGlobalChangesRequest);
                    this.masterControlQoute1.OnSetFocusToThisProcess -= new SetFocusToThisProcess(SetFocusToVendorProcess);

                    this.masterControlQoute1.CalculateSetupCharges = null;
                    this.masterControlQoute1.RefreshSetupCharges = null;
                    this.masterControlQoute1.SaveQuote -= new EventHandler<SaveQuoteEventArgs>(OnSaveQuote);
                    this.masterControlQoute1.ChangeLineItemCancelledStatus -= new MasterControlQoute.LineItemCancelledStatusChange(OnLineItemCancelledStatusChange);
                    this.masterControlQoute1.OrderTypeChanged -= new MasterControlQoute.OnOrderTypeChanged(OrderTypeChanged);
                    this.masterControlQoute1.UpdateServiceOrder -= new MasterControlQoute.OnUpdateServiceOrderHandler(OnUpdateServiceOrder);
                    this.masterControlQoute1.GetParentQuote -= new MasterControlQoute.OnGetParentQuoteHandler(OnGetParentQuote);
                    this.masterControlQoute1.OpenAssessmentForm -= new MasterControlQoute.OnOpenAssessmentForm(masterControlQoute1_OpenAssessmentForm);
                    this.masterControlQoute1.OpenMyBuildForm -= new MasterControlQoute.OnOpenMyBuildForm(this.masterControlQoute1_OpenMyBuildForm);
                }

                if (m_oProgrammingPoints != null)
                {
                    // Initialize subscribed ChangeTabClient to the programming points object,
                    // which outlives this control, so the subscription is removed here.
                    this.m_oProgrammingPoints.ClientChanged -= new AProgrammingPoints.OnClientChangedHandler(this.ChangeTabClient);
                }

                if (m_oProjectsDataControl != null)
                {
                    this.m_oProjectsDataControl.ProjectDataChanged -= new CommonLibrary.Quotation.ProjectData.OnProjectDataChangedHandler(OnProjectDataChanged);
                }
                if (masterControlQuoteBillingInfo1 != null)
                {
                    this.masterControlQuoteBillingInfo1.RefreshLines -= new MasterControlQuoteBillingInfo.OnRefreshLines(this.OnRefreshLines);
                }
                if (faxStatusControl1 != null)
                {
                    this.faxStatusControl1.PrintQuote -= new System.EventHandler(this.OnPrintQuote);
                }
                if (ctlQuoteDealerVendorDisplay != null)
                {
                    this.ctlQuoteDealerVendorDisplay.RefreshQuote -= new ZALDETIA.CenterpointUI.QuoteDealerVendorDisplay.OnRefreshQuoteHandler(this.OnRefreshLines2);
                    this.ctlQuoteDealerVendorDisplay.QuoteSetDirty -= new ZALDETIA.CenterpointUI.QuoteDealerVendorDisplay.OnQuoteSetDirtyHandler(OnSetQuoteDirty);
                    this.ctlQuoteDealerVendorDisplay.RefreshSetupCharges = null;
                }
                if (ctlTemplateInfo1 != null)
                {
                    this.ctlTemplateInfo1.QuoteSetDirty -= new ZALDETIA.GeneralUI.ctlTemplateInfo.OnQuoteSetDirtyHandler(OnSetQuoteDirty);
                }
                // The static event would otherwise keep a reference to this control after it is
                // closed.
                CustomItemsControl.CustomItemsLineItemChanged -= OnCustomItemsLineItemChanged;

                // Shared objects handed in through Initialize are dropped without being disposed
                // here.
                this.m_oQuote = null;
                this.oAppObject = null;
                this.oExtraPricing = null;
                this.oExtraPricingQuote = null;
                m_oProgrammingPoints = null;
                this.ctlTemplateInfo1 = null;
                this.m_oWFHelper = null;

                // The designer container is disposed first; the child controls below are then
                // disposed one by one, whether or not they ever received a tab page.
                if (components != null)
                {
                    components.Dispose();
                }

                if (masterControlQoute1 != null)
                {
                    this.masterControlQoute1.Dispose();
                }

                if (relatedQuotesControl != null)
                {
                    this.relatedQuotesControl.Dispose();
                }

                if (quoteHistory1 != null)
                {
                    this.quoteHistory1.Dispose();
                }

                if (viewDiscountsControl1 != null)
                {
                    this.viewDiscountsControl1.Dispose();
                }

                if (faxStatusControl1 != null)
                {
                    this.faxStatusControl1.Dispose();
                }

                if (notesControl1 != null)
                {
                    notesControl1.Dispose();
                }

                if (m_oProjectsDataControl != null)
                {
                    m_oProjectsDataControl.Dispose();
                }
                if (m_oOrderVerificationControl != null)
                {
                    m_oOrderVerificationControl.Dispose();
                }
                if (workflowQueueControl1 != null)
                {
                    this.workflowQueueControl1.Dispose();
                }

                if (customItemsControl != null)
                {
                    this.customItemsControl.Dispose();
                }

                if (masterControlQuoteBillingInfo1 != null)
                {
                    this.masterControlQuoteBillingInfo1.Dispose();
                }

                if (ctlQuoteDealerVendorDisplay != null)
                {
                    ctlQuoteDealerVendorDisplay.Dispose();
                }
                if (quoteHeaderControl1 != null)
                {
                    this.quoteHeaderControl1.Dispose();
                }

                if (quoteHeaderControl21 != null)
                {
                    quoteHeaderControl21.Dispose();
                }

                if (masterControlQuoteResponse1 != null)
                {
                    masterControlQuoteResponse1.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Passes the hot-key request to the line control.
        /// </summary>
        public void NewLineFromHotKey()
        {
            this.masterControlQoute1.NewLineFromHotKey();
        }

        public void ShowLines()
        {
            this.masterControlQoute1.ShowLines();
        }

        /// <summary>
        /// Sets up the control for one quote and must be called before DisplayQuote. It shares the
        /// application object and programming points with the children and creates the billing and
        /// project controls when configured. It builds the pricing helpers and workflow helper,
        /// initializes the line control and pushes the quote into all children.
        /// m_bInitializationComplete is set at the very end.
        /// </summary>
        public void Initialize(AProgrammingPoints programmingPoints, clsApplicationObject AppObject, clsContacts Contacts,
                                 ZALDETIA.HelperClasses.QuoteVerificationHelper QVA,
                                 MasterControlQoute.DisplayReturnFormCallbackDelegate DisplayReturnFormCallback,
                                 clsQuotation Quote, bool ImmediatelyGenerateQuoteHeaderXML, bool initLineItemControlInvisible,
                                 ZALDETIA.CommonLibrary.IASIProgressCallback4 quoteOpenProgressDialog
            )
        {
            m_oProgrammingPoints = programmingPoints;
            this.oAppObject = AppObject;
            quoteHeaderControl21.AppObject = AppObject;
            // Only takes effect when the host set PreloadedBaseQuoteHeader and
            // UsePreloadedQuoteHeader before calling.
            if (this.UsePreloadedQuoteHeader == true)
            {
                this.QuoteHeaderControl1.PreloadedBaseQuoteHeader = this.PreloadedBaseQuoteHeader;
                quoteHeaderControl1.UsePreloadedBaseQuoteHeader = true;
            }
            quoteHeaderControl1.AppObject = AppObject;
            this.notesControl1.AppObject = AppObject;
            this.masterControlQuoteResponse1.AppObject = AppObject;
            this.masterControlQuoteResponse1.ProgrammingPoints = programmingPoints;

            if (oAppObject.AppConfig.ShowPricingAtQuoteLevel)
            {
                // The billing control is created once; on a later Initialize the existing one is
                // kept, so its RefreshLines subscription is not added again.
                if (masterControlQuoteBillingInfo1 == null)
                {
                    this.masterControlQuoteBillingInfo1 = new MasterControlQuoteBillingInfo();
                    this.masterControlQuoteBillingInfo1.AutoSize = true;
                    this.masterControlQuoteBillingInfo1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
                    this.masterControlQuoteBillingInfo1.Dock = DockStyle.Fill;
                    this.masterControlQuoteBillingInfo1.Location = new System.Drawing.Point(3, 3);
                    this.masterControlQuoteBillingInfo1.Name = "masterControlQuoteBillingInfo1";
                    this.masterControlQuoteBillingInfo1.Size = new System.Drawing.Size(717, 648);
                    this.masterControlQuoteBillingInfo1.RefreshLines += new MasterControlQuoteBillingInfo.OnRefreshLines(OnRefreshLines);
                }
                masterControlQuoteBillingInfo1.AppObject = AppObject;
            }


            // The project data control is created on every call while project-level data is
            // configured, and it receives the quote passed in here.
            if (oAppObject.AppConfig.UseProjectLevelData)
            {
                this.m_oProjectsDataControl = new ZALDETIA.CenterpointUI.ProjectDataControl(oAppObject, Quote, programmingPoints);
                this.m_oProjectsDataControl.Dock = System.Windows.Forms.DockStyle.Fill;
                this.m_oProjectsDataControl.Name = "m_oProjectsDataControl";
                this.m_oProjectsDataControl.ProjectDataChanged += new CommonLibrary.Quotation.ProjectData.OnProjectDataChangedHandler(OnProjectDataChanged);
            }

            this.oExtraPricingQuote = new ZALDETIA.HelperClasses.QuoteBasedPricing(Quote, -1, AppObject, this.m_oProgrammingPoints);
            // The same two methods serve as setup-charge callbacks for both headers and the line
            // control, so a request from any of them acts on the same quote-based pricing helper.
            this.quoteHeaderControl1.CalculateSetupCharges = new OnCalculateSetupCharges(CalculateSetupCharges);
            this.quoteHeaderControl21.CalculateSetupCharges = new OnCalculateSetupCharges(CalculateSetupCharges);
            this.masterControlQoute1.CalculateSetupCharges = new OnCalculateSetupCharges(CalculateSetupCharges);
            this.quoteHeaderControl1.RefreshSetupCharges = new OnRefreshSetupCharges(RefreshSetupCharges);
            this.quoteHeaderControl21.RefreshSetupCharges = new OnRefreshSetupCharges(RefreshSetupCharges);
            this.masterControlQoute1.RefreshSetupCharges = new OnRefreshSetupCharges(RefreshSetupCharges);
            // The factory may return null, which is why every later use of oExtraPricing checks
            // for null first.
            this.oExtraPricing = WeltaRia.ExtraPricing.AExtraPricing.CreateExtraPricingClass(AppObject);
            if (this.oExtraPricing != null)
            {
                this.oExtraPricing.RefreshLineItems += new AExtraPricing.OnRefreshLinesHandler(this.OnRefreshLines);
            }

            quoteHeaderControl21.Contacts = Contacts;

            // The workflow helper is used later to decide whether the workflow tab is shown. Its
            // OrderQuote event is relayed outward through OnOrderQuote.
            m_oWFHelper = new ZALDETIA.WorkflowProject.WorkflowHelper(AppObject, Quote);
            m_oWFHelper.OrderQuote += new ZALDETIA.HelperClasses.WorkflowHelperShared.OnOrderQuote(this.OnOrderQuote);

            this.masterControlQoute1.DisplayReturnFormCallback = DisplayReturnFormCallback;

            quoteHeaderControl1.AlternateProgrammingPoints = programmingPoints;
            // The line control is initialized before SetQuote, whose ResetQuote call goes to this
            // same control.
            this.masterControlQoute1.Initialize(Quote, AppObject, QVA, programmingPoints, initLineItemControlInvisible,
                quoteOpenProgressDialog);
            // The programming points can themselves trigger a client change, which is handled by
            // the same ChangeTabClient path as the header controls.
            programmingPoints.ClientChanged += new AProgrammingPoints.OnClientChangedHandler(ChangeTabClient);
            // The quote is first set without header XML generation. The headers then receive their
            // programming points, and ReSetQuote applies the caller's generation flag after that.
            SetQuote(Quote, false);
            quoteHeaderControl1.Initialize(programmingPoints);
            quoteHeaderControl21.Initialize(programmingPoints);
            this.ReSetQuote(ImmediatelyGenerateQuoteHeaderXML);

            if (m_oProgrammingPoints != null && Quote != null)
            {
                // The quote-level programming point runs only when both the programming points and
                // the quote are present.
                m_oProgrammingPoints.MasterControlInitialize(Quote, this.AppObject);
            }
            notesControl1.ProgrammingPoints = m_oProgrammingPoints;
            // The dummy page's resource text serves as a composite format string filled with the
            // configured singular system name.
            this.tpDummy.Text = string.Format(this.tpDummy.Text,
                this.AppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
            this.m_bInitializationComplete = true;
        }

        /// <summary>
		/// Since project answer tab is no longer part of required data tab, we need to validate for that
		/// separately
        /// </summary>
        /// <returns></returns>
        public bool ValidateAllRequiredProjectDataAnswered()
        {
            // Passes when the project tab is disabled. Otherwise the programming point decides,
            // given whether the project control reports every required answer filled in.
            bool success = true;
            if(ProjectsDataControlBusinessLogic.ProjectTabEnabled(this.AppObject, m_oQuote))
            {
                ValidateRequiredProjectAnswersInfo validateInfo = new ValidateRequiredProjectAnswersInfo(this.AppObject, this.m_oQuote,
                    this.m_oProjectsDataControl.AllRequiredAnswered());
                success = this.m_oProgrammingPoints.ValidateRequiredProjectAnswers(validateInfo);
            }
            return success;
        }

        public clsQuotation Quote
        {
            get
            {
                return m_oQuote;
            }
        }

        /// <summary>
        /// Stores the quote, has the line control reset its view, and gives the quote to both
        /// headers. Only the required-data control receives the XML generation flag.
        /// </summary>
        private void SetQuote(clsQuotation Quote, bool GenerateQuoteHeaderXML)
        {
            m_oQuote = Quote;
            this.masterControlQoute1.ResetQuote();
            this.quoteHeaderControl21.Quote = Quote;
            this.quoteHeaderControl1.SetQuote(Quote, GenerateQuoteHeaderXML);
        }

        /// <summary>
        /// Pushes the stored quote back into the children so their views are rebuilt from the quote
        /// object, for example after AcquireDirtyData or a client change.
        /// </summary>
        public void ReSetQuote(bool GenerateQuoteHeaderXML)
        {
            SetQuote(this.m_oQuote, GenerateQuoteHeaderXML);
        }

        public clsApplicationObject AppObject
        {
            get
            {
                return this.oAppObject;
            }
        }

        public LineItemAndLineItemMasterImagesList LineItemAndLineItemMasterImages
        {
            set
            {
                this.masterControlQoute1.LineItemAndLineItemMasterImages = value;
            }
        }

        /// <summary>
        /// The compound &amp;= always evaluates its right side, so both headers validate and show
        /// their errors even after the first one fails.
        /// </summary>
        public bool ValidateSave()
        {
            bool ret = true;
            ret &= this.quoteHeaderControl1.ValidateSave();
            ret &= this.QuoteHeaderControl2.ValidateSave();
            return ret;
        }

        public bool ValidateCertify()
        {
            // A failed certification check is offered to OnValidationError, which may accept it by
            // setting the ref value back to true.
            bool valid = quoteHeaderControl1.ValidateCertify();
            if (valid == false && OnValidationError != null)
                OnValidationError(this.Quote, baseMainControl.ValidationType.Certify, ref valid);
            return valid;
        }

        /// <summary>
        /// Subscribed to the line control's CashDeposit event. The header's result comes back
        /// through the ref parameter, after the validation handler has had a chance to change it.
        /// </summary>
        public void ValidateCashDeposit(ref bool isValid)
        {
            isValid = quoteHeaderControl1.ValidateCashDeposit();
            if (isValid == false && OnValidationError != null)
                OnValidationError(this.Quote, baseMainControl.ValidationType.CashDeposits, ref isValid);
        }

        /// <summary>
        /// The two flags are passed straight to the required-data control's PO check, and its
        /// result is returned.
        /// </summary>
        public bool POCheck(bool store, bool generateErrors)
        {
            bool passed = false;
            passed = quoteHeaderControl1.QHCPOCheck(store, generateErrors);
            return passed;
        }

        /// <summary>
        /// The required-data result is assigned and the sold-to result is combined with it,
        /// evaluating both. Setup charge errors are checked only while the result is still true and
        /// setup charges are configured; any error makes the result false.
        /// </summary>
        public bool ValidateSubmit()
        {
            bool ret = true;
            ret = quoteHeaderControl1.ValidateSubmit();
            ret &= this.QuoteHeaderControl2.ValidateSubmit();
            if (ret == true && oAppObject.AppConfig.SetupCharges && this.oExtraPricingQuote != null)
            {
                ret = this.oExtraPricingQuote.CheckForErrors().Count == 0;
            }
            return ret;
        }

        /// <summary>
        /// Builds a new list on each read. It holds required-data errors first, then setup charge
        /// errors under the same setting ValidateSubmit uses, then sold-to errors when that control
        /// returns a list.
        /// </summary>
        public QuoteHeaderErrorList QuoteHeaderErrors
        {
            get
            {
                QuoteHeaderErrorList errors = new QuoteHeaderErrorList();
                errors.AddRange(this.quoteHeaderControl1.QuoteHeaderErrors);
                if (oAppObject.AppConfig.SetupCharges && this.oExtraPricingQuote != null)
                    errors.AddRange(this.oExtraPricingQuote.CheckForErrors());
                if (this.QuoteHeaderControl2.QuoteHeaderErrors != null)
                    errors.AddRange(this.QuoteHeaderControl2.QuoteHeaderErrors);
                return errors;
            }
        }

        public void ReloadContactsDropDown()
        {
            this.quoteHeaderControl21.ReloadContactsDropDown();
        }



        /// <summary>
        /// Copies values still held in editors into the quote object before saves, repricing or
        /// reloads.
        /// </summary>
        public void AcquireDirtyData()
        {
            this.quoteHeaderControl1.AcquireDirtyData();
            this.quoteHeaderControl21.AcquireDirtyData();

            // Quote status notes are copied only when they were the last notes edited, or when no
            // notes were edited since construction.
            if (m_eLastModifiedQuoteNotesLocation == QuoteNoteControlLocation.QuoteStatus || m_eLastModifiedQuoteNotesLocation == QuoteNoteControlLocation.None)
                notesControl1.AcquireDirtyData(m_oQuote);

            this.masterControlQoute1.AcquireDirtyData();

            // Billing values are copied only while the billing tab is the one selected.
            if (oAppObject.AppConfig.ShowPricingAtQuoteLevel && this.m_tcMasterTabControl != null && this.m_tcMasterTabControl.SelectedTab != null &&
                this.m_tcMasterTabControl.SelectedTab.Tag != null && (QuoteTabs)this.m_tcMasterTabControl.SelectedTab.Tag == QuoteTabs.Billing)
            {
                this.masterControlQuoteBillingInfo1.AcquireDirtyData();
            }

            // Project answers are copied only when the project tab is enabled and actually
            // present.
            if (ProjectsDataControlBusinessLogic.ProjectTabEnabled(oAppObject, m_oQuote) && CheckForTabExistence(QuoteTabs.ProjectData))
            {
                this.m_oProjectsDataControl.AcquireDirtyData(m_oQuote);
            }
            if (m_oOrderVerificationControl != null)
            {
                m_oOrderVerificationControl.AcquireDirtyData(m_oQuote, m_eLastModifiedQuoteNotesLocation != QuoteNoteControlLocation.Notes); // only acquire it if it wasn't last updated there (Fix 6148)
            }
        }

        /// <summary>
        /// Has an effect only when quote-level pricing is configured, because the billing control
        /// exists only then.
        /// </summary>
        public void SetCustomerPaymentTerms(int payTermID, string payTermCode)
        {
            if (this.oAppObject.AppConfig.ShowPricingAtQuoteLevel)
            {
                this.masterControlQuoteBillingInfo1.SetPayTerm(payTermID, payTermCode);
            }
        }

        /// <summary>
        /// Refreshes the quote status tab from the stored quote, passing true where DisplayQuote
        /// passes false.
        /// </summary>
        public void UpdateQuoteLastServerSave()
        {
            this.masterControlQuoteResponse1.DisplayQuote(this.m_oQuote, true);
        }

        /// <summary>
        /// Falls back to the user's preferred start tab when no tab is selected or the selected
        /// page carries no tab tag.
        /// </summary>
        public QuoteTabs CurrentDisplayedTab
        {
            get
            {
                QuoteTabs eTabToDisplay = oAppObject.User.ApplicationPreferences.DefaultStartTab;
                if (this.m_tcMasterTabControl != null && this.m_tcMasterTabControl.SelectedTab != null &&
                    this.m_tcMasterTabControl.SelectedTab.Tag != null)
                {
                    eTabToDisplay = (QuoteTabs)this.m_tcMasterTabControl.SelectedTab.Tag;
                }
                return eTabToDisplay;
            }
        }

        public QuoteHeaderControl2 QuoteHeaderControl2
        {
            get { return this.quoteHeaderControl21; }
        }

        public QuoteHeaderControl QuoteHeaderControl1
        {
            get { return this.quoteHeaderControl1; }
        }
        
        public void UpdateQuoteHeaderControl1()
        {
            // Refreshes only the required-data control, using the same flag value as every other
            // refresh of this control.
            this.quoteHeaderControl1.UpdateQuoteHeader(this.m_oQuote, this.oAppObject.DataAccess, false);
        }
        /// <summary>
        /// Refreshes both headers. The sold-to control also receives the number of clients
        /// available to the current user, which is read from the data layer on every call.
        /// </summary>
        public void UpdateQuoteHeader()
        {
            QuoteHeaderControl qcntrl = quoteHeaderControl1;
            if (qcntrl != null)
            {
                qcntrl.UpdateQuoteHeader(this.m_oQuote, this.oAppObject.DataAccess, false);
            }

            QuoteHeaderControl2 qcntr2 = quoteHeaderControl21;
            if (qcntr2 != null)
            {
                qcntr2.UpdateQuoteHeader(this.m_oQuote, oAppObject.DataAccess.GetClientsForUserCount(AppObject.User.UserID, AppObject.User.Manufacturer));
            }
        }

        public void DisplayAssessmentForm()
        {
            masterControlQoute1.DisplayAssessmentForm();
        }

        /// <summary>
        /// A null tab means the tab currently shown. The line control's own order-hold and
        /// read-only settings are reused, so a redisplay keeps them.
        /// </summary>
        public void DisplayQuote(QuoteTabs? tabToDisplay)
        {
            DisplayQuote(tabToDisplay.HasValue ? tabToDisplay.GetValueOrDefault() : CurrentDisplayedTab,
                this.masterControlQoute1.OpenFromOrderHoldForm, this.masterControlQoute1.ReadOnly);
        }

        /// <summary>
        /// Same as the single-argument overload, but the caller supplies the order-hold and
        /// read-only settings.
        /// </summary>
        public void DisplayQuote(QuoteTabs? tabToDisplay, bool openFromOrderHoldForm, bool readOnly)
        {
            DisplayQuote(tabToDisplay.HasValue ? tabToDisplay.GetValueOrDefault() : CurrentDisplayedTab, openFromOrderHoldForm,
                readOnly);
        }


        /// <summary>
        /// The purchasing control is created once and reused. A new page holding it is added on
        /// every call and tagged so that later tab lookups find it.
        /// </summary>
        private void AddPurchaseOrdersTab()
        {
            if (this.ctrlQuotePurchasing == null)
            {
                this.ctrlQuotePurchasing = new CenterpointUI.QuotePurchasingControl();
                this.ctrlQuotePurchasing.Dock = System.Windows.Forms.DockStyle.Fill;
                this.ctrlQuotePurchasing.Location = new System.Drawing.Point(0, 0);
                this.ctrlQuotePurchasing.Name = "ctrlQuotePurchasing";
                this.ctrlQuotePurchasing.DisplayPurchaseOrder += OnDisplayPurchaseOrder;
                this.ctrlQuotePurchasing.LoadPurchaseOrdersForQuote += OnLoadPurchaseOrdersForQuote;
            }

            TabPage purchasingTabPage = new TabPage(this.oAppObject.AppConfig.PurchaseOrdersTabName);
            purchasingTabPage.Controls.Add(this.ctrlQuotePurchasing);
            this.m_tcMasterTabControl.Controls.Add(purchasingTabPage);
            purchasingTabPage.Tag = QuoteTabs.PurchaseOrders;
        }

        /// <summary>
        /// The vendor quotes control and its three callbacks are set up once. Its existence is what
        /// the vendor relay handlers test before forwarding anything.
        /// </summary>
        private void AddVendorQuotesTab()
        {
            if (this.ctlQuoteDealerVendorDisplay == null)
            {
                this.ctlQuoteDealerVendorDisplay = new ZALDETIA.CenterpointUI.QuoteDealerVendorDisplay();
                this.ctlQuoteDealerVendorDisplay.Dock = System.Windows.Forms.DockStyle.Fill;
                this.ctlQuoteDealerVendorDisplay.Location = new System.Drawing.Point(0, 0);
                this.ctlQuoteDealerVendorDisplay.Name = "ctlQuoteDealerVendorDisplay";
                this.ctlQuoteDealerVendorDisplay.RefreshQuote += new ZALDETIA.CenterpointUI.QuoteDealerVendorDisplay.OnRefreshQuoteHandler(this.OnRefreshLines2);
                this.ctlQuoteDealerVendorDisplay.QuoteSetDirty += new ZALDETIA.CenterpointUI.QuoteDealerVendorDisplay.OnQuoteSetDirtyHandler(OnSetQuoteDirty);
                this.ctlQuoteDealerVendorDisplay.RefreshSetupCharges = new OnRefreshSetupCharges(RefreshSetupCharges);
            }
            TabPage vendorPage = new TabPage(this.oAppObject.AppConfig.VendorQuotesTabName);
            vendorPage.Controls.Add(this.ctlQuoteDealerVendorDisplay);
            this.m_tcMasterTabControl.Controls.Add(vendorPage);
            vendorPage.Tag = QuoteTabs.VendorQuotes;
        }

        /// <summary>
        /// Adds at most one tab. The workflow queue tab is considered when the queue feature
        /// applies to this quote; otherwise the custom items tab is considered. In each case the
        /// tab needs admin rights or specific access.
        /// </summary>
        private void DetermineWhetherToDisplayWorkflowQueueOrCustomItemsTabs()
        {
            TabPage tpTemp;
            bool showtab = false;
            // The else branch runs whenever any of these three conditions fails, including when
            // the queue is enabled but hidden for this user.
            if (oAppObject.AppConfig.EnableWFQ == true &&
                m_oQuote.WorkflowQueueQuoteStatus > 0 &&
                !oAppObject.User.ValidateSecurity("HideQuoteWorkflowTab"))
            {
                if (oAppObject.User.ValidateSecurity("WorkflowAdmin"))
                {
                    showtab = true;
                }
                else
                {
                    // if you can self approve to any queue, you can see the workflow tab
                    foreach (WorkflowGroup group in m_oWFHelper.GetAllWorkflowGroups())
                    {
                        if (m_oWFHelper.User.ValidateSecurity(group.SecuritySetting))
                        {
                            showtab = true;
                            break;
                        }
                    }
                }
                if (showtab)
                {
                    // The workflow control is created once and bound to the workflow helper built
                    // in Initialize.
                    if (this.workflowQueueControl1 == null)
                    {
                        this.workflowQueueControl1 = new WorkflowQueueControl();
                        this.workflowQueueControl1.Dock = System.Windows.Forms.DockStyle.Fill;
                        this.workflowQueueControl1.Location = new System.Drawing.Point(0, 0);
                        this.workflowQueueControl1.Name = "workflowQueueControl1";
                        this.workflowQueueControl1.WorkflowHelper = m_oWFHelper;
                    }
                    tpTemp = new TabPage(oAppObject.AppConfig.QuoteWorkflowTabName);
                    tpTemp.Controls.Add(this.workflowQueueControl1);
                    this.m_tcMasterTabControl.Controls.Add(tpTemp);
                    tpTemp.Tag = QuoteTabs.QuoteWorkflow;
                }
            }
            else
            {
                // Custom items need a manufacturer user with the Engineer right and both custom
                // process and special order features on.
                if (oAppObject.User.Manufacturer && oAppObject.AppConfig.EnableCustomProcessWF &&
                    oAppObject.AppConfig.SpecialOrder && oAppObject.User.ValidateSecurity("Engineer"))
                {
                    if (oAppObject.User.ValidateSecurity("WorkflowAdmin"))
                    {
                        showtab = true;
                    }
                    else
                    {
                        // get the number of custom process tasks we can see
                        showtab = m_oWFHelper.GetCustomProcessTasksForUser().Count > 0;
                    }
                    if (showtab)
                    {
                        if (this.customItemsControl == null)
                        {
                            this.customItemsControl = new CustomItemsControl();
                            this.customItemsControl.Dock = System.Windows.Forms.DockStyle.Fill;
                            this.customItemsControl.Location = new System.Drawing.Point(0, 0);
                            this.customItemsControl.Name = "customItemsControl";
                        }
                        tpTemp = new TabPage(oAppObject.AppConfig.CustomItemsTabName);
                        tpTemp.Controls.Add(this.customItemsControl);
                        this.m_tcMasterTabControl.Controls.Add(tpTemp);
                        tpTemp.Tag = QuoteTabs.CustomItems;
                    }
                }
            }
        }

        /// <summary>
        /// Called only when quote-level pricing is configured and not hidden, so the billing
        /// control created in Initialize is in place.
        /// </summary>
        private void AddBillingTab()
        {
            TabPage billingTabPage = new TabPage(this.oAppObject.AppConfig.BillingTabName);
            billingTabPage.Controls.Add(this.masterControlQuoteBillingInfo1);
            this.m_tcMasterTabControl.Controls.Add(billingTabPage);
            billingTabPage.Tag = QuoteTabs.Billing;
        }

        /// <summary>
        /// Places the project control on a new tagged page; callers then run Initialize(true) on
        /// that control.
        /// </summary>
        private void AddProjectDataTab()
        {
            TabPage projectTabPage = new TabPage(AppObject.AppConfig.ProjectTabName);
            projectTabPage.Controls.Add(this.m_oProjectsDataControl);
            this.m_tcMasterTabControl.Controls.Add(projectTabPage);
            projectTabPage.Tag = QuoteTabs.ProjectData;
        }

        /// <summary>
        /// Removes the first page whose tag matches; any later duplicates stay in place.
        /// </summary>
        private void RemoveTab(QuoteTabs quoteTabPageType)
        {
            TabPage removePage = null;
            foreach (TabPage page in m_tcMasterTabControl.TabPages)
            {
                if ((QuoteTabs)page.Tag == quoteTabPageType)
                {
                    removePage = page;
                    break;
                }
            }
            if (removePage != null)
                m_tcMasterTabControl.TabPages.Remove(removePage);
        }

        /// <summary>
        /// The control is created once and subscribed for notes changes, scheduling and save
        /// requests. The notes subscription is what keeps m_eLastModifiedQuoteNotesLocation
        /// current.
        /// </summary>
        private void AddCustomOrderVerificationTab()
        {
            if (m_oOrderVerificationControl == null)
            {
                m_oOrderVerificationControl = new CustomOrderVerificationControl(AppObject, m_oProgrammingPoints, m_oQuote);
                m_oOrderVerificationControl.Dock = System.Windows.Forms.DockStyle.Fill;
                m_oOrderVerificationControl.Location = new System.Drawing.Point(0, 0);
                m_oOrderVerificationControl.Name = "m_oOrderVerificationControl";
                m_oOrderVerificationControl.QuoteNotesChanged += new NotesControl.OnQuoteNotesControlDataChanged(QuoteNotesControlChanged);
                m_oOrderVerificationControl.OrderVerificationScheduled += new CustomOrderVerificationControl.OnOrderVerificationScheduled(this.OrderVerificationScheduled);
                m_oOrderVerificationControl.SaveCurrentQuote += new OnSaveCurrentQuote(SaveCurrentQuoteHandler);
            }

            TabPage orderVerificationPage;
            // Users with the install scheduling right see the page under the install tab name;
            // other users see the order verification name.
            if (oAppObject.User.ValidateSecurity("MayScheduleInstall"))
                orderVerificationPage = new TabPage(AppObject.AppConfig.CustomInstallTabName);
            else
                orderVerificationPage = new TabPage(AppObject.AppConfig.CustomOrderVerificationTabName);
            orderVerificationPage.Controls.Add(m_oOrderVerificationControl);
            this.m_tcMasterTabControl.Controls.Add(orderVerificationPage);
            orderVerificationPage.Tag = QuoteTabs.CustomOrderVerification;
        }

        /// <summary>
        /// The history control receives the application object both in its constructor and through
        /// its property.
        /// </summary>
        private void AddHistoryTab()
        {
            if (this.quoteHistory1 == null)
            {
                this.quoteHistory1 = new QuoteHistory(this.oAppObject);
                this.quoteHistory1.Dock = System.Windows.Forms.DockStyle.Fill;
                this.quoteHistory1.Location = new System.Drawing.Point(0, 0);
                this.quoteHistory1.Name = "quoteHistory1";
                this.quoteHistory1.AppObject = this.oAppObject;
            }

            TabPage historyTabPage = new TabPage(this.oAppObject.AppConfig.HistoryTabName);
            historyTabPage.Controls.Add(this.quoteHistory1);
            this.m_tcMasterTabControl.Controls.Add(historyTabPage);
            historyTabPage.Tag = QuoteTabs.History;
        }

        /// <summary>
        /// A programming point decides whether this tab exists at all. When it is hidden, no
        /// control is created.
        /// </summary>
        private void AddLineItemAdditionalDataTab()
        {
            var initInfo = new LineItemAdditionalInfoInitializeParam(AppObject, m_oQuote);
            m_oProgrammingPoints.GetLineItemAdditionalInfoVisibility(initInfo);

            if (initInfo.Visible)
            {
                if (this.m_oLineItemAdditionalData == null)
                {
                    this.m_oLineItemAdditionalData = new LineItemHeaderGrid();
                    this.m_oLineItemAdditionalData.Initialize(AppObject, m_oProgrammingPoints, m_oQuote);
                    this.m_oLineItemAdditionalData.Dock = System.Windows.Forms.DockStyle.Fill;
                    this.m_oLineItemAdditionalData.Location = new System.Drawing.Point(0, 0);
                    this.m_oLineItemAdditionalData.Name = "m_oLineItemAdditionalData";
                    // Edits on this grid mark the quote dirty with the flag set to false.
                    this.m_oLineItemAdditionalData.LineItemAdditionalInfoUpdated += (s, e) => QuoteSetDirty?.Invoke(false, m_oQuote);
                }

                // The title is a fixed string rather than a configured name.
                TabPage lineItemAdditionalData = new TabPage("Line Item Additional Info");
                lineItemAdditionalData.Controls.Add(m_oLineItemAdditionalData);
                this.m_tcMasterTabControl.Controls.Add(lineItemAdditionalData);
                lineItemAdditionalData.Tag = QuoteTabs.LineItemAdditionalInformation;
            }
        }

        /// <summary>
        /// The discounts control is created once, with the application object and programming
        /// points set, and placed on a new tagged page.
        /// </summary>
        private void AddDiscountsTab()
        {
            if (this.viewDiscountsControl1 == null)
            {
                this.viewDiscountsControl1 = new ViewDiscountsControl();
                this.viewDiscountsControl1.Dock = System.Windows.Forms.DockStyle.Fill;
                this.viewDiscountsControl1.Location = new System.Drawing.Point(0, 0);
                this.viewDiscountsControl1.Name = "viewDiscountsControl1";
                this.viewDiscountsControl1.AppObject = this.oAppObject;
                this.viewDiscountsControl1.ProgrammingPoints = this.m_oProgrammingPoints;
            }

            TabPage discountsTabPage = new TabPage(this.oAppObject.AppConfig.DiscountsTabName);
            discountsTabPage.Controls.Add(this.viewDiscountsControl1);
            this.m_tcMasterTabControl.Controls.Add(discountsTabPage);
            discountsTabPage.Tag = QuoteTabs.Discounts;
        }

        /// <summary>
        /// The related quotes control is created once; DisplayQuote fills it with the quote
        /// whenever it exists.
        /// </summary>
        private void AddRelatedItemsTab()
        {
            if (this.relatedQuotesControl == null)
            {
                this.relatedQuotesControl = new MasterControlQuoteHistory();
                this.relatedQuotesControl.Dock = System.Windows.Forms.DockStyle.Fill;
                this.relatedQuotesControl.Location = new System.Drawing.Point(0, 0);
                this.relatedQuotesControl.Name = "relatedQuotesControl";
                this.relatedQuotesControl.AppObject = this.oAppObject;
            }

            TabPage relatedItemsTab = new TabPage(this.oAppObject.AppConfig.RelatedItemsTabName);
            relatedItemsTab.Controls.Add(this.relatedQuotesControl);
            this.m_tcMasterTabControl.Controls.Add(relatedItemsTab);
            relatedItemsTab.Tag = QuoteTabs.RelatedItems;
        }

        /// <summary>
        /// The fax control is created once and subscribed so its print requests go out through
        /// OnPrintQuote.
        /// </summary>
        private void AddFaxTab()
        {
            if (this.faxStatusControl1 == null)
            {
                this.faxStatusControl1 = new FaxStatusControl();
                this.faxStatusControl1.Dock = System.Windows.Forms.DockStyle.Fill;
                this.faxStatusControl1.Location = new System.Drawing.Point(0, 0);
                this.faxStatusControl1.Name = "faxStatusControl1";
                this.faxStatusControl1.PrintQuote += new System.EventHandler(this.OnPrintQuote);
                this.faxStatusControl1.AppObject = this.oAppObject;
            }

            TabPage faxTabPage = new TabPage(oAppObject.AppConfig.FaxTabName);
            faxTabPage.Controls.Add(this.faxStatusControl1);
            this.m_tcMasterTabControl.Controls.Add(faxTabPage);
            faxTabPage.Tag = QuoteTabs.Fax;
        }

        /// <summary>
        /// The template tab is editable only for a template quote (QuoteTemplate). The user also
        /// needs template edit rights, a network connection, and a completed global price change
        /// sync. Manufacturer users and read-only views load the template locally. Others fetch it
        /// remotely; a failed fetch gives a null template and a read-only tab.
        /// </summary>
        private void AddTemplateTab()
        {
            bool allowEditing = false;
            clsTemplate Template = null;
            bool bGPCOK = oAppObject.GetLocalSyncCompletedStatus(LoginSynchronizationCategories.HandleGlobalPriceChanges);
            // The template ID check comes first, so a template-status quote that also has a
            // template ID takes this branch and loads the template locally.
            if (this.m_oQuote.QuoteTemplateID != 0)
            {
                Template = oAppObject.DataAccess.GetTemplateByID(this.m_oQuote.QuoteTemplateID);
            }
            else if (m_oQuote.Status == ZALDETIA.CommonLibrary.Quotation.QuoteStatus.QuoteTemplate)
            {
                if (this.oAppObject.User.ValidateSecurity("CanEditTemplates") && oAppObject.NetworkIsAvailable && bGPCOK)
                {
                    allowEditing = true;
                }
                // Manufacturer users and read-only views load locally; only other users with
                // editing rights fetch remotely.
                if (this.oAppObject.User.Manufacturer || allowEditing == false) //do locally always for Mfg - it is fast
                    Template = oAppObject.DataAccess.GetTemplateByQuoteID(m_oQuote.QuotationID);
                else
                {
                    try
                    {
                        // Any exception from the remote fetch is absorbed and leaves Template
                        // null, which the next check turns into a read-only tab.
                        oAppObject.RemoteDataAccess.GetTemplateByQuoteID(m_oQuote.QuotationID, out Template);
                    }
                    catch
                    {
                        Template = null;
                    }
                }
                if (Template == null)
                    allowEditing = false;
            }

            if (this.ctlTemplateInfo1 == null)
            {
                this.ctlTemplateInfo1 = new ZALDETIA.GeneralUI.ctlTemplateInfo();
                this.ctlTemplateInfo1.Location = new System.Drawing.Point(0, 27);
                this.ctlTemplateInfo1.Name = "ctlTemplateInfo1";
                this.ctlTemplateInfo1.QuoteSetDirty += new ZALDETIA.GeneralUI.ctlTemplateInfo.OnQuoteSetDirtyHandler(OnSetQuoteDirty);
                this.ctlTemplateInfo1.Size = new System.Drawing.Size(631, 166);
            }
            // Only the editable path passes the quote to the template control.
            if (allowEditing == true)
                this.ctlTemplateInfo1.Initialize(oAppObject, Template, allowEditing, m_oQuote);
            else
                this.ctlTemplateInfo1.Initialize(oAppObject, Template, allowEditing);

            // The title is the configured singular template name followed by " Information".
            TabPage templateTabPage = new TabPage(oAppObject.AppConfig.SystemNameTemplateSingular + " Information");
            templateTabPage.Controls.Add(this.ctlTemplateInfo1);
            this.m_tcMasterTabControl.Controls.Add(templateTabPage);
            templateTabPage.Tag = QuoteTabs.Templates;
        }

        public bool DuplicateMasterNumberValidation(bool bSetTab)
        {
            // The single & evaluates both operands, and the line items tab is selected only when
            // validation fails and the caller asked for it.
            bool valid = masterControlQoute1.DuplicateMasterNumberValidation();
            if (!valid & bSetTab)
                SetSelectedTab(QuoteTabs.LineItems);
            return valid;
        }

        public void ForceEditsToApply()
        {
            masterControlQoute1.ForceEditsToApply();
        }

        /// <summary>
        /// SetDefaultTaxes first copies editor values into the quote. Lines are redrawn only when
        /// the default taxes changed, and the header is then told that lines were edited, passing
        /// an empty ID.
        /// </summary>
        public void LineItemsChangedRefreshQuoteHeader()
        {
            if (m_oQuote != null && SetDefaultTaxes(Guid.Empty))
                RefreshLines();
            quoteHeaderControl1.LineItemEdited(Guid.Empty);
        }

        public void SelectLineItemMaster(Guid lineItemMasterID)
        {
            masterControlQoute1.SelectLineItemMaster(lineItemMasterID);
        }

        private void AfterUpdateQuotePricingPreferences()
        {
            masterControlQoute1.AfterUpdateQuotePricingPreferences();
        }

        /// <summary>
        /// Forwards to the line control and returns its result together with the updated and
        /// unchanged line lists.
        /// </summary>
        public bool SetCancelledStatusForLinesOnQuote(CanceledStatus canceledStatus, List<clsLineItemMaster> linesToProcess,
            out List<clsLineItemMaster> updatedLines, out List<clsLineItemMaster> unchangedLines)
        {
            return masterControlQoute1.SetCancelledStatusForLinesOnQuote(canceledStatus, linesToProcess, out updatedLines, out unchangedLines);
        }

        public void OrderTypeChanged()
        {
            // Passes the order type change from the line control to the required-data header.
            quoteHeaderControl1.OrderTypeChanged();
        }

        /// <summary>
        /// Shows the quote. On the first call it builds the tab set, in the order the branches
        /// below appear, while the control holds only the dummy page. Every call then selects a
        /// tab, removes the dummy and pushes the quote into the children, between the before and
        /// after programming points. m_bDisplayingQuote keeps the tab-change handler idle while
        /// this runs.
        /// </summary>
        private void DisplayQuote(QuoteTabs TabToDisplay, bool OpenFromOrderHoldForm, bool bReadOnly)
        {
            this.m_bDisplayingQuote = true;
            DisplayQuoteInfo oDispayQuoteInfo = new DisplayQuoteInfo(oAppObject, m_oQuote);
            oDispayQuoteInfo.SetNoteCallBack = SetNoteCallBack;
            // The before hook can cancel the display; a message is shown unless a preload is
            // running.
            if (m_oProgrammingPoints.BeforeDisplayQuote(oDispayQuoteInfo) == false)
            {
                if (m_oProgrammingPoints.RunningPreload == false)
                    CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.TheDisplayQuotePreProcessingFailedPleaseTryAgainIfTheProblemPersistsPleaseContactYourSystemAdministrator,
                                    CenterpointQuoteControlsResources.Strings.DisplayQuotePreProcessing);                
                return;
            }

            //21205 - If the network is not available, dont pass it an object
            bool bDisplayFaxTab = (this.oAppObject.User.Manufacturer && this.oAppObject.User.ValidateSecurity("FaxQueue") &&
                                    !this.oAppObject.User.ValidateSecurity("HideFaxOptionFromInternalUsers")) ||
                                    (!this.oAppObject.User.Manufacturer && this.oAppObject.User.ValidateSecurity("FaxQueue") &&
                                    this.oAppObject.User.ValidateSecurity("AllowExternalUserAccessToFaxQueue"));

            // Manufacturer users need the fax queue right without the hide option. Other users
            // need both the fax queue and external access rights, and also a network connection.
            if (bDisplayFaxTab && !this.oAppObject.User.Manufacturer && !this.oAppObject.NetworkIsAvailable)
                bDisplayFaxTab = false;

            // Tabs are built only while the dummy page is the only page; later calls skip this
            // block and only refresh.
            if (m_tcMasterTabControl.Controls.Count == 1 && m_tcMasterTabControl.Controls[0].Name == this.tpDummy.Name)
            {
                TabPage myPage;
                // Controls that get no tab are removed from the user control, where the designer
                // placed them directly, so they do not show outside the tab strip.
                if (!oAppObject.AppConfig.HideRequiredDataTab && !oAppObject.User.ValidateSecurity("HideRequiredDataTab"))
                {
                    myPage = new TabPage(oAppObject.AppConfig.RequiredDataTabName);
                    myPage.Controls.Add(this.quoteHeaderControl1);
                    this.m_tcMasterTabControl.Controls.Add(myPage);
                    myPage.Tag = QuoteTabs.RequiredData;
                }
                else if (this.Controls.Contains(this.quoteHeaderControl1))
                    this.Controls.Remove(this.quoteHeaderControl1);

                if (!m_oQuote.StartedAsPO && !oAppObject.AppConfig.HideSoldToTab && !oAppObject.User.ValidateSecurity("HideSoldToTab"))
                {
                    myPage = new TabPage(oAppObject.AppConfig.SoldToTabName);
                    myPage.Controls.Add(this.quoteHeaderControl21);
                    this.m_tcMasterTabControl.Controls.Add(myPage);
                    myPage.Tag = QuoteTabs.SoldTo;
                }
                else if (this.Controls.Contains(this.quoteHeaderControl21))
                    this.Controls.Remove(this.quoteHeaderControl21);

                if (!oAppObject.User.ValidateSecurity("HideLineItemsTab"))
                {
                    // Quotes started as a PO show their lines under a fixed title instead of the
                    // configured one.
                    myPage = new TabPage(m_oQuote.StartedAsPO? "Purchasing Line Items": oAppObject.AppConfig.LineItemsTabName);
                    myPage.Controls.Add(this.masterControlQoute1);
                    this.m_tcMasterTabControl.Controls.Add(myPage);
                    myPage.Tag = QuoteTabs.LineItems;
                }
                else if (this.Controls.Contains(this.masterControlQoute1))
                    this.Controls.Remove(this.masterControlQoute1);

                //Add the Add Line item additional info tab before other tabs
                AddLineItemAdditionalDataTab();       
                //Add vendor quotes tab
                if (oAppObject.VendorDefinitionList != null &&
                    oAppObject.VendorDefinitionList.Count > 0 &&
                    !oAppObject.User.ValidateSecurity("HideVendorQuotesDataTab"))
                {
                    AddVendorQuotesTab();
                }

                //Add workflow or custom items tab
                if (this.m_oQuote.QuoteWFInfo.WorkflowID > 0 && this.oAppObject.NetworkIsAvailable)
                {
                    DetermineWhetherToDisplayWorkflowQueueOrCustomItemsTabs();
                }
                // Purchase orders are shown only to manufacturer users, when enabled and not
                // hidden.
                if (this.oAppObject.User.Manufacturer && oAppObject.AppConfig.EnablePurchaseOrdersTab &&
                    !oAppObject.User.ValidateSecurity("HidePurchaseOrdersTab"))
                {
                    AddPurchaseOrdersTab();
                }

                //the order ver tab should be after workflow tab
                if (oAppObject.AppConfig.ShowCustomOrderVerificationTab &&
                    !oAppObject.User.ValidateSecurity("HideOrderVerificationTab") &&
                    !m_oQuote.StartedAsPO)
                {
                    AddCustomOrderVerificationTab();
                }

                // The quote status tab comes after the order verification tab.
                if (!oAppObject.AppConfig.HideQuoteStatusTab && !oAppObject.User.ValidateSecurity("HideQuoteStatusTab"))
                {
                    myPage = new TabPage(oAppObject.AppConfig.QuoteStatusTabName);
                    myPage.Controls.Add(this.masterControlQuoteResponse1);
                    this.m_tcMasterTabControl.Controls.Add(myPage);
                    myPage.Tag = QuoteTabs.QuoteStatus;
                }
                else if (this.Controls.Contains(this.masterControlQuoteResponse1))
                    this.Controls.Remove(this.masterControlQuoteResponse1);

                if (!oAppObject.AppConfig.HideRelatedItemsTab && !m_oQuote.StartedAsPO && !oAppObject.User.ValidateSecurity("HideRelatedItemsTab"))
                    AddRelatedItemsTab();

                // Manufacturer users see history unless it is hidden. External users need an
                // explicit right, and their history is then marked for loading on first view.
                if (oAppObject.User.Manufacturer)
                {
                    if (!oAppObject.User.ValidateSecurity("HideHistoryTab"))
                        AddHistoryTab();
                }
                else
                {
                    if (oAppObject.User.ValidateSecurity("ShowHistoryTabExternal"))
                    {
                        AddHistoryTab();
                        this.m_bDisplayQuoteDirtyForHistory = true;
                    }
                }

                // Discounts, fax, notes, billing and project tabs are never built for quotes
                // started as a PO.
                if (!m_oQuote.StartedAsPO)
                {
                    if (this.oAppObject.User.Manufacturer && !oAppObject.User.ValidateSecurity("HideDiscountsTab"))
                    {
                        AddDiscountsTab();
                    }
                    if (bDisplayFaxTab)
                    {
                        AddFaxTab();
                    }

                    if (oAppObject.AppConfig.ShowNewCommentsTab && !oAppObject.User.ValidateSecurity("HideNotesTab"))
                    {
                        notesControl1.ProgrammingPoints = this.m_oProgrammingPoints;
                        notesControl1.Initialize(m_oQuote);
                        myPage = new TabPage(AppObject.AppConfig.NotesDisplayName);
                        myPage.Controls.Add(this.notesControl1);
                        this.m_tcMasterTabControl.Controls.Add(myPage);
                        myPage.Tag = QuoteTabs.Notes;
                    }
                    else if (this.Controls.Contains(this.notesControl1))
                        this.Controls.Remove(this.notesControl1);

                    if (oAppObject.AppConfig.ShowPricingAtQuoteLevel && !oAppObject.User.ValidateSecurity("HideBillingTab"))
                    {
                        AddBillingTab();
                    }

                    if (ProjectsDataControlBusinessLogic.ProjectTabEnabled(oAppObject, m_oQuote))
                    {
                        // The business segment decides which project questions apply; the tab is
                        // added only when at least one question would be displayed and no preload
                        // is running.
                        int segmentvalue = m_oQuote != null ? m_oQuote.BusinessSegment : -1;
                        if (AppObject.ProjectQuestions.AnyQuestionsToDisplay(segmentvalue))
                        {
                            if (!m_oProgrammingPoints.RunningPreload)
                            {
                                AddProjectDataTab();
                                this.m_oProjectsDataControl.Initialize(true);
                            }
                        }
                    }
                }

                if (m_oQuote.QuoteTemplateID != 0 || m_oQuote.Status == QuoteStatus.QuoteTemplate)	// 1.0.0.49 - 34693, 15107
                {
                    if (!oAppObject.User.ValidateSecurity("HideTemplateTab"))
                    {
                        AddTemplateTab();
                    }
                }

                // The title shows the current charge count, for example "<name> (3)".
                // SetupChargeCount later rewrites it as charges change.
                if (this.oAppObject.AppConfig.ShowSetupChargesTab && !oAppObject.User.ValidateSecurity("HideSetupChargesTab"))
                {
                    int count = this.GetChargesCount();
                    myPage = new TabPage(this.oAppObject.AppConfig.SetupChargesName + " (" + count.ToString() + ")");
                    myPage.Controls.Add(this.setupChargesControl1);
                    this.m_tcMasterTabControl.Controls.Add(myPage);
                    myPage.Tag = QuoteTabs.SetupCharges;
                }
                else if (this.Controls.Contains(setupChargesControl1))
                    this.Controls.Remove(setupChargesControl1);
            }

            // PO-started quotes and configurations without the sold-to tab always open on the
            // required-data tab. SetSelectedTab does nothing when the requested tab does not
            // exist.
            if (((m_oQuote.StartedAsPO || oAppObject.AppConfig.HideSoldToTab)))
            {
                SetSelectedTab(QuoteTabs.RequiredData);
            }
            else
                SetSelectedTab(TabToDisplay);


            // Every control on each real page is shown; the dummy page is collected for removal.
            // On later calls there is no dummy, so tpTemp stays a fresh page that belongs to no
            // control.
            TabPage tpTemp = new TabPage();
            foreach (TabPage tp in this.m_tcMasterTabControl.Controls)
            {
                if (tp.Name == this.tpDummy.Name)
                {
                    tpTemp = tp;
                }
                else
                {
                    foreach (Control cIcon in tp.Controls)
                    {
                        cIcon.Show();
                    }
                }
            }
            // The requested tab is stored as the previous tab even when a different tab ended up
            // selected.
            this.m_ePreviousTab = TabToDisplay;
            this.m_tcMasterTabControl.Controls.Remove(tpTemp);

            // When security hides every tab, the display stops here after a message, unless a
            // preload is running.
            if (this.m_tcMasterTabControl.TabCount == 0)
            {
                if (m_oProgrammingPoints.RunningPreload == false)
                    CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.YouCannotViewThisQuoteBecauseYouDoNotHaveTheSecurityToViewAnyQuotingTabs,
                                    CenterpointQuoteControlsResources.Strings.DisplayQuote);                
                return;
            }

            // The line control takes the customer discount and both taxes from the required-data
            // header so line prices match the header.
            if (this.quoteHeaderControl1.CustomerDiscount != -1 || this.quoteHeaderControl1.CustomerDiscount != -1.0)
                this.masterControlQoute1.CustomerDiscount = this.quoteHeaderControl1.CustomerDiscount;

            if (this.quoteHeaderControl1.Tax1 != -1 || this.quoteHeaderControl1.Tax1 != -1.0)
                this.masterControlQoute1.Tax1 = this.quoteHeaderControl1.Tax1;

            if (this.quoteHeaderControl1.Tax2 != -1 || this.quoteHeaderControl1.Tax2 != -1.0)
                this.masterControlQoute1.Tax2 = this.quoteHeaderControl1.Tax2;

            this.masterControlQoute1.ReadOnly = bReadOnly;
            // Passing false here, where UpdateQuoteLastServerSave passes true, distinguishes a
            // normal display from a refresh after a server save.
            this.masterControlQuoteResponse1.DisplayQuote(this.m_oQuote, false);
            if (this.relatedQuotesControl != null)	//always display if we create it
            {
                this.relatedQuotesControl.DisplayQuote(this.m_oQuote);
            }
            if (bDisplayFaxTab && (faxStatusControl1 != null))
            {
                faxStatusControl1.Initialize(bDisplayFaxTab, this.m_oQuote, bDisplayFaxTab);
            }
            if (ctlQuoteDealerVendorDisplay != null)
            {
                ctlQuoteDealerVendorDisplay.Initialize(oAppObject, m_oQuote);
            }
            // The billing control is initialized on each display, and the sold-to control's
            // payment term changes are routed to it.
            if (oAppObject.AppConfig.ShowPricingAtQuoteLevel)
            {
                this.masterControlQuoteBillingInfo1.Initialize(m_oQuote, m_oProgrammingPoints);
                this.quoteHeaderControl21.PaymentTermChange += new QuoteHeaderControl2.OnPaymentTermChangedHandler(masterControlQuoteBillingInfo1.SetPayTerm);
                this.quoteHeaderControl21.ClearPaytermChangeEventQueue();
            }
            // Custom items are initialized only when the quote has a workflow, the network is
            // available and custom process workflow is enabled.
            if (this.m_oQuote.QuoteWFInfo.WorkflowID > 0 && this.oAppObject.NetworkIsAvailable && oAppObject.AppConfig.EnableCustomProcessWF)
            {
                if (this.customItemsControl != null)
                {
                    this.customItemsControl.Initialize(m_oQuote, null, null, bReadOnly, oAppObject,
                                                       m_oProgrammingPoints);
                    // The handlers of this static event are attached to the custom items control
                    // once, replacing any earlier attachment.
                    this.customItemsControl.EngineerOrderDelegate -= EngineerOrderDelegate;
                    this.customItemsControl.EngineerOrderDelegate += EngineerOrderDelegate;
                }
            }
            // Setup charges receive the header's current customer discount, so the tab reflects
            // the same discount as the lines.
            if (this.oAppObject.AppConfig.ShowSetupChargesTab)
            {
                this.setupChargesControl1.Initialize(this.m_oQuote, this.oAppObject, this.quoteHeaderControl1.CustomerDiscount, m_oProgrammingPoints);
            }

            this.quoteHeaderControl1.UpdateQuoteHeader(this.m_oQuote, this.oAppObject.DataAccess, false);
            quoteHeaderControl21.UpdateQuoteHeader(this.m_oQuote, oAppObject.DataAccess.GetClientsForUserCount(AppObject.User.UserID, AppObject.User.Manufacturer));
            // Manufacturer users always get history reloaded on their next visit to that tab after
            // a display.
            if (this.oAppObject.User.Manufacturer)
            {
                this.m_bDisplayQuoteDirtyForHistory = true;
                if (this.viewDiscountsControl1 != null)
                {
                    this.viewDiscountsControl1.DisplayQuote(this.m_oQuote);
                }
            }
            // Both pricing helpers are pointed at the displayed quote and its current discount
            // before the line control draws.
            if (this.oExtraPricing != null)
                this.oExtraPricing.Quote = this.m_oQuote;

            if (this.oExtraPricingQuote != null)
                this.oExtraPricingQuote.CustomerDiscount = this.quoteHeaderControl1.CustomerDiscount;

            // The line control draws last, just before the after hook, whose failure is only
            // reported and does not undo the display.
            masterControlQoute1.DisplayQuote(OpenFromOrderHoldForm);
            if (!m_oProgrammingPoints.AfterDisplayQuote(oDispayQuoteInfo))
            {
                if (m_oProgrammingPoints.RunningPreload == false)
                    CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.TheDisplayQuotePostProcessingFailedPleaseTryAgainIfTheProblemPersistsPleaseContactYourSystemAdministrator,
                                    CenterpointQuoteControlsResources.Strings.DispalyQuotePostProcessing);
            }
            this.m_bDisplayingQuote = false;

            // Opening directly on the sold-to tab raises the same contact shipping programming
            // point that switching to that tab raises.
            if (TabToDisplay == QuoteTabs.SoldTo)
            {
                ContactShippingEnterParameters contactShipping = new ContactShippingEnterParameters(this.AppObject, this.Quote,
                    this.quoteHeaderControl21.ContactsControl.ShippingControl);
                m_oProgrammingPoints.ContactShippingEnter(contactShipping);
            }
        }

        /// <summary>
        /// Child controls report dirtiness without knowing the quote; it is forwarded with the
        /// stored quote.
        /// </summary>
        private void OnSetQuoteDirty(bool fHeavy)
        {
            QuoteSetDirty(fHeavy, this.m_oQuote);
        }

        private void OnUpdateServiceOrder()
        {
            AcquireDirtyData();//this will make sure that all the There and Back data is captured, starting with build DT	2661
            UpdateServiceOrder(this.m_oQuote);
        }

        /// <summary>
        /// Forwards by ref so the static handler's quote reaches the line control.
        /// </summary>
        private void OnGetParentQuote(System.Guid QuoteID, ref clsQuotation ParentQuote)
        {
            GetParentQuote(QuoteID, ref ParentQuote);
        }

        /// <summary>
        /// Relayed from the workflow helper. The quote is ordered only if an outside handler exists
        /// and returns true.
        /// </summary>
        public bool OnOrderQuote(System.Guid QuoteID)
        {
            bool result = false;
            if (OrderQuote != null)
                result = OrderQuote(QuoteID);

            return result;
        }

        public AExtraPricing ExtraPricing
        {
            get { return oExtraPricing; }
        }

        public ZALDETIA.HelperClasses.QuoteBasedPricing ExtraPricingQuote
        {
            get { return this.oExtraPricingQuote; }
        }

        /// <summary>
        /// Pushes the header's discount and taxes to the line control and reprices the whole quote
        /// when something changed. It then refreshes the header price, optionally setup charges,
        /// and the lines. A discount of -1 keeps repricing off; a tax other than -1 forces it on.
        /// For example, discount 10 with both taxes -1 reprices only if updatePricing is true,
        /// while Tax1 of 5 always reprices.
        /// </summary>
        private void OnUpdatePricing(bool updatePricing, bool updateSetupCharges)
        {
            bool quoteChanged = false;
            this.masterControlQoute1.CustomerDiscount = this.quoteHeaderControl1.CustomerDiscount;
            if (this.quoteHeaderControl1.CustomerDiscount != -1)
                quoteChanged = updatePricing;
            if (this.quoteHeaderControl1.Tax1 != -1)
            {
                this.masterControlQoute1.Tax1 = this.quoteHeaderControl1.Tax1;
                quoteChanged = true;
            }
            if (this.quoteHeaderControl1.Tax2 != -1)
            {
                this.masterControlQoute1.Tax2 = this.quoteHeaderControl1.Tax2;
                quoteChanged = true;
            }

            if (quoteChanged)
            {
                PricingHelper.UpdatePricing(m_oQuote, this.quoteHeaderControl1.CustomerDiscount, this.oAppObject,
                                            this.m_oProgrammingPoints);
                // Repricing always marks the quote dirty with the flag set to true.
                QuoteSetDirty(true, this.Quote);
            }

            this.quoteHeaderControl1.UpdateQuotePrice();

            if (this.oAppObject.AppConfig.ShowSetupChargesTab)
            {
                // Setup charges are recalculated only on request; the tab contents and count are
                // refreshed whenever the tab is configured.
                if (this.oExtraPricingQuote != null && updateSetupCharges)
                {
                    this.oExtraPricingQuote.CustomerDiscount = this.quoteHeaderControl1.CustomerDiscount;
                    this.oExtraPricingQuote.CalculateSetupCharges();
                }
                this.setupChargesControl1.UpdateMe(this.quoteHeaderControl1.CustomerDiscount);
                SetupChargeCount();
            }
            this.RefreshLines();
        }

        /// <summary>
        /// Public entry point; it always recalculates setup charges as well.
        /// </summary>
        public void OnUpdatePricing(bool updatePricing)
        {
            OnUpdatePricing(updatePricing, true);
        }

        /// <summary>
        /// Relayed from the required-data header. The check runs only for the displayed quote and
        /// only when the quote has lines.
        /// </summary>
        private void OnRefreshInstallation(clsQuotation oQuote)
        {
            if (oQuote != this.m_oQuote)
                return;

            if ((oQuote.LineItemMasters != null) && (oQuote.LineItemMasters.Count > 0))
            {
                this.masterControlQoute1.ValidateInstallableAllLines();
            }
        }

        /// <summary>
        /// Full refresh used by headers, billing and extra pricing. It can refresh both headers,
        /// recalculates billing and redraws lines and discounts. The order verification tab is
        /// updated only while it is selected.
        /// </summary>
        private void OnRefreshLines(clsQuotation oQuote, bool RefreshQuoteHeader)
        {
            if (oQuote != this.m_oQuote)
                return;

            if (RefreshQuoteHeader)
            {
                this.quoteHeaderControl1.UpdateQuoteHeader(this.m_oQuote, this.oAppObject.DataAccess, false);
                quoteHeaderControl21.UpdateQuoteHeader(this.m_oQuote, oAppObject.DataAccess.GetClientsForUserCount(AppObject.User.UserID, AppObject.User.Manufacturer));
            }

            if (this.oAppObject.AppConfig.ShowPricingAtQuoteLevel)
            {
                this.masterControlQuoteBillingInfo1.CalculateFields(MasterControlQuoteBillingInfo.BillingTabCalculationTypeEnum.General);
            }

            this.masterControlQoute1.DisplayQuote(this.masterControlQoute1.OpenFromOrderHoldForm);
            if (this.oAppObject.User.Manufacturer && this.viewDiscountsControl1 != null)
            {
                this.viewDiscountsControl1.DisplayQuote(this.m_oQuote);
            }
            if (m_oOrderVerificationControl != null && this.m_tcMasterTabControl.SelectedTab != null &&
                    (QuoteTabs)this.m_tcMasterTabControl.SelectedTab.Tag == QuoteTabs.CustomOrderVerification)
                m_oOrderVerificationControl.UpdateDisplay();
        }

        /// <summary>
        /// Lighter refresh used by setup charges, the vendor quotes control and header markers. It
        /// updates the charge count and reinitializes vendor quotes, refreshes only the
        /// required-data header when asked, and recalculates no billing.
        /// </summary>
        private void OnRefreshLines2(bool RefreshQuoteHeader)
        {
            this.SetupChargeCount();

            if (ctlQuoteDealerVendorDisplay != null)
            {
                ctlQuoteDealerVendorDisplay.Initialize(oAppObject, m_oQuote);
            }

            if (RefreshQuoteHeader)
            {
                this.quoteHeaderControl1.UpdateQuoteHeader(this.m_oQuote, this.oAppObject.DataAccess, false);
            }

            this.masterControlQoute1.DisplayQuote(this.masterControlQoute1.OpenFromOrderHoldForm);

            if (this.oAppObject.User.Manufacturer && this.viewDiscountsControl1 != null)
            {
                this.viewDiscountsControl1.DisplayQuote(this.m_oQuote);
            }
        }

        private void UpdateLineItemTotals()
        {
            this.masterControlQoute1.UpdatePricingTotals();
        }

        /// <summary>
        /// Finds the page whose controls include the setup charges control and rewrites its title
        /// with the current count. The break only stops the search inside that page.
        /// </summary>
        private void SetupChargeCount()
        {
            if (oAppObject.AppConfig.ShowSetupChargesTab && !oAppObject.User.ValidateSecurity("HideSetupChargesTab"))
            {
                foreach (TabPage page in this.m_tcMasterTabControl.Controls)
                {
                    foreach (Control c in page.Controls)
                    {
                        if (c.Equals(this.setupChargesControl1))
                        {
                            int count = GetChargesCount();
                            page.Text = this.oAppObject.AppConfig.SetupChargesName + " (" + count.ToString() + ")";
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds only the charge kinds that are enabled; with 2 setup and 1 insurance charge and
        /// both enabled the result is 3, and with insurance disabled it is 2.
        /// </summary>
        private int GetChargesCount()
        {
            int count = 0;
            if (this.oAppObject.AppConfig.SetupCharges)
                count += this.m_oQuote.SetupCharges.Count;
            if (this.oAppObject.AppConfig.InsuranceCharges)
                count += this.m_oQuote.InsuranceCharges.Count;
            return count;
        }

        /// <summary>
        /// Tells the header and extra pricing about the new master, then refreshes setup charges,
        /// billing and ship date limits as configured. The value-add, edit, delete and quantity
        /// handlers below follow the same pattern.
        /// </summary>
        private void OnLineItemAdd(Guid LineItemMasterID)
        {
            this.quoteHeaderControl1.LineItemAdded(LineItemMasterID);
            if (oExtraPricing != null)
                this.oExtraPricing.LineItemAdded(LineItemMasterID);
            if (this.oAppObject.AppConfig.ShowSetupChargesTab)
            {
                SetupChargeCount();
                this.setupChargesControl1.UpdateMe(this.quoteHeaderControl1.CustomerDiscount);
            }
            if (this.oAppObject.AppConfig.ShowPricingAtQuoteLevel)
            {
                this.masterControlQuoteBillingInfo1.CalculateFields(MasterControlQuoteBillingInfo.BillingTabCalculationTypeEnum.General);
            }
            if (oAppObject != null && oAppObject.AppConfig != null && oAppObject.AppConfig.UseShipDateRestrictions)
            {
                SetShipDateRestrictions();
            }
        }
        /// <summary>
        /// Passed from the sold-to control to the required-data control, skipped only if that
        /// control is null.
        /// </summary>
        public void ProjectOwner_Set(ZALDETIA.CommonLibrary.ClientsStruct projectOwner)
        {
            if (this.QuoteHeaderControl1 != null)
            {
                this.QuoteHeaderControl1.ProjectOwnerSet(projectOwner);
            }
        }

        /// <summary>
        /// Passes the opportunity to the required-data header, then, when projects are tied to
        /// opportunities, finds or prepares the matching project before refreshing the project tab.
        /// </summary>
        public void Opportunity_Set(ZALDETIA.CommonLibrary.Quotation.Opportunity opportunity)
        {
            this.QuoteHeaderControl1.OpportunitySet(opportunity);

            if (oAppObject != null && oAppObject.AppConfig != null && oAppObject.AppConfig.ProjectLevelDataForOpportunities)
            {
                int projectID = ProjectsDataControlBusinessLogic.GetProjectID(oAppObject,
                    m_oQuote.ProjectName, m_oQuote.Opportunity?.ID);
                // A positive ID links the existing project; otherwise an empty project with ID -1
                // is attached so a new one can be created for this opportunity.
                if (projectID > 0)
                {
                    m_oQuote.ProjectInfo = new ProjectData(projectID);
                    m_oQuote.ProjectID = projectID;
                }
                    /*
                     * The opportunity is set to a valid opportunity - however, there is no related project for this opportunity.
                     * So we need to create this new project and associate the opportunity ID to it.
                     */
                else
                {
                    m_oQuote.ProjectInfo = new ProjectData();
                    m_oQuote.ProjectID = -1;
                }

                m_oQuote.ProjectInfo.ProjectName = m_oQuote.ProjectName;
                // A missing, empty or "-1" opportunity ID is stored as null; for example an
                // opportunity with ID "-1" leaves the project without an opportunity.
                m_oQuote.ProjectInfo.OpportunityID = m_oQuote.Opportunity == null || string.IsNullOrEmpty(m_oQuote.Opportunity.ID)
                                                     || m_oQuote.Opportunity.ID == "-1"
                                                         ? null
                                                         : m_oQuote.Opportunity.ID;

                // Only an existing project is loaded; a newly prepared one keeps just its name and
                // opportunity.
                if (m_oQuote.ProjectID > 0)
                {
                    CommonLibrary.Quotation.ProjectData projectInfo = m_oQuote.ProjectInfo;
                    ProjectsDataControlBusinessLogic.LoadProject(this.oAppObject, ref projectInfo);
                    m_oQuote.ProjectInfo = projectInfo;
                }
            }

            UpdateProjectTabForDataChange();
        }

        /// <summary>
        /// A business segment change can change whether project questions apply, so the project tab
        /// is added or removed.
        /// </summary>
        public void OnBusinessSegmentChanged()
        {
            UpdateProjectTabForDataChange();
        }

        /// <summary>
        /// Adds, refreshes or removes the project tab to match whether the project tab is enabled
        /// for the quote right now.
        /// </summary>
        private void UpdateProjectTabForDataChange()
        {
            // when business segment is changed or opportunity is changed, we would need to display
            // or un-display project data.
            if (ProjectsDataControlBusinessLogic.ProjectTabEnabled(this.AppObject, m_oQuote))
            {
                bool existsProjectsDataTab = CheckForTabExistence(QuoteTabs.ProjectData);

                if (m_oProjectsDataControl.ProjectInfo != null && m_oQuote.ProjectInfo != null)
                {
                    // The control switches to the quote's project when it holds none yet (ID -1)
                    // or a different one, and redraws only if the tab is present.
                    if (m_oProjectsDataControl.ProjectInfo.ProjectID == -1 || m_oProjectsDataControl.ProjectInfo.ProjectID != m_oQuote.ProjectInfo.ProjectID)
                    {
                        m_oProjectsDataControl.ProjectInfo = m_oQuote.ProjectInfo;
                        if (existsProjectsDataTab)
                        {
                            m_oProjectsDataControl.DisplayProject(m_oQuote.ProjectInfo);
                        }
                    }
                }

                // A newly added tab is initialized straight away.
                if (!existsProjectsDataTab)
                {
                    AddProjectDataTab();
                    m_oProjectsDataControl.Initialize(true);
                }
            }
            else
            {
                if (CheckForTabExistence(QuoteTabs.ProjectData))
                    RemoveTab(QuoteTabs.ProjectData);
            }
        }

        /// <summary>
        /// Linear scan over the pages comparing each tag; returns false when no page matches.
        /// </summary>
        public bool CheckForTabExistence(QuoteTabs quoteTabPageType)
        {
            bool found = false;
            foreach (object o in m_tcMasterTabControl.TabPages)
            {
                if ((QuoteTabs)((TabPage)o).Tag == quoteTabPageType)
                {
                    found = true;
                    break;
                }
            }

            return found;
        }

        public void Customer_Set(ZALDETIA.CommonLibrary.ClientsStruct customer, bool settingDefaultCustomer, out bool keepQuoteDiscounts)
        {
            // Forwards to the required-data control, which decides whether the quote discounts are
            // kept.
            this.QuoteHeaderControl1.CustomerSet(customer, settingDefaultCustomer, out keepQuoteDiscounts);
        }

        /// <summary>
        /// Raised by order verification; the shipping contact is reloaded from the quote only when
        /// the schedule changed client info.
        /// </summary>
        private void OrderVerificationScheduled(bool updateClientInfo)
        {
            if (updateClientInfo)
            {
                SilentlySetContactsDataFromQuoteClientInfo();
            }
        }

        private void SilentlySetContactsDataFromQuoteClientInfo()
        {
            if (this.quoteHeaderControl21 != null && this.m_oQuote != null && this.m_oQuote.clientinfo != null)
            {
                // Loads the quote's client info into the sold-to shipping control with fixed
                // flags, after checking that the control, quote and client info all exist.
                this.quoteHeaderControl21.ContactsControl.ShippingControl.LoadData(m_oQuote.clientinfo,false, true);
            }
        }

        /// <summary>
        /// Same refresh chain as OnLineItemAdd, but the header and extra pricing receive their
        /// value-add notifications.
        /// </summary>
        private void OnLineItemAddValueAdd(Guid LineItemMasterID)
        {
            this.quoteHeaderControl1.LineItemAddedValueAdd(LineItemMasterID);
            if (oExtraPricing != null)
                this.oExtraPricing.LineItemAddedValueAdd(LineItemMasterID);
            if (this.oAppObject.AppConfig.ShowSetupChargesTab)
            {
                SetupChargeCount();
                this.setupChargesControl1.UpdateMe(this.quoteHeaderControl1.CustomerDiscount);
            }
            if (this.oAppObject.AppConfig.ShowPricingAtQuoteLevel)
            {
                this.masterControlQuoteBillingInfo1.CalculateFields(MasterControlQuoteBillingInfo.BillingTabCalculationTypeEnum.General);
            }
            if (oAppObject != null && oAppObject.AppConfig != null && oAppObject.AppConfig.UseShipDateRestrictions)
            {
                SetShipDateRestrictions();
            }
        }

        /// <summary>
        /// An edited master can change charges, billing totals and ship date limits, so each is
        /// refreshed when configured.
        /// </summary>
        private void OnLineItemEdit(Guid LineItemMasterID)
        {
            this.quoteHeaderControl1.LineItemEdited(LineItemMasterID);
            if (oExtraPricing != null)
                this.oExtraPricing.LineItemEdited(LineItemMasterID);
            if (this.oAppObject.AppConfig.ShowSetupChargesTab)
            {
                SetupChargeCount();
                this.setupChargesControl1.UpdateMe(this.quoteHeaderControl1.CustomerDiscount);
            }
            if (this.oAppObject.AppConfig.ShowPricingAtQuoteLevel)
            {
                this.masterControlQuoteBillingInfo1.CalculateFields(MasterControlQuoteBillingInfo.BillingTabCalculationTypeEnum.General);
            }
            if (oAppObject != null && oAppObject.AppConfig != null && oAppObject.AppConfig.UseShipDateRestrictions)
            {
                SetShipDateRestrictions();
            }
        }

        /// <summary>
        /// After a deletion the header and extra pricing drop the master, then charge count,
        /// billing and ship date limits are refreshed.
        /// </summary>
        private void OnLineItemDelete(Guid LineItemMasterID)
        {
            this.quoteHeaderControl1.LineItemDeleted(LineItemMasterID);
            if (oExtraPricing != null)
                this.oExtraPricing.LineItemDeleted(LineItemMasterID);
            if (this.oAppObject.AppConfig.ShowSetupChargesTab)
            {
                SetupChargeCount();
                this.setupChargesControl1.UpdateMe(this.quoteHeaderControl1.CustomerDiscount);
            }
            if (this.oAppObject.AppConfig.ShowPricingAtQuoteLevel)
            {
                this.masterControlQuoteBillingInfo1.CalculateFields(MasterControlQuoteBillingInfo.BillingTabCalculationTypeEnum.General);
            }
            if (oAppObject != null && oAppObject.AppConfig != null && oAppObject.AppConfig.UseShipDateRestrictions)
            {
                SetShipDateRestrictions();
            }
        }

        /// <summary>
        /// A quantity change follows the same refresh chain as an edit.
        /// </summary>
        private void OnLineItemQty(Guid LineItemMasterID)
        {
            this.quoteHeaderControl1.LineItemQtyChanged(LineItemMasterID);
            if (oExtraPricing != null)
                oExtraPricing.LineItemQtyChanged(LineItemMasterID);
            if (this.oAppObject.AppConfig.ShowSetupChargesTab)
            {
                SetupChargeCount();
                this.setupChargesControl1.UpdateMe(this.quoteHeaderControl1.CustomerDiscount);
            }
            if (this.oAppObject.AppConfig.ShowPricingAtQuoteLevel)
            {
                this.masterControlQuoteBillingInfo1.CalculateFields(MasterControlQuoteBillingInfo.BillingTabCalculationTypeEnum.General);
            }
            if (oAppObject != null && oAppObject.AppConfig != null && oAppObject.AppConfig.UseShipDateRestrictions)
            {
                SetShipDateRestrictions();
            }
        }

        /// <summary>
        /// Relays the fax tab's print request to the static PrintQuote event, keeping the original
        /// sender.
        /// </summary>
        private void OnPrintQuote(object sender, System.EventArgs e)
        {
            if (PrintQuote != null)
                PrintQuote(sender, e);
        }

        private void OnSaveQuote(object sender, SaveQuoteEventArgs e)
        {
            if (SaveQuote != null)
                SaveQuote(sender, e);
        }

        /// <summary>
        /// Redraws lines with the line control's current order-hold setting and recalculates
        /// billing when quote-level pricing is on.
        /// </summary>
        public void RefreshLines()
        {
            this.masterControlQoute1.DisplayQuote(this.masterControlQoute1.OpenFromOrderHoldForm);
            if (this.oAppObject.AppConfig.ShowPricingAtQuoteLevel)
            {
                this.masterControlQuoteBillingInfo1.CalculateFields(MasterControlQuoteBillingInfo.BillingTabCalculationTypeEnum.General);
            }
        }

        /// <summary>
        /// Rewrites the QuoteDiscount element in the stored header XML with a case-insensitive
        /// pattern, then refreshes the required-data header. For example, 12.5 gives
        /// &lt;QuoteDiscount&gt;12.5&lt;/QuoteDiscount&gt;. XML without that element is left
        /// unchanged.
        /// </summary>
        private void ChangeDiscountForQuoteHeader(float NewDiscountPercent)
        {
            if (m_oQuote != null)
            {
                if (m_oQuote.QuoteHeader.QuoteHeaderXML != null)
                {
                    m_oQuote.QuoteHeader.QuoteHeaderXML = System.Text.RegularExpressions.Regex.Replace(
                                                              m_oQuote.QuoteHeader.QuoteHeaderXML,
                                                              @"<QuoteDiscount>.*<\/QuoteDiscount>",
                                                              "<QuoteDiscount>" + NewDiscountPercent.ToString() +
                                                              "</QuoteDiscount>",
                                                              System.Text.RegularExpressions.RegexOptions.IgnoreCase);

                }

                this.quoteHeaderControl1.UpdateQuoteHeader(this.m_oQuote, this.oAppObject.DataAccess, false);
            }
        }

        /// <summary>
        /// Changes the quote's client as a guarded sequence. It records the before state, lets the
        /// user pick a client and decide on kept prices, and applies the new client's defaults. It
        /// then updates lines, offers removal of invalid lines and runs the after hook. Refusal at
        /// any step restores the previous client and fields.
        /// </summary>
        private void ChangeTabClient(Guid gOldClientID, clsQuotation oQuote, bool DoNotDisplaySelectClientUI, bool ClearQuoteHeaderXML)
        {
            if (oQuote != this.m_oQuote) //only work on this quote
                return;
            bool DoSkipUpdateLineItems = false;
            Cursor.Current = Cursors.WaitCursor;
            FormNewQuote obj;
            Guid gParentClientID;
            ClientChangeInfo ClientInfo;

            // The parent client is read before ReSetQuote so the before state can be restored
            // later.
            gParentClientID = this.Quote.ParentClientID;
            //need to store off the current transient info before we destroy the quote in re set quote call
            this.AcquireDirtyData();
            this.ReSetQuote(false);

            // Records the client, parent client, new-quote answers and customer price items as
            // they were before the change.
            ClientInfo = new ClientChangeInfo(oAppObject, Quote);	
            ClientInfo.BeforeClientID = gOldClientID;
            ClientInfo.BeforeParentClientID = gParentClientID;
            ClientInfo.BeforeNewQuoteQuestionAnswersXML = Quote.NewQuoteQuestionValues;
            ClientInfo.BeforeCustomerPriceItems = Quote.CustomerPriceItems.Clone();

            // Saved so the order comment can be put back when configured to survive a client
            // change.
            string OriginalOrderComment = this.quoteHeaderControl1.QuoteHeaderComment;

            obj = new FormNewQuote(new ArrayList(), "", "", false, gOldClientID, this.m_oQuote, true, this.oAppObject,
                                   this.m_oProgrammingPoints, false, null);
            Cursor.Current = Cursors.Default;
            obj.QuoteName = this.Quote.QuotationName;
            obj.ProjectName = this.Quote.ProjectName;

            // The before hook can stop the change before anything on the quote is altered.
            if (m_oProgrammingPoints.BeforeClientChange(ClientInfo) == false)
                return;
            DialogResult eResults = DialogResult.OK;
            // Without the dialog, the client already on the quote is taken as the choice.
            if (DoNotDisplaySelectClientUI == false)
            {
                eResults = obj.ShowDialog(this);
            }
            else
            {
                obj.ClientID = Quote.ClientID;
            }
            if (eResults != DialogResult.OK)
                return;

            // Only a different client runs the full change; the same client with a changed parent
            // only marks the quote dirty.
            if (obj.ClientID != gOldClientID)
            {
                bool bKeepCustomerCustomPricing = true;
                bool bKeepDealerCustomPricing = true;

                DialogResult res = DialogResult.OK;

                // The user may choose which custom prices survive; otherwise both dealer and
                // customer custom pricing are kept.
                if (oAppObject.AppConfig.ShowKeepPricesFormOnClientChange == true)
                {
                    bool pricingEnabledForUser = oAppObject.User.ValidateSecurity("EditDlrPrice") ||
                                                 oAppObject.User.ValidateSecurity("EditCustomPriceMods");
                    res =
                        ZALDETIA.ApplicationPrefs.FormPriceOverRide.DetermineIfKeepOverridePricesQuote(
                            this.m_oQuote, oAppObject.User.ApplicationPreferences, this.oAppObject.AppConfig,
                            pricingEnabledForUser, this, false,
                            true, out bKeepDealerCustomPricing, out bKeepCustomerCustomPricing);
                }

                // Cancelling restores the old client without updating lines.
                if (res == DialogResult.Cancel)
                {
                    SetBackToOldClient(ClientInfo, true);
                    return;
                }

                Quote.ClientID = obj.ClientID;
                Quote.BrandsAllowed = this.oAppObject.DataAccess.GetBrandsAllowed(oAppObject.AppConfig.BrandFilter,
                                                                                  oAppObject.User.UserID,
                                                                                  Quote.ClientID, true);
                if (AppObject.AppConfig.UseClientPreferences)
                    ChangeClientNewPreferences.ChangeClientAndCheckPreferences(this.oAppObject, ref this.m_oQuote);

                // Filled after client preferences are applied and before shipping defaults change
                // the price adjustment.
                OtherClientChangeFields fields = new OtherClientChangeFields();
                fields.OldPriceAdjFactor = Quote.PriceAdjustmentFactor;
                fields.OldPriceBookID = Quote.PriceBook;
                fields.OldPriceBookBackendName = Quote.PriceBookBackendName;
                fields.OldCustomerTaxCodeID = Quote.CustomerTaxCodeID;
                fields.OldCustomerPaymentTermsID = Quote.CustomerPaymentTermsID;
                DataSet TempDataSet;
                // The first row of the client's default shipping data supplies the price
                // adjustment factor and the payment terms code.
                TempDataSet = oAppObject.DataAccess.GetClientShippingDefault(Quote.ClientID);
                if (TempDataSet.Tables.Count > 0)
                {
                    if (TempDataSet.Tables[0].Rows.Count > 0)
                    {
                        string PriceAdj = TempDataSet.Tables[0].Rows[0]["PriceAdjustmentPct"].ToString();
                        if (PriceAdj.Length > 0)
                        {
                            Quote.PriceAdjustmentFactor = Single.Parse(PriceAdj);
                        }

                        ZALDETIA.CommonLibrary.PayTerms payTerms =
                            oAppObject.DataAccess.GetPayTermsForClientShipAddress(
                                new Guid(TempDataSet.Tables[0].Rows[0]["ID"].ToString()));
                        if (payTerms != null)
                        {
                            Quote.PayTermsCode = payTerms.PayTermsCode;
                        }
                        payTerms = null;
                    }
                }
                oAppObject.ValidateTaxCodeAndPaymentTerms(Quote);

                ZALDETIA.HelperClasses.PricingHelper.UpdatePriceBookForQuote(Quote, AppObject, m_oProgrammingPoints, oQuote.PriceBook, obj.ClientID);

                if (AppObject.AppConfig.ShowPromotionalCustomerPricing)
                {
                    // These customer prices are on the client level, so they need to be overridden on current client switch
                    m_oQuote.CustomerPriceItems = AppObject.DataAccess.GetQuoteCustomerPriceItems(m_oQuote.ClientID, m_oQuote.QuotationID);
                }

                // A temporary shipping ID is set only for the line update below and cleared right
                // after; when the client has no default address, a new ID is used.
                Quote.quoteShippingInfo.ClientChangeShippingID = AppObject.DataAccess.GetIDForDefaultShippingAddress(obj.ClientID);
                if (Quote.quoteShippingInfo.ClientChangeShippingID == System.Guid.Empty)
                {
                    Quote.quoteShippingInfo.ClientChangeShippingID = System.Guid.NewGuid();
                }

                DialogResult OverWriteResults = DialogResult.OK;
                // Lines are updated only when the quote has any; an empty quote counts as OK.
                if (Quote.LineItemMasters.Count > 0)
                {
                    OverWriteResults = RunUpdatePK(this.m_oQuote, null, bKeepDealerCustomPricing,
                        bKeepCustomerCustomPricing);
                }
                Quote.quoteShippingInfo.ClientChangeShippingID = System.Guid.Empty;

                if (OverWriteResults == DialogResult.OK)
                {
                    Quote.ClientID = obj.ClientID;
                    ZALDETIA.HelperClasses.PricingHelper.SetDefaultCurrencyForQuote(Quote, AppObject);

                    // We also need to clear the QuoteHeaderXML since the dealer has changed, in order to reset the default header fields. (1.0.0.49)
                    if (ClearQuoteHeaderXML && AppObject.AppConfig.ResetCustomHeaderFieldsOnClientChange)
                        Quote.QuoteHeader.QuoteHeaderXML = null;

                    // The quote is marked dirty and repriced without recalculating setup charges,
                    // and redisplayed only after initialization is complete.
                    QuoteSetDirty(true, Quote);
                    this.OnUpdatePricing(false, false);
                    if (m_bInitializationComplete)
                        DisplayQuote(null);
                    ReSetQuote(false);

                    // The comment saved before the dialog is put back in the header.
                    if (AppObject.AppConfig.KeepOrderCommentOnClientChange == true)
                    {
                        this.quoteHeaderControl1.QuoteHeaderComment = OriginalOrderComment;
                    }
                    //after changing the client acquire the dirty data, so that 
                    //we have validated set setupcharge data, against the new customer discounts
                    //which may have been changed for consumer vs reseller
                    AcquireDirtyData();

                    /*
                     * Before actually checking the validity of installable lines, we refresh the margin
                     * information of each line so that installable line's margin is evaluated against
                     * the current pricing.
                     */
                    if (this.m_oQuote != null && this.AppObject.AppConfig.InstallationLinesEnabled == true)
                    {
                        // Margins are recomputed before the installable check so each line's margin
                        // reflects the new client's pricing.
                        for (int i = 0; i < this.m_oQuote.LineItemMasters.Count; i++)
                        {
                            clsLineItemMaster lim = this.m_oQuote.LineItemMasters[i];

                            AppObject.UpdateMarginFromQuote(lim, this.m_oQuote,
                                                            AppObject.AppConfig.UseCustomerListPrice,
                                                            true);
                        }
                        this.masterControlQoute1.ValidateInstallableAllLines();
                    }
                    // The quote is pushed to the children again after margins and installable
                    // checks changed it.
                    ReSetQuote(false);

                    // Lines that became invalid for the new client are listed and offered for
                    // removal.
                    List<InvalidLineItemMaster> InvalidatedLines = new List<InvalidLineItemMaster>();
                    InvalidatedLines = Quote.InvalidLineItems(oAppObject.AppConfig.UseProductGroupDates, ProductGroupStages.NotApplicable);

                    if (InvalidatedLines.Count > 0)
                    {
                        FormInvalidLineItems frm = new FormInvalidLineItems();
                        frm.LoadInvalidateLineItems(InvalidatedLines);
                        frm.ShowDialog(this);

                        // Repeated consecutive IDs are deleted once; for example IDs A, A, B
                        // delete A and then B, skipping the second A.
                        bool Continue = false;
                        bool first = true;
                        InvalidLineItemMaster test = new InvalidLineItemMaster();
                        if (frm.DialogResult == DialogResult.OK)
                        {
                            foreach (InvalidLineItemMaster iLIM in InvalidatedLines)
                            {
                                if (first)
                                {
                                    test.LineItemMasterID = iLIM.LineItemMasterID;
                                    first = false;
                                    Continue = true;
                                }
                                else
                                {
                                    if (test.LineItemMasterID == iLIM.LineItemMasterID)
                                    {
                                        Continue = false;
                                    }
                                    else
                                    {
                                        Continue = true;
                                        test.LineItemMasterID = iLIM.LineItemMasterID;
                                    }
                                }

                                if (Continue)
                                {
                                    // Each deletion marks the quote dirty, reprices with setup
                                    // charges and redisplays before the next one.
                                    LineItemMasterHelper.DeleteItemGuts(Quote, Quote.LineItemMasters[(Quote.FindLineItemMasterIndex(iLIM.LineItemMasterID))], true, oAppObject.AppConfig.ResetNumberAfterDelete);
                                    QuoteSetDirty(true, Quote);
                                    OnUpdatePricing(true);
                                    DisplayQuote(null);
                                    ReSetQuote(false);
                                }
                            }
                        }
                        else
                        {
                            // Declining restores the old client and fields and skips the after
                            // hook.
                            RestoreOtherClientChangeFields(fields, Quote);
                            SetBackToOldClient(ClientInfo);
                            DoSkipUpdateLineItems = true;
                        }

                    }

                    // Records the after state, giving the hook the setup charge callback as well.
                    ClientInfo.AfterClientID = Quote.ClientID;
                    ClientInfo.AfterNewQuoteQuestionAnswersXML = Quote.NewQuoteQuestionValues;
                    ClientInfo.AfterParentClientID = Quote.ParentClientID;
                    ClientInfo.CalculateSetupCharges = CalculateSetupCharges;
                    ClientInfo.AfterCustomerPriceItems = Quote.CustomerPriceItems.Clone();
                    
                    // A failed after hook rolls back to the old client and reports the failure.
                    if (DoSkipUpdateLineItems == false && m_oProgrammingPoints.AfterClientChange(ClientInfo) == false)
                    {
                        RestoreOtherClientChangeFields(fields, Quote);
                        SetBackToOldClient(ClientInfo);
                        ZALDETIA.CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.TheClientChangePostProcessingFailedPleaseTryAgainIfTheProblemPersistsPleaseContactYourSystemAdministrator,
                                        CenterpointQuoteControlsResources.Strings.ClientChangePostProcessing);
                        return;
                    }
                    // Announces the changed client through the static ChangeClient event.
                    ChangeHeaderDealerClient();

                    // Lines are redrawn when installation lines or setup charges shown as lines
                    // are in use.
                    if (oAppObject.AppConfig.InstallationLinesEnabled || AppObject.User.ValidateSecurity("ShowSetupChargesAsLineItems"))
                        RefreshLines();

                    this.setupChargesControl1.UpdateMe(this.quoteHeaderControl1.CustomerDiscount);
                    SetupChargeCount();
                    // The after hook decides whether the required-data header is refreshed.
                    if (ClientInfo.UpdateQuoteHeader)
                    {
                        this.quoteHeaderControl1.UpdateQuoteHeader(this.Quote, this.oAppObject.DataAccess, false);
                    }

                    //We need to regenerate the quote screens when there have been changes made to pricing policy until 
                    //such time as we have code which does this automatically.  As it currently stands, changes in the
                    //program modifier layer will have no effect on the on-screen line items until this code executes
                    //to refresh them.
                    if (m_oProgrammingPoints.RefreshQuote)
                    {
                        // The flag is cleared first, then the header XML is regenerated and the
                        // quote redisplayed.
                        m_oProgrammingPoints.RefreshQuote = false;
                        m_oQuote.QuoteHeader.QuoteHeaderXML = this.QuoteHeaderControl1.GenerateQuoteHeaderXML();
                        DisplayQuote(null);
                        ReSetQuote(false);
                    }
                }
                else
                {
                    // A failed line update restores the client IDs and snapshot fields with no
                    // redisplay.
                    Quote.ClientID = gOldClientID;
                    Quote.ParentClientID = gParentClientID;
                    RestoreOtherClientChangeFields(fields, Quote);
                    return;
                }
            }
            else if (Quote.ParentClientID != gParentClientID)
            {
                // Only the parent client changed, so the quote is marked dirty and the header
                // refreshed.
                QuoteSetDirty(true, Quote);
                this.quoteHeaderControl1.UpdateQuoteHeader(this.Quote, this.oAppObject.DataAccess, false);
            }
        }

        /// <summary>
        /// Raised by the project control; forwards the change and marks the quote dirty with the
        /// flag set to false.
        /// </summary>
        private void OnProjectDataChanged(ZALDETIA.CommonLibrary.Quotation.ProjectData project, Guid quoteID)
        {
            if (this.ProjectDataChanged != null)
                this.ProjectDataChanged(project, quoteID);
            if (QuoteSetDirty != null)
                QuoteSetDirty(false, this.m_oQuote);
        }
        
        /// <summary>
        /// Requests for other quotes are refused with false; otherwise the static handler's result
        /// is returned, or false without one.
        /// </summary>
        private bool SaveCurrentQuoteHandler(clsQuotation quote, bool reopen, bool updateTimeStamp, bool saveToServer, bool checkReorder, bool checkCertifyStatus, bool skipMasterControlValidation, bool askUserAboutServerSave, bool secondaryPass, bool forceServerSave)
        {
            if (quote != m_oQuote)
            {
                return false;
            }
            bool success = false;
            if (SaveCurrentQuote != null)
            {
                success = SaveCurrentQuote(quote, reopen, updateTimeStamp, saveToServer, checkReorder, checkCertifyStatus, skipMasterControlValidation, askUserAboutServerSave, secondaryPass, forceServerSave);
            }
            return success;
        }

        /// <summary>
        /// Restores price adjustment, price book, payment terms and tax code from the snapshot.
        /// </summary>
        private void RestoreOtherClientChangeFields(OtherClientChangeFields Fields, clsQuotation Quote)
        {
            Quote.PriceAdjustmentFactor = Fields.OldPriceAdjFactor;
            Quote.PriceBook = Fields.OldPriceBookID;
            Quote.PriceBookBackendName = Fields.OldPriceBookBackendName;
            Quote.CustomerPaymentTermsID = Fields.OldCustomerPaymentTermsID;
            Quote.CustomerTaxCodeID = Fields.OldCustomerTaxCodeID;
        }

        /// <summary>
        /// Raises the static ChangeClient event with the stored quote.
        /// </summary>
        private void ChangeHeaderDealerClient()
        {
            ChangeClient(this.m_oQuote);
        }

        private void SetBackToOldClient(ClientChangeInfo ClientInfo)
        {
            SetBackToOldClient(ClientInfo, false);
        }

        /// <summary>
        /// Restores client, parent client and answers. Unless told to skip, it updates lines
        /// keeping dealer but not customer custom pricing, and on success clears the header XML,
        /// marks the quote dirty, reprices and redisplays.
        /// </summary>
        private void SetBackToOldClient(ClientChangeInfo ClientInfo, bool SkipUpdateLineItems)
        {
            Guid gOldClientID = ClientInfo.BeforeClientID;
            Guid gOldParentClientID = ClientInfo.BeforeParentClientID;

            this.m_oQuote.ClientID = gOldClientID;
            this.m_oQuote.ParentClientID = gOldParentClientID;
            m_oQuote.NewQuoteQuestionValues = ClientInfo.BeforeNewQuoteQuestionAnswersXML;
            if (!SkipUpdateLineItems)
            {
                DialogResult OverWriteResults = RunUpdatePK(this.m_oQuote, null, true, false);
                if (OverWriteResults == DialogResult.OK)
                {
                    this.m_oQuote.ClientID = gOldClientID;
                    this.m_oQuote.QuoteHeader.QuoteHeaderXML = null;
                    QuoteSetDirty(true, this.m_oQuote);
                    this.OnUpdatePricing(false, false);
                    this.DisplayQuote(null);
                }
                else
                {
                    //Fix 9430 - If we did not update the line items, we need to restore the parent client id
                    //in the header and update it again.
                    this.m_oQuote.ParentClientID = gOldParentClientID;
                }
            }
        }
        /// <summary>
        /// Callback for the display programming points: ExtraData1 is the note box number and
        /// ExtraData2 the text. A failed cast yields false; with order verification present its
        /// result is the one returned.
        /// </summary>
        private object SetNoteCallBack(object Param)
        {
            DisplayQuoteInfo oInfo;
            bool b;
            try
            {
                oInfo = (DisplayQuoteInfo)Param;
                b = this.notesControl1.SetNote((int)oInfo.ExtraData1, (string)oInfo.ExtraData2);
                if (m_oOrderVerificationControl != null)
                    b = m_oOrderVerificationControl.SetNote((int)oInfo.ExtraData1, (string)oInfo.ExtraData2);
            }
            catch
            {
                b = false;
            }
            return b;
        }

        /// <summary>
        /// Updates the listed masters keeping customer custom pricing; on OK it marks the quote
        /// dirty, reprices without setup charges and returns true.
        /// </summary>
        public bool UpdateLineItemMaster(List<Guid> LineItemMasterID, bool KeepCustomPrices)
        {
            DialogResult OverWriteResults;
            if (this.m_oQuote != null)
            {
                OverWriteResults = RunUpdatePK(this.m_oQuote, LineItemMasterID, KeepCustomPrices, true);
                if (OverWriteResults == DialogResult.OK)
                {
                    QuoteSetDirty(true, this.m_oQuote);
                    this.OnUpdatePricing(false, false);
                    return true;
                }
                return false;
            }
            return false;
        }

        /// <summary>
        /// Refuses when any master has MissingPK set, showing a message; otherwise updates all
        /// lines keeping dealer pricing as requested and customer pricing off.
        /// </summary>
        public bool UpdateAllLineItems(bool KeepCustomPrices)
        {
            DialogResult OverWriteResults;
            if (this.m_oQuote != null)
            {
                bool missingPK = false;
                foreach (clsLineItemMaster limTest in this.m_oQuote.LineItemMasters)
                {
                    if (limTest.MissingPK == true)
                    {
                        missingPK = true;
                        break;
                    }
                }
                if (missingPK == true)
                {
                    ZALDETIA.CommonLibrary.ZALDETIABox.Show(ZALDETIA.HelperClasses.Resources.Strings.PermissionDeniedYouDoNotHaveThisPKVersion, CenterpointQuoteControlsResources.Strings.Error);
                }

                else
                {
                    OverWriteResults = RunUpdatePK(this.m_oQuote, null, KeepCustomPrices, false);
                    if (OverWriteResults == DialogResult.OK)
                    {
                        QuoteSetDirty(true, this.m_oQuote);
                        this.OnUpdatePricing(false, false);
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Flips the quote's markup convention. Each line item and setup charge changes the sign of
        /// its four markup values and has its margin recomputed, then the quote is marked dirty and
        /// lines are redrawn.
        /// </summary>
        private void OnQuoteMarkupTypeEdited(MarkupTypes mtNew)
        {
            AcquireDirtyData();
            this.m_oQuote.MarkupType = mtNew;
            this.quoteHeaderControl1.UpdateQuoteHeader(this.m_oQuote, this.oAppObject.DataAccess, false);
            UpdateLIMOnMarkupTypeChange();
            //with the new mark up type, default and pricebook costs need to be switched ALSO.
            foreach (SetupCharge sc in this.m_oQuote.SetupCharges)
            {
                // For example, MarkupPct 15 becomes -15 and -15 becomes 15; setup charges flip
                // even when all values are zero.
                sc.DealerMarkupAmt = (sc.DealerMarkupAmt * -1);
                sc.DealerMarkupPct = (sc.DealerMarkupPct * -1);
                sc.MarkupAmt = (sc.MarkupAmt * -1);
                sc.MarkupPct = (sc.MarkupPct * -1);
                Pricing.UpdateMargin(sc, this.Quote.CustomerPriceItems, oAppObject.User.ValidateSecurity("TwoStepUser"), oAppObject.User.ValidateSecurity("TwoStep"), m_oQuote.MarkupType, m_oQuote.QuoteType, oAppObject.AppConfig.UseCustomerListPrice,
                            true, false,
                            false, null, null, false,
                            UserContexts.QuoteTool, -1, oAppObject.AppConfig.CopyDealerPriceToCustomerPriceForManualLines, m_oQuote.TwoStepCompanyMarkupPriceType, m_oQuote.TwoStepCompanyDiscounts, null);
            }           
            QuoteSetDirty(true, this.m_oQuote);
            RefreshLines();
        }

        /// <summary>
        /// Every line item tree is visited, then tiered promotion margins are updated across the
        /// quote.
        /// </summary>
        private void UpdateLIMOnMarkupTypeChange()
        {
            foreach (clsLineItemMaster oLIM in this.m_oQuote.LineItemMasters)
            {
                foreach (clsLineItem oLI in oLIM.LineItems)
                {
                    this.UpdateLIOnMarkupTypeChange(oLI, oLIM);
                }
            }

            PricingHelper.UpdateMarginWithTieredPromotion(m_oProgrammingPoints, m_oQuote, AppObject, AppObject.UseCustomerListPriceCodes(m_oQuote.ClientID));
        }

        /// <summary>
        /// Recursive over child line items; a line whose four markup values are all zero is left
        /// alone, but its children are still visited.
        /// </summary>
        private void UpdateLIOnMarkupTypeChange(clsLineItem oLI, clsLineItemMaster oLIM)
        {
            if (oLI.DealerMarkupAmt != 0 || oLI.DealerMarkupPct != 0 || oLI.MarkupPct != 0 || oLI.MarkupAmt != 0)
            {
                oLI.DealerMarkupAmt = (oLI.DealerMarkupAmt * -1);
                oLI.DealerMarkupPct = (oLI.DealerMarkupPct * -1);
                oLI.MarkupPct = (oLI.MarkupPct * -1);
                oLI.MarkupAmt = (oLI.MarkupAmt * -1);

                BeforeUpdateMarginParameters before = new BeforeUpdateMarginParameters(BeforeUpdateMarginParametersTypes.UpdateMarginForChildLineItem, this.m_oQuote, oLIM, oLI, AppObject);
                // Margin recomputation is wrapped in the before and after margin programming
                // points for child line items.
                this.m_oProgrammingPoints.BeforeUpdateMargin(before);
                bool UseCustomerListPriceCodes = oAppObject.UseCustomerListPriceCodes(this.m_oQuote.ClientID);
                this.oAppObject.UpdateMarginFromQuote(oLIM, oLI, this.m_oQuote, true, false, UseCustomerListPriceCodes);
                AfterUpdateMarginParameters after = new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.UpdateMarginForChildLineItem, this.m_oQuote, oLIM, oLI, AppObject);
                this.m_oProgrammingPoints.AfterUpdateMargin(after);

            }
            foreach (clsLineItem oLI1 in oLI.LineItems)
            {
                UpdateLIOnMarkupTypeChange(oLI1, oLIM);
            }
        }
        /// <summary>
        /// Returns the line control's selected master.
        /// </summary>
        public clsLineItemMaster GetSelectedLIM()
        {
            return this.masterControlQoute1.FindSelectedLIM();
        }
        public List<Guid> GetSelectedLIMIDs()
        {
            return this.masterControlQoute1.GetSelectedLIMIDs();
        }

        public clsLineItem GetSelectedLI()
        {
            return this.masterControlQoute1.FindSelectedLI();
        }

        /// <summary>
        /// Reloads both notes editors from the quote object.
        /// </summary>
        public void UpdateNotesControlFromQuoteObject()
        {
            notesControl1.UpdateNotesFieldsFromQuoteObject();
            if (m_oOrderVerificationControl != null)
                m_oOrderVerificationControl.UpdateNotesFromQuoteObject();
        }

        public bool QuoteViewEditTextBoxVisible
        {
            get
            {
                return this.masterControlQoute1.QuoteViewEditTextBoxVisible;
            }
        }

        /// <summary>
        /// Saves only for template-status quotes whose template tab was built editable.
        /// </summary>
        public void SaveTemplateInfo()
        {
            if (ctlTemplateInfo1 != null && m_oQuote.Status == QuoteStatus.QuoteTemplate &&
                ctlTemplateInfo1.IsTemplateEditable)
            {
                ctlTemplateInfo1.SaveData();
            }
        }

        #region Tab Dragging Code

        /// <summary>
        /// Returns the tab page under the current cursor, or null when the cursor is off every tab
        /// header.
        /// </summary>
        private TabPage HoverTab()
        {
            for (int i = 0; i <= m_tcMasterTabControl.TabCount - 1; i++)
            {
                if (m_tcMasterTabControl.GetTabRect(i).Contains(m_tcMasterTabControl.PointToClient(Cursor.Position)))
                {
                    return m_tcMasterTabControl.TabPages[i];
                }
            }
            return null;
        }

        /// <summary>
        /// Swaps the two pages' positions by index assignment.
        /// </summary>
        private void SwapTabPages(TabPage tp1, TabPage tp2)
        {
            int src = m_tcMasterTabControl.TabPages.IndexOf(tp1);
            int dst = m_tcMasterTabControl.TabPages.IndexOf(tp2);
            m_tcMasterTabControl.TabPages[src] = tp2;
            m_tcMasterTabControl.TabPages[dst] = tp1;
        }

        /// <summary>
        /// Remembers where a left-button press started, as the reference for the drag threshold.
        /// </summary>
        private void m_tcMasterTabControl_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                this.m_pointDragStartPosition = new System.Drawing.Point(e.X, e.Y);
            }
        }

        /// <summary>
        /// A drag starts once the pointer is over a tab and outside the system drag-size box around
        /// the press point.
        /// </summary>
        private void m_tcMasterTabControl_MouseMove(object sender, MouseEventArgs e)
        {
            if (e.Button != MouseButtons.Left)
                return;

            System.Drawing.Rectangle dragRectangle = new System.Drawing.Rectangle(m_pointDragStartPosition, Size.Empty);
            dragRectangle.Inflate(SystemInformation.DragSize);

            TabPage temp = HoverTab();

            if (temp != null && !dragRectangle.Contains(e.X, e.Y))
            {
                m_tcMasterTabControl.DoDragDrop(temp, DragDropEffects.All);
            }

            this.m_pointDragStartPosition = System.Drawing.Point.Empty;
        }

        /// <summary>
        /// Swaps the dragged tab with the one under the cursor while the drag is over the strip;
        /// off the strip the drop is refused.
        /// </summary>
        private void m_tcMasterTabControl_DragOver(object sender, DragEventArgs e)
        {
            TabPage temp = HoverTab();

            if (temp == null)
            {
                e.Effect = DragDropEffects.None;
                return;
            }

            if (e.Data.GetDataPresent(typeof(TabPage)))
            {
                e.Effect = DragDropEffects.Move;
                TabPage destTab = (TabPage)e.Data.GetData(typeof(TabPage));

                //if the mouse is on the source tab, no need to do anything
                if (temp == destTab)
                    return;

                //get the mouse-over tab bounds and contract it slightly
                System.Drawing.Rectangle r = m_tcMasterTabControl.GetTabRect(m_tcMasterTabControl.TabPages.IndexOf(temp));
                // Shrinks the hovered tab's bounds by 3 pixels per side; a 100 by 20 tab at (0,0)
                // becomes (3,3,94,14), so swaps need the pointer well inside.
                r.Inflate(-3, -3);

                //only swap if the Mouse is still over the HOT tab
                if (r.Contains(m_tcMasterTabControl.PointToClient(new System.Drawing.Point(e.X, e.Y))))
                {
                    SwapTabPages(destTab, temp);
                    // The dragged tab stays selected after the swap.
                    m_tcMasterTabControl.SelectedTab = destTab;
                }
            }
        }
        #endregion

#region Vendor Integration Events

/// <summary>
/// Vendor edit requests are forwarded only when the vendor quotes control exists.
/// </summary>
private void OnVendorLineEditRequest(QuoteInputData InputData)
{
    if (this.ctlQuoteDealerVendorDisplay != null)
        this.ctlQuoteDealerVendorDisplay.EditQuote(InputData);
}


/// <summary>
/// The new line request goes to the vendor quotes control when it exists.
/// </summary>
private void OnVendorNewLineRequest(int VendorID)
{
    if (this.ctlQuoteDealerVendorDisplay != null)
        this.ctlQuoteDealerVendorDisplay.AddLine(VendorID);
}

/// <summary>
/// Returns false when the vendor quotes control does not exist.
/// </summary>
private bool OnVendorCopyLineRequest(Guid vendorQuoteID, QuoteCopyOptions Options, int vendorID)
{
    bool res = false;
    if (this.ctlQuoteDealerVendorDisplay != null)
        res = this.ctlQuoteDealerVendorDisplay.CopyLineAcrossQuotes(vendorQuoteID, Options, vendorID);
    return res;
}

/// <summary>
/// Performs an edit request for the given line item master.
/// </summary>
/// <param name="oLIM"></param>
/// <param name="startTimeOpenConfigurator">time at which configurator get opened.</param>
/// <returns></returns>
public bool PerformEditRequest(clsLineItemMaster oLIM, QuoteInputData InputData, ref string sErrorMessage, DateTime startTimeOpenConfigurator)
{
    return masterControlQoute1.PerformEditRequest(oLIM, InputData, ref sErrorMessage, startTimeOpenConfigurator);
}

#endregion

        #region Multi-Monitor Support

        /// <summary>
        /// Selects every page tagged with the tab, so the last match wins. The flag marks the
        /// change as automatic, so the tab-change handler skips duplicate number validation.
        /// </summary>
        private void SetSelectedTab(QuoteTabs eTabName)
        {
            foreach (TabPage page in this.m_tcMasterTabControl.TabPages)
            {
                if (page.Tag != null && (QuoteTabs)page.Tag == eTabName)
                {
                    m_bTabIndexAutoChanged = true;
                    this.m_tcMasterTabControl.SelectedIndex = m_tcMasterTabControl.TabPages.IndexOf(page);
                    if (eTabName == QuoteTabs.LineItems)
                    {
                        masterControlQoute1.SetFocusToLineItemControl();
                    }
                    m_bTabIndexAutoChanged = false;
                }
            }
        }

        #endregion

        /// <summary>
        /// Runs when the user or code switches tabs, except during DisplayQuote. It synchronizes
        /// data that depends on the old and new tab, then asks a programming point whether lines
        /// need refreshing.
        /// </summary>
        private void m_tcMasterTabControl_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (m_bDisplayingQuote == false)
            {
                /* not the best place for this, but we need to re-do this if they switch tabs */
                if (this.oAppObject.AppConfig.AllowLineRenumbering)
                {
                    // Duplicate line numbers are checked only on user-driven switches.
                    if (m_bTabIndexAutoChanged == false)
                        DuplicateMasterNumberValidation(true);
                }

                // Leaving for line items without a client returns to the previous tab; that
                // reenters this handler, and the rest of this call then sees the previous tab.
                if (this.oAppObject.AppConfig.RequireClientToViewLines == true && m_oQuote.StartedAsPO == false)
                {
                    if (m_oQuote.ClientID == Guid.Empty && (QuoteTabs)m_tcMasterTabControl.SelectedTab.Tag == QuoteTabs.LineItems)
                    {
                        ZALDETIA.CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.YouMustSelectA + oAppObject.AppConfig.SystemNameClientSingular + CenterpointQuoteControlsResources.Strings.BeforeViewingTheLineItemsTab +
                                        CenterpointQuoteControlsResources.Strings.PleaseSelectA + oAppObject.AppConfig.SystemNameClientSingular + CenterpointQuoteControlsResources.Strings.BeforeContinuing, oAppObject.AppConfig.SystemNameClientSingular + CenterpointQuoteControlsResources.Strings.Validation,
                                        MessageBoxButtons.OK);
                        SetSelectedTab(m_ePreviousTab);
                    }
                }

                //Since the Custom Order Verification has NOTES tabs, we need to up NOTES
                if (m_oOrderVerificationControl != null)
                {
                    // Copies notes from whichever editor was last modified into the quote, and
                    // reloads the other when its tab is opened.
                    switch (m_eLastModifiedQuoteNotesLocation)
                    {
                        case QuoteNoteControlLocation.QuoteStatus:
                            if ((QuoteTabs)m_tcMasterTabControl.SelectedTab.Tag == QuoteTabs.CustomOrderVerification)
                            {
                                this.notesControl1.AcquireDirtyData(this.m_oQuote);
                                m_oOrderVerificationControl.UpdateNotesFromQuoteObject();
                            }
                            break;
                        case QuoteNoteControlLocation.Notes:
                            if ((QuoteTabs)m_tcMasterTabControl.SelectedTab.Tag == QuoteTabs.Notes)
                            {
                                this.m_oOrderVerificationControl.AcquireDirtyData(this.m_oQuote, false);
                                this.notesControl1.UpdateNotesFieldsFromQuoteObject();
                            }
                            break;
                    }
                    if ((QuoteTabs)m_tcMasterTabControl.SelectedTab.Tag == QuoteTabs.CustomOrderVerification)
                    {
                        m_oOrderVerificationControl.UpdateDisplay();
                    }
                }

                setupChargesControl1.LoadSetupCharges();

                // History is loaded only when marked for loading, then cleared until the next
                // display.
                if ((QuoteTabs)m_tcMasterTabControl.SelectedTab.Tag == QuoteTabs.History &&
                    this.m_bDisplayQuoteDirtyForHistory)
                {
                    Cursor cur = Cursor.Current;
                    Cursor.Current = Cursors.WaitCursor;
                    quoteHistory1.DisplayQuote(m_oQuote);
                    this.m_bDisplayQuoteDirtyForHistory = false;
                    Cursor.Current = cur;
                }

                // Opening the project tab removes its asterisk, copies and shows project data;
                // leaving it also clears the asterisk.
                if ((QuoteTabs)m_tcMasterTabControl.SelectedTab.Tag == QuoteTabs.ProjectData)
                {
                    if (m_tcMasterTabControl.SelectedTab.Text.StartsWith("*"))
                    {
                        m_tcMasterTabControl.SelectedTab.Text = m_tcMasterTabControl.SelectedTab.Text.Substring(1);
                    }
                    m_oProjectsDataControl.AcquireDirtyData(m_oQuote);
                    if (m_oProgrammingPoints.RunningPreload == false)
                        m_oProjectsDataControl.DisplayProject(m_oQuote.ProjectInfo);
                }
                else
                {
                    if (m_ePreviousTab == QuoteTabs.ProjectData)
                    {
                        foreach (TabPage tab in m_tcMasterTabControl.TabPages)
                        {
                            if ((QuoteTabs)tab.Tag == QuoteTabs.ProjectData)
                            {
                                if (tab.Text.StartsWith("*"))
                                {
                                    tab.Text = tab.Text.Substring(1);
                                    break;
                                }
                                break;
                            }
                        }
                    }
                }

                // The required-data control is given the quote again, without XML generation, each
                // time its tab is opened.
                if ((QuoteTabs)m_tcMasterTabControl.SelectedTab.Tag == QuoteTabs.RequiredData)
                    this.QuoteHeaderControl1.SetQuote(this.Quote, false);

                if (oAppObject.AppConfig.ShowPricingAtQuoteLevel && (QuoteTabs)m_tcMasterTabControl.SelectedTab.Tag == QuoteTabs.Billing)
                {
                    this.masterControlQuoteBillingInfo1.CalculateFields(MasterControlQuoteBillingInfo.BillingTabCalculationTypeEnum.General);
                }

                if ((QuoteTabs)m_tcMasterTabControl.SelectedTab.Tag == QuoteTabs.LineItemAdditionalInformation)
                    m_oLineItemAdditionalData.UpdateData();

                // The workflow control is reinitialized on each visit, with the engineer order
                // handlers attached once.
                if ((QuoteTabs)m_tcMasterTabControl.SelectedTab.Tag == QuoteTabs.QuoteWorkflow && oAppObject.AppConfig.EnableWFQ)
                {
                    if (m_oQuote.WorkflowQueueQuoteStatus > 0 && this.workflowQueueControl1 != null)
                    {
                        workflowQueueControl1.EngineerOrderDelegate -= EngineerOrderDelegate;
                        workflowQueueControl1.EngineerOrderDelegate += EngineerOrderDelegate;
                        this.workflowQueueControl1.Initialize(m_oQuote, masterControlQoute1.ReadOnly, oAppObject,
                                                              m_oProgrammingPoints);
                    }
                }
                if ((QuoteTabs)m_tcMasterTabControl.SelectedTab.Tag == QuoteTabs.CustomItems && (this.customItemsControl != null))
                {
                    customItemsControl.RefreshQueue();
                }
                // The header XML is regenerated from the required-data control before the sold-to
                // data is copied in.
                if ((QuoteTabs)m_tcMasterTabControl.SelectedTab.Tag == QuoteTabs.SoldTo)
                {
                    this.Quote.QuoteHeader.QuoteHeaderXML = this.QuoteHeaderControl1.GenerateQuoteHeaderXML();
                    quoteHeaderControl21.AcquireDirtyData();
                    // Fire event to give dealer the chance to Grey out Contact fields
                    ContactShippingEnterParameters contactShipping = new ContactShippingEnterParameters(this.AppObject, this.Quote,
                        this.quoteHeaderControl21.ContactsControl.ShippingControl);
                    m_oProgrammingPoints.ContactShippingEnter(contactShipping);
                }
                if ((QuoteTabs)m_tcMasterTabControl.SelectedTab.Tag == QuoteTabs.PurchaseOrders)
                {
                    this.ctrlQuotePurchasing.Initialize(m_oQuote, this.AppObject);
                }

                // The programming point or a custom items edit can request a line refresh,
                // repricing and data capture.
                MasterControlTabIndexChangedParam masterTabIndexChangedParam = new MasterControlTabIndexChangedParam(AppObject, m_oQuote, m_ePreviousTab, (QuoteTabs)m_tcMasterTabControl.SelectedTab.Tag);
                if (m_oProgrammingPoints.MasterControlTabIndexChanged(masterTabIndexChangedParam).RefreshLines ||
                    ((QuoteTabs)m_tcMasterTabControl.SelectedTab.Tag == QuoteTabs.LineItems && bLineItemEditFromQuoteCustomItems))
                {
                    RefreshLines();
                    OnUpdatePricing(true);
                    AcquireDirtyData();
                    bLineItemEditFromQuoteCustomItems = false;
                }

                // Stored so the next switch knows which tab was left.
                m_ePreviousTab = (QuoteTabs)m_tcMasterTabControl.SelectedTab.Tag;
            }        
        }

        /// <summary>
        /// Relays the purchasing control's request to the instance DisplayPurchaseOrder event.
        /// </summary>
        private void OnDisplayPurchaseOrder(POLimitedInfo purchaseOrderInfo, bool forPaperwork)
        {
            if (this.DisplayPurchaseOrder != null)
                this.DisplayPurchaseOrder(purchaseOrderInfo, forPaperwork);
        }

        /// <summary>
        /// Relays the purchasing control's request to the instance LoadPurchaseOrdersForQuote
        /// event.
        /// </summary>
        private void OnLoadPurchaseOrdersForQuote(string quoteNumber, POLimitedInfoList purchaseOrders)
        {
            if (this.LoadPurchaseOrdersForQuote != null)
                this.LoadPurchaseOrdersForQuote(quoteNumber, purchaseOrders);
        }

        /// <summary>
        /// Applies the client's default retention percentage to the given master.
        /// </summary>
        private void AddRetentionToNewLine(Guid gLineItemMasterID)
        {
            float defaultretention = oAppObject.DataAccess.GetDefaultRetentionPct(this.m_oQuote.ClientID);
            LineItemRetention.AddRetentionToNewLine(this.m_oQuote.GetLineItemMaster(gLineItemMasterID), defaultretention);
        }

        /// <summary>
        /// Ship date limits live in the required-data control; the call is skipped if it is null.
        /// </summary>
        public void SetShipDateRestrictions()
        {
            if(quoteHeaderControl1 != null)
                quoteHeaderControl1.SetShipDateRestrictions();
        }

        public void ContactChanged()
        {
            this.QuoteHeaderControl1.ContactChanged();
        }
        
        public void SetRequiredDataValue(RequiredDataFieldName FieldName, string Value)
        {
            this.QuoteHeaderControl1.SetRequiredDataValue(FieldName, Value);
        }

        public void SaveSelectedPOViewCells()
        {
            this.masterControlQoute1.SaveSelectedPOViewCells();
        }

        /// <summary>
        /// Marks the project tab title with one asterisk and shows the given project; no tab means
        /// nothing happens.
        /// </summary>
        public void UpdateProjectTab(CommonLibrary.Quotation.ProjectData project)
        {
            foreach (TabPage tab in this.m_tcMasterTabControl.TabPages)
            {
                if ((QuoteTabs)tab.Tag == QuoteTabs.ProjectData)
                {
                    if (tab.Text.IndexOf('*') < 0)
                        tab.Text = "*" + tab.Text;
                    this.m_oProjectsDataControl.DisplayProject(project);
                    break;
                }
            }
        }

        /// <summary>
        /// Reports the project control's read-only state.
        /// </summary>
        public bool CheckProjectReadOnly()
        {
            return m_oProjectsDataControl.ReadOnly;
        }
        /// <summary>
        /// Copies editor values into the quote first so the default tax logic sees current data;
        /// returns whether taxes changed.
        /// </summary>
        private bool SetDefaultTaxes(Guid gLineItemMasterID)
        {
            bool changed = false;
            if (this.m_oQuote != null)
            {
                this.AcquireDirtyData();
                changed = PricingShared.SetDefaultTaxes(AppObject, m_oQuote, gLineItemMasterID);
            }
            return changed;
        }

        public void CallInitializeLineItemControlOnMCQ()
        {
            masterControlQoute1.CallInitializeLineItemControl();
        }

        #region PreloadGlobalPrice Methods

        /// <summary>
        /// Creates a header without its tab strip panel; Initialize hands it to the header control
        /// when UsePreloadedQuoteHeader is set.
        /// </summary>
        public void PreloadBaseQuoteHeader()
        {
            this.PreloadedBaseQuoteHeader = new BaseQuoteHeader();
            this.PreloadedBaseQuoteHeader.RemoveTabStripPanel();
        }

        #endregion

        /// <summary>
        /// Refreshes order verification after a save, only while that tab is selected.
        /// </summary>
        public void AfterQuoteSave()
        {
            if (m_oOrderVerificationControl != null && this.m_tcMasterTabControl.SelectedTab != null &&
                (QuoteTabs)this.m_tcMasterTabControl.SelectedTab.Tag == QuoteTabs.CustomOrderVerification)
                m_oOrderVerificationControl.UpdateDisplay();
        }

        #region Special Orders Classes

        public List<clsLineItemMaster> GetSelectedLines()
        {
            return masterControlQoute1.GetSelectedLines();
        }

        #endregion

        /// <summary>
        /// Stored until the line items tab is next opened, where the tab-change handler refreshes
        /// and clears it.
        /// </summary>
        private void OnCustomItemsLineItemChanged(bool changed)
        {
            bLineItemEditFromQuoteCustomItems = changed;
        }
    }
}
