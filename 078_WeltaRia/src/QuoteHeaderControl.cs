/*
 * Hosts one quote header panel inside a WinForms user control and connects it to the rest of the
 * program through the IASIQuoteHeader interface. Setting AppObject creates the panel. Its type
 * comes from an assembly and class named in the application config; otherwise the standard
 * BaseQuoteHeader is used, or a preloaded instance of it. Events the panel raises are caught by
 * private handlers and raised again as this control's own events. Public methods and properties
 * mostly pass straight through to the panel. The intended order is: set AppObject, then call
 * Initialize, then SetQuote or UpdateQuoteHeader, and only after that AcquireDirtyData or
 * ValidateSubmit, which read the stored quote.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;
using ZALDETIA.QuoteDataControl;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;


using ZALDETIA.ApplicationObject;
using ZALDETIA.IASIQuoteHeader;
using IASIQuoteHeader = ZALDETIA.IASIQuoteHeader;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary.Quotation;
using System.Reflection;
using System.ComponentModel.Design;


namespace WeltaRia
{
	/// <summary>
	/// Holds at most one panel at a time in quoterHeaderDealerControl1, reached through
	/// quoteHeaderDealerInterface and, when the panel implements it, quoteHeaderExtraInterface.
	/// Most members here dereference the interface without a null check, so they need the panel to
	/// exist.
	/// </summary>
	public class QuoteHeaderControl : System.Windows.Forms.UserControl
	{
        #region Properties
        #region Events

        public delegate void OnChangeClientHandler(Guid gOldClientID, clsQuotation Quote);
        /// <summary>
        /// Uses the header interface's own handler type. That type carries the two flags for
        /// skipping the client-selection UI and clearing the header XML, so
        /// ChangeHeaderDealerClient can pass all four values on unchanged.
        /// </summary>
        public event ZALDETIA.IASIQuoteHeader.OnChangeClientHandler ChangeClient = null;

        public delegate void OnQuoteSetDirtyHandler(bool fHeavy, clsQuotation oQuote);
        /// <summary>
        /// Static, so one subscriber list is shared by every instance of this control.
        /// SetQuoteDirty always raises it with fHeavy false.
        /// </summary>
        public static event OnQuoteSetDirtyHandler QuoteSetDirty = null;

        public delegate void OnUpdatePricingHandler(bool updatePricing);
        /// <summary>
        /// Raised by UpdateQuotePricing with the same flag the panel sent.
        /// </summary>
        public event OnUpdatePricingHandler QuoteUpdatePricing = null;

        public delegate void OnRefreshLinesHandler(clsQuotation oQuote, bool RefreshQuoteHeader);
        /// <summary>
        /// Raised by RefreshLines. The bool says whether the header should be refreshed along with
        /// the line items.
        /// </summary>
        public event OnRefreshLinesHandler RefreshLineItems = null;

        public delegate void OnRefreshInstallationHandler(clsQuotation oQuote);
        /// <summary>
        /// Raised by RefreshInstallation when the panel's RefreshInstallation event fires.
        /// </summary>
        public event OnRefreshInstallationHandler RefreshInstall = null;

        public delegate void ShippingName6Up(string shname, clsQuotation oQuote);
        /// <summary>
        /// Raised by ShippingName5Ups when the panel's ShippingName3Up event fires, passing on the
        /// shipping name and the quote.
        /// </summary>
        public event ShippingName6Up ShippingName5Up = null;

        /// <summary>
        /// Raised with no arguments by OnBusinesSegmentChanged.
        /// </summary>
        public event ZALDETIA.IASIQuoteHeader.OnChangeBusinessSegmentHandler BusinessSegmentChanged;
        /// <summary>
        /// DoProjectSearch returns false when nothing is subscribed. A subscriber can rewrite the
        /// project ID, name and opportunity ID through the ref parameters, and those values flow
        /// back to the panel.
        /// </summary>
        public event OnProjectSearchHandler ProjectSearch = null;
        /// <summary>
        /// Raised by ChangeProject with the ProjectData the panel supplied.
        /// </summary>
        public event ProjectData.OnChangeProjectHandler ProjectChanged = null;

        //AUG.02.2010 - Added for setting quote notes
        public delegate void OnSetQuoteNoteHandler(Int32 NoteBox, string Note);
        /// <summary>
        /// Raised by quoteHeaderDealerInterface_SetQuoteNote with the note box number and the note
        /// text, both unchanged.
        /// </summary>
        public event OnSetQuoteNoteHandler SetQuoteNote = null;

        //AUG.02.2010 - Added for an Save Quote from QuoteControl
        public event EventHandler<SaveQuoteEventArgs> SaveQuote;

        //AUG.02.2010 - Added for Save Current Quote
        public event OnSaveCurrentQuote SaveCurrentQuote;

        /// <summary>
        /// Relays the panel's field-change notifications: the field type and its serialized data.
        /// </summary>
        public event QuoteHeaderFieldChanged OnQuoteHeaderFieldChanged;

        #endregion

        /// <summary>
        /// Kept here so the getter can return it. The setter copies it to the panel only if the
        /// panel already exists, so set it after AppObject.
        /// </summary>
        private ProgrammingPoints.OnCalculateSetupCharges m_dCalculateSetupCharges;
        public ProgrammingPoints.OnCalculateSetupCharges CalculateSetupCharges
        {
            get
            {
                return m_dCalculateSetupCharges;
            }
            set
            {
                m_dCalculateSetupCharges = value;
                if (quoteHeaderDealerInterface != null)
                {
                    quoteHeaderDealerInterface.CalculateSetupCharges = m_dCalculateSetupCharges;
                }
            }
        }
        /// <summary>
        /// Same pattern as CalculateSetupCharges: stored here, and pushed to the panel only if the
        /// panel already exists.
        /// </summary>
        private ProgrammingPoints.OnRefreshSetupCharges m_dRefreshSetupCharges;
        public ProgrammingPoints.OnRefreshSetupCharges RefreshSetupCharges
        {
            get
            {
                return m_dRefreshSetupCharges;
            }
            set
            {
                m_dRefreshSetupCharges = value;
                if (quoteHeaderDealerInterface != null)
                {
                    quoteHeaderDealerInterface.RefreshSetupCharges = m_dRefreshSetupCharges;
                }
            }
        }

        /// <summary>
        /// Invoked through OnEnableJobInfo, which the panel holds as its EnableJobInfo callback.
        /// While this is null, the panel's request does nothing. Dispose sets it back to null.
        /// </summary>
        public Action<bool> EnableJobInfo { get; set; }

        /// <summary>
        /// The panel as a control. It is null until AppObject is set and null again after Dispose.
        /// The same object is cast to the two interface fields below.
        /// </summary>
        private System.Windows.Forms.UserControl quoterHeaderDealerControl1 = null;

        /// <summary>
        /// Required view of the panel. Most public members call through it.
        /// </summary>
        private ZALDETIA.IASIQuoteHeader.IASIQuoteHeader quoteHeaderDealerInterface = null;
        /// <summary>
        /// Optional view of the panel. It stays null unless the panel also implements
        /// IASIQuoteHeaderExtra, and QuoteHeaderComment checks it for null.
        /// </summary>
        private ZALDETIA.IASIQuoteHeader.IASIQuoteHeaderExtra quoteHeaderExtraInterface = null;


        /// <summary>
        /// Supplies the config naming the panel's assembly and class, and the DataAccess used by
        /// SetQuote. It is handed to the panel once, when the panel is created.
        /// </summary>
        private ZALDETIA.ApplicationObject.clsApplicationObject appObject = null;

        /// <summary>
        /// Assigned by Initialize after the panel has received the same object.
        /// </summary>
        private ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints = null;
        /// <summary>
        /// The quote currently shown, set by SetQuote and UpdateQuoteHeader. AcquireDirtyData and
        /// ValidateSubmit read it, so it must be non-null before they run.
        /// </summary>
        private clsQuotation m_oQuote = null;

        private System.ComponentModel.Container components = null;
        #endregion
        #region Generic Windows

        /// <summary>
        /// Builds only the empty designer layout. The panel is added later, when AppObject is set.
        /// </summary>
        public QuoteHeaderControl()
		
		{
			
			InitializeComponent();		
		}
		
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
                if (quoterHeaderDealerControl1 != null)
                {
                    // Each removal builds a new delegate for the same method on this instance.
                    // Delegates compare equal by target and method, so each one matches the
                    // handler added in InitQuoteHeaderDealerControl.
                    quoteHeaderDealerInterface.QuoteSetDirty -= new IASIQuoteHeader.OnQuoteSetDirtyHandler(SetQuoteDirty);
                    quoteHeaderDealerInterface.QuoteUpdatePricing -= new IASIQuoteHeader.OnUpdatePricingHandler(UpdateQuotePricing);
                    quoteHeaderDealerInterface.RefreshLineItems -= new IASIQuoteHeader.OnRefreshLinesHandler(RefreshLines);
                    quoteHeaderDealerInterface.ChangeClient -= new IASIQuoteHeader.OnChangeClientHandler(ChangeHeaderDealerClient);
                    quoteHeaderDealerInterface.SetQuoteNote -= new IASIQuoteHeader.OnSetQuoteNoteHandler(quoteHeaderDealerInterface_SetQuoteNote);
                    quoteHeaderDealerInterface.SaveQuote -= new EventHandler(OnSaveQuote);
                    quoteHeaderDealerInterface.ProjectChanged -= new ProjectData.OnChangeProjectHandler(ChangeProject);
                    quoteHeaderDealerInterface.ProjectSearch -= new OnProjectSearchHandler(DoProjectSearch);
                    quoteHeaderDealerInterface.SaveCurrentQuote -= new OnSaveCurrentQuote(SaveCurrentQuoteHandler);
                    quoteHeaderDealerInterface.OnQuoteHeaderFieldChanged -= new QuoteHeaderFieldChanged(QuoteHeaderFieldChanged);
                    // Clears the panel's reference to the quote before the panel itself is
                    // disposed.
                    quoteHeaderDealerInterface.Quote = null;
                    quoteHeaderDealerInterface.BusinessSegmentChanged -= OnBusinesSegmentChanged;
                    this.EnableJobInfo = null;
                    quoterHeaderDealerControl1.Dispose();
                    quoterHeaderDealerControl1 = null;
                }
                // Drops the reference so the application object is not kept alive by this control.
                appObject = null;

				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(QuoteHeaderControl));
            this.SuspendLayout();
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Name = "QuoteHeaderControl";
            this.ResumeLayout(false);
        }
		#endregion
        /// <summary>
        /// quoteHeaderDealerInterface is used without a null check, so AppObject must be set first
        /// or this throws NullReferenceException.
        /// </summary>
        public void Initialize( ProgrammingPoints.AProgrammingPoints programmingPoints) 
        {
            quoteHeaderDealerInterface.Initialize(programmingPoints);
            m_oProgrammingPoints = programmingPoints;
        }
		
		#region Libraries, Interface
		
		/// <summary>
		/// Creates the panel only once. A second AppObject assignment finds
		/// quoterHeaderDealerControl1 already set and does nothing, so the panel keeps the
		/// appObject it received first.
		/// </summary>
		private void InitQuoteHeaderDealerControl()
		{
            if (quoterHeaderDealerControl1 == null)
            {
                quoterHeaderDealerControl1 = CreateQuoteHeaderDealerControl();

                // Throws InvalidCastException if the created control does not implement
                // IASIQuoteHeader. The extra interface is optional and stays null when the panel
                // lacks it.
                quoteHeaderDealerInterface = (IASIQuoteHeader.IASIQuoteHeader)quoterHeaderDealerControl1;
                if (quoterHeaderDealerControl1 is IASIQuoteHeaderExtra)
                {
                    quoteHeaderExtraInterface = (IASIQuoteHeaderExtra)quoterHeaderDealerControl1;
                }
                // Routes each panel event to a private handler that raises this control's matching
                // event. Dispose removes these same handlers.
                quoteHeaderDealerInterface.QuoteSetDirty += new IASIQuoteHeader.OnQuoteSetDirtyHandler(SetQuoteDirty);
                quoteHeaderDealerInterface.QuoteUpdatePricing += new IASIQuoteHeader.OnUpdatePricingHandler(UpdateQuotePricing);
                quoteHeaderDealerInterface.RefreshLineItems += new IASIQuoteHeader.OnRefreshLinesHandler(RefreshLines);
                quoteHeaderDealerInterface.ChangeClient += new IASIQuoteHeader.OnChangeClientHandler(ChangeHeaderDealerClient);
                quoteHeaderDealerInterface.SetQuoteNote += new IASIQuoteHeader.OnSetQuoteNoteHandler(quoteHeaderDealerInterface_SetQuoteNote);
                quoteHeaderDealerInterface.SaveQuote += new EventHandler(OnSaveQuote);
                quoteHeaderDealerInterface.SaveCurrentQuote += new OnSaveCurrentQuote(SaveCurrentQuoteHandler);
                quoteHeaderDealerInterface.BusinessSegmentChanged += OnBusinesSegmentChanged;
                quoteHeaderDealerInterface.OnQuoteHeaderFieldChanged += new QuoteHeaderFieldChanged(QuoteHeaderFieldChanged);

                // Passes the application object to the panel before layout. Later changes to
                // AppObject do not reach the panel.
                quoteHeaderDealerInterface.appObject = appObject;
                quoteHeaderDealerInterface.RefreshInstallation += new IASIQuoteHeader.OnRefreshInstallationHandler(RefreshInstallation);
                // This is a callback, not an event. The panel calls OnEnableJobInfo, which
                // forwards to whatever EnableJobInfo holds at that moment.
                quoteHeaderDealerInterface.EnableJobInfo = OnEnableJobInfo;


                this.SuspendLayout();
                // A four-side anchor only keeps the panel's edges at fixed distances from this
                // control's edges. The Location and Size assignments below set those distances to
                // zero.
                quoterHeaderDealerControl1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
                // The panel is placed at this control's own top-left corner and takes its Size.
                // The four-side anchor then keeps the panel sized with this control.
                quoterHeaderDealerControl1.Location = System.Drawing.Point.Empty;
                quoterHeaderDealerControl1.Name = "quoterHeaderDealerControl1";
                quoterHeaderDealerControl1.Size = this.Size;

                quoterHeaderDealerControl1.TabIndex = 3;

                // These subscriptions are made inside the layout suspension but work the same way
                // as the ones above.
                quoteHeaderDealerInterface.ShippingName3Up += new ShippingName4Up(ShippingName5Ups);
                quoteHeaderDealerInterface.ProjectChanged += new ProjectData.OnChangeProjectHandler(ChangeProject);
                quoteHeaderDealerInterface.ProjectSearch += new QuoteDataControl.OnProjectSearchHandler(DoProjectSearch);
                this.ResumeLayout(true);

                // Parenting the panel to this control makes it show and take part in this
                // control's layout.
                this.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                              quoterHeaderDealerControl1 
                                                                          });
            }

            
        }

        /// <summary>
        /// Forwards the panel's field change unchanged, and only when something is subscribed.
        /// </summary>
        private void QuoteHeaderFieldChanged(QuoteHeaderFieldTypes fieldType, string serializedData)
        {
            if (OnQuoteHeaderFieldChanged != null)
            {
                OnQuoteHeaderFieldChanged(fieldType, serializedData);
            }
        }

        #region QuoteHeaderControl event handlers for events coming from the UC
        /// <summary>
        /// Forwards the note box number and text unchanged.
        /// </summary>
        private void quoteHeaderDealerInterface_SetQuoteNote(Int32 NoteBox, String Note)
        {
            if (this.SetQuoteNote != null)
            {
                this.SetQuoteNote(NoteBox, Note);
            }
        }
        /// <summary>
        /// Starts from false, so the panel sees a search that found nothing when no subscriber
        /// exists.
        /// </summary>
        private Boolean DoProjectSearch(ref Int32 projectID, ref String projectName, ref String opportunityID)
        {
            bool retVal = false;
            if (ProjectSearch != null)
            {
                retVal = this.ProjectSearch(ref projectID, ref projectName, ref opportunityID);
            }
            return retVal;
        }

        /// <summary>
        /// Passes the panel's project data on when something is subscribed.
        /// </summary>
        private void ChangeProject(ProjectData projectData)
        {
            if (ProjectChanged != null)
            {
                ProjectChanged(projectData);
            }
        }
        /// <summary>
        /// Passes all four values on unchanged.
        /// </summary>
        private void ChangeHeaderDealerClient(Guid gOldClientID, clsQuotation Quote, bool DoNotDisplaySelectClientUI, bool ClearQuoteHeaderXML)
        {
            if (ChangeClient != null)
                ChangeClient(gOldClientID, Quote, DoNotDisplaySelectClientUI, ClearQuoteHeaderXML);

        }
        /// <summary>
        /// Relays the panel's ShippingName3Up event as ShippingName5Up.
        /// </summary>
        private void ShippingName5Ups(string shname, clsQuotation oQuote)
        {
            if (ShippingName5Up != null)
                ShippingName5Up(shname, oQuote);
        }
        /// <summary>
        /// The panel's event carries no heavy flag, so the static event is raised with false.
        /// </summary>
        private void SetQuoteDirty(clsQuotation oQuote)
        {
            if (QuoteSetDirty != null)
                QuoteSetDirty(false, oQuote);
        }

        /// <summary>
        /// Passes the panel's pricing flag on unchanged.
        /// </summary>
        private void UpdateQuotePricing(bool updatePricing)
        {
            if (QuoteUpdatePricing != null)
                QuoteUpdatePricing(updatePricing);
        }

        /// <summary>
        /// Passes the quote and the header-refresh flag on unchanged.
        /// </summary>
        private void RefreshLines(clsQuotation oQuote, bool bRefreshQuoteHeader)
        {
            if (RefreshLineItems != null)
                RefreshLineItems(oQuote, bRefreshQuoteHeader);
        }

        /// <summary>
        /// Passes the quote on unchanged.
        /// </summary>
        private void RefreshInstallation(clsQuotation oQuote)
        {
            if (RefreshInstall != null)
                RefreshInstall(oQuote);
        }

        /// <summary>
        /// Turns the panel's plain EventHandler into a SaveQuoteEventArgs built with false. The
        /// panel stays the sender.
        /// </summary>
        private void OnSaveQuote(object sender, EventArgs e)
        {
            if (SaveQuote != null)
                SaveQuote(sender, new SaveQuoteEventArgs(false));
        }

        /// <summary>
        /// Passes all ten save flags through in the same order. When nothing is subscribed it
        /// returns false, so the panel sees a save that did not happen.
        /// </summary>
        private bool SaveCurrentQuoteHandler(clsQuotation quote, bool reopen, bool updateTimeStamp, bool saveToServer, bool checkReorder, bool checkCertifyStatus, bool skipMasterControlValidation, bool askUserAboutServerSave, bool secondaryPass, bool forceServerSave)
        {
            bool retVal = false;
            if (SaveCurrentQuote != null)
            {
                retVal = SaveCurrentQuote(quote,
                                            reopen,
                                            updateTimeStamp,
                                            saveToServer,
                                            checkReorder,
                                            checkCertifyStatus,
                                            skipMasterControlValidation,
                                            askUserAboutServerSave,
                                            secondaryPass,
                                            forceServerSave);
            }
            return retVal;
        }

        private void OnBusinesSegmentChanged()
        {
            if (BusinessSegmentChanged != null)
            {
                BusinessSegmentChanged();
            }
        }
        #endregion
        /// <summary>
        /// Example: assembly "BaseQuoteHeader" with class "WeltaRia.BaseQuoteHeader", in any letter
        /// case, leads to the built-in panel, and so does an empty or null value for either
        /// setting. Any other non-empty pair is loaded by reflection. appObject must be non-null
        /// here.
        /// </summary>
        private System.Windows.Forms.UserControl CreateQuoteHeaderDealerControl()
        {
            string asm = appObject.AppConfig.QuoteHeaderAssembly;
            string className = appObject.AppConfig.QuoteHeaderClass;

            System.Windows.Forms.UserControl tmp = null;


            if (!string.IsNullOrEmpty(asm) && !string.IsNullOrEmpty(className) && !(asm.Equals("BaseQuoteHeader", StringComparison.InvariantCultureIgnoreCase) && className.Equals("WeltaRia.BaseQuoteHeader", StringComparison.InvariantCultureIgnoreCase)))
            {
                // Assembly.Load throws when the assembly cannot be found. CreateInstance, which
                // ignores case in the class name, returns null when the type is missing.
                Assembly a = Assembly.Load(asm);
                if (a != null)
                {
                    // The cast throws InvalidCastException if the class exists but is not a
                    // UserControl.
                    tmp = (System.Windows.Forms.UserControl)a.CreateInstance(className, true);
                }
                if (tmp == null)
                {
                    // Reached when the type name matched nothing in the loaded assembly.
                    throw new ApplicationException("Could not create Quote Header object " + asm + "." + className);
                }
            }
            else
            {
                // The preloaded panel is used once: both properties are reset, so any later
                // creation falls back to a fresh BaseQuoteHeader. If the flag is true but the
                // panel is null, the first event subscription in InitQuoteHeaderDealerControl
                // throws NullReferenceException.
                if (UsePreloadedBaseQuoteHeader)
                {
                    tmp = PreloadedBaseQuoteHeader;
                    PreloadedBaseQuoteHeader = null;
                    UsePreloadedBaseQuoteHeader = false;
                }
                else
                {
                    tmp = GetStandardBaseQuoteHeader();
                }
            }
            return tmp;
        }

        /// <summary>
        /// Creates a new built-in panel for each call.
        /// </summary>
        private System.Windows.Forms.UserControl GetStandardBaseQuoteHeader()
        {
            return new BaseQuoteHeader();
        }

        /// <summary>
        /// Forwards the panel's request only when EnableJobInfo holds a delegate.
        /// </summary>
        private void OnEnableJobInfo(bool EnableCopyShipping)
        {
            if(EnableJobInfo!=null)
                EnableJobInfo(EnableCopyShipping);
        }
		#endregion

        #region MiscMethods (for clarity)
        
        
        /// <summary>
        /// Passes the Updated Quote back to the Quote Header dealer UC
        /// </summary>
        /// <param name="oQuote"></param>
        public void SetQuote(clsQuotation Quote, bool GenerateQuoteHeaderXML)
        {
            // With the flag set, the quote is fully loaded through UpdateQuoteHeader (not as a
            // copy) and the panel's XML is written back to Quote.QuoteHeader. Without the flag,
            // only the references change and the panel is not asked to reload from the XML.
            if (GenerateQuoteHeaderXML)
            {
                this.UpdateQuoteHeader(Quote, this.appObject.DataAccess, false);
                Quote.QuoteHeader.QuoteHeaderXML = this.GenerateQuoteHeaderXML();
            }
            else
            {
                m_oQuote = Quote;
                this.quoteHeaderDealerInterface.Quote = Quote;
            }
            
        }



        /// <summary>
        /// This method takes the current quote info and sends it to the quote header for updates based on qhxml
        /// </summary>
        /// <param name="oQuote"></param>
        public void UpdateQuoteHeader(clsQuotation oQuote, ZALDETIA.IDataAccess.IDataAccess oDataAccess, bool bForCopy)
        {
            // Stores the quote before the panel reloads, so AcquireDirtyData and ValidateSubmit
            // later read this same quote.
            m_oQuote = oQuote;
            quoteHeaderDealerInterface.Quote = oQuote;
            quoteHeaderDealerInterface.ExtraFields = oQuote.ExtraFields;
            // Bundles the client, copy flag, stored header XML and status so the panel can rebuild
            // its fields from them in one call.
            IASIQuoteHeaderParams Params = new IASIQuoteHeaderParams();
            Params.ClientID = oQuote.ClientID;
            Params.ForCopy = bForCopy;

            Params.QuoteHeaderXML = oQuote.QuoteHeader.QuoteHeaderXML;
            Params.QuoteStatus = oQuote.Status;
            // Only the built-in panel type gets AlternateProgrammingPoints, and it gets them
            // before UpdateQuoteHeader runs. A panel loaded from another assembly never receives
            // them.
            if(this.quoteHeaderDealerInterface is BaseQuoteHeader)
            {
                ((BaseQuoteHeader)this.quoteHeaderDealerInterface).AlternateProgrammingPoints = this.AlternateProgrammingPoints;
            }
            // This reload is driven by the QuoteHeaderXML and other values set in Params above.
            quoteHeaderDealerInterface.UpdateQuoteHeader(Params);
        }

        //This is called to get the data from the QH that is not it's XML
        public void AcquireDirtyData()
        {
            // Order matters: the panel first gathers its pending edits, and only then is its XML
            // read back. Reading the XML first would miss those edits.
            this.quoteHeaderDealerInterface.AcquireDirtyData();
            this.m_oQuote.QuoteHeader.QuoteHeaderXML = this.GenerateQuoteHeaderXML();
            this.m_oQuote.PONumber = this.quoteHeaderDealerInterface.PONumber;
            this.m_oQuote.DateRequested = this.quoteHeaderDealerInterface.DateRequested;
            // Copies ExtraFields only when the panel has some, so a null from the panel does not
            // erase the quote's existing fields.
            if (this.quoteHeaderDealerInterface.ExtraFields != null)
                this.m_oQuote.ExtraFields = this.quoteHeaderDealerInterface.ExtraFields;

        }

        /// <summary>
        /// Generates nothing itself; it reads the panel's current QuoteHeaderXML property.
        /// </summary>
        public string GenerateQuoteHeaderXML()
        {
            return quoteHeaderDealerInterface.QuoteHeaderXML;
        }

        /// <summary>
        /// Without the extra interface, the getter returns an empty string and the setter ignores
        /// the value.
        /// </summary>
        public string QuoteHeaderComment
        {
            get
            {
                if (this.quoteHeaderExtraInterface != null)
                {
                    return this.quoteHeaderExtraInterface.QuoteHeaderComment;
                }
                else
                {
                    return String.Empty;
                }
            }
            set
            {
                if (this.quoteHeaderExtraInterface != null)
                {
                    this.quoteHeaderExtraInterface.QuoteHeaderComment = value;
                }
            }

        }


        /// <summary>
        /// Uses the panel without a null check, unlike ProjectOwnerSet below.
        /// </summary>
        public void OpportunitySet(Opportunity opportunity)
        {
            quoteHeaderDealerInterface.OpportunitySet(opportunity);
        }
        /// <summary>
        /// Does nothing if no panel exists yet.
        /// </summary>
        public void ProjectOwnerSet(ClientsStruct projectOwner)
        {
            if (this.quoteHeaderDealerInterface != null)
            {
                quoteHeaderDealerInterface.ProjectOwnerSet(projectOwner);
            }
        }
        /// <summary>
        /// Gets called to change the customer name
        /// </summary>
        /// <param name="clientId"></param>
        public void CustomerSet(ClientsStruct customer, bool settingDefaultCustomer, out bool keepQuoteDiscounts)
        {
            // keepQuoteDiscounts is whatever value the panel writes to its out parameter.
            quoteHeaderDealerInterface.CustomerSet(customer, settingDefaultCustomer, out keepQuoteDiscounts);
        }

        public void UpdateQuoteForCopy()
        {
            quoteHeaderDealerInterface.UpdateQuoteForCopy();
        }

        public void UpdateQuotePrice()
        {
            quoteHeaderDealerInterface.UpdateQuotePrice();
        }

        public void UpdateQuoteForPK()
        {
            quoteHeaderDealerInterface.UpdateQuoteForPK();
        }

        public clsNameValueList ConfiguratorValues
        {
            get
            {
                return quoteHeaderDealerInterface.ConfiguratorValues;
            }
        }

        public void LineItemAdded(Guid LineItemMasterID)
        {
            quoteHeaderDealerInterface.LineItemAdded(LineItemMasterID);
        }

        public void LineItemAddedValueAdd(Guid LineItemMasterID)
        {
            quoteHeaderDealerInterface.LineItemAddedValueAdd(LineItemMasterID);
        }

        public void LineItemEdited(Guid LineItemMasterID)
        {
            quoteHeaderDealerInterface.LineItemEdited(LineItemMasterID);
        }

        public void LineItemDeleted(Guid LineItemMasterID)
        {
            quoteHeaderDealerInterface.LineItemDeleted(LineItemMasterID);
        }

        public void LineItemQtyChanged(Guid LineItemMasterID)
        {
            quoteHeaderDealerInterface.LineItemQtyChanged(LineItemMasterID);
        }

        public bool ValidateSave()
        {
            // Passes a new empty ArrayList, so the panel validates with no line items.
            return quoteHeaderDealerInterface.ValidateSave(new ArrayList());
        }

        public bool ValidateCertify()
        {
            return quoteHeaderDealerInterface.ValidateCertify();
        }

        public bool ValidateCashDeposit()
        {
            return quoteHeaderDealerInterface.ValidateCashDeposit();
        }

        public bool QHCPOCheck(bool store, bool generateErrors)
        {
            // Delegates to the panel's PO number check. store and generateErrors are passed
            // through unchanged.
            return quoteHeaderDealerInterface.VerifyPONumber(store, generateErrors);
        }

        public bool ValidateSubmit()
        {
            // Throws InvalidCastException unless LineItemMasters is an ArrayList at runtime. It
            // also needs m_oQuote to be set.
            return quoteHeaderDealerInterface.ValidateSubmit((ArrayList)m_oQuote.LineItemMasters);
        }

        public void OrderTypeChanged()
        {
            quoteHeaderDealerInterface.OrderTypeChanged();
        }

        /// <summary>
        /// False when no panel exists.
        /// </summary>
        public bool CanHaveCustomerDiscount
        {
            get
            {
                return quoteHeaderDealerInterface != null && quoteHeaderDealerInterface.CanHaveCustomerDiscount;
            }
        }
        /// <summary>
        /// Returns -1 when no panel exists, a value distinct from a real zero discount.
        /// </summary>
        public float CustomerDiscount
        {
            get
            {
                if (quoteHeaderDealerInterface != null)
                {
                    return quoteHeaderDealerInterface.CustomerDiscount;
                }
                else
                {
                    return -1f;
                }
            }
        }

        /// <summary>
        /// Returns -1 when no panel exists, as CustomerDiscount does.
        /// </summary>
        public double Tax1
        {
            get
            {
                if (quoteHeaderDealerInterface != null)
                {
                    return quoteHeaderDealerInterface.Tax1;
                }
                else
                {
                    return -1D;
                }
            }
        }

        /// <summary>
        /// Same -1 result as Tax1 when no panel exists.
        /// </summary>
        public double Tax2
        {
            get
            {
                if (quoteHeaderDealerInterface != null)
                {
                    return quoteHeaderDealerInterface.Tax2;
                }
                else
                {
                    return -1D;
                }
            }
        }

        /// <summary>
        /// Reads the panel's error list without a null check.
        /// </summary>
        public QuoteHeaderErrorList QuoteHeaderErrors
        {
            get
            {
                return quoteHeaderDealerInterface.Errors;
            }
        }

        /// <summary>The header panel when it is the standard BaseQuoteHeader (or one made from it); null for another panel or before one is made.</summary>
        public BaseQuoteHeader BaseCenterpointHeader { get { return quoterHeaderDealerControl1 as BaseQuoteHeader; } }

        /// <summary>
        /// Consumed and then cleared by CreateQuoteHeaderDealerControl when
        /// UsePreloadedBaseQuoteHeader is true. It must be set before AppObject to have any effect.
        /// </summary>
        public BaseQuoteHeader PreloadedBaseQuoteHeader { get; set; }

        /// <summary>
        /// Reset to false after the preloaded panel is taken.
        /// </summary>
        public bool UsePreloadedBaseQuoteHeader { get; set; }

        /// <summary>
        /// Write-only. Assigning it stores the object and creates and wires the panel if none
        /// exists yet.
        /// </summary>
        public ApplicationObject.clsApplicationObject AppObject
        {
            set
            {
                this.appObject = value;
                this.InitQuoteHeaderDealerControl();
            }
        }

        #endregion

        /// <summary>
        /// Does nothing if no panel exists yet.
        /// </summary>
        public void SetShipDateRestrictions()
        {
            if (this.quoteHeaderDealerInterface != null)
                this.quoteHeaderDealerInterface.SetShipDateRestrictions();
        }

        /// <summary>
        /// Uses the panel without a null check.
        /// </summary>
        public void ContactChanged()
        {
            quoteHeaderDealerInterface.ContactChanged();
        }

        /// <summary>
        /// Passes the field name and value to the panel unchanged, without a null check.
        /// </summary>
        public void SetRequiredDataValue(ZALDETIA.CommonLibrary.RequiredDataFieldName FieldName, string Value)
        {
            this.quoteHeaderDealerInterface.SetRequiredDataValue(FieldName, Value);
        }

        /// <summary>
        /// This is a specilized property that to use an instance of something other than programming points
        /// </summary>
        public ProgrammingPoints.AProgrammingPoints AlternateProgrammingPoints { get; set; }
	}
}
