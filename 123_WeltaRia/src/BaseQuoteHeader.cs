/*
 * Provides a tabbed quote-header user control that splits one quote header across child controls
 * for main data, shipping, billing, ship dates, job site and a test page. It pushes the quote,
 * client ID, application object and programming points down to those children, relays their events
 * upward as its own events, and combines their validation errors into one list. UpdateQuoteHeader
 * splits the stored header XML into per-section nodes for the children to load. QuoteHeaderXML
 * asks each child to write its section back under one root element. The appObject setter has to
 * run before Initialize, because the tab layout reads the application configuration and the user's
 * security rights.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;
using ZALDETIA.IASIQuoteHeader;
using ZALDETIA.IDataAccess;
using WeltaRia.ProgrammingPoints;
using IASIQuoteHeader = ZALDETIA.IASIQuoteHeader;
using QuoteDataControl = ZALDETIA.QuoteDataControl;

namespace WeltaRia {
    /// <summary>
    /// Implements both quote-header interfaces by delegating nearly every member to one of the
    /// child controls; the class itself keeps only the quote, dirty flag, status, client ID and the
    /// combined error list.
    /// </summary>
    public class BaseQuoteHeader : UserControl, IASIQuoteHeader.IASIQuoteHeader, IASIQuoteHeaderExtra {
        private clsApplicationObject AppObject;
        private clsQuotation oQuote;
        /// <summary>
        /// Set whenever any child reports a change and cleared by UpdateQuoteHeader; QuoteHeaderXML
        /// reads it to decide whether to stamp the quote's header-changed time.
        /// </summary>
        private bool bDirty;
        /// <summary>
        /// Status passed to UpdateQuoteHeader, which forwards it to the main and shipping children
        /// when they load their XML sections.
        /// </summary>
        private QuoteStatus qstatus;
        private Guid gClientID;
        /// <summary>
        /// Combined errors from the last ValidateSubmit, ValidateSave, ValidateCertify or
        /// ValidateCashDeposit call; each of those clears it before collecting.
        /// </summary>
        private QuoteHeaderErrorList alErrors;
        /// <summary>
        /// Stored by Initialize; RunEditQuoteHeaderProgrammingPoint treats null as "no hook", so
        /// controls stay editable until Initialize has run.
        /// </summary>
        private AProgrammingPoints m_oProgrammingPoints;
        /// <summary>
        /// Setup-charge delegates are held here so the getters can return them; the setters also
        /// copy them into the shipping and main children.
        /// </summary>
        private OnCalculateSetupCharges m_dCalculateSetupCharges;
        private OnRefreshSetupCharges m_dRefreshSetupCharges;
        private Container components;
        /// <summary>
        /// Opaque list kept only for the ExtraFields property; nothing else in this class reads it.
        /// </summary>
        private ArrayList alExtraFields;
        private baseMainControl baseMainControl1;
        private baseShippingControl baseShippingControl1;
        private baseBillingControl baseBillingControl1;
        private baseJobSiteControl baseJobSiteControl1;
        private baseShipDateControl baseShipDateControl1;
        private TabControl tabControl1;
        private TabPage tabPageRequiredData;
        private TabPage tabPageShipping;
        private TabPage tabPageBilling;
        private TabPage tabPageShipDates;
        private TabPage tabPageJobSite;
        private TabPage tabPageTest;
        private baseTestControl baseTestControl1;


        /// <summary>
        /// Builds the designer layout first, because every subscription below dereferences child
        /// controls that InitializeComponent creates.
        /// </summary>
        public BaseQuoteHeader() {
            InitializeComponent();
            alErrors = new QuoteHeaderErrorList();
            // Several children raise dirty and pricing events, and all of them lead to the same
            // SetQuoteDirty and UpdateQuotePricing handlers, so a change on any tab marks the
            // whole header dirty.
            baseMainControl1.QuoteSetDirty += new baseMainControl.OnQuoteSetDirtyHandler(SetQuoteDirty);
            baseShippingControl1.QuoteSetDirty += new baseShippingControl.OnQuoteSetDirtyHandler(SetQuoteDirty);
            baseMainControl1.QuoteUpdatePricing += new baseMainControl.OnUpdatePricingHandler(UpdateQuotePricing);
            baseShippingControl1.QuoteUpdatePricing += new baseShippingControl.OnUpdatePricingHandler(UpdateQuotePricing);
            baseBillingControl1.QuoteSetDirty += new baseBillingControl.OnQuoteSetDirtyHandler(SetQuoteDirty);
            baseShippingControl1.QuoteShippingChanged += new baseShippingControl.OnQuoteShippingAddressChangedHandler(QuoteShippingChanged);
            baseMainControl1.RefreshLineItems += new baseMainControl.OnRefreshLinesHandler(OnRefreshLineItems);
            baseJobSiteControl1.QuoteSetDirty += new baseJobSiteControl.OnQuoteSetDirtyHandler(SetQuoteDirty);
            baseMainControl1.OnShipDateSet += new baseMainControl.OnShipDateSetHandler(SetShipDate);
            baseMainControl1.OnDefaultShipDateSet += new baseMainControl.OnShipDateSetHandler(SetDefaultShipDate);
            baseShipDateControl1.QuoteSetDirty += new baseShipDateControl.OnQuoteSetDirtyHandler(SetQuoteDirty);
            baseMainControl1.SetQuoteNote += new baseMainControl.OnSetQuoteNoteHandler(baseMainControl1_SetQuoteNote);
            baseShippingControl1.RefreshLineItems += new OnRefreshLinesHander(OnRefreshLineItems);
            // Billing can ask to copy from shipping, and shipping can push to billing; both paths
            // end in the same handler.
            baseBillingControl1.CopyFromShipping += OnCopyFromShippingToBilling;
            baseShippingControl1.CopyToBilling += new baseShippingControl.OnCopyToBilling(OnCopyFromShippingToBilling);
            baseShippingControl1.OnUpdateQuoteHeader += new baseShippingControl.UpdateQuoteHeaderHandler(
                UpdateQuoteHeaderEventTriggered);
            baseShippingControl1.UpdateShipDateRestrictions += UpdateShipDateRestrictionsEventTriggered;
            baseMainControl1.BusinessSegmentChanged += new OnChangeBusinessSegmentHandler(OnBusinessSegmentChanged);
            baseMainControl1.RefreshInstall += new baseMainControl.OnRefreshInstallationHandler(OnRefreshInstallation);
            baseMainControl1.ChangeClient += new baseMainControl.OnChangeClientHandler(ChangeBaseClient);
            // Gives the main control a back reference to this header.
            baseMainControl1.ParentQuoteHeader = this;
            baseShippingControl1.ShippingName1Up += new baseShippingControl.ShippingName2Up(ShippingName3Ups);
            baseMainControl1.ProjectSearch += new QuoteDataControl.OnProjectSearchHandler(DoProjectSearch);
            baseMainControl1.ProjectChanged += new ProjectData.OnChangeProjectHandler(ChangeProject);
            baseMainControl1.SaveCurrentQuote += new OnSaveCurrentQuote(SaveCurrentQuoteHandler);
            baseMainControl1.OnQuoteHeaderFieldChanged += new QuoteHeaderFieldChanged(QuoteHeaderFieldChanged);
            // The lambda reads the EnableJobInfo property when it is called, not when it is
            // created, so a host can assign EnableJobInfo after construction; it must be set
            // before the main control calls it.
            baseMainControl1.EnableJobInfo = (bool enable) => this.EnableJobInfo(enable);
        }

        /// <summary>
        /// Callback the host supplies to turn job information on or off; the main child reaches it
        /// through the lambda set in the constructor.
        /// </summary>
        public Action<bool> EnableJobInfo { get; set; }

        /// <summary>
        /// Reads the current shipping address from the shipping child and loads it into the billing
        /// child, which overwrites the billing fields shown.
        /// </summary>
        private void OnCopyFromShippingToBilling() {
            TempAddressObject address = baseShippingControl1.getShippingInformation();
            baseBillingControl1.populateBillingControl(address);
        }

        /// <summary>
        /// Reloads the header from the quote's own saved XML, client and status, which discards
        /// unsaved edits on every tab; ForCopy is false because the quote is being reloaded, not
        /// copied.
        /// </summary>
        private void UpdateQuoteHeaderEventTriggered() {
            var quoteParams = new IASIQuoteHeaderParams {
                ClientID = oQuote.ClientID,
                ForCopy = false,
                QuoteHeaderXML = oQuote.QuoteHeader.QuoteHeaderXML,
                QuoteStatus = oQuote.Status
            };
            UpdateQuoteHeader(quoteParams);
        }

        private void UpdateShipDateRestrictionsEventTriggered() {
            baseMainControl1.SetShipDateRestrictions();
        }

        public event OnChangeClientHandler ChangeClient;

        /// <summary>
        /// Returns false and leaves the ref values as they were when the host has no ProjectSearch
        /// handler; otherwise the host's handler fills in the ID, name and opportunity values.
        /// </summary>
        private bool DoProjectSearch(ref int projectID, ref string projectName, ref string opportunityID) {
            var bResult = false;
            if (ProjectSearch != null) {
                bResult = ProjectSearch(ref projectID, ref projectName, ref opportunityID);
            }
            return bResult;
        }

        public event QuoteDataControl.OnProjectSearchHandler ProjectSearch;

        private void ChangeProject(ProjectData projectData) {
            if (ProjectChanged != null) {
                ProjectChanged(projectData);
            }
        }

        public event ProjectData.OnChangeProjectHandler ProjectChanged;

        public event OnQuoteSetDirtyHandler QuoteSetDirty;

        public event EventHandler SaveQuote;

        public event OnSaveCurrentQuote SaveCurrentQuote;

        /// <summary>
        /// Passes every save option through unchanged and returns false when nobody listens, so the
        /// main child reads "no handler" as a failed save.
        /// </summary>
        private bool SaveCurrentQuoteHandler(clsQuotation quote, bool reopen, bool updateTimeStamp, bool saveToServer, bool checkReorder, bool checkCertifyStatus,
                                             bool skipMasterControlValidation, bool askUserAboutServerSave, bool secondaryPass, bool forceServerSave) {
            bool returnVal = false;
            if (SaveCurrentQuote != null) {
                returnVal = SaveCurrentQuote(quote, reopen, updateTimeStamp, saveToServer, checkReorder, checkCertifyStatus, skipMasterControlValidation,
                                             askUserAboutServerSave, secondaryPass, forceServerSave);
            }
            return returnVal;
        }

        public event OnUpdatePricingHandler QuoteUpdatePricing;
        public event OnRefreshLinesHandler RefreshLineItems;
        public event OnChangeBusinessSegmentHandler BusinessSegmentChanged;
        public event OnRefreshInstallationHandler RefreshInstallation;

        /// <summary>
        /// The SetQuoteNote event is raised without a null check, so the host must subscribe before
        /// the main control sends notes.
        /// </summary>
        private void baseMainControl1_SetQuoteNote(int NoteBox, string Note) {
            SetQuoteNote(NoteBox, Note);
        }

        public event OnSetQuoteNoteHandler SetQuoteNote;

        private void QuoteHeaderFieldChanged(QuoteHeaderFieldTypes fieldType, string serializedData) {
            if (OnQuoteHeaderFieldChanged != null) {
                OnQuoteHeaderFieldChanged(fieldType, serializedData);
            }
        }

        public event ShippingName4Up ShippingName3Up;

        /// <summary>
        /// Detaches the child handlers by passing new delegates for the same methods, which removes
        /// the earlier subscriptions because delegates compare equal by target and method. Each
        /// child's Quote is then cleared before it is disposed.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if (disposing) {
                this.oQuote = null;
                if (AppObject != null) {
                    // Only removes the QuoteClosed handler once; the appObject setter adds a new
                    // subscription every time it is set.
                    AppObject.QuoteClosed -= new clsApplicationObject.OnQuoteClosed(appObject_QuoteClosed);
                }
                baseMainControl1.QuoteSetDirty -= new baseMainControl.OnQuoteSetDirtyHandler(SetQuoteDirty);
                baseShippingControl1.QuoteSetDirty -= new baseShippingControl.OnQuoteSetDirtyHandler(SetQuoteDirty);
                baseMainControl1.QuoteUpdatePricing -= new baseMainControl.OnUpdatePricingHandler(UpdateQuotePricing);
                baseShippingControl1.QuoteUpdatePricing -= new baseShippingControl.OnUpdatePricingHandler(UpdateQuotePricing);
                baseBillingControl1.QuoteSetDirty -= new baseBillingControl.OnQuoteSetDirtyHandler(SetQuoteDirty);
                baseShippingControl1.QuoteShippingChanged -= new baseShippingControl.OnQuoteShippingAddressChangedHandler(QuoteShippingChanged);
                baseMainControl1.RefreshLineItems -= new baseMainControl.OnRefreshLinesHandler(OnRefreshLineItems);
                baseJobSiteControl1.QuoteSetDirty -= new baseJobSiteControl.OnQuoteSetDirtyHandler(SetQuoteDirty);
                baseMainControl1.OnShipDateSet -= new baseMainControl.OnShipDateSetHandler(SetShipDate);
                baseShipDateControl1.QuoteSetDirty -= new baseShipDateControl.OnQuoteSetDirtyHandler(SetQuoteDirty);
                baseMainControl1.SetQuoteNote -= new baseMainControl.OnSetQuoteNoteHandler(baseMainControl1_SetQuoteNote);
                baseMainControl1.RefreshInstall -= new baseMainControl.OnRefreshInstallationHandler(OnRefreshInstallation);
                baseMainControl1.ChangeClient -= new baseMainControl.OnChangeClientHandler(ChangeBaseClient);
                baseMainControl1.ProjectSearch -= new QuoteDataControl.OnProjectSearchHandler(DoProjectSearch);
                baseMainControl1.ProjectChanged -= new ProjectData.OnChangeProjectHandler(ChangeProject);
                baseMainControl1.SaveCurrentQuote -= SaveCurrentQuoteHandler;
                baseMainControl1.BusinessSegmentChanged -= new OnChangeBusinessSegmentHandler(OnBusinessSegmentChanged);
                baseMainControl1.OnQuoteHeaderFieldChanged -= QuoteHeaderFieldChanged;
                // Clears the callback so the disposed main control no longer points back to this
                // header through the lambda.
                baseMainControl1.EnableJobInfo = null;

                if (baseMainControl1 != null) {
                    baseMainControl1.Quote = null;
                    baseMainControl1.Dispose();
                }
                if (baseShippingControl1 != null) {
                    baseShippingControl1.Quote = null;
                    baseShippingControl1.Dispose();
                }
                if (baseShipDateControl1 != null) {
                    baseShipDateControl1.Quote = null;
                    baseShipDateControl1.Dispose();
                }
                if (baseBillingControl1 != null) {
                    baseBillingControl1.Quote = null;
                    baseBillingControl1.Dispose();
                }
                if (baseJobSiteControl1 != null) {
                    baseJobSiteControl1.Quote = null;
                    baseJobSiteControl1.Dispose();
                }
                if (baseTestControl1 != null) {
                    baseTestControl1.Quote = null;
                    baseTestControl1.Dispose();
                }
                if (components != null) {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Adds the current quote to the shipping child's name notification before passing it on to
        /// the host; nothing happens if no handler is attached.
        /// </summary>
        private void ShippingName3Ups(string shname) {
            if (ShippingName3Up != null) {
                ShippingName3Up(shname, oQuote);
            }
        }

        /// <summary>
        /// Requires appObject to be set first, since DisplayControls reads AppObject.AppConfig and
        /// AppObject.User. The main control is initialized with the points before the others
        /// receive them, and the after-initialize hook runs last so it sees the final tab layout
        /// through QuoteHeaderControl.
        /// </summary>
        public void Initialize(AProgrammingPoints ProgrammingPoints) {
            baseMainControl1.Initialize(ProgrammingPoints);
            m_oProgrammingPoints = ProgrammingPoints;
            baseShippingControl1.ProgrammingPoints = m_oProgrammingPoints;
            baseShipDateControl1.ProgrammingPoints = m_oProgrammingPoints;
            DisplayControls();
            AfterInitializeBaseShippingControlParameters parameters = new AfterInitializeBaseShippingControlParameters();
            parameters.QuoteHeaderControl = this;
            m_oProgrammingPoints.AfterInitializeBaseShippingControl(parameters);
        }

        /// <summary>
        /// CompletionDate and ShipDate pass straight through to the main child; the designer sets
        /// both to fixed start values until a quote is loaded.
        /// </summary>
        public DateTime CompletionDate {
            get {
                return baseMainControl1.CompletionDate;
            }
            set {
                baseMainControl1.CompletionDate = value;
            }
        }

        public void UpdateQuotePrice() {
            return;
        }

        public void UpdateQuoteForPK() {
            return;
        }

        public clsNameValueList ConfiguratorValues {
            get {
                clsNameValueList ConfiguratorValueList = new clsNameValueList();
                return ConfiguratorValueList;
            }
        }

        public DateTime ShipDate {
            get {
                return baseMainControl1.ShipDate;
            }
            set {
                baseMainControl1.ShipDate = value;
            }
        }

        /// <summary>
        /// The getter returns only the stored delegate; the setter also gives it to the shipping
        /// and main children, so reassigning this property is the only way to update all three
        /// together.
        /// </summary>
        public OnCalculateSetupCharges CalculateSetupCharges {
            get {
                return m_dCalculateSetupCharges;
            }
            set {
                m_dCalculateSetupCharges = value;
                baseShippingControl1.CalculateSetupCharges = m_dCalculateSetupCharges;
                baseMainControl1.CalculateSetupCharges = m_dCalculateSetupCharges;
            }
        }

        public OnRefreshSetupCharges RefreshSetupCharges {
            get {
                return m_dRefreshSetupCharges;
            }
            set {
                m_dRefreshSetupCharges = value;
                baseShippingControl1.RefreshSetupCharges = m_dRefreshSetupCharges;
                baseMainControl1.RefreshSetupCharges = m_dRefreshSetupCharges;
            }
        }

        /// <summary>
        /// Read-only view of the shipping child's data; there is no setter here.
        /// </summary>
        public ShippingInfo ShippingInfo {
            get {
                return baseShippingControl1.ShippingInfo;
            }
        }

        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BaseQuoteHeader));
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPageRequiredData = new System.Windows.Forms.TabPage();
            this.baseMainControl1 = new baseMainControl();
            this.tabPageShipping = new System.Windows.Forms.TabPage();
            this.baseShippingControl1 = new baseShippingControl();
            this.tabPageBilling = new System.Windows.Forms.TabPage();
            this.baseBillingControl1 = new baseBillingControl();
            this.tabPageShipDates = new System.Windows.Forms.TabPage();
            this.baseShipDateControl1 = new baseShipDateControl();
            this.tabPageJobSite = new System.Windows.Forms.TabPage();
            this.baseJobSiteControl1 = new baseJobSiteControl();
            this.tabPageTest = new System.Windows.Forms.TabPage();
            this.baseTestControl1 = new baseTestControl();
            this.tabControl1.SuspendLayout();
            this.tabPageRequiredData.SuspendLayout();
            this.tabPageShipping.SuspendLayout();
            this.tabPageBilling.SuspendLayout();
            this.tabPageShipDates.SuspendLayout();
            this.tabPageJobSite.SuspendLayout();
            this.tabPageTest.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tabPageRequiredData);
            this.tabControl1.Controls.Add(this.tabPageShipping);
            this.tabControl1.Controls.Add(this.tabPageBilling);
            this.tabControl1.Controls.Add(this.tabPageShipDates);
            this.tabControl1.Controls.Add(this.tabPageJobSite);
            this.tabControl1.Controls.Add(this.tabPageTest);
            resources.ApplyResources(this.tabControl1, "tabControl1");
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.SelectedIndexChanged += new System.EventHandler(this.tabControl1_SelectedIndexChanged);
            // 
            // tabPageRequiredData
            // 
            this.tabPageRequiredData.Controls.Add(this.baseMainControl1);
            resources.ApplyResources(this.tabPageRequiredData, "tabPageRequiredData");
            this.tabPageRequiredData.Name = "tabPageRequiredData";
            this.tabPageRequiredData.UseVisualStyleBackColor = true;
            // 
            // baseMainControl1
            // 
            this.baseMainControl1.AlternateProgrammingPoints = null;
            resources.ApplyResources(this.baseMainControl1, "baseMainControl1");
            this.baseMainControl1.ClientShipID = new System.Guid("00000000-0000-0000-0000-000000000000");
            this.baseMainControl1.CommentText = "";
            this.baseMainControl1.CompletionDate = new System.DateTime(2002, 7, 11, 0, 0, 0, 0);
            this.baseMainControl1.Name = "baseMainControl1";
            this.baseMainControl1.ShipDate = new System.DateTime(2002, 7, 11, 0, 0, 0, 0);
            // 
            // tabPageShipping
            // 
            this.tabPageShipping.Controls.Add(this.baseShippingControl1);
            resources.ApplyResources(this.tabPageShipping, "tabPageShipping");
            this.tabPageShipping.Name = "tabPageShipping";
            this.tabPageShipping.UseVisualStyleBackColor = true;
            // 
            // baseShippingControl1
            // 
            resources.ApplyResources(this.baseShippingControl1, "baseShippingControl1");
            this.baseShippingControl1.Name = "baseShippingControl1";
            this.baseShippingControl1.ProgrammingPoints = null;
            // 
            // tabPageBilling
            // 
            this.tabPageBilling.Controls.Add(this.baseBillingControl1);
            resources.ApplyResources(this.tabPageBilling, "tabPageBilling");
            this.tabPageBilling.Name = "tabPageBilling";
            this.tabPageBilling.UseVisualStyleBackColor = true;
            // 
            // baseBillingControl1
            // 
            resources.ApplyResources(this.baseBillingControl1, "baseBillingControl1");
            this.baseBillingControl1.Name = "baseBillingControl1";
            // 
            // tabPageShipDates
            // 
            this.tabPageShipDates.Controls.Add(this.baseShipDateControl1);
            resources.ApplyResources(this.tabPageShipDates, "tabPageShipDates");
            this.tabPageShipDates.Name = "tabPageShipDates";
            this.tabPageShipDates.UseVisualStyleBackColor = true;
            // 
            // baseShipDateControl1
            // 
            this.baseShipDateControl1.AppObject = null;
            resources.ApplyResources(this.baseShipDateControl1, "baseShipDateControl1");
            this.baseShipDateControl1.Name = "baseShipDateControl1";
            // 
            // tabPageJobSite
            // 
            this.tabPageJobSite.Controls.Add(this.baseJobSiteControl1);
            resources.ApplyResources(this.tabPageJobSite, "tabPageJobSite");
            this.tabPageJobSite.Name = "tabPageJobSite";
            this.tabPageJobSite.UseVisualStyleBackColor = true;
            // 
            // baseJobSiteControl1
            // 
            resources.ApplyResources(this.baseJobSiteControl1, "baseJobSiteControl1");
            this.baseJobSiteControl1.Name = "baseJobSiteControl1";
            // 
            // tabPageTest
            // 
            this.tabPageTest.Controls.Add(this.baseTestControl1);
            resources.ApplyResources(this.tabPageTest, "tabPageTest");
            this.tabPageTest.Name = "tabPageTest";
            this.tabPageTest.UseVisualStyleBackColor = true;
            // 
            // baseTestControl1
            // 
            resources.ApplyResources(this.baseTestControl1, "baseTestControl1");
            this.baseTestControl1.Name = "baseTestControl1";
            // 
            // BaseQuoteHeader
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabControl1);
            this.Name = "BaseQuoteHeader";
            this.tabControl1.ResumeLayout(false);
            this.tabPageRequiredData.ResumeLayout(false);
            this.tabPageShipping.ResumeLayout(false);
            this.tabPageBilling.ResumeLayout(false);
            this.tabPageShipDates.ResumeLayout(false);
            this.tabPageJobSite.ResumeLayout(false);
            this.tabPageTest.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Builds a new TabControl and adds back the existing tab pages, including ones
        /// DisplayControls removed, in designer order. It is meant to follow RemoveTabStripPanel,
        /// which detached the old control from this header.
        /// </summary>
        public void RecreateTabStripPanel() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BaseQuoteHeader));
            this.tabControl1 = new System.Windows.Forms.TabControl();
            // Alignment is set before the resource values are applied, so a resource that also
            // sets alignment replaces this value.
            this.tabControl1.Alignment = TabAlignment.Top;
            // 
            // tabControl1
            // 
            resources.ApplyResources(this.tabControl1, "tabControl1");
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.SelectedIndexChanged += new System.EventHandler(this.tabControl1_SelectedIndexChanged);
            // The tab control is added to this header before the pages go in, which is the reverse
            // of the designer order.
            this.Controls.Add(this.tabControl1);
            this.tabControl1.Controls.Add(this.tabPageRequiredData);
            this.tabControl1.Controls.Add(this.tabPageShipping);
            this.tabControl1.Controls.Add(this.tabPageBilling);
            this.tabControl1.Controls.Add(this.tabPageShipDates);
            this.tabControl1.Controls.Add(this.tabPageJobSite);
            this.tabControl1.Controls.Add(this.tabPageTest);
        }

        /// <summary>
        /// Unhooks the selection handler before removing the control so a removed strip no longer
        /// pushes the quote into the ship-date child.
        /// </summary>
        public void RemoveTabStripPanel() {
            this.tabControl1.SelectedIndexChanged -= new System.EventHandler(this.tabControl1_SelectedIndexChanged);
            this.Controls.Remove(this.tabControl1);
        }
        #endregion

        /// <summary>
        /// Raises QuoteSetDirty without a null check, so the host must subscribe before any child
        /// reports a change; the host receives the current quote, which may be null after
        /// QuoteClosed.
        /// </summary>
        private void SetQuoteDirty() {
            bDirty = true;
            QuoteSetDirty(oQuote);
        }

        private void SetShipDate(DateTime ShipDate, Guid ShippingBranchID) {
            baseShipDateControl1.SetShipDate(ShipDate, ShippingBranchID);
        }

        /// <summary>
        /// Only the date reaches the ship-date child; the branch ID is not used by this handler.
        /// </summary>
        private void SetDefaultShipDate(DateTime ShipDate, Guid ShippingBranchID) {
            baseShipDateControl1.SetDefaultShipDate(ShipDate);
        }

        /// <summary>
        /// Prunes and reorders tabs from configuration and user rights. It only acts when all six
        /// designer tabs are still present or only a page whose text is "Test" remains; for
        /// example, after shipping has been hidden the count is five, so a second call makes no
        /// changes.
        /// </summary>
        private void DisplayControls() {
            if (this.tabControl1.TabPages.Count == 6 || // All the tabs are still present
                (this.tabControl1.TabPages.Count == 1 && this.tabControl1.TabPages[0].Text.Equals("Test", StringComparison.CurrentCultureIgnoreCase))) {
                // The first tab's caption comes from configuration and overrides the resource
                // text.
                tabPageRequiredData.Text = AppObject.AppConfig.RequiredDataTabName;

                if (AppObject.AppConfig.baseQuoteHeaderConfiguration.HideShipping) {
                    this.tabControl1.Controls.Remove(this.tabPageShipping);
                }

                if (AppObject.AppConfig.baseQuoteHeaderConfiguration.HideBilling == false) {
                    // An empty or null replacement text falls back to the localized "Billing"
                    // string.
                    if (AppObject.AppConfig.AddressReplaceTextForBilling != null && AppObject.AppConfig.AddressReplaceTextForBilling.Length > 0) {
                        tabPageBilling.Text = AppObject.AppConfig.AddressReplaceTextForBilling;
                    } else {
                        tabPageBilling.Text = BaseQuoteHeaderResources.Strings.Billing;
                    }
                } else {
                    this.tabControl1.Controls.Remove(this.tabPageBilling);
                }

                if (AppObject.AppConfig.JobsEnabled == false) {
                    // Because the Quote header is two controls, we we have to remove this tab here, but not in the line item controls.
                    this.tabControl1.Controls.Remove(this.tabPageJobSite);
                }

                // The ship-date tab is always removed here, and the block below adds it back only
                // when every condition holds, which also moves it to the end of the strip.
                if (this.tabControl1.Controls.Contains(this.tabPageShipDates)) {
                    this.tabControl1.Controls.Remove(this.tabPageShipDates);
                }

                // The tab is offered to manufacturers and to users with either ship-date right. It
                // is then read-only when configuration requires that or when the user has only the
                // read-only right; someone who holds both rights still gets read-only.
                if (AppObject.User.Manufacturer ||
                    AppObject.User.ValidateSecurity("LineItemShipDateReadOnly") ||
                    AppObject.User.ValidateSecurity("EditLineItemShipDate")) {
                    // ContainsKey is checked first because looking up a missing "ShipDate" key
                    // would throw.
                    if (AppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey("ShipDate")
                        && AppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues["ShipDate"].Visible
                        && AppObject.AppConfig.baseQuoteHeaderConfiguration.HideLineItemShipDates == false) {
                        this.tabControl1.Controls.Add(this.tabPageShipDates);
                        this.baseShipDateControl1.SetReadOnly(AppObject.AppConfig.ShipDateReadOnly || AppObject.User.ValidateSecurity("LineItemShipDateReadOnly"));
                    }
                }

                // The test tab is removed and added again so it always ends up last, after a
                // ship-date tab that may have just been added.
                if (AppObject.User.ValidateSecurity("EnableTestScreen")) {
                    if (this.tabControl1.Controls.Contains(this.tabPageTest)) {
                        this.tabControl1.Controls.Remove(this.tabPageTest);
                    }

                    this.tabControl1.Controls.Add(this.tabPageTest);
                } else {
                    this.tabControl1.Controls.Remove(this.tabPageTest);
                }
            }
        }

        /// <summary>
        /// A lighter version of the test-tab check that runs after every header load: it adds the
        /// test page only if it is missing and leaves the other tabs as they are.
        /// </summary>
        private void VerifyControls() {
            if (AppObject.User.ValidateSecurity("EnableTestScreen")) {
                if (!this.tabControl1.Controls.Contains(this.tabPageTest)) {
                    this.tabControl1.Controls.Add(this.tabPageTest);
                }
            } else {
                this.tabControl1.Controls.Remove(this.tabPageTest);
            }
        }

        /// <summary>
        /// Relays the line refresh from the main or shipping child to the host with the same quote
        /// and flag; it does nothing when no handler is attached.
        /// </summary>
        private void OnRefreshLineItems(clsQuotation oQuote, bool RefreshQuoteHeader) {
            if (RefreshLineItems != null) {
                RefreshLineItems(oQuote, RefreshQuoteHeader);
            }
        }

        private void OnRefreshInstallation(clsQuotation oQuote) {
            if (RefreshInstallation != null) {
                RefreshInstallation(oQuote);
            }
        }

        private void UpdateQuotePricing(bool updatePricing) {
            if (QuoteUpdatePricing != null) {
                QuoteUpdatePricing(updatePricing);
            }
        }

        /// <summary>
        /// Gives the new ship address to both the main and ship-date children before looking up pay
        /// terms.
        /// </summary>
        private void QuoteShippingChanged(Guid ShipID) {
            baseMainControl1.ClientShipID = ShipID;
            baseShipDateControl1.ClientShipID = ShipID;

            //Need to update the pay terms when the shipping address changes we may need to get a new discount also.
            PayTerms payterms = AppObject.DataAccess.GetPayTermsForClientShipAddress(ShipID);
            // A null result from the lookup leaves the quote's current pay terms code unchanged;
            // only a match replaces it.
            if (payterms != null) {
                oQuote.PayTermsCode = payterms.PayTermsCode;
            }
            payterms = null;
        }

        #region IASIQuoteHeader Members
        /// <summary>
        /// Write-only. The quote is given to all six children first and to oQuote last, because the
        /// programming point below reads this.oQuote.
        /// </summary>
        public clsQuotation Quote {
            set {
                this.baseMainControl1.Quote = value;
                this.baseJobSiteControl1.Quote = value;
                this.baseShipDateControl1.Quote = value;
                this.baseShippingControl1.Quote = value;
                this.baseTestControl1.Quote = value;
                this.baseBillingControl1.Quote = value;
                this.oQuote = value;

                RunEditQuoteHeaderProgrammingPoint();
            }
        }

        /// <summary>
        /// Controls stay editable unless the edit hook is present and says otherwise. The hook is
        /// only called when programming points, a quote with a non-empty QuoteNumber and the
        /// application object are all set. This method only ever makes controls read-only and never
        /// sets them back to editable; the ship-date child uses its display-only variant and the
        /// test child is not changed.
        /// </summary>
        private void RunEditQuoteHeaderProgrammingPoint() {
            bool AreControlsEnabled = false;

            AreControlsEnabled = true;

            if (m_oProgrammingPoints != null && this.oQuote != null && !string.IsNullOrEmpty(this.oQuote.QuoteNumber) && AppObject != null) {
                AreControlsEnabled = m_oProgrammingPoints.EditQuoteHeader(this.oQuote, AppObject);
            }

            if (!AreControlsEnabled) {
                this.baseMainControl1.SetReadOnly(true);
                this.baseShipDateControl1.SetReadOnlyDisplay(true);
                this.baseShippingControl1.SetReadOnly(true);
                this.baseJobSiteControl1.SetReadOnly(true);
                this.baseBillingControl1.SetReadOnly(true);
            }
        }

        /// <summary>
        /// Line item notices are sent to the children that track line items; added and deleted
        /// items also reach shipping, but edits and quantity changes do not.
        /// </summary>
        public void LineItemQtyChanged(Guid LineItemMasterID) {
            baseMainControl1.LineItemQtyChanged(LineItemMasterID);
            baseShipDateControl1.LineItemQtyChanged(LineItemMasterID);
        }

        public clsNamefValueList AdditionalDiscounts {
            get {
                clsNamefValueList discounts = new clsNamefValueList();
                return discounts;
            }
        }

        public void LineItemAdded(Guid LineItemMasterID) {
            baseMainControl1.LineItemAdded(LineItemMasterID);
            baseShipDateControl1.LineItemAdded(LineItemMasterID);
            baseShippingControl1.LineItemAdded(LineItemMasterID);
        }

        public void LineItemAddedValueAdd(Guid LineItemMasterID) {
            baseMainControl1.LineItemAddedValueAdd(LineItemMasterID);
            baseShipDateControl1.LineItemAddedValueAdd(LineItemMasterID);
            baseShippingControl1.LineItemAddedValueAdd(LineItemMasterID);
        }

        public void LineItemEdited(Guid LineItemMasterID) {
            baseMainControl1.LineItemEdited(LineItemMasterID);
            baseShipDateControl1.LineItemEdited(LineItemMasterID);
        }

        public void LineItemDeleted(Guid LineItemMasterID) {
            baseMainControl1.LineItemDeleted(LineItemMasterID);
            baseShipDateControl1.LineItemDeleted(LineItemMasterID);
            baseShippingControl1.LineItemDeleted(LineItemMasterID);
        }

        /// <summary>
        /// Only the main child takes part in preparing a copied quote here; the other sections
        /// receive ForCopy later through UpdateQuoteHeader.
        /// </summary>
        public void UpdateQuoteForCopy() {
            baseMainControl1.UpdateQuoteForCopy();
        }

        /// <summary>
        /// Needs a non-null value: only the QuoteClosed subscription is guarded, and the lines
        /// below read value.User and value.AppConfig. Each assignment adds another QuoteClosed
        /// subscription.
        /// </summary>
        public clsApplicationObject appObject {
            set {
                AppObject = value;
                if (AppObject != null) {
                    AppObject.QuoteClosed += new clsApplicationObject.OnQuoteClosed(appObject_QuoteClosed);
                }

                baseMainControl1.UserObject = value.User;
                baseShippingControl1.UserObject = value.User;
                baseBillingControl1.UserObject = value.User;

                baseShippingControl1.AppObject = value;
                baseBillingControl1.AppObject = value;
                // The main control gets the configuration and remote data access as separate
                // properties as well as the whole application object.
                baseMainControl1.ApplicationConfigurationObject = value.AppConfig;
                baseMainControl1.RemoteDataAccess = AppObject.RemoteDataAccess;
                baseMainControl1.AppObject = AppObject;
                baseJobSiteControl1.AppObject = AppObject;
                baseTestControl1.AppObject = AppObject;                
                baseShipDateControl1.AppObject = AppObject;
            }
        }

        /// <summary>
        /// Clears the dirty flag and sends the client ID to four children before any XML is parsed.
        /// The header XML is split into its named sections, and each child loads its own section; a
        /// section missing from the XML is passed as null.
        /// </summary>
        public void UpdateQuoteHeader(IASIQuoteHeaderParams Params) {
            bDirty = false;
            gClientID = Params.ClientID;
            qstatus = Params.QuoteStatus;

            baseMainControl1.ClientID = gClientID;
            baseShippingControl1.ClientID = gClientID;
            baseBillingControl1.ClientID = gClientID;
            baseJobSiteControl1.ClientID = gClientID;

            XmlNode QuoteHeaderData = null;
            XmlNode Shipping = null;
            XmlNode Billing = null;
            XmlNode ShipDates = null;
            // Must be set before the main control's UpdateQuoteHeader below, which receives no
            // other reference to the alternate hooks.
            baseMainControl1.AlternateProgrammingPoints = AlternateProgrammingPoints;
            // Null or empty XML skips parsing, so every child is loaded with null nodes and the
            // ship ID stays as it was.
            if (Params.QuoteHeaderXML != null && Params.QuoteHeaderXML != string.Empty) {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(Params.QuoteHeaderXML);

                // Only direct element children of the root are matched by name, and unknown names
                // are ignored; if a name appears twice, the later element is used.
                foreach (XmlNode element in doc.DocumentElement.ChildNodes) {
                    if (element.NodeType == XmlNodeType.Element) {
                        switch (element.Name) {
                            case "QuoteHeaderData":
                                QuoteHeaderData = element;
                                break;
                            case "Shipping":
                                Shipping = element;
                                break;
                            case "Billing":
                                Billing = element;
                                break;
                            case "ShipDates":
                                ShipDates = element;
                                break;
                        }
                    }
                }

                if (Shipping != null) {
                    XmlNode shipIDNode = Shipping.SelectSingleNode("ShippingAddress/shipid");
                    if (shipIDNode != null) {
                        // The GUID is read from the first attribute of the shipid element; a value
                        // that is not GUID text makes the Guid constructor throw a
                        // FormatException, so the load stops partway.
                        Guid shipID = new Guid(shipIDNode.Attributes[0].Value);
                        baseShipDateControl1.SetClientShipID(shipID);
                        // The ship ID is pushed before the children load their sections, so they
                        // start from the stored address rather than a default one.
                        baseMainControl1.SetClientShipID(shipID, false);
                    }
                }
            }

            baseMainControl1.UpdateQuoteHeader(QuoteHeaderData, this.qstatus, Params.ForCopy);
            // Hidden shipping and billing sections are not loaded, but they are still written by
            // QuoteHeaderXML.
            if (!AppObject.AppConfig.baseQuoteHeaderConfiguration.HideShipping) {
                this.baseShippingControl1.UpdateQuoteHeader(Shipping, this.qstatus, AppObject.User.ApplicationPreferences.DefaultShippingAddress, Params.ForCopy);
            }
            if (!AppObject.AppConfig.baseQuoteHeaderConfiguration.HideBilling) {
                this.baseBillingControl1.UpdateQuoteHeader(Billing);
            }
            baseJobSiteControl1.UpdateQuoteHeader();
            baseShipDateControl1.UpdateQuoteHeader(ShipDates, Params.ForCopy);
            baseTestControl1.UpdateQuoteHeader();

            // Custom-control validation and the test-tab check run last, after every child has
            // loaded its data.
            baseMainControl1.ValidateCustomControl();

            VerifyControls();
        }

        public QuoteHeaderErrorList Errors {
            get {
                return alErrors;
            }
        }

        /// <summary>
        /// Reduces the main control's detailed result to a boolean: any result other than Valid
        /// counts as false.
        /// </summary>
        public bool VerifyPONumber(bool store, bool generateErrors) {
            return baseMainControl1.VerifyPONumber(store, generateErrors) == baseMainControl.PONumberValidationResults.Valid;
        }

        /// <summary>
        /// Every section is checked even after an earlier one fails, so Errors holds the complete
        /// set. For example, two main errors plus one job-site error with shipping passing gives
        /// three entries and a false result.
        /// </summary>
        public bool ValidateSubmit(ArrayList LineItemMaster) {
            bool bResult = true;
            alErrors.Clear();

            if (!baseMainControl1.ValidateSubmit(LineItemMaster)) {
                foreach (QuoteHeaderError error in baseMainControl1.Errors) {
                    alErrors.Add(error);
                }

                bResult = false;
            }

            // The HideShipping test comes first, so hidden shipping is never validated and cannot
            // add errors.
            if (AppObject.AppConfig.baseQuoteHeaderConfiguration.HideShipping == false && !baseShippingControl1.ValidateSubmit(LineItemMaster)) {
                foreach (QuoteHeaderError error in baseShippingControl1.Errors) {
                    alErrors.Add(error);
                }

                bResult = false;
            }

            if (!baseJobSiteControl1.ValidateSubmit(LineItemMaster)) {
                foreach (QuoteHeaderError error in baseJobSiteControl1.Errors) {
                    alErrors.Add(error);
                }

                bResult = false;
            }

            // Ship dates are only checked when the helper approves for this application and quote,
            // and that check happens before the child validates.
            if (SubmitOrderHelper.ShouldValidateLineShipDates(this.AppObject, this.oQuote) &&
                !baseShipDateControl1.ValidateSubmit()) {
                foreach (QuoteHeaderError error in baseShipDateControl1.Errors) {
                    alErrors.Add(error);
                }

                bResult = false;
            }

            return bResult;
        }

        /// <summary>
        /// Same collection pattern as ValidateSubmit but without the ship-date check; hidden
        /// shipping is skipped the same way.
        /// </summary>
        public bool ValidateSave(ArrayList LineItemMaster) {
            bool bResult = true;
            alErrors.Clear();

            if (!baseMainControl1.ValidateSave(LineItemMaster)) {
                foreach (object error in baseMainControl1.Errors) {
                    alErrors.Add(error);
                }

                bResult = false;
            }

            if (AppObject.AppConfig.baseQuoteHeaderConfiguration.HideShipping == false && !baseShippingControl1.ValidateSave(LineItemMaster)) {
                foreach (object error in baseShippingControl1.Errors) {
                    alErrors.Add(error);
                }

                bResult = false;
            }

            if (!baseJobSiteControl1.ValidateSave(LineItemMaster)) {
                foreach (object error in baseJobSiteControl1.Errors) {
                    alErrors.Add(error);
                }

                bResult = false;
            }

            return bResult;
        }

        /// <summary>
        /// Certification and cash deposit are judged by the main control alone; the Errors list is
        /// still cleared first, so an earlier list is lost even when this passes.
        /// </summary>
        public bool ValidateCertify() {
            bool bResult = true;
            alErrors.Clear();

            if (!baseMainControl1.ValidateCertify()) {
                foreach (object error in baseMainControl1.Errors) {
                    alErrors.Add(error);
                }

                bResult = false;
            }
            return bResult;
        }

        public bool ValidateCashDeposit() {
            bool bResult = true;
            alErrors.Clear();

            if (!baseMainControl1.ValidateCashDeposit()) {
                foreach (object error in baseMainControl1.Errors) {
                    alErrors.Add(error);
                }

                bResult = false;
            }
            return bResult;
        }

        private void OnBusinessSegmentChanged() {
            if (BusinessSegmentChanged != null) {
                BusinessSegmentChanged();
            }
        }

        #endregion

        /// <summary>
        /// Adds a fourth argument of true when passing the main control's request on; ChangeClient
        /// is raised without a null check, so the host must subscribe.
        /// </summary>
        private void ChangeBaseClient(Guid gOldClientID, clsQuotation Quote, bool DoNotDisplaySelectClientUI) {
            ChangeClient(gOldClientID, Quote, DoNotDisplaySelectClientUI, true);
        }

        /// <summary>
        /// Drops this header's quote reference before notifying all six children, so any
        /// SetQuoteDirty fired during those calls sends a null quote.
        /// </summary>
        private void appObject_QuoteClosed() {
            oQuote = null;

            baseBillingControl1.QuoteClosed();
            baseJobSiteControl1.QuoteClosed();
            baseMainControl1.QuoteClosed();
            baseShipDateControl1.QuoteClosed();
            baseShippingControl1.QuoteClosed();
            baseTestControl1.QuoteClosed();
        }

        #region IASIQuoteHeaderExtra Members
        /// <summary>
        /// Only the main and shipping children are asked to collect pending edits.
        /// </summary>
        public void AcquireDirtyData() {
            baseMainControl1.AcquireDirtyData();
            baseShippingControl1.AcquireDirtyData();
        }

        public void OpportunitySet(Opportunity opportunity) {
            baseMainControl1.OpportunitySet(opportunity);

        }

        public void ProjectOwnerSet(ClientsStruct projectOwner) {
            if (baseMainControl1 != null) {
                baseMainControl1.ProjectOwnerSet(projectOwner);
            }

        }

        /// <summary>
        /// keepQuoteDiscounts is always assigned by the main control's call, which satisfies the
        /// out parameter for the caller.
        /// </summary>
        public void CustomerSet(ZALDETIA.CommonLibrary.ClientsStruct customer, bool settingDefaultCustomer, out bool keepQuoteDiscounts) {
            this.baseMainControl1.CustomerSet(customer, settingDefaultCustomer, out keepQuoteDiscounts);
        }

        public void OrderTypeChanged() {
            this.baseMainControl1.OrderTypeChanged();
        }

        public void SetShipDateRestrictions() {
            if (baseMainControl1 != null) {
                baseMainControl1.SetShipDateRestrictions(true);
            }
        }

        public void ContactChanged() {
            baseMainControl1.ContactChanged();
        }

        public string QuoteHeaderComment {
            get {
                return baseMainControl1.CommentText;
            }
            set {
                baseMainControl1.CommentText = value;
            }
        }

        public void SetRequiredDataValue(RequiredDataFieldName FieldName, string Value) {
            baseMainControl1.SetRequiredDataValue(FieldName, Value);
        }

        #endregion

        #region IASIQuoteHeader Members

        public event ZALDETIA.CommonLibrary.Quotation.QuoteHeaderFieldChanged OnQuoteHeaderFieldChanged;

        /// <summary>
        /// Reading this property has a side effect: when the header is dirty and a quote is loaded,
        /// the quote's header-changed time is stamped with the current time. bDirty is not cleared
        /// here, so each read stamps again until UpdateQuoteHeader runs.
        /// </summary>
        public string QuoteHeaderXML {
            get {
                if (bDirty && oQuote != null) {
                    oQuote.SetQuoteHeaderFieldsChanged(DateTime.Now);
                }

                StringBuilder sb = new StringBuilder();
                XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

                // UpdateQuoteHeader looks for QuoteHeaderData, Shipping, Billing and ShipDates by
                // these exact names, so renaming one here stops that section from being reloaded.
                writer.WriteStartElement("QuoteHeaderXML");

                writer.WriteStartElement("QuoteHeaderData");
                baseMainControl1.GenerateQuoteHeaderXML(writer);
                writer.WriteEndElement();

                // Shipping and billing sections are written even when configuration hides their
                // tabs.
                writer.WriteStartElement("Shipping");
                baseShippingControl1.GenerateShippingXML(writer);
                writer.WriteEndElement();

                writer.WriteStartElement("Billing");
                baseBillingControl1.GenerateBillingXML(writer);
                writer.WriteEndElement();

                writer.WriteStartElement("JobSite");
                baseJobSiteControl1.GenerateJobSiteXML(writer);
                writer.WriteEndElement();

                writer.WriteStartElement("ShipDates");
                baseShipDateControl1.GenerateShipDatesXML(writer);
                writer.WriteEndElement();

                writer.WriteEndElement();
                // Flush and Close have to run before ToString, because the writer may still hold
                // output that has not reached the StringBuilder.
                writer.Flush();
                writer.Close();

                return sb.ToString();
            }
        }


        /// <summary>
        /// Write-only and only updates the stored value; the children receive the client ID only
        /// through UpdateQuoteHeader.
        /// </summary>
        public Guid ClientID {
            set {
                gClientID = value;
            }
        }

        public string PONumber {
            get {
                return baseMainControl1.PONumber;
            }
        }

        public DateTime DateRequested {
            get {
                return baseMainControl1.DateRequested;
            }
        }

        public float CustomerDiscount {
            get {
                return baseMainControl1.CustomerDiscount;
            }
        }

        

        /// <summary>
        /// A shipping value of -1 means "no shipping tax", so the main control's rate is used
        /// instead. For example, shipping -1 and main 0.07 gives 0.07, while shipping 0.05 gives
        /// 0.05. The comparison is an exact floating-point equality.
        /// </summary>
        public double Tax1 {
            get {
                if (baseShippingControl1.Tax1 != -1) {
                    return baseShippingControl1.Tax1;
                }

                return baseMainControl1.Tax1;
            }
        }

        /// <summary>
        /// Uses the same -1 fallback as Tax1, applied to the second tax rate.
        /// </summary>
        public double Tax2 {
            get {
                if (baseShippingControl1.Tax2 != -1) {
                    return baseShippingControl1.Tax2;
                } else {
                    return baseMainControl1.Tax2;
                }
            }
        }

        public ArrayList ExtraFields {
            get {
                return alExtraFields;
            }
            set {
                alExtraFields = value;
            }
        }

        #endregion

        public bool CanHaveCustomerDiscount => true;

        public AProgrammingPoints AlternateProgrammingPoints { get; set; }

        /// <summary>
        /// SelectedIndex is -1 when no tab is selected, so the bounds check comes first. The
        /// current quote is given to the ship-date child again each time its tab is selected,
        /// wherever DisplayControls has placed that tab.
        /// </summary>
        private void tabControl1_SelectedIndexChanged(object sender, EventArgs e) {
            if (tabControl1.SelectedIndex > -1 &&
                tabControl1.TabPages[tabControl1.SelectedIndex].Controls.Contains(this.baseShipDateControl1)) {
                this.baseShipDateControl1.Quote = this.oQuote;
            }
        }
    }
}
