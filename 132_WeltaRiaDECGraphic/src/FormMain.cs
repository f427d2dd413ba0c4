using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.BusinessLogic;
using WeltaRia.DEC;
using WeltaRia.Data;
using WeltaRia.DECGraphic.DecGraphicResources;
using WeltaRia.UI;
using WeltaRia.Wrap;
using ZALDETIA.User;
using DorroTo.RenderControl;
using DECResources = WeltaRia.DEC.DECResources;
using TerminalServer = ZALDETIA.CommonLibrary.TerminalServer.TerminalServer;


namespace WeltaRia.DECGraphic
{
	using Point = System.Drawing.Point;

	/// <summary>
	/// Summary description for FormMain.
	/// </summary>
	public partial class FormMain : System.Windows.Forms.Form, IDecInterface
	{
		/// <summary>
		/// Help file assigned to hpHelpProvider.HelpNamespace in the constructor, so F1 and the
		/// title-bar help button open it.
		/// </summary>
		const string HELP_FILE_NAME = "CenterPoint.chm";
		/// <summary>
		/// Keyword passed to SetHelpKeyword for this form, so help opens on this topic instead of
		/// the file's default page.
		/// </summary>
		const string HELP_FILE_TOPIC = "CenterPoint/Graphic_Configurator/The_Graphical_Configurator1.htm";
        /// <summary>
        /// Configuration supplied by the caller. Nearly every method reads the window group,
        /// AppConfig, User and DataAccess through it, so it must be set before any other
        /// constructor step that touches them.
        /// </summary>
        private DecGraphicConfiguration m_oDECConfiguration;
		private ConfiguratorAppObject m_oConfigApp;
		private ApplicationPrefs m_oAppPrefs;
		/// <summary>
		/// Raised by CheckButtons while it copies the window group's custom-process flag into
		/// checkSpecial. checkSpecial_CheckedChanged checks it, so that programmatic sync does not
		/// write the flag back and start another UpdateTheWorld, which would call CheckButtons
		/// again.
		/// </summary>
		private bool m_bLoadingCheck = false;
		/// <summary>
		/// True from the constructor until the first Shown event. It makes the first-question
		/// auto-selection and the launch limitation run only once, even if Shown fires again.
		/// </summary>
		private bool m_bFirstLoad;
        private System.Windows.Forms.ToolTip ttpDecInfo;
		/// <summary>
		/// Form size from the designer, captured before the constructor replaces Size with the
		/// screen bounds for a maximized start. FormMain_Load puts it back.
		/// </summary>
		private Size m_oDefaultSize;
		/// <summary>
		/// Saved maximized state from preferences. The constructor uses it to choose WindowState
		/// and Size, and FormMain_Load uses it again to restore m_oDefaultSize.
		/// </summary>
		private bool m_bInitiallyMaximized;
		private System.ComponentModel.IContainer components;
        /// <summary>
        /// Holds the windowset ID when exactly one windowset is selected, and Guid.Empty otherwise.
        /// It is set in unitAndPricingControl_SelectUnit and read by the parts, change-unit and
        /// delete-unit handlers, each of which does nothing useful while it is empty.
        /// </summary>
        private System.Guid m_gCurrentID = System.Guid.Empty;
        /// <summary>
        /// Passed to answerControl1.SelectData. answerControl1_PropertyChanged sets it to false
        /// around its F8 advance so the next question's answers load synchronously before focus
        /// moves.
        /// </summary>
        private bool m_bUseThreadForAnswers = true;
        /// <summary>
        /// Set from the CreateCustomMulledUnit right, or from the debug flag when there is no user,
        /// and then OR'd with the sunroom flag. It gates the side-by-side add workflow and whether
        /// Accept stays enabled when custom mull units exist.
        /// </summary>
        private bool m_bCreateCustomMulledUnit = false;
        /// <summary>
        /// Set from the user's HideConfiguratorViewDataButton right. CheckButtons uses it to show
        /// or hide btnViewAll on every refresh, not just at load.
        /// </summary>
        private bool m_bShowViewData = true;
        /// <summary>
        /// Starts as Cancel. DoAccept sets Accept, the accept menu items may upgrade it to
        /// AcceptNew or AcceptCopy, btnParts_Click sets SwitchConfigurator, and a cancelled close
        /// resets it to Cancel.
        /// </summary>
        private WeltaRia.DEC.DecDialogResults m_eDecResult = WeltaRia.DEC.DecDialogResults.Cancel;
        /// <summary>
        /// Assigned only by btnParts_Click, in the form "TREEID&lt;n&gt;|WSID&lt;n&gt;", for a
        /// caller that switches to the part configurator.
        /// </summary>
        private string m_sQuickCodeForSwitch;
        /// <summary>
        /// Assigned only together with m_sQuickCodeForSwitch, always to ConfiguratorTypes.Part.
        /// </summary>
        private ZALDETIA.CommonLibrary.ConfiguratorTypes m_TypeForSwitch;
        /// <summary>
        /// Set by the prop list's FoundNextAutoAdvanceControl event. The no-next handler shows the
        /// completion indication only while this is true and then clears it, so the indication
        /// appears once per run of auto-advance.
        /// </summary>
        private bool m_FoundAutoAdvanceControl;
        /// <summary>
        /// Counter passed by ref to ApplyWindowAndGrillePreferencesToWindowset each time a unit is
        /// added. It accumulates over the session and is exposed through GrillePrefsUsed.
        /// </summary>
        private int m_iGrillePrefsUsed;
        /// <summary>
        /// Window-preference counterpart of m_iGrillePrefsUsed, accumulated the same way and
        /// exposed through WindowPrefsUsed.
        /// </summary>
        private int m_iWindowPrefsUsed;
        /// <summary>
        /// Loaded from preferences, changed in the options dialog, and saved on an OK close.
        /// UpdateDrawControl passes it to BusinessLogicDEC.ShowDimensions to decide whether the
        /// drawing shows dimensions.
        /// </summary>
        private bool m_bShowSimpleUnitDimensions = false;
        private System.Windows.Forms.ContextMenu contextMenuDEC;
        private System.Windows.Forms.MenuItem menuItemFlatBOM;
        private System.Windows.Forms.ContextMenu contextOther;
        private System.Windows.Forms.MenuItem menuItem1;
        private System.Windows.Forms.MenuItem menuItemExportUnit;
        private System.Windows.Forms.MenuItem menuItemExportToFile;
        private System.Windows.Forms.MenuItem menuItemExportToClip;
        private System.Windows.Forms.MenuItem menuItemImportUnit;
        private System.Windows.Forms.MenuItem menuItemImportFromFile;
        private System.Windows.Forms.MenuItem menuItemImportFromClip;
        private System.Windows.Forms.MenuItem menuItemCompareUnit;
        private System.Windows.Forms.MenuItem menuItem4;
        private System.Windows.Forms.MenuItem menuItemMultiBomText;
        private System.Windows.Forms.MenuItem menuItemMultiBomForm;
        private System.Windows.Forms.MenuItem menuItemMultiBomXml;
        private WeltaRia.Wrap.WrapDrawControl wrapDrawControl1;
        /// <summary>
        /// Optional limitation from the caller. FormMain_Shown handles it once as if the user had
        /// double-clicked it, which opens the form focused on that problem.
        /// </summary>
        private Limitations m_oLimitation;
        /// <summary>
        /// Business-logic helper created in the constructor with the config app. It supplies BOM,
        /// description, pricing and custom-line checks and applies preferences to added units.
        /// </summary>
        WeltaRia.BusinessLogic.BusinessLogicDEC m_oBusinessLogicDEC;
        private System.Windows.Forms.MenuItem menuItemViewPrice;
        private System.Windows.Forms.MenuItem menuItemDPRating;
        private System.Windows.Forms.MenuItem mnuViewSizingCalculations;
        private System.Windows.Forms.MenuItem mnuContextMenuDECWindowInformation;
        private System.Windows.Forms.MenuItem menuItemCounters;
        private Panel panelLowerButtons;
        private Button btnParts;
        private Button btnViewAll;
        private Button butOther;
        private Button butView;
        private Button btnCancel;
        private ZALDETIADropDownButton btnAccept;
        private TextBox textQuantity;
        private Label lblQty;
        private CheckBox checkSpecial;
        #region Properties

        /// <summary>
        /// Quote supplied by the caller. It is handed only to unitAndPricingControl1.Initialize.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote;

        /// <summary>
        /// Private wrapper over m_oQuote, used by the constructor to store the quote.
        /// </summary>
        private clsQuotation Quote
        {
            get { return m_oQuote; }
            set { m_oQuote = value; }
        }

		#endregion
		#region Events
		#region Form Events
		#region Constructors / Desctructors

		/// <summary>
		/// Steps run in dependency order. Designer controls exist first, then configuration fields,
		/// then event wiring and visibility rules, then saved layout, then limitations and buttons,
		/// and finally the first full refresh with drawing updates suspended. oLimitation may be
		/// null.
		/// </summary>
		public FormMain(DecGraphicConfiguration DECConfiguration, ConfiguratorAppObject oConfigApp, clsQuotation quote, Limitations
            oLimitation = null)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// Both help calls must follow InitializeComponent, because hpHelpProvider is created
			// there.
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);

			//Hardcode the tags
			miDefaultAcceptClose.Tag = ApplicationPrefs.DECAcceptActions.AcceptClose;
			// Tags map each default-accept item to its enum value. miDefaultAcceptOption_Click
			// casts the Tag straight back, so each of the three items must have one before a click
			// can happen.
			miDefaultAcceptCopy.Tag = ApplicationPrefs.DECAcceptActions.AcceptCopy;
			miDefaultAcceptNew.Tag = ApplicationPrefs.DECAcceptActions.AcceptNew;

            // Created before any field that UpdateTheWorld or the menu handlers read through it.
            m_oBusinessLogicDEC = new WeltaRia.BusinessLogic.BusinessLogicDEC(oConfigApp, false);

            this.m_oDECConfiguration = DECConfiguration;
			this.m_oConfigApp = oConfigApp;
            this.m_oLimitation = oLimitation;
		
            this.Quote = quote;

            this.m_bUseThreadForAnswers = true;

            // With a user, the custom-mull right comes from that user's security. Without a user,
            // it falls back to the configuration's debug flag.
            if (this.m_oDECConfiguration.User != null)
            {
                this.m_bCreateCustomMulledUnit = this.m_oDECConfiguration.User.ValidateSecurity("CreateCustomMulledUnit");
            }
            else
            {
                this.m_bCreateCustomMulledUnit = this.m_oDECConfiguration.Debug;
            }

            // Inside the sunroom configurator the custom-mull permission is always granted,
            // whatever the user check returned.
            this.m_bCreateCustomMulledUnit |= m_oDECConfiguration.DataAccess.InSunRoomConfigurator;

			// Drawing colours and fill options are copied from AppConfig before
			// drawControl1.Initialize runs in InitializeControls.
			drawControl1.HotColor = m_oDECConfiguration.AppConfig.DrawingHighlightColor;
			drawControl1.FallbackBackgroundColor = m_oDECConfiguration.AppConfig.DrawingBackgroundColor;
			drawControl1.WindowFillOption = m_oDECConfiguration.AppConfig.DrawingWindowFillOption;
			drawControl1.WindowFillInnerColor = m_oDECConfiguration.AppConfig.DrawingWindowFillInnerColor;
			drawControl1.WindowFillOuterColor = m_oDECConfiguration.AppConfig.DrawingWindowFillOuterColor;
			drawControl1.WindowFillWithHotColor = m_oDECConfiguration.AppConfig.DrawingWindowFillWithHotColor;
			drawControl1.LineColorInsteadOfWhite = m_oDECConfiguration.AppConfig.DrawingLineColorInsteadOfWhite;

			// The wrap draw control gets the same fill, background and line settings. It has no
			// hot-colour settings here, because only drawControl1 takes HotColor and
			// WindowFillWithHotColor.
			wrapDrawControl1.WindowFillOption = m_oDECConfiguration.AppConfig.DrawingWindowFillOption;
			wrapDrawControl1.FallbackBackgroundColor = m_oDECConfiguration.AppConfig.DrawingBackgroundColor;
			wrapDrawControl1.WindowFillInnerColor = m_oDECConfiguration.AppConfig.DrawingWindowFillInnerColor;
			wrapDrawControl1.WindowFillOuterColor = m_oDECConfiguration.AppConfig.DrawingWindowFillOuterColor;
            wrapDrawControl1.LineColorInsteadOfWhite = m_oDECConfiguration.AppConfig.DrawingLineColorInsteadOfWhite;
			
            // The Closing handler is attached here rather than in the designer. It runs the
            // limitation and hard-stop checks that can veto an OK close.
            Closing += new CancelEventHandler(FormMain_Closing);
            
            // Unit-and-pricing events drive add, delete, change, grilles and selection. Selection
            // events fan out to the draw controls and the question controls.
            this.unitAndPricingControl1.AddUnit += new EventHandler(unitAndPricingControl_AddUnit);
            this.unitAndPricingControl1.DeleteUnit += new EventHandler(unitAndPricingControl_DeleteUnit);
            this.unitAndPricingControl1.ChooseUnit += new EventHandler(unitAndPricingControl_ChooseUnit);
            this.unitAndPricingControl1.GrillesUnit += new EventHandler(unitAndPricingControl_GrillesUnit);
            this.unitAndPricingControl1.SelectAllUnits += new EventHandler(unitAndPricingControl1_SelectAllUnits);
            this.unitAndPricingControl1.SelectUnit += new UnitAndPricingControl.SelectUnitHandler(unitAndPricingControl_SelectUnit);
            this.unitAndPricingControl1.SelectWrapping += new UnitAndPricingControl.SelectWrappingHandler(unitAndPricingControl_SelectWrapping);
            this.unitAndPricingControl1.SelectMull += new UnitAndPricingControl.SelectMullHandler(unitAndPricingControl_SelectMull);
            // A refresh requested by the unit control rebuilds the windowset side and resets
            // grille truncation, without refreshing the wrap part of the question list.
            this.unitAndPricingControl1.RefreshControls += new UnitAndPricingControl.RefreshDataHandler(UpdateTheWorldWS);
            this.unitAndPricingControl1.UserKeyDown += new UnitAndPricingControl.KeyDownHandler(unitAndPricingControl1_UserKeyDown);

            // Prop-list events are attached in both modes. In tree mode the prop list is hidden,
            // so these handlers are simply not reached from it.
            questionGroupPropListControl1.PropertyChanged += new QuestionGroupPropListControl.OnPropertyChangeHandler(questionGroupPropListControl1_PropertyChanged);
            questionGroupPropListControl1.PropertyChangedWrap += new QuestionGroupPropListControl.OnPropertyChangeWrapHandler(questionGroupPropListControl1_PropertyChangedWrap);
            questionGroupPropListControl1.PropertyChangedMull += new QuestionGroupPropListControl.OnPropertyChangeMullHandler(questionGroupPropListControl1_PropertyChangedMull);
            questionGroupPropListControl1.NoNextAutoAdvanceControl += new QuestionGroupPropListControl.NoNextAutoAdvanceControlHandler(questionGroupPropListControl1_NoNextAutoAdvanceControl);
            questionGroupPropListControl1.FoundNextAutoAdvanceControl += new QuestionGroupPropListControl.FoundNextAutoAdvanceControllHandler(questionGroupPropListControl1_FoundNextAutoAdvanceControl);
            questionGroupPropListControl1.OnClearSelectedProperty += new QuestionGroupPropListControl.ClearSelectedPropertyHandler(questionGroupPropListControl1_OnClearSelectedProperty);

			//Backward compatibility
			if(m_oDECConfiguration.AppConfig.UseGraphicDecQuestionTreeControl)
			{
				// Tree mode: the tree drives the answer control through its SelectDimension and
				// SelectQuestion events, and the prop list is hidden.
				this.questionGroupPropListControl1.Visible = false;

				this.questionGroupTreeControl1.SelectDimension += new QuestionGroupTreeControl.SelectDimensionHandler(questionGroupTreeControl1_SelectDimension);
				this.questionGroupTreeControl1.SelectQuestion += new QuestionGroupTreeControl.SelectQuestionHandler(questionGroupTreeControl1_SelectQuestion);
			}
			else
			{
                // Prop-list mode: the answer control hides its own selection controls and the tree
                // is hidden. The prop list's SelectQuestion is routed to the same handler the tree
                // would use.
                answerControl1.ShowSelectionControls = false;
				this.questionGroupTreeControl1.Visible=false;
				this.questionGroupPropListControl1.SelectQuestion += new QuestionGroupPropListControl.SelectDataHandler(questionGroupTreeControl1_SelectQuestion);
                questionGroupPropListControl1.ProcessPropControlTab += new QuestionGroupPropListControl.ProcessPropControlTabHandler(questionGroupPropListControl1_ProcessPropControlTab);
			}

            // Answer edits, key presses, the active-question caption and Ctrl+Tab handling all
            // come back to this form.
            this.answerControl1.PropertyChanged += new AnswerControl.OnPropertyChangeHandler(answerControl1_PropertyChanged);
            this.answerControl1.UserKeyDown += new AnswerControl.KeyDownHandler(answerControl1_UserKeyDown);
            answerControl1.ActiveQuestionSet += new AnswerControl.OnActiveQuestionSet(answerControl1_ActiveQuestionSet);
            answerControl1.ProcessTab += new AnswerControl.ProcessTabHandler(answerControl1_ProcessTab);

			// SkipUpdates stays true through the rest of construction so the draw controls do not
			// repaint for each change. Both flags are cleared only after the first UpdateTheWorld.
			drawControl1.MultiSelect = true;
			drawControl1.SkipUpdates = true;
			wrapDrawControl1.SkipUpdates = true;

            // Set the window text to the application name
            this.Text = m_oDECConfiguration.AppConfig.ApplicationName;

            // The sizing menu item is shown only when the configuration enables sizing
            // calculations. CheckButtons treats a hidden item as unavailable for the default view.
            mnuViewSizingCalculations.Visible = m_oDECConfiguration.AppConfig.ViewSizingCalculations;

            //Special Order button
		    pnlSpecialOrder.Visible = m_oDECConfiguration.AppConfig.ShowSpecialOrderUnit
		                              && this.m_oDECConfiguration.User != null
		                              && (UserSecurityParser.ValidateSecurity(m_oDECConfiguration.User.SecurityXML,"EngineerQuote")
		                                || UserSecurityParser.ValidateSecurity(m_oDECConfiguration.User.SecurityXML,"CanCreateSpecialOrderUnits"));

            // Special order cannot be toggled when the order's status is Canceled, or when
            // configuration forbids it after ordering and the quote has a real FirstOrderDate
            // (anything later than DateTime.MinValue).
            if (m_oDECConfiguration.Status == ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatus.Canceled
                || (m_oDECConfiguration.AppConfig.DisableSpecialOrderCheckboxOnOrder
                    && this.m_oDECConfiguration.WindowGroup.Quote != null
                    && this.m_oDECConfiguration.WindowGroup.Quote.FirstOrderDate > DateTime.MinValue))
            {
                checkSpecial.Enabled = false;
            }

            // A read-only session can still browse and view data, but cannot return OK through
            // Accept.
            if (m_oDECConfiguration.ReadOnly == true)
            {
                this.btnAccept.Enabled = false;
            }

			string sDatabase = m_oDECConfiguration.DataAccess.AppMDBPath;

            if (m_oConfigApp.AppConfig.UseSharedAppFolderForTerminalServices &&
                TerminalServer.IsTerminalSession() &&
                ((m_oConfigApp.AppConfig.SharedDatabasesForTerminalServices &
                SharedDatabasesForTerminalServices.PK) ==
                SharedDatabasesForTerminalServices.PK))
            {
                string sBaseDirectory = TerminalServer.GetTrueBaseDirectory();
            }

            // Debug mode shows every diagnostic and BOM item regardless of configuration or user
            // rights.
            if (m_oDECConfiguration.DataAccess.DebugMode)
            {
                menuItemFlatBOM.Visible = true;
                menuItemMultiBomForm.Visible = true;
                menuItemMultiBomText.Visible = true;
                menuItemMultiBomXml.Visible = true;
                menuItemViewPrice.Visible = true;

                this.menuItemExportUnit.Visible = true;
                this.menuItemImportUnit.Visible = true;

                menuItemDPRating.Visible = true;
                menuItemCounters.Visible = true;
            }
            else
            {
                // Outside debug mode the four BOM items follow ViewBOM alone.
                menuItemFlatBOM.Visible = m_oDECConfiguration.AppConfig.ViewBOM;
                menuItemMultiBomForm.Visible = m_oDECConfiguration.AppConfig.ViewBOM;
                menuItemMultiBomText.Visible = m_oDECConfiguration.AppConfig.ViewBOM;
                menuItemMultiBomXml.Visible = m_oDECConfiguration.AppConfig.ViewBOM;
                bool bHasAccess =
                    (this.m_oDECConfiguration.User != null &&
#pragma warning disable 612
                     !this.m_oDECConfiguration.User.ValidateSecurity("HidePricingInWindowConfigurator"));
#pragma warning restore 612
                menuItemViewPrice.Visible = m_oDECConfiguration.AppConfig.ViewBOM && bHasAccess;

                // The whole pricing submenu is hidden when the user lacks pricing access or BOM
                // viewing is off.
                if (!bHasAccess || !m_oDECConfiguration.AppConfig.ViewBOM)
                {
                    menuItem2.Visible = false;
                }

                // Hiding the parent BOM submenu hides all four BOM items at once.
                if (!m_oDECConfiguration.AppConfig.ViewBOM)
                {
                    menuItem1.Visible = false;
                }

                // Import is shown only when export is shown and ImportUnit is also enabled. For
                // example, HideImportExportButton false with ImportUnit false shows only Export.
                bool blnShowExportUnit = !m_oDECConfiguration.AppConfig.HideImportExportButton;
                menuItemExportUnit.Visible = blnShowExportUnit;
                menuItemImportUnit.Visible = blnShowExportUnit && m_oDECConfiguration.AppConfig.ImportUnit;

                // Outside debug mode the DP rating and counters items are always hidden.
                menuItemDPRating.Visible = false;
                menuItemCounters.Visible = false;
            }

            // Both buttons default to visible. Only a non-debug session with a user can hide them
            // through security rights.
            bool bShowOtherButton = true;
            this.m_bShowViewData = true;
            if (!m_oDECConfiguration.DataAccess.DebugMode && this.m_oDECConfiguration.User != null)
            {
                bShowOtherButton = !this.m_oDECConfiguration.User.ValidateSecurity("HideConfiguratorOtherButton");
                this.m_bShowViewData = !this.m_oDECConfiguration.User.ValidateSecurity("HideConfiguratorViewDataButton");
            }
            butOther.Visible = bShowOtherButton;
            butView.Visible = this.m_bShowViewData;

            // Mull window groups are calculated here because the quantity, the limitations below
            // and CheckButtons all read the window group before the first UpdateTheWorld.
            m_oDECConfiguration.WindowGroup.ClearClientStockUnitID();
            m_oDECConfiguration.WindowGroup.CalcMullWindowGroups(false);
            textQuantity.Text = m_oDECConfiguration.WindowGroup.Quantity.ToString();
            // Quantity is validated and applied on LostFocus, not on every keystroke. This avoids
            // a full recalculation for each digit typed.
            textQuantity.LostFocus += new EventHandler(textQuantity_LostFocus);

            //GetAppprefs.
            string sAssemblyPath = Assembly.GetExecutingAssembly().Location;
            // Preferences are loaded from a location derived from the executing assembly's path.
            m_oAppPrefs = new ApplicationPrefs(sAssemblyPath);
            m_oAppPrefs.Load();
            m_bShowSimpleUnitDimensions = m_oAppPrefs.ShowSimpleUnitDimensions;

            // Saved layout is applied only when a previous OK close stored settings and the layout
            // is Graphical or Unknown. The Closing handler always stores Graphical.
            if (this.m_oAppPrefs.HasDECFormSettings)
            {
				//Saved layout, or default.
                if (this.m_oAppPrefs.DECLayout == ApplicationPrefs.DECFormLayouts.Graphical
                    || this.m_oAppPrefs.DECLayout == ApplicationPrefs.DECFormLayouts.Unknown)
                {
					// Restores which default accept action is checked in the Accept drop-down.
					SetCurrentDECAcceptAction(m_oAppPrefs.DECDefaultAcceptAction);
                    m_bInitiallyMaximized = m_oAppPrefs.DECMaximized;
					this.WindowState = m_bInitiallyMaximized ? FormWindowState.Maximized : FormWindowState.Normal;
                    // Must run before Size is replaced, so FormMain_Load can put back the designer
                    // size.
                    m_oDefaultSize = this.Size;
					// For a maximized start, Size is set to the primary screen bounds. Otherwise
					// the saved normal size is used.
					this.Size = m_bInitiallyMaximized ? Screen.PrimaryScreen.Bounds.Size : m_oAppPrefs.DECSize;
                    // Each saved splitter position goes through SetSplitterDistance, which ignores
                    // unsaved (zero) values and values the current layout rejects.
                    this.SetSplitterDistance(splitContainerMiddle, this.m_oAppPrefs.SplitterQuestionsPos);
					this.SetSplitterDistance(splitContainerTop, this.m_oAppPrefs.SplitterRenderControlPos);
                    this.SetSplitterDistance(this.splitContainerAll, this.m_oAppPrefs.SplitterContainerTopPos);
					this.SetSplitterDistance(splitContainerLimits, this.m_oAppPrefs.SplitterContainerLimitsPos);
					this.chkUpdatePreferences.Checked = m_oAppPrefs.UpdatePreferencesOnAccept;
				}
			}

            // A double-click in the limitation list jumps to the unit, question or dimension that
            // caused the limitation.
            limitationContainer.LimitationDoubleClick += new DorroTo.LimitationControl.LimitationEventHandler(LimitationDoubleClick);
            // Selecting images in the drawing is forwarded to the unit control. The unit control
            // then raises SelectUnit, which updates the question controls.
            this.drawControl1.SelectedImages += new DrawControl.OnSelectedImagesHandler(drawControl1_SelectedImages);
            this.drawControl1.ImageRotation += new DrawControl.OnImageRotationHandler(ImageRotated);
            this.wrapDrawControl1.ImageRotation += new WrapDrawControl.OnImageRotationHandler(WrapImageRotated);
            btnParts.Click += new EventHandler(btnParts_Click); 
           
            // Arms the one-time auto-selection in FormMain_Shown.
            this.m_bFirstLoad = true;

            // Initial limitations are shown before the first refresh, using the same flags as the
            // Closing check. UpdateTheWorld later replaces them with its own calculation.
            ArrayList alLimitations = m_oDECConfiguration.WindowGroup.CalcAllLimitations(false, true, m_oDECConfiguration.Edit);
            limitationContainer.Initialize(alLimitations,false);

            // The grilles button is available when bar truncation and the More button are both
            // enabled, or in debug mode. CheckButtons may still disable it when the grille engine
            // reports the button is not enabled.
            bool bShowGrillesButton = (m_oDECConfiguration.AppConfig.AllowGrilleBarTruncation && m_oDECConfiguration.AppConfig.ShowMoreButton) || m_oDECConfiguration.DataAccess.DebugMode;
            this.unitAndPricingControl1.EnableDeleteGrillesButton(bShowGrillesButton);
            this.unitAndPricingControl1.ShowGrillesButton(bShowGrillesButton);

            // Peform all buisness logic to enable and disable buttons
			this.CheckButtons();


            // An empty message hides the warning label; any other text is shown in it.
            if (m_oDECConfiguration.AppConfig.ConfiguratorViewWarningMessage != string.Empty)
            {
                this.lblViewWarning.Text = m_oDECConfiguration.AppConfig.ConfiguratorViewWarningMessage;
                this.lblViewWarning.Visible = true;
            }
            else
            {
                this.lblViewWarning.Visible = false;
            }

            // display the customer name in the window title

            if ((this.m_oDECConfiguration.WindowGroup != null) &&
                (this.m_oDECConfiguration.WindowGroup.WindowSets.Count > 0) &&
                (this.m_oDECConfiguration.WindowGroup.WindowSets[0].clientInfo != null) &&
                (this.m_oDECConfiguration.WindowGroup.WindowSets[0].clientInfo.ClientName.Length > 0))
            {
                // Appends the first windowset's client name to the title, for example "App -
                // Client". The conditions above guard against a missing group, windowset, client
                // record or empty name.
                this.Text = this.Text + " - " + this.m_oDECConfiguration.WindowGroup.WindowSets[0].clientInfo.ClientName;
            }

            // A group with custom mull units is drawn once here, before the draw controls are
            // shown and initialized with it.
            if (this.m_oDECConfiguration.WindowGroup.HasCustomMullUnits())
            {
                this.m_oDECConfiguration.WindowGroup.DrawMe();
            }

			// ShowDrawControl, then InitializeControls, then UpdateTheWorld with BuildUnitTree
			// true. The controls must be initialized with the window group before the refresh
			// fills them.
			ShowDrawControl();
			InitializeControls();

            UpdateTheWorld(false, false, false, true);
			drawControl1.SkipUpdates = false;
			wrapDrawControl1.SkipUpdates = false;

            // Starts with every window selected, so the question list opens on questions common to
            // all units.
            unitAndPricingControl1.SelectAllWindows();
        }

        /// <summary>
        /// A value of 0 or less means no distance was saved and is skipped. A saved value the
        /// current layout rejects, such as one larger than the container now allows, throws and is
        /// ignored, leaving the designer distance.
        /// </summary>
        private void SetSplitterDistance(SplitContainer SplitContainer, int SplitterDistance)
        {
            if (SplitterDistance > 0)
            {
                //NOTES: The following will fail with this error if a problem with the saved values.:
                //InvalidOperationException: "SplitterDistance must be between SplitterPanel.MinSize and Height - SplitterPanel.MinSize."
                try
                {
                    SplitContainer.SplitterDistance = SplitterDistance;
                }
                catch {}
            }
        }

        /// <summary>
        /// Keys pressed in the unit control are forwarded to the prop list so F6/F7/F8 navigation
        /// works from there too.
        /// </summary>
        void unitAndPricingControl1_UserKeyDown(Keys key)
        {
            questionGroupPropListControl1.UserKey(key, false, true);
        }

        /// <summary>
        /// Runs when the prop list finds no further auto-advance question in the current selection.
        /// It picks the next selection to visit according to two switches:
        /// AutoAdvanceToAnyProperty, and whether wrapping questions appear with all units. When
        /// nothing is left to visit and an auto-advance control had been found earlier, it shows
        /// the completion indication.
        /// </summary>
        void questionGroupPropListControl1_NoNextAutoAdvanceControl(AutoAdvanceSources source)
        {
            MullWindowGroupList alMullWindowGroups = m_oDECConfiguration.WindowGroup.mullWindowGroups;
            List<Guid> alUnSelectedWindows = null;
            bool bSelectWS = false;
            bool bFound = false;
            // Any-property mode moves strictly forward (windows, then wrappings in list order)
            // without checking whether answers are missing.
            if (m_oDECConfiguration.AppConfig.AutoAdvanceToAnyProperty)
            {
                if (!this.m_oDECConfiguration.AppConfig.ShowWrappingQuestionsWithAllUnits)
                {
                    // bFound starts true here, so the completion indication is shown only when the
                    // wrapping case finds no later wrapping.
                    bFound = true;
                    switch (source)
                    {
                        case AutoAdvanceSources.Window:
                            // From windows: when every selectable window is already selected and
                            // at least one wrapping exists, move to the first wrapping. Otherwise
                            // nothing moves and bFound stays true.
                            alUnSelectedWindows = this.GetUnSelectedWindows(this.questionGroupPropListControl1.SelectedWindows);
                            if (alUnSelectedWindows.Count == 0 && alMullWindowGroups.Count > 0)
                            {
                                AMullWindowGroup oMWG = alMullWindowGroups[0];
                                this.unitAndPricingControl1.ClearSelections();
                                this.unitAndPricingControl1.SetSelectedWrapping(oMWG.ID);
                                this.questionGroupPropListControl1.SelectFirstAutoAdvanceQuestion();
                            }
                            break;
                        case AutoAdvanceSources.Wrapping:
                            // From a wrapping: find the current wrapping's index and move to the
                            // next one. With three wrappings and the current at index 2 there is
                            // no next, so bFound becomes false and completion can be signalled.
                            for (int i = 0; i < alMullWindowGroups.Count; i++)
                            {
                                if (alMullWindowGroups[i].ID == this.questionGroupPropListControl1.SelectedWrapping)
                                {
                                    if (alMullWindowGroups.Count > i + 1)
                                    {
                                        AMullWindowGroup oMWG = alMullWindowGroups[i + 1];
                                        this.unitAndPricingControl1.ClearSelections();
                                        this.unitAndPricingControl1.SetSelectedWrapping(oMWG.ID);
                                        this.questionGroupPropListControl1.SelectFirstAutoAdvanceQuestion();
                                    }
                                    else
                                    {
                                        bFound = false;
                                    }
                                    break;
                                }
                            }
                            break;
                    }
                }
                else
                {
                    // When wrapping questions show with all units, the walk is complete once no
                    // selectable window is left unselected.
                    alUnSelectedWindows = this.GetUnSelectedWindows(this.questionGroupPropListControl1.SelectedWindows);
                    if (alUnSelectedWindows.Count == 0)
                    {
                        bFound = false;
                    }
                    else
                    {
                        bFound = true;
                    }
                }
            }
            else if (!this.m_oDECConfiguration.AppConfig.ShowWrappingQuestionsWithAllUnits)
            {
                // Unanswered-only mode with wrappings handled separately: jump to the next place
                // that still has an unanswered question.
                switch (source)
                {
                    case AutoAdvanceSources.Window:
                        // From windows: try the unselected windows first. If none has an
                        // unanswered question, or none is unselected, bSelectWS asks the block
                        // below to search the wrappings.
                        alUnSelectedWindows = this.GetUnSelectedWindows(this.questionGroupPropListControl1.SelectedWindows);
                        if (alUnSelectedWindows.Count > 0)
                        {
                            bSelectWS = !this.SelectWindowWithUnAnsweredQuestion(alUnSelectedWindows);
                        }
                        else
                        {
                            bSelectWS = true;
                        }
                        break;
                    case AutoAdvanceSources.Wrapping:
                        // From a wrapping: look at every other wrapping with an unanswered
                        // question, then fall back to unselected windows with one.
                        foreach (AMullWindowGroup oMWG in alMullWindowGroups)
                        {
                            if (oMWG.ID != this.questionGroupPropListControl1.SelectedWrapping)
                            {
                                if (oMWG.WrappingDLL.HasUnAnsweredQuestion())
                                {
                                    this.unitAndPricingControl1.ClearSelections();
                                    this.unitAndPricingControl1.SetSelectedWrapping(oMWG.ID);
                                    this.questionGroupPropListControl1.SelectFirstAutoAdvanceQuestion();
                                    bFound = true;
                                    break;
                                }
                            }
                        }
                        if (!bFound)
                        {
                            alUnSelectedWindows = this.GetUnSelectedWindows(this.questionGroupPropListControl1.SelectedWindows);
                            if (alUnSelectedWindows.Count > 0)
                            {
                                bFound = this.SelectWindowWithUnAnsweredQuestion(alUnSelectedWindows);
                            }
                        }
                        break;
                }

                // Reached from the window case. The first wrapping in list order with an
                // unanswered question is selected.
                if (bSelectWS)
                {
                    foreach (AMullWindowGroup oMWG in alMullWindowGroups)
                    {
                        if (oMWG.WrappingDLL.HasUnAnsweredQuestion())
                        {
                            this.unitAndPricingControl1.ClearSelections();
                            this.unitAndPricingControl1.SetSelectedWrapping(oMWG.ID);
                            this.questionGroupPropListControl1.SelectFirstAutoAdvanceQuestion();
                            bFound = true;
                            break;
                        }
                    }
                }

                // Last resort: a still-selected window may hold an unanswered question that the
                // current list did not auto-advance to.
                if (!bFound)
                {
                    if (this.questionGroupPropListControl1.SelectedWindows.Count > 0)
                    {
                        bFound = this.SelectWindowWithUnAnsweredQuestion(this.questionGroupPropListControl1.SelectedWindows);
                    }
                }
            }
            else
            {
                // Wrapping questions show with all units: first look for an unanswered question in
                // the current property list, and only if none exists walk windows and wrappings as
                // in the branch above.
                bFound = this.SearchForUnAnsweredQuestion();
                if (!bFound)
                {
                    switch (source)
                    {
                        case AutoAdvanceSources.Window:
                            alUnSelectedWindows = this.GetUnSelectedWindows(this.questionGroupPropListControl1.SelectedWindows);
                            if (alUnSelectedWindows.Count > 0)
                            {
                                bSelectWS = !this.SelectWindowWithUnAnsweredQuestion(alUnSelectedWindows);
                            }
                            else
                            {
                                bSelectWS = true;
                            }
                            break;
                        case AutoAdvanceSources.Wrapping:
                            foreach (AMullWindowGroup oMWG in alMullWindowGroups)
                            {
                                if (oMWG.ID != this.questionGroupPropListControl1.SelectedWrapping)
                                {
                                    if (oMWG.WrappingDLL.HasUnAnsweredQuestion())
                                    {
                                        this.unitAndPricingControl1.ClearSelections();
                                        this.unitAndPricingControl1.SetSelectedWrapping(oMWG.ID);
                                        this.questionGroupPropListControl1.SelectFirstAutoAdvanceQuestion();
                                        bFound = true;
                                        break;
                                    }
                                }
                            }
                            if (!bFound)
                            {
                                alUnSelectedWindows = this.GetUnSelectedWindows(this.questionGroupPropListControl1.SelectedWindows);
                                if (alUnSelectedWindows.Count > 0)
                                {
                                    bFound = this.SelectWindowWithUnAnsweredQuestion(alUnSelectedWindows);
                                }
                            }
                            break;
                    }
                    if (bSelectWS)
                    {
                        foreach (AMullWindowGroup oMWG in alMullWindowGroups)
                        {
                            if (oMWG.WrappingDLL.HasUnAnsweredQuestion())
                            {
                                this.unitAndPricingControl1.ClearSelections();
                                this.unitAndPricingControl1.SetSelectedWrapping(oMWG.ID);
                                this.questionGroupPropListControl1.SelectFirstAutoAdvanceQuestion();
                                bFound = true;
                                break;
                            }
                        }
                    }
                    if (!bFound)
                    {
                        if (this.questionGroupPropListControl1.SelectedWindows.Count > 0)
                        {
                            bFound = this.SelectWindowWithUnAnsweredQuestion(this.questionGroupPropListControl1.SelectedWindows);
                        }
                    }
                }
            }
            // Only a walk that found nothing, after an earlier auto-advance control was found,
            // signals completion. Clearing the flag keeps repeated no-next events from signalling
            // again.
            if (!bFound && this.m_FoundAutoAdvanceControl)
            {
                SetAutoAdvanceCompleteIndication();
                this.m_FoundAutoAdvanceControl = false;
            }
        }

        /// <summary>
        /// The configured indication decides where focus lands once nothing is unanswered. Each
        /// case checks for an empty window group or list first. A value matching no case does
        /// nothing.
        /// </summary>
        private void SetAutoAdvanceCompleteIndication()
        {
            switch (m_oDECConfiguration.AppConfig.NoUnAnsweredIndication)
            {
                // Leaves the selection alone, clears the selected property and moves focus to the
                // unit tree.
                case NoUnAnsweredIndications.ClearQuestionFocus:
                    {
                        this.questionGroupPropListControl1.ClearSelectedProperty();
                        this.unitAndPricingControl1.FocusOnUnitTree();
                        break;
                    }
                // Selects the first windowset, clears the property and focuses the unit tree.
                case NoUnAnsweredIndications.SelectFirstWindowSet:
                    {
                        if (this.m_oDECConfiguration.WindowGroup != null
                            && this.m_oDECConfiguration.WindowGroup.WindowSets != null
                            && this.m_oDECConfiguration.WindowGroup.WindowSets.Count > 0)
                        {
                            this.unitAndPricingControl1.ClearSelections();
                            this.unitAndPricingControl1.SetSelectedWindowSet(this.m_oDECConfiguration.WindowGroup.WindowSets[0].ID);
                            this.questionGroupPropListControl1.ClearSelectedProperty();
                            this.unitAndPricingControl1.FocusOnUnitTree();
                        }
                        break;
                    }
                // Selects the first wrapping (mull window group) in the same way.
                case NoUnAnsweredIndications.SelectFirstWrapping:
                    {
                        if (this.m_oDECConfiguration.WindowGroup != null
                            && this.m_oDECConfiguration.WindowGroup.mullWindowGroups != null
                            && this.m_oDECConfiguration.WindowGroup.mullWindowGroups.Count > 0)
                        {
                            this.unitAndPricingControl1.ClearSelections();
                            this.unitAndPricingControl1.SetSelectedWrapping(this.m_oDECConfiguration.WindowGroup.mullWindowGroups[0].ID);
                            this.questionGroupPropListControl1.ClearSelectedProperty();
                            this.unitAndPricingControl1.FocusOnUnitTree();
                        }
                        break;
                    }
                // Selects every window, clears the property and focuses the unit tree.
                case NoUnAnsweredIndications.SelectAllUnits:
                    {
                        if (this.m_oDECConfiguration.WindowGroup != null
                            && this.m_oDECConfiguration.WindowGroup.WindowSets != null
                            && this.m_oDECConfiguration.WindowGroup.WindowSets.Count > 0)
                        {
                            this.unitAndPricingControl1.ClearSelections();
                            this.unitAndPricingControl1.SelectAllWindows();
                            this.questionGroupPropListControl1.ClearSelectedProperty();
                            this.unitAndPricingControl1.FocusOnUnitTree();
                        }
                        break;
                    }
            }
        }

        /// <summary>
        /// Walks the given IDs in order and selects the first window that GetWindow resolves and
        /// that reports an unanswered question (the true argument is passed through). That
        /// selection is replaced with this window, and its first auto-advance question is selected.
        /// Returns false when no window qualifies, leaving the selection untouched.
        /// </summary>
        private bool SelectWindowWithUnAnsweredQuestion(List<Guid> alUnSelectedWindows)
        {
            bool bFound = false;
            foreach (Guid id in alUnSelectedWindows)
            {
                AWindow oWindow = this.m_oDECConfiguration.WindowGroup.GetWindow(id);
                if (oWindow != null && oWindow.HasUnAnsweredQuestion(true))
                {
                    this.unitAndPricingControl1.ClearSelections();
                    this.unitAndPricingControl1.SetSelectedWindow(oWindow.ParentWindowset, oWindow.ID);
                    this.questionGroupPropListControl1.SelectFirstAutoAdvanceQuestion();
                    bFound = true;
                    break;
                }
            }
            return bFound;
        }
        /// <summary>
        /// Delegates to the prop list, which selects an unanswered property in its current list and
        /// reports whether it found one.
        /// </summary>
        private bool SearchForUnAnsweredQuestion()
        {
            return this.questionGroupPropListControl1.SelectUnansweredInCurrentPropList();
        }

        /// <summary>
        /// When the prop list clears its selected property, the answer control's selections are
        /// cleared too, so it does not show answers for a question no longer selected.
        /// </summary>
        void questionGroupPropListControl1_OnClearSelectedProperty()
        {
            this.answerControl1.ClearSelections(true);
        }

        /// <summary>
        /// Recorded for the no-next handler, which shows the completion indication only after this
        /// has been raised.
        /// </summary>
        void questionGroupPropListControl1_FoundNextAutoAdvanceControl()
        {
            m_FoundAutoAdvanceControl = true;
        }

        /// <summary>
        /// Returns true when this form handled the Tab. Forward Tab moves into the answer control
        /// only when it has answers. Backward Tab with another prop control available sends F6 with
        /// its flag set to true, then focuses the answers. Focus failures are swallowed, turning
        /// Forward into "not handled".
        /// </summary>
        bool questionGroupPropListControl1_ProcessPropControlTab(bool Forward, bool HasNextControl)
        {
            if (Forward)
            {
                if (this.answerControl1.HasAnswers)
                {
                    try
                    {
                        this.answerControl1.Focus();
                        return true;
                    }
                    catch
                    {
                        return false; 
                    }

                }
                else
                {
                    return false;
                }
            }
            else
            {
                if (HasNextControl)
                {
                    questionGroupPropListControl1.UserKey(Keys.F6, true, true);
                    if (this.answerControl1.HasAnswers)
                    {
                        try
                        {
                            this.answerControl1.Focus();
                        }
                        catch { }
                    }
                    return true;
                }
                else
                {
                    return false;
                }
            }
        }

        /// <summary>
        /// Only Ctrl+Tab (Forward) is handled here. In prop-list mode it asks the prop list for its
        /// next control, and in tree mode the form's normal tab order is used.
        /// </summary>
        bool answerControl1_ProcessTab(bool Forward)
        {
            if (!Forward) return false; //Just letting the form handle this...
            else  //ctl + tab.
            {
                if (m_oDECConfiguration.AppConfig.UseGraphicDecQuestionTreeControl)
                {
                    return false; //Just letting the form handle this...
                }
                else
                {
                    return questionGroupPropListControl1.TrySelectNextControl();
                }
            }
        }

        /// <summary>
        /// In prop-list mode keys from the answer control drive prop-list navigation, and focus
        /// then returns to whichever control should hold the current question.
        /// </summary>
        void answerControl1_UserKeyDown(Keys key)
        {
            if (!m_oDECConfiguration.AppConfig.UseGraphicDecQuestionTreeControl)
            {
                questionGroupPropListControl1.UserKey(key, false, true);        
                this.FocusOnCurrentQuestion();
            }
        }
        /// <summary>
        /// Returns every selectable window ID not in the selection. For example, all = A, B, C and
        /// selected = B gives A, C. A null selection is treated as nothing selected and returns all
        /// of them.
        /// </summary>
        private List<Guid> GetUnSelectedWindows (List<Guid> alSelectedWindows)
        {
            List<Guid> alUnSelectedWindows = new List<Guid>();
            if (alSelectedWindows != null)
            {
                List<Guid> alAllWindows = this.GetAllSelectableWindowIDs();
                foreach (Guid id in alAllWindows)
                {
                    if (!alSelectedWindows.Contains(id))
                    {
                        alUnSelectedWindows.Add(id);
                    }
                }
            }
            else
            {
                alUnSelectedWindows = this.GetAllSelectableWindowIDs();
            }
            return alUnSelectedWindows;
        }

        /// <summary>
        /// Collects top-level windows plus the subunits shown as separate units. Hidden subunits
        /// are left out because they cannot be selected on their own.
        /// </summary>
        private List<Guid> GetAllSelectableWindowIDs()
        {
            List<Guid> alAllWindows = new List<Guid>();
            foreach (AWindow oWindow in this.m_oDECConfiguration.WindowGroup.GetAllWindowsAndSubunits())
            {
                if (!oWindow.IsSubUnit || oWindow.SubUnitShownSeparate)
                {
                    alAllWindows.Add(oWindow.ID);
                }
            }
            return alAllWindows;
        }

        /// <summary>
        /// Wrapping edits refresh the wrap part of the question list and reset grille truncation.
        /// </summary>
        void questionGroupPropListControl1_PropertyChangedWrap()
        {
            UpdateTheWorldWrap();
        }

        /// <summary>
        /// A window property edit refreshes both the windowset and wrap parts, and resets grille
        /// truncation only when the control asks for it.
        /// </summary>
        void questionGroupPropListControl1_PropertyChanged(bool bResetGrilleTruncation)
        {
            UpdateTheWorld(true, true, bResetGrilleTruncation,false);
        }

        /// <summary>
        /// A mull edit refreshes only the windowset side, without resetting grille truncation.
        /// </summary>
        void questionGroupPropListControl1_PropertyChangedMull()
        {
            UpdateTheWorld(true,false,false, false);
        }

        /// <summary>
        /// Shows the answer control's current question caption in the Active Question box.
        /// </summary>
        void answerControl1_ActiveQuestionSet(string DisplayName)
        {
            this.labelActiveQuestion.Text = DisplayName;
        }

        /// <summary>
        /// ReFreshOnly is passed as both refresh flags. In prop-list mode an F8 press then advances
        /// to the next question. Threaded loading is switched off around it so the new answers are
        /// loaded before FocusOnCurrentQuestion runs, and it is switched back on afterwards.
        /// </summary>
        void answerControl1_PropertyChanged(bool bResetGrilleTruncation, bool ReFreshOnly)
        {
            UpdateTheWorld(ReFreshOnly, ReFreshOnly, bResetGrilleTruncation, false);
            if (!m_oDECConfiguration.AppConfig.UseGraphicDecQuestionTreeControl)
            {
                m_bUseThreadForAnswers = false;
                answerControl1.AllowThreadedLoad = false;
                questionGroupPropListControl1.UserKey(Keys.F8, false, true);
                answerControl1.AllowThreadedLoad = true;
                m_bUseThreadForAnswers = true;
                FocusOnCurrentQuestion();
            }
        }

		//Backward compatibility only.
		private void questionGroupTreeControl1_SelectQuestion(AnswerControlData data)
		{
			// Loads the chosen question's answers, on a background thread unless
			// m_bUseThreadForAnswers is off for a synchronous advance.
			answerControl1.SelectData(data, m_bUseThreadForAnswers);
		}

		//Backward compatibility only.
        private void questionGroupTreeControl1_SelectDimension(AnswerControlData data)
		{
			// Dimensions from the tree go through the same answer-control path as questions.
			answerControl1.SelectData(data, m_bUseThreadForAnswers);		
		}

        /// <summary>
        /// Read by the caller after the dialog closes. It returns the result stored in
        /// m_eDecResult.
        /// </summary>
        public DecDialogResults DecDialogResult
        {
            get
            {
                // A Cancel close whose result was never set to anything else, or whose Closing
                // handler forced it to Cancel, is reported as Cancel. Any other stored
                // result, such as a product-line switch, is passed on unchanged.
                if (this.DialogResult == System.Windows.Forms.DialogResult.Cancel)
                {
                    if (this.m_eDecResult == WeltaRia.DEC.DecDialogResults.Cancel)
                    {
                        return DecDialogResults.Cancel;
                    }
                    else
                    {
                        return m_eDecResult;
                    }
                }
                return m_eDecResult;
            }
        }

        #region Keys

        /// <summary>
        /// Turning this off sets NoDropDown. btnAccept_Click then ignores the default accept
        /// action, and the Accept context menu refuses to open.
        /// </summary>
        public bool AcceptNewVisible
        {
           set{btnAccept.NoDropDown = !value;}
        }

        /// <summary>
        /// Meaningful only when DecDialogResult is SwitchConfigurator.
        /// </summary>
        public string QuickCodeForSwitch
        {
            get { return this.m_sQuickCodeForSwitch; }
        }

        public ZALDETIA.CommonLibrary.ConfiguratorTypes TypeForSwitch
        {
            get { return this.m_TypeForSwitch; }
        }

        /// <summary>
        /// Lets the caller hide the Parts button.
        /// </summary>
        public bool PartsButtonVisible
        {
            set { this.btnParts.Visible = value; }
        }
        #endregion

		#endregion
		#region User Controls
		/// <summary>
		/// Hands the window group to each child control. The unit control's second argument is true
		/// in prop-list mode, and only the active question control is initialized. Must run before
		/// UpdateTheWorld asks them to refresh.
		/// </summary>
		private void InitializeControls()
		{
            unitAndPricingControl1.Initialize(
                this.m_oDECConfiguration, 
                !this.m_oDECConfiguration.AppConfig.UseGraphicDecQuestionTreeControl, 
                m_oConfigApp,
                this.m_oQuote);

			if (m_oDECConfiguration.AppConfig.UseGraphicDecQuestionTreeControl)
			{
				//Backward compatibility
				questionGroupTreeControl1.Initialize(this.m_oDECConfiguration);
			}
			else
			{
                questionGroupPropListControl1.Initialize(m_oDECConfiguration, m_oConfigApp); 
			}
			this.answerControl1.Initialize(m_oDECConfiguration, this.m_oConfigApp);

            // Both draw controls get the window group here. The AppConfig options that are set
            // afterwards act on the initialized controls.
            this.drawControl1.Initialize(this.m_oDECConfiguration.WindowGroup);
            this.drawControl1.AllowRotation = m_oDECConfiguration.AppConfig.AllowRotationInRenderControl;

            this.drawControl1.GrilleCopyMirrorOptionVisible = this.m_oDECConfiguration.AppConfig.EnableGrilleCopyMirror;


            this.wrapDrawControl1.Initialize(this.m_oDECConfiguration.WindowGroup);
            this.wrapDrawControl1.GrilleCopyMirrorOptionVisible = this.m_oDECConfiguration.AppConfig.EnableGrilleCopyMirror;


            // A background image is applied only when one is configured. Otherwise the fallback
            // colour set in the constructor stays.
            if (!String.IsNullOrEmpty(m_oDECConfiguration.AppConfig.CustomRenderBackgroundImage))
            {
                this.drawControl1.CustomRenderBackground = m_oDECConfiguration.AppConfig.CustomRenderBackgroundImage;
                this.wrapDrawControl1.CustomRenderBackground = m_oDECConfiguration.AppConfig.CustomRenderBackgroundImage;
            }

		}

        /// <summary>
        /// called by the private questionGroupPropListControl1_PropertyChangedWrap() method
        /// </summary>
		private void UpdateTheWorldWrap()
		{
            // Refreshes the wrap side and resets grille truncation without rebuilding the
            // windowset side or the unit tree.
            UpdateTheWorld(false, true,true,false);
		}
        /// <summary>
        /// called by the unit and pricing control's RefreshControls event
        /// </summary>
        private void UpdateTheWorldWS() 
        {
            // Refreshes the windowset side and resets grille truncation without the wrap side or
            // the unit tree.
            UpdateTheWorld(true, false, true,false);
        }


		/// <summary>
		/// Central refresh. It recalculates the window group, repaints both drawings, reloads
		/// limitations and buttons, then refreshes the unit control and the active question
		/// control. The four flags select which parts of those controls rebuild. Nothing runs while
		/// the configuration is in PreLoad.
		/// </summary>
		private void UpdateTheWorld(bool RefreshWSControl, bool RefreshWrapControl, bool ResetGrillesTruncation, bool BuildUnitTree)
		{
            if (!m_oDECConfiguration.PreLoad)
            {
                // The caller's cursor is restored in finally, even if a recalculation step throws.
                Cursor oOriginalCursor = Cursor.Current;
                Cursor.Current = Cursors.WaitCursor;
                try
                {
                    // Drawing updates are suspended so the controls do not repaint the window
                    // group while it is being recalculated.
                    if (this.drawControl1 != null)
                    {
                        this.drawControl1.SkipUpdates = true;
                    }
                    if (this.wrapDrawControl1 != null)
                    {
                        this.wrapDrawControl1.SkipUpdates = true;
                    }

                    // Start Ys are calculated here only when DrawMe does not update them itself.
                    if (!m_oDECConfiguration.WindowGroup.DrawMeUpdatesStartYs)
                    {
                        m_oDECConfiguration.WindowGroup.CalculateStartYs();
                    }

                    // Order matters. Mull groups come before DrawMe, grilles are applied to the
                    // drawn geometry, and grille truncations are loaded last (reset when
                    // ResetGrillesTruncation is true).
                    m_oDECConfiguration.WindowGroup.CalcMullWindowGroups(false);
                    m_oDECConfiguration.WindowGroup.DrawMe();
                    m_oDECConfiguration.WindowGroup.GrilleEngine.ApplyGrilles();
                    m_oDECConfiguration.WindowGroup.LoadGrillesTruncations(ResetGrillesTruncation);

                    // Limitations are calculated from the freshly drawn group but shown only after
                    // the drawings repaint.
                    ArrayList Limitations = m_oDECConfiguration.WindowGroup.CalcAllLimitations(false, false, m_oDECConfiguration.Edit);

                    if (this.drawControl1 != null)
                    {
                        // Each control's SkipUpdates is cleared just before its own Update, so
                        // each repaints once with the finished data.
                        this.drawControl1.SkipUpdates = false;
                        this.UpdateDrawControl();
                    }
                    if (this.wrapDrawControl1 != null)
                    {
                        this.wrapDrawControl1.SkipUpdates = false;
                        this.wrapDrawControl1.Update();
                    }

                    limitationContainer.Initialize(Limitations, false);

                    // Button rules read the recalculated windowsets, mulls and grille state, so
                    // this must follow the recalculation.
                    CheckButtons();

                    unitAndPricingControl1.RefreshData(RefreshWSControl, BuildUnitTree);

                    if (m_oDECConfiguration.AppConfig.UseGraphicDecQuestionTreeControl)
                    {
                        this.questionGroupTreeControl1.RefreshData();
                    }
                    else
                    {
                        // Threaded loading is off during the prop-list refresh, so the answer
                        // control reloads synchronously with it.
                        this.answerControl1.AllowThreadedLoad = false;

                        this.questionGroupPropListControl1.RefreshData(RefreshWrapControl);

                        this.answerControl1.AllowThreadedLoad = true;
                    }

                    // Quantity text is resynchronized because some edits can change the group's
                    // quantity.
                    textQuantity.Text = this.m_oDECConfiguration.WindowGroup.Quantity.ToString();
                }
                finally
                {
                    Cursor.Current = oOriginalCursor;
                }
            }
		}

		/// <summary>
		/// Recomputes whether dimensions should show from the current group and the
		/// simple-dimensions option before repainting.
		/// </summary>
		private void UpdateDrawControl()
		{
            drawControl1.StandardlyDisplayDimensions = BusinessLogicDEC.ShowDimensions(this.m_oDECConfiguration.WindowGroup, this.m_bShowSimpleUnitDimensions);
			drawControl1.Update();
		}

		/// <summary>
		/// Only one drawing is visible at a time. The wrap drawing is hidden whenever units or
		/// mulls are selected.
		/// </summary>
		private void ShowDrawControl()
		{
			if(wrapDrawControl1 != null)
			{
				wrapDrawControl1.Hidden = true;
				wrapDrawControl1.Visible = false;
			}

			drawControl1.Hidden = false;
			drawControl1.Visible = true;
        }

		/// <summary>
		/// The wrap drawing replaces the unit drawing while a wrapping is selected.
		/// </summary>
		private void ShowWrapDrawControl()
		{
			drawControl1.Hidden = true;
			drawControl1.Visible = false;

			if(wrapDrawControl1 != null)
			{
				wrapDrawControl1.Hidden = false;
				wrapDrawControl1.Visible = true;
			}
		}
        #endregion
        #region Enable Disable Buttons

        /// <summary>
        /// Reapplies every enable and visibility rule for the lower buttons and the unit control's
        /// buttons from the current window group. Later rules can only disable what earlier ones
        /// enabled. Skipped during PreLoad.
        /// </summary>
        private void CheckButtons()
        {
            if (m_oDECConfiguration.PreLoad)
                return;

            // don't display quantity from the start if it's a po...
            if (!m_oDECConfiguration.AppConfig.QtyVisible ||
                (this.m_oDECConfiguration.WindowGroup.Quote != null &&
                this.m_oDECConfiguration.WindowGroup.Quote.StartedAsPO))
            {
                 // Quantity is hidden when the configuration turns it off or the quote began as a
                 // PO. Nothing here shows it again.
                 pnlQuantity.Visible = false;
            }

            // The Update Preferences option follows the config app's availability flag on every
            // refresh.
            pnlUpdatePreferences.Visible = m_oConfigApp.UpdatePreferencesAvailableOnDEC;
			
			// Ws is the last windowset, which is the one stacking would build on. The group must
			// contain at least one windowset, because with none the index is -1 and throws.
			AWindowset Ws = this.m_oDECConfiguration.WindowGroup.WindowSets[this.m_oDECConfiguration.WindowGroup.WindowSets.Count - 1];
			// Delete is off in custom-grid or first-time-chosen workflows, and when only one
			// windowset remains, so the group can never be emptied.
			if (this.m_oDECConfiguration.WindowGroup.MullingWorkflow == MullingWorkflows.CustomMullingGrid || this.m_oDECConfiguration.WindowGroup.MullingWorkflow == MullingWorkflows.WorkflowChosen_FirstTime)
			{
                unitAndPricingControl1.EnableDeleteButton(false);
			}
            else if (this.m_oDECConfiguration.WindowGroup.WindowSets.Count == 1)
            {
                unitAndPricingControl1.EnableDeleteButton(false);
            }
            else
            {
                unitAndPricingControl1.EnableDeleteButton(true);
            }

			//disable add button if the last unit has a mulling possibility
            bool enableAddButton;
            string AddToolTip = null;
            // Add is off in custom-grid workflows, while adding a standard, and while the drawing
            // is rotated.
            if (this.m_oDECConfiguration.WindowGroup.MullingWorkflow == MullingWorkflows.CustomMullingGrid || this.m_oDECConfiguration.WindowGroup.MullingWorkflow == MullingWorkflows.WorkflowChosen_FirstTime || this.m_oDECConfiguration.AddingStandard || this.m_oDECConfiguration.AddingWindowsetStandard || this.drawControl1.IsImageRotated)
            {
                enableAddButton = false;
            }
            else if (GetWorkflowForAddButton() == MullingWorkflows.AddSideBySide) // Side by side is the easiest check, do it first.
            {
                // Side by side always allows another unit, labelled as mulling a new unit.
                AddToolTip = DecGraphicResources.Strings.MullNewUnit;
                enableAddButton = true;
            }
            else
            {
                AddToolTip = DecGraphicResources.Strings.StackNewUnit;
                // Stacking needs a stackable last unit and room under NumberHighLimit, where 0
                // means no limit. For example, a limit of 3 with 2 windowsets enables Add, and 3
                // windowsets disables it.
                enableAddButton = (Ws.Stackable && (this.m_oDECConfiguration.AppConfig.NumberHighLimit == 0 || this.m_oDECConfiguration.WindowGroup.WindowSets.Count < this.m_oDECConfiguration.AppConfig.NumberHighLimit));
            }

            unitAndPricingControl1.EnableAddButton(enableAddButton);
            // The tooltip is set only when Add is enabled, since a disabled button's tip would
            // describe an action that cannot happen.
            if (enableAddButton)
            {
                unitAndPricingControl1.SetAddButtonToolTip(AddToolTip);
            }

            // With bar truncation on, the delete-grilles button follows the grille engine's
            // current state.
            if (this.m_oDECConfiguration.AppConfig.AllowGrilleBarTruncation)
            {
                if (this.m_oDECConfiguration.WindowGroup.GrilleEngine.GrilleButtonEnabled)
                {
                    this.unitAndPricingControl1.EnableDeleteGrillesButton(true);
                }
                else
                {
                    this.unitAndPricingControl1.EnableDeleteGrillesButton(false);
                }
            }

            m_bLoadingCheck = true;
            
            //Special Order Check
	        if( this.m_oDECConfiguration.WindowGroup.mullWindowGroups[0].CommonDLL.CustomProcess )
	        {
	            // The checkbox mirrors CustomProcess on the first mull window group's common data,
	            // so the group must have at least one mull window group at this point.
	            checkSpecial.Checked = true;
	        }
	        else
	        {
	            checkSpecial.Checked = false;
	        }

		    m_bLoadingCheck = false;


            // Change is off when configuration disables it, or when it disables it for quotes that
            // were booked or have a FirstOrderDate.
            if (m_oDECConfiguration.AppConfig.DisableChangeButton || (m_oDECConfiguration.AppConfig.DisableChangeButtonForBookedOrOrderedQuotes && this.m_oDECConfiguration.WindowGroup.Quote != null && (this.m_oDECConfiguration.WindowGroup.Quote.WasBooked || this.m_oDECConfiguration.WindowGroup.Quote.FirstOrderDate != DateTime.MinValue)))
            {
                unitAndPricingControl1.EnableChangeButton(false);
            }

            // With add/delete disabled for this session and the booked/ordered rule on, both
            // buttons go off.
            if (this.m_oDECConfiguration.DisableAddDel && this.m_oDECConfiguration.AppConfig.DisableChangeButtonForBookedOrOrderedQuotes)
            {
                this.unitAndPricingControl1.EnableAddButton(false);
                this.unitAndPricingControl1.EnableDeleteButton(false);
            }

            // A group that cannot grow allows no add, change or delete unless
            // AllowAddForKeepSizeWG permits it.
            if (!m_oDECConfiguration.WindowGroup.GrowSize && !m_oDECConfiguration.AppConfig.AllowAddForKeepSizeWG)
            {
                unitAndPricingControl1.EnableAddButton(false);
                unitAndPricingControl1.EnableChangeButton(false);
                unitAndPricingControl1.EnableDeleteButton(false);
            }

            if (this.m_oDECConfiguration.DataAccess.DebugMode)
            {
                // Debug output only. GetTotalMemory(true) forces a collection first, and dividing
                // by 1024 reports whole kilobytes, for example 52428800 bytes as "51200K".
                Console.WriteLine("Current Memory usage : " + Convert.ToString(GC.GetTotalMemory(true) / 1024L).ToString() + "K");
            }
            // Custom mull units block Accept unless the user may create them or debug mode is on.
            // Nothing here re-enables Accept.
            if (!(this.m_bCreateCustomMulledUnit || this.m_oDECConfiguration.DataAccess.DebugMode) && this.m_oDECConfiguration.WindowGroup.HasCustomMullUnits())
            {
                this.btnAccept.Enabled = false;
            }

            if (!this.m_bShowViewData)
            {
                btnViewAll.Visible = false;
                btnViewAll.Enabled = false;
            }
            else
            {
                btnViewAll.Visible = true;
                btnViewAll.Enabled = true;

                // The configured default view becomes butView's caption and tooltip, but only if
                // its menu item is visible and enabled. butView_Click checks btnViewAll.Enabled to
                // decide between running that view directly and showing the menu.
                bool bDefaultViewSet = false;
                switch (m_oDECConfiguration.AppConfig.DecDefaultViewDataOption)
                {
                    case DecDefaultViewDataOptions.FlatBom:
                        if (menuItemFlatBOM.Enabled && menuItemFlatBOM.Visible)
                        {
                            butView.Text = DECResources.Strings.FlatBOM;
                            ttpDecInfo.SetToolTip(this.butView, string.Format(DECResources.Strings.GoToFormDirectly, menuItemFlatBOM.Text));
                            bDefaultViewSet = true;
                        }
                        break;

                    case DecDefaultViewDataOptions.BomForm:
                        if (menuItemMultiBomForm.Enabled && menuItemMultiBomForm.Visible)
                        {
                            butView.Text = DECResources.Strings.BOMForm;
                            ttpDecInfo.SetToolTip(this.butView, string.Format(DECResources.Strings.GoToFormDirectly, menuItemMultiBomForm.Text));
                            bDefaultViewSet = true;
                        }
                        break;

                    case DecDefaultViewDataOptions.BomText:
                        if (menuItemMultiBomText.Enabled && menuItemMultiBomText.Visible)
                        {
                            butView.Text = DECResources.Strings.BOMText;
                            ttpDecInfo.SetToolTip(this.butView, string.Format(DECResources.Strings.GoToFormDirectly, menuItemMultiBomText.Text));
                            bDefaultViewSet = true;
                        }
                        break;

                    case DecDefaultViewDataOptions.BomXml:
                        if (menuItemMultiBomXml.Enabled && menuItemMultiBomXml.Visible)
                        {
                            butView.Text = DECResources.Strings.BOMXml;
                            ttpDecInfo.SetToolTip(this.butView, string.Format(DECResources.Strings.GoToFormDirectly, menuItemMultiBomXml.Text));
                            bDefaultViewSet = true;
                        }
                        break;

                    case DecDefaultViewDataOptions.Price:
                        if (menuItemViewPrice.Enabled && menuItemViewPrice.Visible)
                        {
                            butView.Text = DECResources.Strings.ViewPrice;
                            ttpDecInfo.SetToolTip(this.butView, string.Format(DECResources.Strings.GoToFormDirectly, menuItemViewPrice.Text));
                            bDefaultViewSet = true;
                        }
                        break;

                    case DecDefaultViewDataOptions.WindowInfo:
                        if (this.mnuContextMenuDECWindowInformation.Enabled && mnuContextMenuDECWindowInformation.Visible)
                        {
                            butView.Text = DECResources.Strings.WindowInfo;
                            ttpDecInfo.SetToolTip(this.butView, string.Format(DECResources.Strings.GoToFormDirectly, mnuContextMenuDECWindowInformation.Text));
                            bDefaultViewSet = true;
                        }
                        break;

                    case DecDefaultViewDataOptions.Sizing:
                        if (this.mnuViewSizingCalculations.Enabled && this.mnuViewSizingCalculations.Visible)
                        {
                            butView.Text = WeltaRia.BusinessLogic.Resources.Strings.Sizing;
                            ttpDecInfo.SetToolTip(this.butView, string.Format(DECResources.Strings.GoToFormDirectly, mnuViewSizingCalculations.Text));
                            bDefaultViewSet = true;
                        }
                        break;
                }
                // With no usable default, View All is hidden and disabled, and butView falls back
                // to the generic View Data caption and tooltip.
                if (!bDefaultViewSet)
                {
                    btnViewAll.Visible = false;
                    btnViewAll.Enabled = false;
                    butView.Text = DECResources.Strings.ViewData;
                    ttpDecInfo.SetToolTip(this.butView, DECResources.Strings.ViewDataTooltip);
                }
            }

			// In the sunroom configurator units cannot be changed, added or deleted. This runs
			// last, so it overrides every earlier enable.
			if (m_oDECConfiguration.DataAccess.InSunRoomConfigurator)
			{
				unitAndPricingControl1.EnableChangeButton(false);
				unitAndPricingControl1.EnableAddButton(false);
				unitAndPricingControl1.EnableDeleteButton(false);
			}
		}
		#endregion
        #region Pre Existing Private Procedures/Functions
        /// <summary>
        /// Called by HandleLimitationDoubleClick();
        /// 
        /// Returns the ID of the window holding the dimension and the windowset holding that window.
        /// </summary>
        private Guid GetWindowID(Dimension d, out AWindowset rcws)
        {
            // Looks only at each windowset's direct windows, not their subunits. Returns the first
            // match, or Guid.Empty with rcws null.
            Guid _return = Guid.Empty;
            rcws = null;
            foreach (AWindowset ws in this.m_oDECConfiguration.WindowGroup.WindowSets)
            {
                bool blFound = false;
                foreach (AWindow ww in ws.Windows)
                {
                    if (ww.Dimensions.Contains(d))
                    {
                        _return = ww.ID;
                        blFound = true;
                        rcws = ws;
                        break;
                    }
                }
                if (blFound) break;
            }
            return _return;
        }

        /// <summary>
        /// Called by HandleLimitationDoubleClick().
        /// 
        /// Returns the ID of the window holding the question and the windowset holding that window.
        /// </summary>
        private Guid GetWindowID(Question q, out AWindowset rcws)
        {
            // Searches every question group of each direct window. Guid.Empty with rcws null means
            // no window holds the question.
            Guid _return = Guid.Empty;
            rcws = null;
            foreach (AWindowset ws in this.m_oDECConfiguration.WindowGroup.WindowSets)
            {
                bool blFound = false;
                foreach (AWindow ww in ws.Windows)
                {
                    foreach (QuestionGroup qg in ww.QuestionGroups)
                    {
                        if (qg.Questions.Contains(q))
                        {
                            blFound = true;
                            _return = ww.ID;
                            rcws = ws;
                            break;
                        }
                    }
                }
                if (blFound) break;
            }
            return _return;
        }

        /// <summary>
        /// Checks windowset-level dimensions only. Returns null when no windowset owns d.
        /// </summary>
        private AWindowset GetWindowSet(Dimension d)
        {
            AWindowset _return = null;
            foreach (AWindowset ws in this.m_oDECConfiguration.WindowGroup.WindowSets)
            {
                if (ws.Dimensions.Contains(d))
                {
                    _return = ws;
                    break;
                }
            }
            return _return;
        }

		/// <summary>
        ///Called by DoAccept().
        ///
		/// Runs the post process.
		/// </summary>
		private bool DoPostProcess()
		{
			// True means accept may go on. That happens when no post-process is configured, when
			// it has nothing to process, or when Run returns true.
			bool bRunFlag = true;
			AConfiguratorPostProcess oPostProcessDLL = CreatePostProcessDLL();

			if (oPostProcessDLL != null)
			{
				// The form's icon and the window group are passed before HaveDataToProcess is
				// read, so the object can inspect the group.
				oPostProcessDLL.Initialize(this.Icon, this.m_oDECConfiguration.WindowGroup);
				if (oPostProcessDLL.HaveDataToProcess)
				{
					bRunFlag = oPostProcessDLL.Run();
				}
			}
			return bRunFlag;
		}

		/// <summary>
		/// Called by DoPostProcess();
		/// 
		/// Creates the post process object.
		/// </summary>
		/// <returns></returns>
		private AConfiguratorPostProcess CreatePostProcessDLL()
		{
			// Returns null when either the assembly or class setting is missing or blank, meaning
			// no post-process.
			AConfiguratorPostProcess myPostProcess = null;

			if (this.m_oDECConfiguration.AppConfig.PostProcessAssembly != null && 
				this.m_oDECConfiguration.AppConfig.PostProcessAssembly.Trim().Length > 0 && 
				this.m_oDECConfiguration.AppConfig.PostProcessClass != null && 
				this.m_oDECConfiguration.AppConfig.PostProcessClass.Trim().Length > 0)
			{
				string sAssemblyName = this.m_oDECConfiguration.AppConfig.PostProcessAssembly;
				string sClassName = this.m_oDECConfiguration.AppConfig.PostProcessClass;

				Assembly PostProcessAssembly;
				// A configured file location is loaded from that path; otherwise the assembly is
				// loaded by name.
				if (this.m_oDECConfiguration.AppConfig.PostProcessAssemblyLocation != null && 
					this.m_oDECConfiguration.AppConfig.PostProcessAssemblyLocation.Trim().Length > 0) 
				{
					PostProcessAssembly = System.Reflection.Assembly.LoadFrom(this.m_oDECConfiguration.AppConfig.PostProcessAssemblyLocation);
				}
				else 
				{
					PostProcessAssembly = System.Reflection.Assembly.Load(sAssemblyName);
				}

				if (PostProcessAssembly != null)
				{
					// The class name is matched ignoring case. A null result throws
					// ApplicationException, for example "Could not create object A.B.C" for
					// assembly A and class B.C.
					myPostProcess = (AConfiguratorPostProcess)PostProcessAssembly.CreateInstance(sClassName, true);
					if (myPostProcess == null)
						throw new System.ApplicationException("Could not create object " + sAssemblyName+ "." + sClassName);
				}
			}

			return myPostProcess;
		}

		/// <summary>
        /// Handles selecting windowset - when the windows get selected in draw control.
        /// 
		/// Used to sync the draw control to the unit and pricing control,
		/// as well used to update Question Viewer
		/// </summary>
		/// <param name="SelectedIDs"></param>
        private void drawControl1_SelectedImages(List<Guid> SelectedIDs, Guid LatestSelection)
		{
            // Only the unit control is told. Its own selection events then update the question
            // controls and the drawing's highlight.
            unitAndPricingControl1.SetSelectedImages(SelectedIDs, LatestSelection);
		}

        /// <summary>
        /// Recurses through every level of subunits, including hidden ones, but returns only the
        /// IDs of those shown as separate units.
        /// </summary>
        private List<Guid> GetSubUnits(AWindow w)
        {
            List<Guid> IDs = new List<Guid>();

            foreach (AWindow sw in w.SubUnits)
            {
                if (sw.SubUnitShownSeparate)
                {
                    IDs.Add(sw.ID);
                }

                IDs.AddRange(this.GetSubUnits(sw));
            }

            return IDs;
        }

        private void FocusOnCurrentQuestion()
		{
			// Focus goes to the answer control when it is visible and shows selection controls or
			// has answers. Otherwise, in prop-list mode, it goes back to the prop list if a
			// property is selected. Focus exceptions are swallowed.
			if ((answerControl1.Visible) && (answerControl1.ShowSelectionControls || answerControl1.HasAnswers))
			{
				if (! answerControl1.ContainsFocus)
				{
					try
					{
						answerControl1.Focus();
					}
					catch{}
				}
			}
			else
			{
                if (!m_oDECConfiguration.AppConfig.UseGraphicDecQuestionTreeControl &&
                    !questionGroupPropListControl1.ContainsFocus &&
                    questionGroupPropListControl1.SelectedID != System.Guid.Empty)
				{
                    //Cant call Select() because new press of Tab pulls focus off... but Focus() seem to work
                    try
                    {
                        questionGroupPropListControl1.Focus();
                    }
                    catch {}
                }
			}
		}

		/// <summary>
		/// CheckButtons runs first, because a rotated drawing disables Add. The angle is then
		/// mirrored to the wrap drawing and stored on the window group before the drawing is
		/// refreshed.
		/// </summary>
		private void ImageRotated(float Angle)
		{
            CheckButtons();
			wrapDrawControl1.SetRotationAngle(Angle);
            m_oDECConfiguration.WindowGroup.RotationAngle = Angle;
            m_oDECConfiguration.WindowGroup.SetRotationAngle(true);
            drawControl1.Update();
		}

		/// <summary>
		/// A rotation in the wrap drawing is mirrored to the unit drawing. The window group's
		/// stored angle is not changed here.
		/// </summary>
		private void WrapImageRotated(float Angle)
		{
			CheckButtons();
			drawControl1.SetRotationAngle(Angle);
		}

        

        #region HandleLimitationDoubleClick

        /// <summary>
        /// The sender is expected to be a LimitationControl. A null sender is ignored.
        /// </summary>
        private void LimitationDoubleClick(object sender)
        {
            if (sender != null)
            {
                DorroTo.LimitationControl.LimitationControl oControl = (DorroTo.LimitationControl.LimitationControl)sender;
		        
                this.HandleLimitationDoubleClick(oControl.LimitationObject);
            }
        }

        /// <summary>
        /// Also called from FormMain_Shown with the limitation passed to the constructor. Each
        /// limitation type and source selects the unit, wrapping or mull it refers to, and then the
        /// question or dimension in the question list. Combinations without a case do nothing.
        /// </summary>
        public void HandleLimitationDoubleClick(Limitations Limitation)
        {
            switch (Limitation.LimitationType)
            {
                case LimitationTypes.LimitationQuestion:
                    {
                        Guid WindowID = System.Guid.Empty;
                        AWindowset ws = null;
                        switch (Limitation.LimitationSource)
                        {
                            // A window question: select its window, then make the prop list open
                            // the group holding the question and select it. Nothing happens if no
                            // window holds it.
                            case LimitationSources.WindowQuestion:
                                {
                                    Question oQuestion = (Question)Limitation.ReferenceToSource;
                                    WindowID = GetWindowID(oQuestion, out ws);
                                    if (WindowID != System.Guid.Empty)
                                    {
                                        this.unitAndPricingControl1.SetSelectedWindow(ws, WindowID);
                                        //force the question group that has the question to open and select question
                                        this.questionGroupPropListControl1.SelectWindowQuestion(WindowID, oQuestion);
                                    }
                                    break;
                                }
                            // A window dimension under a question limitation is routed through the
                            // window as well, then selected in the prop list.
                            case LimitationSources.WindowDimension:
                                {
                                    Dimension d = (Dimension)Limitation.ReferenceToSource;
                                    WindowID = GetWindowID(d, out ws);
                                    if (WindowID != System.Guid.Empty)
                                    {
                                        this.unitAndPricingControl1.SetSelectedWindow(ws, WindowID);
                                        //force the dimension to get selected into the dimension box
                                        this.questionGroupPropListControl1.SelectWindowDimension(WindowID, d);
                                    }
                                    break;
                                }
                        }
                        break;
                    }
                case LimitationTypes.Dimension:
                    {
                        switch (Limitation.LimitationSource)
                        {
                            case LimitationSources.WindowDimension:
                                {
                                    Dimension d = (Dimension)Limitation.ReferenceToSource;
                                    // ideally we would want to treat window & dimenson the same when selected in limitation.
                                    // However, since no dimensions for WS and W, need to keep this check. Does not mean it wouldn't work if we gave dimebsions for W.
                                    // Will come back if need be.
                                    if (this.m_oDECConfiguration.AppConfig.CombineAllDimensionsWithQuestions == true)
                                    {
                                        AWindowset ws = this.GetWindowSet(d);
                                        if (ws != null)
                                        {
                                            this.unitAndPricingControl1.SetSelectedWindowSet(ws.ID);
                                            this.questionGroupPropListControl1.SelectWindowSetDimension(ws, d);
                                        }
                                    }
                                    else
                                    {
                                        this.unitAndPricingControl1.SelectDimension(d);
                                    }
                                    break;
                                }
                            case LimitationSources.WindowQuestion:
                                {
                                    Question oQuestion = (Question)Limitation.ReferenceToSource;
                                }
                                break;
                        }
                        break;
                    }
                case LimitationTypes.AsymmetricalMull:
                    {
                        Mull oMull = null;
                        // The cast is guarded so a source of another type leaves oMull null and
                        // selects nothing.
                        try
                        {
                            oMull = (Mull)Limitation.ReferenceToSource;                                
                        }
                        catch { }
                        if (oMull != null && oMull.MullID != System.Guid.Empty)
                        {
                            this.unitAndPricingControl1.ClearSelections();
                            this.unitAndPricingControl1.SetSelectedMull(oMull.MullID);
                        }
                        break;
                    }
                case LimitationTypes.ObsoleteProduct:
                    {
                        if (Limitation.LimitationSource == LimitationSources.WindowDimension)
                        {
                            Dimension d = (Dimension)Limitation.ReferenceToSource;
                            // For an obsolete product in combined mode all windows are selected,
                            // and the dimension is picked with no particular window (Guid.Empty).
                            if (this.m_oDECConfiguration.AppConfig.CombineAllDimensionsWithQuestions == true)
                            {
                                this.unitAndPricingControl1.SelectAllWindows();
                                this.questionGroupPropListControl1.SelectWindowDimension(Guid.Empty, d);
                            }
                            else
                            {
                                this.unitAndPricingControl1.SelectDimension(d);
                            }
                        }
                        break;
                    }
            }
        }
        #endregion HandleLimitationDoubleClick

        /// <summary>
        /// With no mull selected the drawing shows every item fully opaque (255). Otherwise
        /// unselected items use the configured unhighlight opacity.
        /// </summary>
        private void unitAndPricingControl_SelectMull(List<Guid> MullIDs, UnitAndPricingInitiatingControls InitiatingControl)
		{
			drawControl1.NotHotOpacity = (MullIDs == null || MullIDs.Count == 0) ? (byte)255 : m_oDECConfiguration.AppConfig.DrawingUnhighlightOpacity;
			
            ShowDrawControl();

            questionGroupPropListControl1.SetSelectedMulls(MullIDs);
			drawControl1.SetActiveImageItems(MullIDs);

			// Focus returns to whichever part of the unit control started the selection, so
			// keyboard navigation continues there.
			switch (InitiatingControl)
			{
				case UnitAndPricingInitiatingControls.Performance:
					this.unitAndPricingControl1.FocusOnPerformance();
					break;
				case UnitAndPricingInitiatingControls.UnitTree:
					this.unitAndPricingControl1.FocusOnUnitTree();
					break;

			}
        }
        /// <summary>
        /// The wrapping's position in mullWindowGroups becomes the wrap drawing's Selected index.
        /// It is assigned only when different, to avoid a needless redraw.
        /// </summary>
        private void unitAndPricingControl_SelectWrapping(Guid MullWindowGroupID, UnitAndPricingInitiatingControls InitiatingControl)
        {
            ShowWrapDrawControl();

            if (this.wrapDrawControl1 != null)
            {
                for (int i = 0; i < m_oDECConfiguration.WindowGroup.mullWindowGroups.Count; i++)
                {
                    if (m_oDECConfiguration.WindowGroup.mullWindowGroups[i].ID == MullWindowGroupID)
                    {
                        if (this.wrapDrawControl1.Selected != i) this.wrapDrawControl1.Selected = i;
                        break;
                    }
                }
            }
            if (m_oDECConfiguration.AppConfig.UseGraphicDecQuestionTreeControl)
            {
                questionGroupTreeControl1.SetSelectedWrapping(MullWindowGroupID);
            }
            else
            {
                this.questionGroupPropListControl1.SetSelectedWrapping(MullWindowGroupID);
            }

            switch (InitiatingControl)
            {
                case UnitAndPricingInitiatingControls.Performance:
                    this.unitAndPricingControl1.FocusOnPerformance();
                    break;
                case UnitAndPricingInitiatingControls.UnitTree:
                    this.unitAndPricingControl1.FocusOnUnitTree();
                    break;

            }
        }

		/// <summary>
		/// Runs the first-show auto-focus only once. In prop-list mode it first tries a windowset
		/// still missing dimensions, and otherwise selects the first auto-advance question and
		/// focuses it. It then handles any limitation the caller passed in.
		/// </summary>
		private void FormMain_Shown(object sender, EventArgs e)
		{
			if(m_bFirstLoad)
			{
				m_bFirstLoad = false;

				// We want to auto-focus when there's an unfinished unit, but not on fully quoted ones.
				// We also don't want it to auto-select in NamedOnly, as the pricing breakdown control doesn't work correctly then
				// (which is fine since the user expects no -except for the 1st- autoselect.
				if (!m_oDECConfiguration.AppConfig.UseGraphicDecQuestionTreeControl)
				{
					if (!unitAndPricingControl1.SelectFirstWindowSetThatNeedsDimensions())
					{
						this.questionGroupPropListControl1.SelectFirstAutoAdvanceQuestion();

						this.FocusOnCurrentQuestion();
					}
				}

                // Launch and select a limitation - used by sunroom configurator
                if (this.m_oLimitation != null)
                {
                    this.HandleLimitationDoubleClick(this.m_oLimitation);
                }
			}
		}

        //Activated by the textQuantity.LostFocus event.
		private void textQuantity_LostFocus(object sender, EventArgs e)
		{
			// The current group quantity is kept unless the text parses to a positive integer. For
			// example, "4" becomes 4, while "0", "-2" or "abc" restore the old value, with a
			// warning only for 0.
			float lngNewQty = m_oDECConfiguration.WindowGroup.Quantity;
			int iResult = -1;

			if (int.TryParse(textQuantity.Text, out iResult) && (iResult >= 0))
			{
				if (iResult > 0)
				{
                    lngNewQty = iResult;
                }
                else
                {
                    MessageBox.Show(DecGraphicResources.Strings.YouCanNotChangeTheQuantityToZero, DecGraphicResources.Strings.Warning);
                    textQuantity.Text = lngNewQty.ToString();
                }
            }
			else
			{
				textQuantity.Text = lngNewQty.ToString();
			}

            // A recalculation runs only when the quantity actually changed.
            if (lngNewQty != m_oDECConfiguration.WindowGroup.Quantity)
            {
                m_oDECConfiguration.WindowGroup.Quantity = lngNewQty;
                UpdateTheWorld(true, true, false, false);
            }
		}

		/// <summary>
		/// Needs exactly one selected windowset (m_gCurrentID set). It finds that windowset's WSID,
		/// TreeID and name, and after the user confirms it closes the form asking the caller to
		/// open the part configurator on it.
		/// </summary>
		private void btnParts_Click(object sender, EventArgs e)
		{
            Guid mySEQ = System.Guid.Empty;
			if (mySEQ.Equals(m_gCurrentID))
			{
                return;
			}
			
			int iWSID = -1;
			int iTreeID = -1;
			string WindowPartName = string.Empty;
            mySEQ = System.Guid.Empty;
            
			if (!mySEQ.Equals(m_gCurrentID))
			{
                foreach (AWindowset ws in this.m_oDECConfiguration.WindowGroup.WindowSets)
                {
                    if (ws.ID == m_gCurrentID)
                    {
                        iWSID = ws.WSID;
                        iTreeID = ws.TreeID;
                        WindowPartName = ws.Name;
                        break;
                    }
                }
			}
			// A selection that no longer matches a windowset leaves iWSID at -1 and nothing
			// happens.
			if (iWSID == -1) 
				return;

            string warning = DecGraphicResources.Strings.ThisWillDisplayThePartsFor + WindowPartName + DecGraphicResources.Strings.TheConfigurationYouHaveEnteredWillBeDiscardedContinue;
			if (System.Windows.Forms.DialogResult.Yes == MessageBox.Show(warning, this.Text, MessageBoxButtons.YesNo ))
			{
				this.m_eDecResult = DecDialogResults.SwitchConfigurator;
				// For TreeID 5 and WSID 12 the code is "TREEID5|WSID12".
				m_sQuickCodeForSwitch = "TREEID" + iTreeID.ToString() + "|WSID" + iWSID.ToString();
				m_TypeForSwitch = ConfiguratorTypes.Part;
				// Closing with Cancel skips the OK-only checks in FormMain_Closing, so
				// SwitchConfigurator survives to DecDialogResult.
				this.DialogResult = DialogResult.Cancel;
			}
		}

        /// <summary>
        /// Records the single windowset for the parts, change and delete handlers, highlights the
        /// selected windows in the drawing, and pushes the selection into the active question
        /// control. More than one windowset clears m_gCurrentID.
        /// </summary>
        private void unitAndPricingControl_SelectUnit(List<AWindowset> WindowSets, List<Guid> WindowIDs, UnitAndPricingInitiatingControls InitiatingControl)
        {
            if (WindowSets.Count == 1)
            {
                m_gCurrentID = WindowSets[0].ID;  // the variable name is deceiving - it stores the ws ID

                if (this.m_oDECConfiguration.AppConfig.UseGraphicDecQuestionTreeControl)
                {
                    questionGroupTreeControl1.SetSelectedWindowset(m_gCurrentID, false);
                }
            }
            else
            {
                m_gCurrentID = Guid.Empty;
                if (this.m_oDECConfiguration.AppConfig.UseGraphicDecQuestionTreeControl)
                {
                    questionGroupTreeControl1.SetSelectedWindowset(Guid.Empty, false);
                }
            }

            // Same opacity rule as for mulls: full opacity when nothing is selected, the
            // configured unhighlight opacity otherwise.
            drawControl1.NotHotOpacity = (WindowIDs == null || WindowIDs.Count == 0) ? (byte)255 : m_oDECConfiguration.AppConfig.DrawingUnhighlightOpacity;
            ShowDrawControl();
            drawControl1.SetActiveImageItems(WindowIDs);

            if (this.m_oDECConfiguration.AppConfig.UseGraphicDecQuestionTreeControl)
            {
                questionGroupTreeControl1.SetSelectedWindows(WindowIDs);
            }
            else
            {
                questionGroupPropListControl1.SetSelectedWindows(WindowIDs,WindowSets);
            }


            switch (InitiatingControl)
            {
                case UnitAndPricingInitiatingControls.Performance:
                    this.unitAndPricingControl1.FocusOnPerformance();
                    break;
                case UnitAndPricingInitiatingControls.UnitTree:
                    this.unitAndPricingControl1.FocusOnUnitTree();
                    break;

            }
		}

		private void unitAndPricingControl_GrillesUnit(object sender , EventArgs e)
		{
            // The custom grille dialog edits the window group directly, and only OK triggers a
            // full recalculation.
            WeltaRia.DEC.CustomGrilleBars grille = new WeltaRia.DEC.CustomGrilleBars();
            if (grille != null)
            {
                grille.Icon = this.Icon;
                grille.Initialize(m_oDECConfiguration.WindowGroup);

                DialogResult result = grille.ShowDialog();

                if (result == DialogResult.OK)
                {
                    UpdateTheWorld(true, true, false, false);
                }
            }
        }

		private void unitAndPricingControl1_SelectAllUnits(object sender, EventArgs e)
		{
            // Select-all from the unit control is sent back to it, so its normal SelectUnit event
            // spreads the selection.
            unitAndPricingControl1.SelectAllWindows();
		}

		/// <summary>
		/// In the custom-grid workflow the change rebuilds the side-by-side layout after a warning
		/// that answers will be reset. Otherwise it replaces the single selected windowset through
		/// the product-selection dialog. ChangingUnit is cleared in finally whatever happens.
		/// </summary>
		private void unitAndPricingControl_ChooseUnit(object sender, EventArgs e)
		{
            Cursor oOriginalCursor = Cursor.Current;
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                if (this.m_oDECConfiguration.WindowGroup.MullingWorkflow == MullingWorkflows.CustomMullingGrid)
                {
                    if (MessageBox.Show(DecGraphicResources.Strings.ThisWillResetAllOfYourAnsweredQuestionsContinue, DecGraphicResources.Strings.Warning, MessageBoxButtons.YesNo) == DialogResult.Yes)
                    {
                        FormSideBySideWindowSets frmWindowSets = new FormSideBySideWindowSets(this.Icon,
                            this.m_oDECConfiguration.DataAccess,
                            this.m_oDECConfiguration.WindowGroup,
                            this.m_oDECConfiguration.AppConfig,
                            this.m_oDECConfiguration.TokenID);

                        if (frmWindowSets.ShowDialog(this) == DialogResult.OK)
                        {
                            // Selections are cleared before the refresh, because the rebuilt group
                            // may not contain the old IDs.
                            unitAndPricingControl1.ClearSelections();
                            UpdateTheWorld(false, false, true,true);
                        }

                    }
                }
                else
                {
                    if (m_gCurrentID == System.Guid.Empty)
                    {
                        ZALDETIA.CommonLibrary.ZALDETIABox.Show(DecGraphicResources.Strings.ASingleWindowsetMustBeSelected, DecGraphicResources.Strings.ChangeUnit);
                        return;
                    }
                    else
                    {
                        // ChangingUnit stays set while ProductSelectionForm.ChangeUnit runs. It is
                        // cleared before the refresh and again in finally.
                        m_oDECConfiguration.WindowGroup.ChangingUnit = true;

                        int iNewPSID;
                        AWindowset rcwsChangingUnit;
                        AWindowset rcws = ProductSelectionForm.ChangeUnit(m_gCurrentID,
                            this.m_oDECConfiguration.DataAccess,
                            this.m_oDECConfiguration.WindowGroup,
                            this,
                            this.m_oDECConfiguration.NumericDisplayParameters,
                            m_oDECConfiguration.AppConfig,
                            this.m_oAppPrefs,
                            this.m_oConfigApp,
                            this.m_oDECConfiguration.TokenID,
                            out iNewPSID,
                            out rcwsChangingUnit,
                            this.Icon);

                        // A null rcws means the change was cancelled and nothing is refreshed.
                        if (rcws != null)
                        {
                            // Syncing by call width checks the whole group, while syncing by call
                            // height checks only the replaced windowset. Both also require
                            // AllowSyncingByCallSize.
                            bool bAllowSyncingByCallWidth = this.m_oDECConfiguration.AppConfig.AllowSyncingByCallSize && SyncWindowSetObjects.CanSyncByCallWidth(this.m_oDECConfiguration.WindowGroup, this.m_oDECConfiguration.AppConfig.CustomDimensionNameWidth, false);
                            bool bAllowSyncingByCallHeight = this.m_oDECConfiguration.AppConfig.AllowSyncingByCallSize && SyncWindowSetObjects.CanSyncByCallHeight(rcwsChangingUnit, this.m_oDECConfiguration.AppConfig.CustomDimensionNameHeight);

                            // Copies matching data from the old windowset into the new one (rcws
                            // is passed by ref) using the configured width and height dimension
                            // names.
                            SyncWindowSetObjects.SyncWindowSetData(this.m_oDECConfiguration.WindowGroup,
                                rcwsChangingUnit, ref rcws, false, this.m_oDECConfiguration.AppConfig.CustomDimensionNameWidth, 
                                this.m_oDECConfiguration.AppConfig.CustomDimensionNameHeight,
                                bAllowSyncingByCallWidth,
                                bAllowSyncingByCallHeight,
                                SynchronizationContext.ChangeWindowset);                            
                            
                            unitAndPricingControl1.ClearSelections();
                            m_oDECConfiguration.WindowGroup.ChangingUnit = false;
                            UpdateTheWorld(false, false, true, true);

                            // With wrapping questions shown with all units, every window is
                            // selected. Otherwise only the new windowset's windows are selected.
                            if (this.m_oDECConfiguration.AppConfig.ShowWrappingQuestionsWithAllUnits)
                            {
                                unitAndPricingControl1.SelectAllWindows();
                            }
                            else
                            {
                                unitAndPricingControl1.SelectAllWindowsForWS(rcws);
                            }
                        }
                    }
                }
            }
            finally
            {
                Cursor.Current = oOriginalCursor;
                m_oDECConfiguration.WindowGroup.ChangingUnit = false;
            }
		}
        #endregion

        #region Pre Existing FormHandling

        /// <summary>
        /// Only OK closes are checked. The handler saves layout preferences, shows the limitations
        /// form when limitations exist, and blocks the close for unpermitted soft limitations or
        /// hard stops. Every close then records the update-preferences choice and the final
        /// DecDialogResult.
        /// </summary>
        private void FormMain_Closing(object sender, CancelEventArgs e)
		{
            if (this.DialogResult == DialogResult.OK)
            {
                // Preferences are saved before the limitation checks, so a vetoed close still
                // keeps the layout.
                this.m_oAppPrefs.DECDefaultAcceptAction = CurrentDECAcceptAction();
                m_oAppPrefs.DECSize = Size;
                m_oAppPrefs.DECMaximized = this.WindowState == FormWindowState.Maximized;
                m_oAppPrefs.SplitterQuestionsPos = this.splitContainerMiddle.SplitterDistance;
                m_oAppPrefs.SplitterRenderControlPos = this.splitContainerTop.SplitterDistance;
                m_oAppPrefs.SplitterContainerLimitsPos = this.splitContainerLimits.SplitterDistance;
                m_oAppPrefs.SplitterContainerTopPos = this.splitContainerAll.SplitterDistance;
                m_oAppPrefs.HasDECFormSettings = true;
                // The layout is always saved as Graphical. The constructor applies saved
                // settings only for this layout or for Unknown.
                m_oAppPrefs.DECLayout = ApplicationPrefs.DECFormLayouts.Graphical;
                m_oAppPrefs.ShowSimpleUnitDimensions = this.m_bShowSimpleUnitDimensions;
				m_oAppPrefs.UpdatePreferencesOnAccept = chkUpdatePreferences.Checked;
                m_oAppPrefs.Save();

                // Remains true only when every limitation is at hard-limit level.
                bool HardLimitOnly = true;
                ArrayList Limitations = m_oDECConfiguration.WindowGroup.CalcAllLimitations(false, true, m_oDECConfiguration.Edit);

                // A custom line lets the close go through despite soft limitations and hard stops.
                // It is rechecked if the special-order choice changes below.
                bool CustomLineExists = m_oBusinessLogicDEC.HaveCustomLine(m_oDECConfiguration.WindowGroup);
                
                if (Limitations.Count > 0)
                {
                    bool showSpecialOrder = false;
                    // Special order is offered on the limitations form only when enabled, not
                    // hidden there, and not locked by a quote with a real FirstOrderDate. For
                    // example, DisableSpecialOrderCheckboxOnOrder true with an ordered quote gives
                    // false.
                    showSpecialOrder = m_oDECConfiguration.AppConfig.ShowSpecialOrderUnit 
                                       && !m_oDECConfiguration.AppConfig.HideSpecialOrderOnLimitationsForm
                                       && (!m_oDECConfiguration.AppConfig.DisableSpecialOrderCheckboxOnOrder
                                           || this.m_oDECConfiguration.WindowGroup.Quote == null
                                           || this.m_oDECConfiguration.WindowGroup.Quote.FirstOrderDate <= DateTime.MinValue);                   

                    AWindowGroup theWindowGroup = this.m_oDECConfiguration.WindowGroup;
                    DEC.LimitationsForm oLimitations = new DEC.LimitationsForm(
                        Limitations, ref theWindowGroup, 
                        showSpecialOrder, this.m_oDECConfiguration.User,
                        this.m_oDECConfiguration.Status,
                        checkSpecial.Checked, false);
                    // Cancelling the limitations form cancels the close and marks the result as
                    // Cancel.
                    if (oLimitations.ShowDialog() == DialogResult.Cancel)
                    {
                        m_eDecResult = DecDialogResults.Cancel;
                        e.Cancel = true;
                        return;
                    }

                    // A special-order change made on the limitations form is copied back into
                    // checkSpecial. Its CheckedChanged handler then updates the window group,
                    // after which the custom line is checked again.
                    if (showSpecialOrder && checkSpecial.Checked != oLimitations.SpecialOrderSelected)
                    {
                        checkSpecial.Checked = oLimitations.SpecialOrderSelected;
                        CustomLineExists = m_oBusinessLogicDEC.HaveCustomLine(m_oDECConfiguration.WindowGroup);
                    }

                    foreach (Limitations oLimit in Limitations)
                    {
                        if (oLimit.LimitationLevel != LimitationLevels.HardLimit)
                        {
                            HardLimitOnly = false;
                        }
                    }
                    // Without the AllowHardLimitations right, any limitation below hard level
                    // blocks the close unless a custom line exists. A list made only of hard
                    // limits does not block here.
                    if (this.m_oDECConfiguration.User == null || !ZALDETIA.User.UserSecurityParser.ValidateSecurity(this.m_oDECConfiguration.User.SecurityXML, "AllowHardLimitations"))
                    {
                        if (!HardLimitOnly && !CustomLineExists)
                        {
                            e.Cancel = true;
                        }
                    }
                }

                // A hard stop blocks the close unless a custom line exists, and the user is told
                // why.
                if (!CustomLineExists && BusinessLogicDEC.CheckForHardStop(this.m_oDECConfiguration.WindowGroup))
                {
                    ZALDETIA.CommonLibrary.ZALDETIABox.Show(DecGraphicResources.Strings.HardStopNonSunroomConfigurator, DecGraphicResources.Strings.QuestionValidation);
                    e.Cancel = true;
                }

                // Soft stops are cleared only once the close is certain to go ahead.
                if (!e.Cancel)
                {
                    BusinessLogicDEC.ClearSoftStops(this.m_oDECConfiguration.WindowGroup);
                }
            }

            // Runs for every close, OK or not. Preferences update only when the option is visible
            // and checked.
            m_oConfigApp.UpdateConfigurationPreferences = pnlUpdatePreferences.Visible && chkUpdatePreferences.Checked;

            // Any veto turns the result into Cancel, so the caller never sees Accept for a form
            // that stayed open.
            if (e.Cancel)
            {
                m_eDecResult = DecDialogResults.Cancel;
            }
            else if (this.DialogResult == System.Windows.Forms.DialogResult.OK && m_eDecResult == DecDialogResults.Accept)
            {
                // The finish time and brand are recorded only for a plain Accept;
                // AcceptNew and AcceptCopy are set after DoAccept and do not match
                // here.
                m_oDECConfiguration.ConfigurationSessionPerformanceInfo.ConfigurationFinishedTime = DateTime.Now;
                // Timing and brand are recorded only for a plain Accept. AcceptNew and AcceptCopy
                // are assigned after DoAccept returns, so they do not match here.
                m_oDECConfiguration.ConfigurationSessionPerformanceInfo.BrandID = m_oDECConfiguration.WindowGroup.DataAccess.CurrentBrandID;
            }
        }

		/// <summary>
		/// Deletes the single selected windowset. The windowsets are looked up by ID, and a missing
		/// one is ignored.
		/// </summary>
		private void unitAndPricingControl_DeleteUnit(object sender, EventArgs e)
		{
			if (m_gCurrentID != System.Guid.Empty)
			{
                AWindowset ws = this.m_oDECConfiguration.WindowGroup.WindowSets[m_gCurrentID];
                if (ws == null)
                {
                    return;
                }

                // Under the original start-Y calculation or the side-by-side workflow, a unit
                // mulled on both opposite sides cannot be removed. The user is told which pair
                // blocks it.
                if (this.m_oDECConfiguration.WindowGroup.CalculateStartYsVersion == CalculateStartYsVersions.Original 
                    || this.m_oDECConfiguration.WindowGroup.MullingWorkflow == MullingWorkflows.AddSideBySide)
                {
                    if (ws.LeftMulls.Count != 0 && ws.RightMulls.Count != 0)
                    {
                        string sError = WeltaRia.BusinessLogic.Resources.Strings.ThisUnitCannotBeDeletedSinceItIsMulledOnBothTheLeftAndRightSides;
                        MessageBox.Show(this, sError, DecGraphicResources.Strings.DeleteUnit, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        return;
                    }
                    if (ws.TopMulls.Count != 0 && ws.BottomMulls.Count != 0)
                    {
                        string sError = WeltaRia.BusinessLogic.Resources.Strings.ThisUnitCannotBeDeletedSinceItIsMulledOnBothTheTopAndBottomSides;
                        MessageBox.Show(this, sError, DecGraphicResources.Strings.DeleteUnit, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        return;
                    }
                }

                Cursor oOriginalCursor = Cursor.Current;
                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                try
                {
                    // Question and answer selections are cleared after the delete, since they may
                    // refer to the removed windowset.
                    BusinessLogicDEC.DeleteUnit(m_oDECConfiguration.WindowGroup, ws);
                    
                    if (this.m_oDECConfiguration.AppConfig.UseGraphicDecQuestionTreeControl)
                    {
                        this.questionGroupTreeControl1.ClearSelections();
                    }
                    this.answerControl1.ClearSelections(true);

                    this.unitAndPricingControl1.ClearSelections();
                    
                    // DeletingUnit is cleared before the refresh and again in finally, so a failed
                    // delete does not leave it set.
                    m_oDECConfiguration.WindowGroup.DeletingUnit = false;

                    // A full refresh with BuildUnitTree true, because a windowset is gone.
                    UpdateTheWorld(false, false, true, true);
                }
                finally
                {
                    Cursor.Current = oOriginalCursor;
                    m_oDECConfiguration.WindowGroup.DeletingUnit = false;
                }
			}
			else
			{
                ZALDETIA.CommonLibrary.ZALDETIABox.Show(DecGraphicResources.Strings.ASingleWindowsetMustBeSelectedInOrderToDelete, DecGraphicResources.Strings.Delete);
			}
		}

		private void butOther_Click(object sender, EventArgs e)
		{
			// The Other menu opens at the button's top-left corner on a left click as well as a
			// right click.
			contextOther.Show(butOther, new Point(0,0));
		}
		/// <summary>
		/// Adds a unit button clicked event handler.
		/// </summary>
		private void unitAndPricingControl_AddUnit(object sender,EventArgs e)
		{
            // Adds a unit using the workflow GetWorkflowForAddButton chooses: the side-by-side
            // mulling dialog or stacking through product selection. On success it stores that
            // workflow, applies preferences, refreshes and selects the new unit.
            // StackingInProgress is cleared in finally.
            Cursor oOriginalCursor = Cursor.Current;
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
            try
            {
                MullingWorkflows Workflow = GetWorkflowForAddButton();
                AWindowset rcwsAnchored = null;

                if (Workflow == MullingWorkflows.AddSideBySide)
                {
                    rcwsAnchored = FormChooseMullingOptions.AddUnitSideBySide(m_oDECConfiguration.WindowGroup, this, this.m_oDECConfiguration.NumericDisplayParameters, this.m_oDECConfiguration.AppConfig, m_oAppPrefs, m_oConfigApp, this.Icon);
                }
                else
                {
                    rcwsAnchored = ProductSelectionForm.AddUnitStacking(m_oDECConfiguration.DataAccess, m_oDECConfiguration.WindowGroup, this, this.m_oDECConfiguration.NumericDisplayParameters, this.m_oDECConfiguration.AppConfig, m_oAppPrefs,m_oConfigApp, this.Icon);
                }

                // A null anchor means the add was cancelled, and the workflow and group stay as
                // they were.
                if (rcwsAnchored != null)
                {
                    // The workflow is stored only after a successful add, so a cancelled first add
                    // leaves it unset.
                    this.m_oDECConfiguration.WindowGroup.MullingWorkflow = Workflow;

                    if (this.drawControl1 != null)
                    {
                        this.drawControl1.Update();
                    }

                    // The new windowset receives the saved window and grille preferences, and the
                    // counters grow by how many were used.
                    this.m_oBusinessLogicDEC.ApplyWindowAndGrillePreferencesToWindowset(rcwsAnchored, ref m_iWindowPrefsUsed, ref m_iGrillePrefsUsed, false);

                    this.UpdateTheWorld(false, false, true, true);

                    this.unitAndPricingControl1.SetSelectedWindow(rcwsAnchored, Guid.Empty);
                    if (this.m_oDECConfiguration.AppConfig.ShowWrappingQuestionsWithAllUnits)
                    {
                        unitAndPricingControl1.SelectAllWindows();
                    }
                    else
                    {
                        // A windowset still needing dimensions is selected first. Otherwise a new
                        // unit without a positive width and height gets all its windows selected
                        // before the first question is chosen.
                        if (unitAndPricingControl1.SelectFirstWindowSetThatNeedsDimensions())
                        {
                            this.questionGroupPropListControl1.SelectFirstAutoAdvanceQuestion();
                        }
                        else
                        {
                            if (rcwsAnchored.Width <= 0 || rcwsAnchored.Height <= 0)
                            {
                                unitAndPricingControl1.ClearSelections();
                                unitAndPricingControl1.SelectAllWindowsForWS(rcwsAnchored);
                            }
                            this.questionGroupPropListControl1.SelectFirstAutoAdvanceQuestion();
                            this.FocusOnCurrentQuestion();
                        }
                    }

                }
            }
            finally
            {
                Cursor.Current = oOriginalCursor;
                m_oDECConfiguration.WindowGroup.StackingInProgress = false;
            }

        }

        /// <summary>
        /// Keeps the stored workflow once a group has several windowsets. For a single windowset or
        /// an unset workflow it picks standard stacking, or side-by-side when custom mulls are
        /// allowed, a start-Y version is set and AddSideBySide is on.
        /// </summary>
        private MullingWorkflows GetWorkflowForAddButton()
        {
            MullingWorkflows Workflow = this.m_oDECConfiguration.WindowGroup.MullingWorkflow;
            if (this.m_oDECConfiguration.WindowGroup.WindowSets.Count == 1 || this.m_oDECConfiguration.WindowGroup.MullingWorkflow == MullingWorkflows.NotSet)
            {
                Workflow = MullingWorkflows.StandardStacking;
                if (this.m_bCreateCustomMulledUnit && this.m_oDECConfiguration.WindowGroup.CalculateStartYsVersion != CalculateStartYsVersions.None && this.m_oDECConfiguration.AppConfig.AddSideBySide)
                {
                    Workflow = MullingWorkflows.AddSideBySide;
                }
            }

            return Workflow;
        }

        #region context menu items

        private void miAcceptClose_Click(object sender, EventArgs e)
        {
            // Accept and close. DoAccept alone leaves the result at Accept.
            this.DoAccept();
        }

        private void miAcceptNew_Click(object sender, EventArgs e)
        {
            // The result becomes AcceptNew only if DoAccept succeeded. A failed accept leaves the
            // earlier result.
            DoAccept();
			if (m_eDecResult == DecDialogResults.Accept)
				m_eDecResult = DecDialogResults.AcceptNew;
        }

        private void miAcceptCopy_Click(object sender, EventArgs e)
        {
            // The result becomes AcceptCopy only if DoAccept succeeded.
            this.DoAccept();
			if (m_eDecResult == DecDialogResults.Accept)
				m_eDecResult = DecDialogResults.AcceptCopy;
        }

        private void miDefaultAcceptOption_Click(object sender, System.EventArgs e)
        {
            // The Tag set in the constructor holds the action. The three default-accept items
            // share this handler.
            SetCurrentDECAcceptAction((ApplicationPrefs.DECAcceptActions)((ToolStripMenuItem)sender).Tag);
        }

        #endregion

        #region the accept button handler

        /// <summary>
        /// A plain click accepts. When the drop-down is enabled, the checked default action may
        /// turn a successful Accept into AcceptNew or AcceptCopy.
        /// </summary>
        private void btnAccept_Click(object sender, EventArgs e)
        {
            DoAccept();

            // check if they want to close and open a new unit or a copy of this unit
            if (m_eDecResult == DecDialogResults.Accept && !btnAccept.NoDropDown)
            {
                if (miDefaultAcceptNew.Checked)
                {
                    m_eDecResult = DecDialogResults.AcceptNew;
                }
                else if (miDefaultAcceptCopy.Checked)
                {
                    m_eDecResult = DecDialogResults.AcceptCopy;
                }
            }
        }

        /// <summary>
        /// Runs the windowset-standard checks, then the post-process. Only when both pass does it
        /// set Accept and DialogResult OK, which starts the close and FormMain_Closing's checks.
        /// </summary>
        private void DoAccept()
        {
			bool canAccept = true;

			if(canAccept)
			{
				// When building a windowset standard, every window of the first windowset must
				// itself be a standard. The first "Custom" one stops the check with a message.
				if(this.m_oDECConfiguration.AddingWindowsetStandard)
				{
					// only windowstandards can be added to a wssstandard
					foreach(AWindow w in this.m_oDECConfiguration.WindowGroup.WindowSets[0].Windows)
					{
						if(w.WhatIsTheStandardStatus() == "Custom")
						{
							canAccept = false;
							MessageBox.Show(DecGraphicResources.Strings.AllUnitsInAWindowsetStandardMustBeWindowStandards);
							break;
						}
					}

					// All window standards in the windowset standard must also share the same
					// wrapping questions.
					if(!m_oBusinessLogicDEC.AllStandardsHaveSameWrapping(this.m_oDECConfiguration.DataAccess, this.m_oDECConfiguration.WindowGroup))
					{
						MessageBox.Show(DecGraphicResources.Strings.AllWindowStandardsInAWindowsetStandardMustHaveTheSameWrappingQuestionsDefined);
						canAccept = false;
					}
				}

				// The post-process runs only after the standards checks pass. Its failure keeps
				// the form open.
				if(canAccept)
				{
					// run the post process
					if(!DoPostProcess())
						canAccept = false;
				}

                if (canAccept)
                {
                    // Setting DialogResult closes the modal form, but FormMain_Closing can still
                    // cancel the close and reset the result.
                    m_eDecResult = DecDialogResults.Accept;
                    this.DialogResult = DialogResult.OK;
                }
			}
        }

        // we do a listen on the special order checkbox
        private void checkSpecial_CheckedChanged(object sender, EventArgs e)
        {
            // Only user changes write the custom-process flag to the group and refresh.
            // CheckButtons' own sync is ignored through m_bLoadingCheck.
            if (!m_bLoadingCheck)
            {
                // set the custom process flags at the window group level 
                BusinessLogicDEC.SetCustomProcess(this.m_oDECConfiguration.WindowGroup, checkSpecial.Checked);
                UpdateTheWorld(true, true, false, false);
            }
        }

        #endregion

        #region Export/Import

        private void menuItemExportToFile_Click(object sender, EventArgs e)
        {
            // Export runs in a shared helper, with this form's cursor callbacks and the
            // configuration's PK version.
            DECFormShared.ExportConfigurationToFile(m_oDECConfiguration.WindowGroup, SetMouseCursorToWait, RestoreMouseCursor, m_oDECConfiguration.PKVersion);
        }

        private void menuItemExportToClipboard_Click(object sender, EventArgs e)
        {
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
            // The serialized group is placed on the clipboard with copy set to true, so it remains
            // there after the application exits. Mull window groups are recalculated after
            // serialization.
            System.Windows.Forms.Clipboard.SetDataObject(m_oDECConfiguration.WindowGroup.GetSerialization(true,true,m_oDECConfiguration.PKVersion),true); 
            m_oDECConfiguration.WindowGroup.CalcMullWindowGroups(false);
            Cursor.Current = System.Windows.Forms.Cursors.Default;
        }

        /// <summary>
        /// A clipboard import replaces group data. Any failure is shown, and the whole form closes
        /// with Cancel.
        /// </summary>
        private void menuItemImportFromClipboard_Click(object sender, EventArgs e)
        {
            try
            {
                DECFormShared.ImportUnitFromClipboard(m_oDECConfiguration.WindowGroup, m_oDECConfiguration.PKVersion);
                UpdateTheWorld(false, false, true, true);
            }
            catch (Exception ex)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show(ex.Message, DecGraphicResources.Strings.ImportItem, MessageBoxButtons.OK, System.Drawing.SystemIcons.Error);
                DialogResult = DialogResult.Cancel;
                this.Close();
            }

        }

        private void menuItemImportFromFile_Click(object sender, EventArgs e)
        {
            try
            {
                // The file import refreshes only when the helper reports that something was
                // imported. Failures close the form with Cancel, as for the clipboard.
                if (DECFormShared.ImportUnitFromFile(m_oDECConfiguration.WindowGroup, SetMouseCursorToWait, RestoreMouseCursor, m_oDECConfiguration.PKVersion))
                {
                    UpdateTheWorld(false, false, true, true);
                }
            }
            catch (Exception ex)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show(ex.Message, DecGraphicResources.Strings.ImportItem, MessageBoxButtons.OK, System.Drawing.SystemIcons.Error);
                DialogResult = DialogResult.Cancel;
                this.Close();
            }
        }
        #endregion

        #region View bom

        private void menuItemFlatBOM_Click(object sender, EventArgs e)
        {
            this.ViewBom();
        }

        private void menuItemMultiBomText_Click(object sender, EventArgs e)
        {
            this.ViewBomMulti();
        }

        private void menuItemMultiBomForm_Click(object sender, EventArgs e)
        {
            this.ViewBomMultiNew();
        }

        /// <summary>
        /// Writes the multi-level BOM XML to a user-chosen file. Nothing is written if the dialog
        /// is cancelled or OpenFile returns null.
        /// </summary>
        private void menuItemMultiBomXml_Click(object sender, EventArgs e)
        {
			SaveFileDialog fileDialog = new SaveFileDialog();
			fileDialog.InitialDirectory = ".";
			fileDialog.Filter = "All files (*.*)|*.*";
			fileDialog.FilterIndex = 0;
			fileDialog.OverwritePrompt = true;
			fileDialog.RestoreDirectory = true;

			if (fileDialog.ShowDialog() == DialogResult.OK)
			{ 
				Stream myStream;
				if ((myStream = fileDialog.OpenFile()) != null)
				{
					System.IO.StreamWriter sw = new StreamWriter(myStream);
					sw.Write(m_oBusinessLogicDEC.GetMultiBOMXML( m_oDECConfiguration.WindowGroup));
					sw.Close();

					myStream.Close();
				}
			}
        }

        /// <summary>
        /// The description is built under a wait cursor that is restored in finally, and the dialog
        /// is shown only after that.
        /// </summary>
        private void ViewDescription()
        {
            Cursor oOriginalCursor = Cursor.Current;
            Cursor.Current = Cursors.WaitCursor;
            WeltaRia.DEC.ViewBom builder;
            try
            {
                builder = new WeltaRia.DEC.ViewBom(m_oBusinessLogicDEC.GetDescription( m_oDECConfiguration.WindowGroup),"View Description");
            }
            finally
            {
                Cursor.Current = oOriginalCursor;
            }
            if (builder != null)
            {
                builder.ShowDialog(this);
            }
        }

        /// <summary>
        /// Builds the flat BOM text under a wait cursor and shows it in a modal viewer.
        /// </summary>
        private void ViewBom()
        {
            Cursor.Current = Cursors.WaitCursor;
            string multiText = m_oBusinessLogicDEC.GetBOM(m_oDECConfiguration.WindowGroup);
            Cursor.Current = Cursors.Default;
            WeltaRia.DEC.ViewBom builder = new WeltaRia.DEC.ViewBom(multiText, "View Flat BOM");
            builder.ShowDialog(this);
        }

        /// <summary>
        /// Cursor callbacks for the shared helpers. MouseCursor is always null, and the restore
        /// callback ignores it and sets the default cursor.
        /// </summary>
        private void SetMouseCursorToWait(out object MouseCursor)
        {
            MouseCursor = null;
            Cursor.Current = Cursors.WaitCursor;
        }
        private void RestoreMouseCursor(object MouseCursor)
        {
            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// Multi-level BOM form through the shared helper.
        /// </summary>
        private void ViewBomMultiNew()
        {
            DECFormShared.DisplayMultiLevelBOMViewer(m_oDECConfiguration.WindowGroup, m_oDECConfiguration.AppConfig, m_oConfigApp, false, SetMouseCursorToWait, RestoreMouseCursor);
        }

        /// <summary>
        /// Multi-level BOM as plain text in the same viewer used for the flat BOM.
        /// </summary>
        private void ViewBomMulti()
        {
            Cursor.Current = Cursors.WaitCursor;
            string multiText = m_oBusinessLogicDEC.GetMultiLevelBOM(m_oDECConfiguration.WindowGroup);
            Cursor.Current = Cursors.Default;
            WeltaRia.DEC.ViewBom builder = new WeltaRia.DEC.ViewBom(multiText, "View BOM Text");
            builder.ShowDialog(this);
        }

        #endregion

        #region view all / view price

        /// <summary>
        /// When View All is enabled, a default view is configured. If that view's item is enabled
        /// it runs directly, and otherwise, or when View All is disabled, the full view menu opens
        /// at the button.
        /// </summary>
        private void butView_Click(object sender, EventArgs e)
        {
            if (btnViewAll.Enabled)
            {
                switch (m_oDECConfiguration.AppConfig.DecDefaultViewDataOption)
                {
                    case DecDefaultViewDataOptions.FlatBom:
                        if (this.menuItemFlatBOM.Enabled)
                        {
                            this.ViewBom();
                            return;
                        }
                        break;

                    case DecDefaultViewDataOptions.BomForm:
                        if (this.menuItemMultiBomForm.Enabled)
                        {
                            this.ViewBomMultiNew();
                            return;
                        }
                        break;

                    case DecDefaultViewDataOptions.BomText:
                        if (this.menuItemMultiBomText.Enabled)
                        {
                            this.ViewBomMulti();
                            return;
                        }
                        break;

                    case DecDefaultViewDataOptions.BomXml:
                        if (this.menuItemMultiBomXml.Enabled)
                        {
                            this.menuItemMultiBomXml_Click(sender, e);
                            return;
                        }
                        break;

                    case DecDefaultViewDataOptions.Price:
                        if (this.menuItemViewPrice.Enabled)
                        {
                            this.menuItemViewPrice_Click(sender, e);
                            return;
                        }
                        break;

                    case DecDefaultViewDataOptions.WindowInfo:
                        if (this.mnuContextMenuDECWindowInformation.Enabled)
                        {
                            this.mnuContextMenuDECWindowInformation_Click(sender, e);
                            return;
                        }
                        break;

                    case DecDefaultViewDataOptions.Sizing:
                        if (this.mnuViewSizingCalculations.Enabled)
                        {
                            this.mnuViewSizingCalculations_Click(sender, e);
                            return;
                        }
                        break;
                }
                this.contextMenuDEC.Show(this.butView, new Point(0, 0)); //fall through...
            }
            else
            {
                this.contextMenuDEC.Show(this.butView, new Point(0, 0));
            }
        }

        /// <summary>
        /// Always opens the full view menu, even when butView runs a default view directly.
        /// </summary>
        private void btnViewAll_Click(object sender, EventArgs e)
        {
            this.contextMenuDEC.Show(this.butView, new Point(0, 0));
        }

        #endregion
        #region MenuViewItems

        /// <summary>
        /// Called from butView_Click for the WindowInfo default. It opens the same
        /// window-information form as the menu item.
        /// </summary>
        private void mnuContextMenuDECWindowInformation_Click(object sender, EventArgs e)
        {
            Form objectWindowForm = new DEC.fclsWindowInformation(m_oDECConfiguration.WindowGroup);
            objectWindowForm.Icon = this.Icon;
            objectWindowForm.ShowDialog();
        }

        /// <summary>
        /// Called from butView_Click for the Sizing default. One entry is added per window, even an
        /// empty one. The form opens only if at least one window has sizing calculations.
        /// </summary>
        private void mnuViewSizingCalculations_Click(object sender, EventArgs e)
        {
            List<List<NameValue>> sizingCalculations = new List<List<NameValue>>();
            bool haveSizingCalcs = false;

            foreach (AWindowset ws in this.m_oDECConfiguration.WindowGroup.WindowSets)
            {
                foreach (AWindow w in ws.Windows)
                {
                    if (w.SizingCalculations.Count > 0)
                    {
                        haveSizingCalcs = true;
                    }
                    sizingCalculations.Add(w.SizingCalculations);
                }
            }
            
            if (haveSizingCalcs == false)
            {
                MessageBox.Show(DecGraphicResources.Strings.NoneOfTheUnitsInTheWindowGroupHaveSizingCalculationInfomormationGeneratedByTheProductKnowledge, DecGraphicResources.Strings.SizingCalculations,
                    MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            else
            {
                FormSizingCalculations frmSizingCalculations = new FormSizingCalculations();
                if (null != frmSizingCalculations)
                {
                    frmSizingCalculations.Initialize(this.Icon, sizingCalculations);
                    frmSizingCalculations.ShowDialog();
                    frmSizingCalculations = null;
                }
            }
        }

        private void menuItemViewPrice_Click(object sender, EventArgs e)
        {
            // Pricing view through the shared helper, using the same cursor callbacks as the BOM
            // views.
            DECFormShared.DisplayViewPricingForm(m_oDECConfiguration.WindowGroup, m_oDECConfiguration.AppConfig, m_oConfigApp, false, SetMouseCursorToWait, RestoreMouseCursor);
        }

        /// <summary>
        /// The helper fills combined price and cost by ref, and the message shows "cost/price", for
        /// example "12.5/20".
        /// </summary>
        private void menuItemDPRating_Click(object sender, EventArgs e)
        {
            float combinedCost = 0;
            float combinedPrice = 0;
            m_oBusinessLogicDEC.GetDPValues(m_oDECConfiguration.WindowGroup, ref combinedPrice, ref combinedCost);
            MessageBox.Show(this, combinedCost + @"/" + combinedPrice);
        }

        private void menuItemCounters_Click(object sender, EventArgs e)
        {
            // Counters exist only when performance counters were generated. The viewer is disposed
            // after its modal display.
            if (m_oDECConfiguration.WindowGroup.paradigmPerformanceList != null)
            {
                using (PerformanceListViewer l_Viewer = new PerformanceListViewer(m_oDECConfiguration.WindowGroup.paradigmPerformanceList.GetSerialization()))
				{
					l_Viewer.Icon = this.Icon;
					l_Viewer.ShowDialog(this);
				}
            }
            else
            {
                MessageBox.Show(this, DecGraphicResources.Strings.NoDataFoundMakeSureYouHaveOptionGeneratePerformanceCountersEnabledInTheConfigFile);
            }
        }

        //Final Step - added for the graphical DEC
        private void menuItemViewDescription_Click(object sender, System.EventArgs e)
        {
            // Opens the description viewer from the view menu.
            ViewDescription();
        }

        /// <summary>
        /// Handler attached to the window-information menu item in the designer.
        /// </summary>
        private void mnuContextMenuDECWindowInformation_Click_1(object sender, EventArgs e)
        {
            Form objectWindowForm = new DEC.fclsWindowInformation(m_oDECConfiguration.WindowGroup);
            objectWindowForm.Icon = this.Icon;
            objectWindowForm.ShowDialog();
        }

        /// <summary>
        /// Handler attached to the sizing menu item in the designer. It shows a message instead of
        /// the form when no window has calculations.
        /// </summary>
        private void mnuViewSizingCalculations_Click_1(object sender, EventArgs e)
        {
            List<List<NameValue>> sizingCalculations = new List<List<NameValue>>();
            bool haveSizingCalcs = false;

            foreach (AWindowset ws in this.m_oDECConfiguration.WindowGroup.WindowSets)
            {
                foreach (AWindow w in ws.Windows)
                {
                    if (w.SizingCalculations.Count > 0)
                    {
                        haveSizingCalcs = true;
                    }
                    sizingCalculations.Add(w.SizingCalculations);
                }
            }

            if (haveSizingCalcs == false)
            {
                MessageBox.Show(DecGraphicResources.Strings.NoneOfTheUnitsInTheWindowGroupHaveSizingCalculationInfomormationGeneratedByTheProductKnowledge, DecGraphicResources.Strings.SizingCalculations,
                    MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            else
            {
                FormSizingCalculations frmSizingCalculations = new FormSizingCalculations();
                if (null != frmSizingCalculations)
                {
                    frmSizingCalculations.Initialize(this.Icon, sizingCalculations);
                    frmSizingCalculations.ShowDialog();
                    frmSizingCalculations = null;
                }
            }
        }

		/// <summary>
		/// F6, F7 and F8 pressed on the form go to the prop list in prop-list mode. Other keys are
		/// left to the focused control.
		/// </summary>
		private void FormMain_KeyDown(object sender, KeyEventArgs e)
		{
            Keys key = e.KeyCode;
        
			if (key == Keys.F6 || key == Keys.F7 || key == Keys.F8)
			{
                if (!m_oDECConfiguration.AppConfig.UseGraphicDecQuestionTreeControl)
                {
			        questionGroupPropListControl1.UserKey(e.KeyCode, false, true);
				}
			}
		}

        #endregion
        #endregion
        #region Public Properties
        /// <summary>
        /// Total grille preferences applied by added units this session, for the caller.
        /// </summary>
        public int GrillePrefsUsed
        {
            get { return m_iGrillePrefsUsed; }
        }
        /// <summary>
        /// Total window preferences applied by added units this session.
        /// </summary>
        public int WindowPrefsUsed
        {
            get { return m_iWindowPrefsUsed; }
        }
        /// <summary>
        /// Always 0.
        /// </summary>
        public int WrapPrefsUsed
        {
            get { return 0; }
        }
        #endregion
        private void mnuPricingBreakdown_Click(object sender, EventArgs e)
        {            
        }

        #endregion
        #endregion

        /// <summary>
        /// Opens the options dialog with the current settings. The accept action is applied only
        /// when the drop-down is enabled, and the drawing is refreshed only when the
        /// simple-dimensions option actually changes. The dialog is disposed afterwards.
        /// </summary>
        private void mnuConfiguratorOptions_Click(object sender, EventArgs e)
        {
            FormConfiguratorOptions frmOptions = new FormConfiguratorOptions(
				CurrentDECAcceptAction(),
				!this.btnAccept.NoDropDown, 
                this.m_bShowSimpleUnitDimensions,
                false,
                this.m_oAppPrefs.PreserveConfiguratorSize, 
                false,
                this.m_oAppPrefs.UpdatePreferencesOnAccept,
                false);

            if (frmOptions.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
            {
				if (!btnAccept.NoDropDown)
				{
					SetCurrentDECAcceptAction(frmOptions.DECAcceptAction); 
				}

                m_oAppPrefs.PreserveConfiguratorSize = frmOptions.PreserveConfiguratorSize;
				
				bool bShowSimpleUnitDimensions = frmOptions.ShowSimpleUnitDimensions;
                if (bShowSimpleUnitDimensions != this.m_bShowSimpleUnitDimensions)
                {
                    this.m_bShowSimpleUnitDimensions = bShowSimpleUnitDimensions;
                    // All flags are false, so the recalculation and drawing run but the child
                    // controls do only their minimal refresh.
                    UpdateTheWorld(false, false, false, false);
                }
            }
            frmOptions.Dispose();
        }

		/// <summary>
		/// Reads the checked default-accept item with priority New, then Copy. Anything else,
		/// including nothing checked, counts as AcceptClose.
		/// </summary>
		private ApplicationPrefs.DECAcceptActions CurrentDECAcceptAction()
		{
			ApplicationPrefs.DECAcceptActions accActCopyCheck;
            
			if (miDefaultAcceptNew.Checked)
			{
                accActCopyCheck = ApplicationPrefs.DECAcceptActions.AcceptNew;
			}
			else if (miDefaultAcceptCopy.Checked)
			{
				accActCopyCheck = ApplicationPrefs.DECAcceptActions.AcceptCopy;
			}
			else //Accept Only.
			{
				accActCopyCheck = ApplicationPrefs.DECAcceptActions.AcceptClose;
			}
			return accActCopyCheck;
		}

		/// <summary>
		/// Checks exactly one item. Any action other than AcceptNew or AcceptCopy checks
		/// AcceptClose.
		/// </summary>
		private void SetCurrentDECAcceptAction(ApplicationPrefs.DECAcceptActions AcceptAction)
        {
			bool bOpenNew = AcceptAction == ApplicationPrefs.DECAcceptActions.AcceptNew;
            bool bOpenAndClose = AcceptAction != ApplicationPrefs.DECAcceptActions.AcceptNew && AcceptAction != ApplicationPrefs.DECAcceptActions.AcceptCopy;
            bool bOpenAndCloseCopy = AcceptAction == ApplicationPrefs.DECAcceptActions.AcceptCopy;

            miDefaultAcceptClose.Checked = bOpenAndClose;
            miDefaultAcceptCopy.Checked = bOpenAndCloseCopy;
            miDefaultAcceptNew.Checked = bOpenNew;
        }

        /// <summary>
        /// Only the grille copy/mirror action is handled. The drawing is refreshed before any error
        /// from the copy form is shown.
        /// </summary>
        private void drawControl1_CustomMenuItemClicked(object sender, CustomMenuItemClickedEventArgs e)
        {
            if (e.CustomMenuItem.StandardAction == RenderControlCustomMenuItemStandardActions.GrilleCopyMirror)
            {
                string error;
                GrilleCopyMirrorForm.ShowCopyMirrorGrilleForm(m_oDECConfiguration.WindowGroup, m_oDECConfiguration.AppConfig, drawControl1.SelectedImageID(), false, out error);
                drawControl1.Update();
                if (!String.IsNullOrEmpty(error))
                {
                    MessageBox.Show(error, DecGraphicResources.Strings.GrilleCopyMirrorFailure, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }

        /// <summary>
        /// Skipped during PreLoad. It releases the splitters' fixed panels, restores the designer
        /// size for a maximized start, and records launch timing when performance data is
        /// collected.
        /// </summary>
        private void FormMain_Load(object sender, EventArgs e)
        {
            if (!m_oDECConfiguration.PreLoad)
            {
                #region DynamicMaxMinNotAppliedFix
                //NOTE: The min/max of the outer-most split container is fixed, thus if we apply a new restriction via
                //code, the size will not respect the new restriction, but instead keeps the size of the fixed min/max.
                //This is why we use the FixedPanel.None menthod here, which allows the splitter to dynamically calculate
                //its min/max distances. The dynamic calculation will also ensure that min/max distances are the same
                //before and after assigning a new restriction.
                splitContainerAll.FixedPanel = FixedPanel.None;
                // Every splitter is released, not only the outer one, so each recalculates its own
                // limits.
                splitContainerLimits.FixedPanel = FixedPanel.None;
                splitContainerMiddle.FixedPanel = FixedPanel.None;
                splitContainerTop.FixedPanel = FixedPanel.None;
                #endregion

                // The form is already maximized. Resetting Size gives it the designer size when
                // the user restores it, instead of the full-screen size set in the constructor.
                if (m_bInitiallyMaximized)
                {
                    this.Size = m_oDefaultSize;
                }

                // Timing is recorded only when a config app and a performance data sink both
                // exist.
                if (m_oConfigApp != null &&
                    AddPerformanceDataStatic.AddPerformanceDataObject != null)
                {
                    // A new configuration records the time from the final product-selection answer
                    // to this form, when that time was set.
                    if (!m_oDECConfiguration.Edit &&
                        m_oDECConfiguration.ConfigurationSessionPerformanceInfo.FinalProductSelectionAnswerTime != DateTime.MinValue)
                    {
                        AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(
                            m_oDECConfiguration.ConfigurationSessionPerformanceInfo.FinalProductSelectionAnswerTime, DateTime.Now,
                            TimedInfoOperation.FinalProductSelectionAnswerToDEC,
							true, ConfiguratorTypes.WindowAndDoor,
                            string.Empty, this.m_oConfigApp.ConfiguratorSessionID, 
							false, m_oDECConfiguration.WindowGroup.DataAccess.CurrentBrandID);
                    }

                    // An edit records the time from launching the configurator, when that time was
                    // set.
                    if (m_oDECConfiguration.Edit &&
                        m_oDECConfiguration.ConfigurationSessionPerformanceInfo.ConfiguratorLaunchedTime != DateTime.MinValue)
                    {
                        AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(
                            m_oDECConfiguration.ConfigurationSessionPerformanceInfo.ConfiguratorLaunchedTime, DateTime.Now,
                            TimedInfoOperation.ConfiguratorLaunchEdit,
							true, ConfiguratorTypes.WindowAndDoor,
                            string.Empty, this.m_oConfigApp.ConfiguratorSessionID, 
							false, m_oDECConfiguration.WindowGroup.DataAccess.CurrentBrandID);
                    }
                }
            }
        }

        /// <summary>
        /// With the drop-down disabled the Accept context menu never opens, so the accept variants
        /// are unreachable.
        /// </summary>
        private void contextMenuStripAccept_Opening(object sender, CancelEventArgs e)
        {
            if (btnAccept.NoDropDown)
            {
                e.Cancel = true;
            }
        }
	}
}
