/*
 * Prepares the main window when it loads and connects this form instance to static events raised
 * by the quote, master, header, template and dealer-vendor components. Form1_Load runs in a fixed
 * order: splash screen, title bar rebuild, toolbar captions from configuration, choice of data
 * access, start page, Custom UI Framework subscriptions, static event wiring, optional contact
 * sync, and then the after-launch programming point, which can end the process or open a quote by
 * ID. Subscription tokens kept in fields stop a repeated load from subscribing twice.
 * UnwireStaticEvents detaches the static subscriptions that WireStaticEvents makes by building
 * equal delegates. A cold-start helper process ends itself from the finally block after a fixed
 * wait.
 */
using System;
using System.Drawing;
using System.Reflection;
using System.Resources;
using System.Windows.Forms;

using WeltaRia.ClientApplication.CustomUI;
using WeltaRia.CenterpointResources;
using ZALDETIA.CustomUIFramework;
using ZALDETIA.CustomUIFramework.Events;
using System.Runtime.InteropServices;
using System.Threading;

using ZALDETIA.CenterpointQuoteControls;
using ZALDETIA.UpdatePKBusinessLogic;
using Strings = WeltaRia.CenterpointResources.Strings;

namespace WeltaRia.ClientApplication
{
    public partial class Form1 : System.Windows.Forms.Form
	{
        /// <summary>
        /// Load handler for the main form. Nearly every step reads AppObject.AppConfig and
        /// AppObject.User. Apart from the template-button check, the method reads them without null
        /// checks, so both must be set before the form loads.
        /// </summary>
        private void Form1_Load(object sender, System.EventArgs e)
        {
            //if this is not a coldStart helper, the Logon.exe will show it's own splash screen.
            if (!AppObject.VendorMode &&  !m_bIsColdStartHelper)
            {
                
                // The splash is shown only by the normal interactive instance; vendor-mode
                // instances and cold-start helpers skip it. In this method
                // ApplicationLoading.CloseForm is called only on the cancelled-launch path.
                ApplicationLoading.ShowSplashScreen(Icon, AppObject.AppConfig.ApplicationName, AppObject.AppConfig.DefaultApplicationLoadingImage);
            }
			// The finally block runs even if a step below throws, so a cold-start helper still
			// exits and focus is still requested.
			try
			{
                // The title bar area is rebuilt from scratch: old children are removed and any
                // earlier browser or text control is disposed and nulled, so a second run of this
                // code leaves exactly one title control in panel5.
                panel5.Controls.Clear();
                if (wb1 != null)
                {
                    wb1.Dispose();
                    wb1 = null;
                }
                if (textControl1 != null)
                {
                    textControl1.Dispose();
                    textControl1 = null;
                }
                // There are two title bar styles: an HTML bar in a 50-pixel WebBrowser, or a plain
                // 24-pixel TextControl. After this block exactly one of wb1 and textControl1 is
                // non-null.
                if (AppObject.AppConfig.HtmlTitleBar)
                {
                    panel5.Height = 50;
                    wb1 = new System.Windows.Forms.WebBrowser();
                    // 
                    // wb1
                    // 
                    this.wb1.AllowWebBrowserDrop = false;
                    this.wb1.Dock = System.Windows.Forms.DockStyle.Fill;
                    // Drop, context menu, shortcuts and scrollbars are all turned off, so the
                    // embedded browser acts as a fixed banner rather than a page the user can
                    // navigate.
                    this.wb1.IsWebBrowserContextMenuEnabled = false;
                    this.wb1.Location = new System.Drawing.Point(0, 0);
                    this.wb1.Name = "wb1";
                    this.wb1.Size = new System.Drawing.Size(818, 50);
                    this.wb1.TabIndex = 0;
                    this.wb1.WebBrowserShortcutsEnabled = false;
                    this.wb1.ScrollBarsEnabled = false;
                    panel5.Controls.Add(wb1);
                    // Navigating to about:blank gives the browser an empty document before
                    // Form_UpdateQuoteTitleBar is first called, here with null.
                    wb1.Navigate("about:blank");

                    Form_UpdateQuoteTitleBar(null);
                }
                else
                {
                    // The plain bar takes the system desktop and highlight-text colours, so it
                    // follows the Windows colour scheme.
                    panel5.Height = 24;
                    textControl1 = new DorroTo.TextControl();
                    this.textControl1.BackColor = System.Drawing.SystemColors.Desktop;
                    this.textControl1.Dock = System.Windows.Forms.DockStyle.Fill;
                    this.textControl1.ForeColor = System.Drawing.SystemColors.HighlightText;
                    this.textControl1.Name = "textControl1";
                    this.textControl1.Size = new System.Drawing.Size(818, 24);
                    this.textControl1.TabIndex = 3;
                    panel5.Controls.Add(textControl1);
                }

				//
				// Do any custom items based on configuration settings
				//
                if (this.AppObject != null && this.AppObject.AppConfig != null && this.AppObject.AppConfig.UseQuoteTemplates)
                {
                    // With quote templates enabled, the caption is the resource format string
                    // filled with the configured singular template name. The button is visible but
                    // starts disabled.
                    this.toolBarButtonCreateTemplate.Text = string.Format(Strings.CreateTemplateButton, this.AppObject.AppConfig.SystemNameTemplateSingular);
                    this.toolBarButtonCreateTemplate.Visible = true;
                    this.toolBarButtonCreateTemplate.Enabled = false;
                }
                else
                {
                    this.toolBarButtonCreateTemplate.Visible = false;
                }
				
				// Toolbar captions come from configuration. The contract-adjustment caption is cut
				// to its first 12 characters, so a configured "Contract Adjustments" (20
				// characters) shows as "Contract Adj".
				this.toolBarButtonNewReturn.Text = this.AppObject.AppConfig.NewReturnButtonText;
				this.toolBarButtonContractAdjustment.Text = this.AppObject.AppConfig.ContractAdjustmentsText;
				if (this.toolBarButtonContractAdjustment.Text.Length > 12)
					this.toolBarButtonContractAdjustment.Text = this.toolBarButtonContractAdjustment.Text.Substring(0, 12);


                // The quote control calls back into this form when it needs the return form shown.
                this.m_oQuoteControl.DisplayReturnFormCallback = new MasterControlQoute.DisplayReturnFormCallbackDelegate(DisplayReturnFormCallback);

                // Purchase-order handlers are attached only when all three conditions hold: the
                // user is a manufacturer, the tab is enabled in configuration, and the user fails
                // the HidePurchaseOrdersTab security check. Otherwise these two quote control
                // events get no handler from this form.
                if (this.AppObject.User.Manufacturer && this.AppObject.AppConfig.EnablePurchaseOrdersTab && !this.AppObject.User.ValidateSecurity("HidePurchaseOrdersTab"))
                {
                    this.m_oQuoteControl.DisplayPurchaseOrder += new Action<ZALDETIA.CommonLibrary.Purchasing.POLimitedInfo, bool>(this.DisplayPurchaseOrderFormSimple);
                    this.m_oQuoteControl.LoadPurchaseOrdersForQuote += new Action<string, ZALDETIA.CommonLibrary.Purchasing.POLimitedInfoList>(this.OnLoadPurchaseOrdersForQuote);
                }

                // A null or empty caption leaves the engineering button with its designer text and
                // width.
                if (this.AppObject.AppConfig.EngineeringButtonCaption != null &&
                    this.AppObject.AppConfig.EngineeringButtonCaption.Length > 0)
                {
                    this.toolBarButtonEngineering.Text = this.AppObject.AppConfig.EngineeringButtonCaption;
                    System.Drawing.Graphics g = this.mainMenu1.CreateGraphics();

                    // The width is the measured pixel width of the caption in the button's own
                    // font, truncated to an int. A Graphics object created from mainMenu1 is used
                    // for the measurement.
                    this.toolBarButtonEngineering.Width = (int)g.MeasureString(this.toolBarButtonEngineering.Text, this.toolBarButtonEngineering.Font).Width;
                }

				this.Text = this.AppObject.AppConfig.ApplicationName;
				// The local encryption key is obtained through the programming points and stored
				// on AppObject before any data access object is chosen.
				this.AppObject.LocalDataEncryptionKey = m_oProgrammingPoints.GetLocalDataEncryptionKey(AppObject);
				// Manufacturers use the remote SQL data access; all other users use local data
				// access.
				if (this.fIsManufacturer)
					this.oDataAccess = AppObject.RemoteDataAccessSQL;
				else
					this.oDataAccess = AppObject.LocalDataAccess;

                // Project control events are wired here with a null argument, before the quote
                // control is initialized.
                ProjectControlWireUpEvents(null);

				//
				//  Set properties on the masterControl
				//
				string sFolder = AppObject.AppConfig.HideStartPageTab ? string.Empty : m_oProgrammingPoints.GetStartPage(AppObject, this.DefaultStartUrl);

                // sFolder is empty when the configuration hides the start page tab; otherwise the
                // programming points supply it, given DefaultStartUrl. The quote control is
                // initialized before its CheckDirtyQuote and LoadQuote events are subscribed.
                this.m_oQuoteControl.InitializeAndDisplayStartPage(AppObject, ContactsObject, m_oQVH, m_oProgrammingPoints, sFolder);
                this.m_oQuoteControl.CheckDirtyQuote += new QuoteControl.OnCheckDirtyQuote(CheckDirtyQuote);
                this.m_oQuoteControl.LoadQuote += new QuoteControl.OnLoadQuote(LoadQuoteFromQuoteControlRequest);


				//
				// Subscribe to ZALDETIA CustomUIFramework Events, if enabled
				//
				if (m_oCreateAltEventToken == null)
				{
					// Each Custom UI Framework event below follows one pattern: subscribe only
					// while its token field is null, and only if GetCustomUIFrameworkInstance
					// returns an instance. A stored token blocks a duplicate subscription on a
					// later load. If no framework instance exists, the token stays null and no
					// subscription is made.
					ABootstrapper oCustomUIFramework = m_oProgrammingPoints.GetCustomUIFrameworkInstance();

					if (oCustomUIFramework != null)
					{
						// Subscribe returns a token, which is kept in the field so the guard above
						// can see that the subscription exists.
						m_oCreateAltEventToken = oCustomUIFramework.GlobalEventAggregator.GetEvent<CreateAlternateFromCustomRegionEvent>()
							.Subscribe(OnCreateAlternateFromCustomUI);
					}
				}

				// Copy requests use the same guard. The framework instance is fetched again for
				// each event rather than shared.
				if (m_oCopyQuoteEventToken == null)
				{
					ABootstrapper oCustomUIFramework = m_oProgrammingPoints.GetCustomUIFrameworkInstance();

					if (oCustomUIFramework != null)
					{
						m_oCopyQuoteEventToken = oCustomUIFramework.GlobalEventAggregator.GetEvent<CopyQuoteFromCustomRegionEvent>()
							.Subscribe(OnCopyQuoteFromCustomUI);
					}
				}
				
				if (m_oSendQuoteEventToken == null)
				{
					ABootstrapper oCustomUIFramework = m_oProgrammingPoints.GetCustomUIFrameworkInstance();

					if (oCustomUIFramework != null)
					{
						m_oSendQuoteEventToken = oCustomUIFramework.GlobalEventAggregator.GetEvent<SendQuoteFromCustomRegionEvent>()
							.Subscribe(OnSendQuoteFromCustomUI);
					}
				}

				if (m_oSuggestionTriggeredActionEventToken == null)
				{
					ABootstrapper oCustomUIFramework = m_oProgrammingPoints.GetCustomUIFrameworkInstance();

					if (oCustomUIFramework != null)
					{
						m_oSuggestionTriggeredActionEventToken = oCustomUIFramework.GlobalEventAggregator.GetEvent<SuggestionTriggeredActionFromCustomRegionEvent>()
							.Subscribe(OnSuggestionTriggeredActionEventFromCustomUI);
					}
				}

                // Refresh requests can come from two aggregators. The programming-points
                // subscription is made whenever the token is null. When a Custom UI Framework
                // instance also exists, a second subscription is made and its token overwrites the
                // first, so the field then holds only the Custom UI token.
                if (m_oRefreshQuoteDisplayEventToken == null)
                {
                    m_oRefreshQuoteDisplayEventToken = m_oProgrammingPoints.GlobalEventAggregator.GetEvent<RefreshQuoteDisplayFromCustomRegionEvent>()
                        .Subscribe(OnRefreshQuoteDisplayFromProgrammingPoints);

                    ABootstrapper oCustomUIFramework = m_oProgrammingPoints.GetCustomUIFrameworkInstance();
                    if (oCustomUIFramework != null)
                    {
                        m_oRefreshQuoteDisplayEventToken = oCustomUIFramework.GlobalEventAggregator.GetEvent<RefreshQuoteDisplayFromCustomRegionEvent>()
                            .Subscribe(OnRefreshQuoteDisplayFromCustomUI);
                    }
                }
				// Print and save-as requests from custom regions follow the same guarded pattern.
				if (m_oPrintQuoteEventToken == null)
				{
					ABootstrapper oCustomUIFramework = m_oProgrammingPoints.GetCustomUIFrameworkInstance();

					if (oCustomUIFramework != null)
					{
						m_oPrintQuoteEventToken = oCustomUIFramework.GlobalEventAggregator.GetEvent<PrintQuoteFromCustomRegionEvent>()
							.Subscribe(OnPrintQuoteFromCustomUI);
					}
				}

				
				if (m_oSaveAsQuoteEventToken == null)
				{
					ABootstrapper oCustomUIFramework = m_oProgrammingPoints.GetCustomUIFrameworkInstance();

					if (oCustomUIFramework != null)
					{
						m_oSaveAsQuoteEventToken = oCustomUIFramework.GlobalEventAggregator.GetEvent<SaveAsQuoteFromCustomRegionEvent>()
							.Subscribe(SaveAsQuoteFromCustomUI);
					}
				}

                // Toolbar button state is computed here, after the quote control and every
                // subscription above are in place.
                this.Current_UpdateToolbarButtons(null);

                // With customer system user IDs, the status bar shows "First Last - Role".
                // Otherwise it shows "UserName - Group", with the group name looked up through
                // DataAccess by user ID.
                if (this.AppObject.AppConfig.UseCustomerSystemUserID)
                {
                    this.toolStripStatusLabelUser.Text = this.AppObject.User.CustomerSystemUserFirstName + " " + this.AppObject.User.CustomerSystemUserLastName + " - " + this.AppObject.User.CustomerSystemUserRole;
                }
                else
                    this.toolStripStatusLabelUser.Text = this.AppObject.User.UserName + " - " + this.AppObject.DataAccess.GetGroupNameForUser(AppObject.User.UserID);
            
                // The application object raises FireAcquireDirtyQuoteData, and this form handles
                // it.
                AppObject.FireAcquireDirtyQuoteData += new ZALDETIA.ApplicationObject.clsApplicationObject.AquireDirtyQuoteData(AppObject_FireAcquireDirtyQuoteData);

				// Static events are wired after the instance subscriptions. Because the events are
				// static, the attached handlers keep this form reachable until UnwireStaticEvents
				// removes them.
				WireStaticEvents();

                // Contacts are synced only for non-manufacturers, and only when server contacts
                // are enabled, the user passes the UseServerContacts security check and the
                // network is available.
                if (!fIsManufacturer && AppObject.AppConfig.UseServerContacts && AppObject.User.ValidateSecurity("UseServerContacts") && AppObject.NetworkIsAvailable)
                {
                    new ZALDETIA.Contacts.clsContacts(m_oProgrammingPoints, AppObject).PerformContactSync();
                }
				
				// m_bLoaded becomes true before the after-launch programming point runs, so it is
				// already set when that point runs, including on the path that cancels the launch.
				m_bLoaded = true;

                if (AppObject.AppConfig.CreateUserInfoFile)
                {
                    CreateUserInfoFile();
                }

				//
				//	After Launch Point
				//
				m_oLaunchCenterpointInfo = new ProgrammingPoints.AfterLaunchCenterpointInfo(AppObject);
				// The programming point reports back through m_oLaunchCenterpointInfo.
				// CancelLaunch, Exception, ErrorMessage and LaunchQuoteID are read after it
				// returns.
				m_oProgrammingPoints.AfterLaunchCenterpoint(m_oLaunchCenterpointInfo);
                
				//
				//	Check if we need to cancel the launch
				//
				if (m_oLaunchCenterpointInfo.CancelLaunch == true)
				{
                    // The splash is closed first, so it is gone before any error dialog opens.
                    ApplicationLoading.CloseForm();

					// An Exception takes precedence over ErrorMessage and only one of them is
					// shown. With neither set, the process exits with no message.
					if (m_oLaunchCenterpointInfo.Exception != null)
					{
						using (ZALDETIA.Errorhandler.ErrorHandler frmErrorHdlr = new ZALDETIA.Errorhandler.ErrorHandler(m_oLaunchCenterpointInfo.Exception))
						{
							frmErrorHdlr.ShowDialog(this);
						}
					}
					else
					{
						if (!string.IsNullOrEmpty(m_oLaunchCenterpointInfo.ErrorMessage))
						{
							MessageBox.Show(m_oLaunchCenterpointInfo.ErrorMessage, "Error");
						}
					}
					// The process ends with exit code 0 even though the launch was cancelled.
					Environment.Exit(0);            //canceling the launch, we need to exit
				}
				else
				{
					// A non-empty LaunchQuoteID is wrapped in a one-item archive list and passed
					// to the project control's quote search.
					if (m_oLaunchCenterpointInfo.LaunchQuoteID != Guid.Empty)
					{
						ZALDETIA.CommonLibrary.Quotation.QuoteArchiveBaseList lstQuoteArchiveBase = new ZALDETIA.CommonLibrary.Quotation.QuoteArchiveBaseList();
						lstQuoteArchiveBase.Add(new ZALDETIA.CommonLibrary.Quotation.QuoteArchiveBase(m_oLaunchCenterpointInfo.LaunchQuoteID, false));

						this.projectControl1.FindQuote(lstQuoteArchiveBase, true, false, false);

                        // When AutoLoadFromQuoteSearch is off, the quote is also selected
                        // explicitly. When it is on, no explicit selection is made here.
                        if (!AppObject.AppConfig.AutoLoadFromQuoteSearch)
                        {
                            this.projectControl1.SelectQuote(m_oLaunchCenterpointInfo.LaunchQuoteID, true);
                        }
					}
				}

				// The vendor host object is created only in vendor mode, after the launch quote
				// has been handled.
				if (AppObject.VendorMode)
					CreateVendorHostObject();

				//
				// Write Out performance data on how long the app took to start
				//
				WriteStartupPerformanceData();
			}
			finally
			{
                // In cold-start helper mode, the UI thread is blocked for 30000 ms (30 seconds)
                // and then the process ends, whether or not the load succeeded.
                if(m_bIsColdStartHelper) {
                    //Sleep for 30 seconds and then kill the coldStart helper
                    System.Threading.Thread.Sleep(30000);
                    Environment.Exit(0);
                }

				// Focus is pulled to this process only outside vendor mode.
				if (!AppObject.VendorMode)
					this.SetFocusToOurProcess();
			}
		}

	    #region Events
        /// <summary>
        /// Attaches this form's handlers to static events on the quote, master, header, history,
        /// notes, billing, workflow, template and dealer-vendor classes, and then to the
        /// multi-level BOM viewer. Because the events are static, each call adds a further copy of
        /// every handler, so calling it twice makes each handler run twice per event.
        /// </summary>
        private void WireStaticEvents()
        {
            // QuoteControl's static events carry quote actions (save, close, certify, contract,
            // book, order, engineer, print, lead time, open) to handlers on this form.
            QuoteControl.Form_UpdateAfterQuoteChange += new EventHandler(OnUpdateAfterQuoteChange);
            QuoteControl.Current_SaveQuote += new EventHandler<ZALDETIA.CommonLibrary.SaveQuoteEventArgs>(OnCurrentSaveQuote);
            QuoteControl.Current_CloseQuote += new EventHandler(OnCurrentCloseQuote);
            QuoteControl.CloseAllButThis += new EventHandler(OnCloseAllButThis);
            QuoteControl.Current_CertifyQuote += new EventHandler(OnCurrentCertifyQuote);
            QuoteControl.Current_ContractQuote += new EventHandler(OnCurrentContractQuote);
            QuoteControl.Current_BookQuote += new EventHandler(OnCurrentBookQuote);
            QuoteControl.Current_OrderQuote += new EventHandler(OnCurrentOrderQuote);
            QuoteControl.Current_EngineerQuote += new EventHandler(OnCurrentEngineerQuote);
            QuoteControl.Current_PrintQuote += new EventHandler(OnPrintQuote);
            QuoteControl.Current_LeadTimeQuote += new EventHandler(OnCurrentLeadTimeQuote);
            QuoteControl.EngineerOrderDelegate += new WeltaRia.SpecialOrder.OnQuoteReadyForOrder(CustomProcessDoOrder);
            QuoteControl.Current_OpenQuote += new QuoteControl.OnOpenQuote(OnCurentOpenQuote);

            // QuoteSetDirty from many controls across the tabs, and from clsQuotation, all feeds
            // into the single Current_DirtyQuote handler.
            MasterControl.QuoteSetDirty += new MasterControl.OnQuoteSetDirtyHandler(Current_DirtyQuote);
            // CustomProcessDoOrder is attached to both QuoteControl and MasterControl. Likewise,
            // OnPrintQuote and OnCurrentSaveQuote each serve more than one source.
            MasterControl.EngineerOrderDelegate += new WeltaRia.SpecialOrder.OnQuoteReadyForOrder(CustomProcessDoOrder);
            MasterControl.LaunchTracking += new MasterControl.OnLaunchTrackingHandler(MasterControl_LaunchTracking);
            MasterControl.PrintQuote += new EventHandler(OnPrintQuote);
            MasterControl.SaveQuote += new EventHandler<ZALDETIA.CommonLibrary.SaveQuoteEventArgs>(OnCurrentSaveQuote);

            // DoProjectSearch handles project searches from both MasterControl and
            // QuoteHeaderControl2.
            MasterControl.ProjectSearch += new ZALDETIA.QuoteDataControl.OnProjectSearchHandler(DoProjectSearch);
			
			//
			// 	Custom Order Tab
			//
            ZALDETIA.CenterpointUI.CustomOrderVerificationControl.QuoteSetDirty += new ZALDETIA.CenterpointUI.CustomOrderVerificationControl.OnQuoteSetDirtyHandler(Current_DirtyQuote);
			// The custom order tab uses the same CheckDirtyQuote handler that Form1_Load attaches
			// to the quote control instance.
			ZALDETIA.CenterpointUI.CustomOrderVerificationControl.CheckDirtyQuote += new ZALDETIA.CenterpointUI.CustomOrderVerificationControl.OnCheckDirtyQuote(CheckDirtyQuote);

			//
			//  Summary Tab
			//
			MasterControlQoute.QuoteSetDirty += new MasterControlQoute.OnQuoteSetDirtyHandler(Current_DirtyQuote);
            QuoteHeaderControl.QuoteSetDirty += new QuoteHeaderControl.OnQuoteSetDirtyHandler(Current_DirtyQuote);

			//
			//  Quote Details Tab (Quote Header)
			//
			QuoteHeaderControl2.QuoteSetDirty += new QuoteHeaderControl2.OnQuoteSetDirtyHandler(Current_DirtyQuote);
			// Project changes made in the quote details header go to ChangeProject.
			QuoteHeaderControl2.ProjectChanged += new ZALDETIA.CommonLibrary.Quotation.ProjectData.OnChangeProjectHandler(ChangeProject);
			QuoteHeaderControl2.ProjectSearch += new ZALDETIA.QuoteDataControl.OnProjectSearchHandler(DoProjectSearch);

			//
			// 	Quote History Tab
			//
			MasterControlQuoteHistory.QuoteSetDirty += new MasterControlQuoteHistory.OnQuoteSetDirtyHandler(Current_DirtyQuote);
            // The history tab asks this form through IsQuoteOpen.
            MasterControlQuoteHistory.IsQuoteOpen += new MasterControlQuoteHistory.OnIsQuoteOpenHandler(IsQuoteOpen);

			//
			//  Notes Tab
			//
            NotesControl.QuoteSetDirty += new NotesControl.OnQuoteSetDirtyHandler(Current_DirtyQuote);

			//
			//	Billing Info Tab
			//
            MasterControlQuoteBillingInfo.QuoteSetDirty += new MasterControlQuoteBillingInfo.OnQuoteSetDirtyHandler(Current_DirtyQuote);
			MasterControlQuoteBillingInfo.ReopenQuote += new MasterControlQuoteBillingInfo.OnReopenQuoteHandler(Current_ReopenQuote);

			//
			//	Admin Tab
			//

            MasterControl.SaveCurrentQuote += new CommonLibrary.OnSaveCurrentQuote(Current_SaveQuote);

            // Current_SaveQuote handles both MasterControl.SaveCurrentQuote and
            // WorkflowQueueControl.QuoteSave.
            WorkflowQueueControl.QuoteSetDirty += new WorkflowQueueControl.OnQuoteSetDirtyHandler(Current_DirtyQuote);
            WorkflowQueueControl.QuoteSave += new WorkflowQueueControl.OnQuoteSaveHandler(Current_SaveQuote);
           
            ZALDETIA.CommonLibrary.Quotation.clsQuotation.QuoteSetDirty += new ZALDETIA.CommonLibrary.Quotation.clsQuotation.OnQuoteSetDirtyHandler(Current_DirtyQuote);
            MasterControl.UpdateServiceOrder += new MasterControl.OnUpdateServiceOrderHandler(OnUpdateServiceOrder);
            MasterControl.GetParentQuote += new MasterControl.OnGetParentQuoteHandler(GetParentQuote);
            MasterControl.OrderQuote += new MasterControl.OnOrderQuoteHandler(OnOrderQuote);
            // MasterControl can ask this process for focus through SetFocusToOurProcess, the same
            // method Form1_Load calls in its finally block.
            MasterControl.OnSetFocusToThisProcess += new SetFocusToThisProcess(this.SetFocusToOurProcess);
            MasterControl.ChangeLineItemCancelledStatus += new MasterControl.LineItemCancelledStatusChange(this.OnLineItemCancelledStatusChange);

            //0725 we need to wire the QuoteSetDirty delegate

            CustomItemsControl.QuoteSetDirty += new CustomItemsControl.OnQuoteSetDirtyHandler(this.Current_DirtyQuote);

            MasterControl.OpenAssessmentForm += new MasterControl.OnOpenAssessmentFormHandler(MasterControl_OpenAssessmentForm);
            MasterControl.OpenMyBuildForm += new MasterControl.OnOpenMyBuildForm(MasterControl_OpenMyBuildForm);

            // Template creation raises static events for copying vendor quotes, importing quotes
            // without children, and saving. The last of these goes to the shared
            // OnCurrentSaveQuote handler.
            CreateFromTemplateShared.CopyVendorQuotes += new CreateFromTemplateShared.CopyVendorQuotesHandler(this.CopyDealerVendorQuotes);
            CreateFromTemplateShared.ImportQuotesNoChildren += new CreateFromTemplateShared.OnImportQuotesNoChildrenHandler(this.OnImportQuotesNoChildren);
            CreateFromTemplateShared.Current_SaveQuote += new EventHandler<ZALDETIA.CommonLibrary.SaveQuoteEventArgs>(OnCurrentSaveQuote);
            DealerVendorHelperFunctions.ServiceLineChangeQuantity += new DealerVendorHelperFunctions.ServiceLineChangeQuantityHandler(OnServiceLineChangeQuantity);
            
            // Dealer-vendor process start and stop notifications are attached here.
            DealerVendorProcess.ProcessStarted += new ProcessStartedHandler(this.DealerVendor_ProcessStarted);
            DealerVendorProcess.ProcessStopped += new ProcessStoppedHandler(this.DealerVendor_ProcessStopped);

            // The BOM viewer delegates are wired last, after all other static events.
            WireMultiLevelBomViewerDelegates();
        }

        /// <summary>
        /// Detaches handlers from the static events. Each -= builds a new delegate; C# delegate
        /// equality compares target and method, so the new delegate removes the matching
        /// subscription for this form instance. Removing a handler that was never added does
        /// nothing.
        /// </summary>
        public void UnwireStaticEvents()
        {
            // Removals follow the wiring order and the same grouping by source class and tab.
            QuoteControl.Form_UpdateAfterQuoteChange -= new EventHandler(OnUpdateAfterQuoteChange);

            QuoteControl.Current_SaveQuote -= new EventHandler<ZALDETIA.CommonLibrary.SaveQuoteEventArgs>(OnCurrentSaveQuote);
            QuoteControl.Current_CloseQuote -= new EventHandler(OnCurrentCloseQuote);
            QuoteControl.CloseAllButThis -= new EventHandler(OnCloseAllButThis);
            QuoteControl.Current_CertifyQuote -= new EventHandler(OnCurrentCertifyQuote);
            QuoteControl.Current_ContractQuote -= new EventHandler(OnCurrentContractQuote);
            QuoteControl.Current_BookQuote -= new EventHandler(OnCurrentBookQuote);
            QuoteControl.Current_OrderQuote -= new EventHandler(OnCurrentOrderQuote);
            QuoteControl.Current_EngineerQuote -= new EventHandler(OnCurrentEngineerQuote);
            QuoteControl.Current_PrintQuote -= new EventHandler(OnPrintQuote);
            QuoteControl.Current_LeadTimeQuote -= new EventHandler(OnCurrentLeadTimeQuote);
            QuoteControl.EngineerOrderDelegate -= new WeltaRia.SpecialOrder.OnQuoteReadyForOrder(CustomProcessDoOrder);

            MasterControl.QuoteSetDirty -= new MasterControl.OnQuoteSetDirtyHandler(Current_DirtyQuote);
            MasterControl.EngineerOrderDelegate -= new WeltaRia.SpecialOrder.OnQuoteReadyForOrder(CustomProcessDoOrder);
            MasterControl.LaunchTracking -= new MasterControl.OnLaunchTrackingHandler(MasterControl_LaunchTracking);
            MasterControl.PrintQuote -= new EventHandler(OnPrintQuote);
            MasterControl.SaveQuote -= new EventHandler<ZALDETIA.CommonLibrary.SaveQuoteEventArgs>(OnCurrentSaveQuote);

            MasterControl.ProjectSearch -= new ZALDETIA.QuoteDataControl.OnProjectSearchHandler(DoProjectSearch);

            //
            // 	Custom Order Tab
            //
            ZALDETIA.CenterpointUI.CustomOrderVerificationControl.QuoteSetDirty -= new ZALDETIA.CenterpointUI.CustomOrderVerificationControl.OnQuoteSetDirtyHandler(Current_DirtyQuote);
            ZALDETIA.CenterpointUI.CustomOrderVerificationControl.CheckDirtyQuote -= new ZALDETIA.CenterpointUI.CustomOrderVerificationControl.OnCheckDirtyQuote(CheckDirtyQuote);

            //
            //  Summary Tab
            //
            MasterControlQoute.QuoteSetDirty -= new MasterControlQoute.OnQuoteSetDirtyHandler(Current_DirtyQuote);
            QuoteHeaderControl.QuoteSetDirty -= new QuoteHeaderControl.OnQuoteSetDirtyHandler(Current_DirtyQuote);

            //
            //  Quote Details Tab (Quote Header)
            //
            QuoteHeaderControl2.QuoteSetDirty -= new QuoteHeaderControl2.OnQuoteSetDirtyHandler(Current_DirtyQuote);
            QuoteHeaderControl2.ProjectChanged -= new ZALDETIA.CommonLibrary.Quotation.ProjectData.OnChangeProjectHandler(ChangeProject);
            QuoteHeaderControl2.ProjectSearch -= new ZALDETIA.QuoteDataControl.OnProjectSearchHandler(DoProjectSearch);

            //
            // 	Quote History Tab
            //
            MasterControlQuoteHistory.QuoteSetDirty -= new MasterControlQuoteHistory.OnQuoteSetDirtyHandler(Current_DirtyQuote);
            MasterControlQuoteHistory.IsQuoteOpen -= new MasterControlQuoteHistory.OnIsQuoteOpenHandler(IsQuoteOpen);

            //
            //  Notes Tab
            //
            NotesControl.QuoteSetDirty -= new NotesControl.OnQuoteSetDirtyHandler(Current_DirtyQuote);

            //
            //	Billing Info Tab
            //
            MasterControlQuoteBillingInfo.QuoteSetDirty -= new MasterControlQuoteBillingInfo.OnQuoteSetDirtyHandler(Current_DirtyQuote);
            MasterControlQuoteBillingInfo.ReopenQuote -= new MasterControlQuoteBillingInfo.OnReopenQuoteHandler(Current_ReopenQuote);

            //
            //	Admin Tab
            //

            MasterControl.SaveCurrentQuote -= new CommonLibrary.OnSaveCurrentQuote(Current_SaveQuote);

            WorkflowQueueControl.QuoteSetDirty -= new WorkflowQueueControl.OnQuoteSetDirtyHandler(Current_DirtyQuote);
            WorkflowQueueControl.QuoteSave -= new WorkflowQueueControl.OnQuoteSaveHandler(Current_SaveQuote);
            ZALDETIA.CommonLibrary.Quotation.clsQuotation.QuoteSetDirty -= new ZALDETIA.CommonLibrary.Quotation.clsQuotation.OnQuoteSetDirtyHandler(Current_DirtyQuote);
            MasterControl.UpdateServiceOrder -= new MasterControl.OnUpdateServiceOrderHandler(OnUpdateServiceOrder);
            MasterControl.GetParentQuote -= new MasterControl.OnGetParentQuoteHandler(GetParentQuote);
            MasterControl.OrderQuote -= new MasterControl.OnOrderQuoteHandler(OnOrderQuote);
            MasterControl.OnSetFocusToThisProcess -= new SetFocusToThisProcess(this.SetFocusToOurProcess);
            MasterControl.ChangeLineItemCancelledStatus -= new MasterControl.LineItemCancelledStatusChange(this.OnLineItemCancelledStatusChange);
            CustomItemsControl.QuoteSetDirty -= new CustomItemsControl.OnQuoteSetDirtyHandler(this.Current_DirtyQuote);
            MasterControl.OpenMyBuildForm -= new MasterControl.OnOpenMyBuildForm(MasterControl_OpenMyBuildForm);
            MasterControl.OpenAssessmentForm -= new MasterControl.OnOpenAssessmentFormHandler(MasterControl_OpenAssessmentForm);
            CreateFromTemplateShared.CopyVendorQuotes -= new CreateFromTemplateShared.CopyVendorQuotesHandler(this.CopyDealerVendorQuotes);
            CreateFromTemplateShared.ImportQuotesNoChildren -= new CreateFromTemplateShared.OnImportQuotesNoChildrenHandler(this.OnImportQuotesNoChildren);
            CreateFromTemplateShared.Current_SaveQuote -= new EventHandler<ZALDETIA.CommonLibrary.SaveQuoteEventArgs>(OnCurrentSaveQuote);
            DealerVendorHelperFunctions.ServiceLineChangeQuantity -= new DealerVendorHelperFunctions.ServiceLineChangeQuantityHandler(OnServiceLineChangeQuantity);

            // The BOM viewer delegates are unwired last, matching their position in
            // WireStaticEvents.
            UnwireMultiLevelBomViewerDelegates();
        }

        #endregion
	}
}
