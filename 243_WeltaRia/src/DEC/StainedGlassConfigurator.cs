/*
 * Hosts a stained-glass configurator that loads a drawing from a DXF file, a saved configuration
 * or a shape picked through product selection, renders it, and lets the user refine it in a
 * question window while a limitation list shows what still blocks saving. The form gets its data
 * access objects from the constructor or, on Load, by raising RequestNewDataAccess to the parent.
 * Each object obtained that way is handed back through ReleaseDataAccess at Dispose. The current
 * configuration, data access objects, render control and app config are published to static
 * SGHelper fields, which the question window and UpdateLimitations read back. Every load path
 * builds m_oSG, normalises names with CorrectTypes and ends in UpdateLimitations, which enables
 * Save and Done. Actions that would discard unsaved work first pass through SaveVerify.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using System.Text.RegularExpressions;

using WeltaRia.DEC.DECResources;
using WeltaRia;
using WeltaRia.UI;
using WeltaRia.Data;
using WeltaRia.BusinessLogic;
using WeltaRia.CommonQAManagement;
using ZALDETIA.CommonLibrary;
using DorroTo.LimitationControl;
using CommonLibrary = ZALDETIA.CommonLibrary;

namespace WeltaRia.DEC
{
	public class StainedGlassConfigurator : System.Windows.Forms.Form
	{
		/// <summary>
		/// Created in the constructor; it points the form's F1 help at HELP_FILE_TOPIC inside
		/// HELP_FILE_NAME.
		/// </summary>
		HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.Splitter splitter1;
		private System.Windows.Forms.Panel panel3;
		private System.Windows.Forms.Button btnDone;
		private System.Windows.Forms.Button btnBOM;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Panel panel4;
		private System.Windows.Forms.Panel panel5;
		private System.Windows.Forms.Label lblFileType;
		private System.Windows.Forms.Label lblFileName;
		private DorroTo.RenderControl.RenderControl renderControl1;
		private System.Windows.Forms.Button btnReload;
		private System.Windows.Forms.Button btnSave;
		private DorroTo.LimitationControl.LimitationContainer limitationContainer1;
		private System.Windows.Forms.Button btnDatabase;
		private System.Windows.Forms.Button btnLoadConfiguration;
		private System.Windows.Forms.ContextMenu cmLoadMenu;
		private System.Windows.Forms.MenuItem menuLoadFromDXF;
		private SGQuestionWindow sgQuestionWindow1;
		private System.Windows.Forms.StatusBar statusBar1;
		private System.Windows.Forms.StatusBarPanel oStatusPanel;
		private System.Windows.Forms.StatusBarPanel statusBarPanel1;
		private System.Windows.Forms.MenuItem menuChooseShape;
		private System.Windows.Forms.Button btnClose;
		private System.Windows.Forms.MenuItem menuLoadFromDatabase;
		private System.Windows.Forms.ContextMenuStrip mnuDatabase;
		private System.Windows.Forms.ToolStripMenuItem mnuItemLocal;
		private System.Windows.Forms.ToolStripMenuItem mnuItemRemote;
		private System.Windows.Forms.ToolTip ttpStainedGlass;
		private System.Windows.Forms.Label lblEtc;
		/// <summary>
		/// Copied onto m_oSG.ActionString each time StainedGlassObj is read, so the returned object
		/// carries the caller's action string.
		/// </summary>
		String _actionString;

		#region -- Event Handling For Callback To Parent --

		/// <summary>
		/// Raised by the BOM button with the current configuration and m_gWindowID.
		/// </summary>
		public delegate void OnShowBOMHandler(WeltaRia.StainedGlass SG, Guid WindowID);
		/// <summary>
		/// The ref parameters let the parent fill in the prime containers, window ID, window type
		/// and unit type. With no subscriber the form runs its own product selection instead.
		/// </summary>
		public delegate void OnNewShapeHandler(ref ArrayList Primes, ref Guid WindowID, ref WeltaRia.WindowTypes WindowType,
			ref SGUnitTypeOption UnitType, System.Guid lineItemMasterID);

        /// <summary>
        /// RequestDA always passes true for Unversioned. Every non-null result is released through
        /// ReleaseDataAccess when the form is disposed.
        /// </summary>
        public delegate IDataAccess RequestNewDataAccessHandler(bool Remote, bool Unversioned);
        public delegate void ReleaseDataAccessHandler(IDataAccess DA);

		public event OnShowBOMHandler ShowBOM;
		public event OnNewShapeHandler ChooseNewShape;

        public event RequestNewDataAccessHandler RequestNewDataAccess;
        public event ReleaseDataAccessHandler ReleaseDataAccess;

		#endregion
		#region -- Clean Up --
		/// <summary>
		/// Clears the shared SGHelper state, returns each requested data access object to the
		/// parent, then drops all event subscribers so the form holds no references to parent
		/// handlers.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				SGHelper.Clear();

                // Release all DOA's requested
                if (m_lDAToRelease != null && ReleaseDataAccess != null)
                {
                    foreach (IDataAccess oDA in m_lDAToRelease)
                    {
                        ReleaseDataAccess(oDA);
                    }
                    // Setting the list to null keeps a repeated Dispose from releasing the same
                    // objects twice.
                    m_lDAToRelease = null;
                }
				
				ShowBOM		= null;
				ChooseNewShape = null;
                RequestNewDataAccess = null;
                ReleaseDataAccess = null;

				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		
		#endregion 
		#region -- Initialize Components --
		/// <summary>
		/// Designer layout. The form, panel2 and panel3 all route DragEnter and DragDrop to the
		/// same two handlers, so a DXF can be dropped almost anywhere. btnDone carries
		/// DialogResult.OK and is the AcceptButton.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(StainedGlassConfigurator));
			this.panel1 = new System.Windows.Forms.Panel();
			this.panel3 = new System.Windows.Forms.Panel();
			this.btnClose = new System.Windows.Forms.Button();
			this.btnDatabase = new System.Windows.Forms.Button();
			this.btnSave = new System.Windows.Forms.Button();
			this.panel4 = new System.Windows.Forms.Panel();
			this.sgQuestionWindow1 = new WeltaRia.DEC.SGQuestionWindow();
			this.btnBOM = new System.Windows.Forms.Button();
			this.btnDone = new System.Windows.Forms.Button();
			this.splitter1 = new System.Windows.Forms.Splitter();
			this.panel2 = new System.Windows.Forms.Panel();
			this.lblEtc = new System.Windows.Forms.Label();
			this.btnReload = new System.Windows.Forms.Button();
			this.lblFileName = new System.Windows.Forms.Label();
			this.lblFileType = new System.Windows.Forms.Label();
			this.renderControl1 = new DorroTo.RenderControl.RenderControl();
			this.btnLoadConfiguration = new System.Windows.Forms.Button();
			this.panel5 = new System.Windows.Forms.Panel();
			this.limitationContainer1 = new DorroTo.LimitationControl.LimitationContainer();
			this.statusBar1 = new System.Windows.Forms.StatusBar();
			this.statusBarPanel1 = new System.Windows.Forms.StatusBarPanel();
			this.cmLoadMenu = new System.Windows.Forms.ContextMenu();
			this.menuChooseShape = new System.Windows.Forms.MenuItem();
			this.menuLoadFromDXF = new System.Windows.Forms.MenuItem();
			this.menuLoadFromDatabase = new System.Windows.Forms.MenuItem();
			this.mnuDatabase = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.mnuItemLocal = new System.Windows.Forms.ToolStripMenuItem();
			this.mnuItemRemote = new System.Windows.Forms.ToolStripMenuItem();
			this.ttpStainedGlass = new System.Windows.Forms.ToolTip(this.components);
			this.panel1.SuspendLayout();
			this.panel3.SuspendLayout();
			this.panel4.SuspendLayout();
			this.panel2.SuspendLayout();
			this.panel5.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.statusBarPanel1)).BeginInit();
			this.mnuDatabase.SuspendLayout();
			this.SuspendLayout();
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.panel3);
			this.panel1.Controls.Add(this.splitter1);
			this.panel1.Controls.Add(this.panel2);
			this.panel1.Controls.Add(this.panel5);
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			// 
			// panel3
			// 
			this.panel3.AllowDrop = true;
			this.panel3.Controls.Add(this.btnClose);
			this.panel3.Controls.Add(this.btnDatabase);
			this.panel3.Controls.Add(this.btnSave);
			this.panel3.Controls.Add(this.panel4);
			this.panel3.Controls.Add(this.btnBOM);
			this.panel3.Controls.Add(this.btnDone);
			resources.ApplyResources(this.panel3, "panel3");
			this.panel3.Name = "panel3";
			this.panel3.DragDrop += new System.Windows.Forms.DragEventHandler(this.StainedGlassConfigurator_DragDrop);
			this.panel3.DragEnter += new System.Windows.Forms.DragEventHandler(this.StainedGlassConfigurator_DragEnter);
			// 
			// btnClose
			// 
			resources.ApplyResources(this.btnClose, "btnClose");
			this.btnClose.Name = "btnClose";
			this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
			// 
			// btnDatabase
			// 
			resources.ApplyResources(this.btnDatabase, "btnDatabase");
			this.btnDatabase.Name = "btnDatabase";
			this.btnDatabase.Click += new System.EventHandler(this.btnDatabase_Click);
			// 
			// btnSave
			// 
			this.btnSave.AllowDrop = true;
			resources.ApplyResources(this.btnSave, "btnSave");
			this.btnSave.Name = "btnSave";
			this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
			// 
			// panel4
			// 
			resources.ApplyResources(this.panel4, "panel4");
			this.panel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.panel4.Controls.Add(this.sgQuestionWindow1);
			this.panel4.Name = "panel4";
			// 
			// sgQuestionWindow1
			// 
			resources.ApplyResources(this.sgQuestionWindow1, "sgQuestionWindow1");
			this.sgQuestionWindow1.Name = "sgQuestionWindow1";
			this.sgQuestionWindow1.UpdateLimitationsRequested += new System.EventHandler(this.sgQuestionWindow1_UpdateLimitationsRequested);
			// 
			// btnBOM
			// 
			resources.ApplyResources(this.btnBOM, "btnBOM");
			this.btnBOM.Name = "btnBOM";
			this.btnBOM.Click += new System.EventHandler(this.btnBOM_Click);
			// 
			// btnDone
			// 
			resources.ApplyResources(this.btnDone, "btnDone");
			this.btnDone.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnDone.Name = "btnDone";
			this.btnDone.Click += new System.EventHandler(this.btnDone_Click);
			// 
			// splitter1
			// 
			this.splitter1.BackColor = System.Drawing.SystemColors.Control;
			this.splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			resources.ApplyResources(this.splitter1, "splitter1");
			this.splitter1.Name = "splitter1";
			this.splitter1.TabStop = false;
			// 
			// panel2
			// 
			this.panel2.AllowDrop = true;
			this.panel2.Controls.Add(this.lblEtc);
			this.panel2.Controls.Add(this.btnReload);
			this.panel2.Controls.Add(this.lblFileName);
			this.panel2.Controls.Add(this.lblFileType);
			this.panel2.Controls.Add(this.renderControl1);
			this.panel2.Controls.Add(this.btnLoadConfiguration);
			resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Name = "panel2";
			this.panel2.DragDrop += new System.Windows.Forms.DragEventHandler(this.StainedGlassConfigurator_DragDrop);
			this.panel2.DragEnter += new System.Windows.Forms.DragEventHandler(this.StainedGlassConfigurator_DragEnter);
			// 
			// lblEtc
			// 
			resources.ApplyResources(this.lblEtc, "lblEtc");
			this.lblEtc.Name = "lblEtc";
			// 
			// btnReload
			// 
			resources.ApplyResources(this.btnReload, "btnReload");
			this.btnReload.Name = "btnReload";
			this.btnReload.TabStop = false;
			this.btnReload.Click += new System.EventHandler(this.btnReload_Click);
			// 
			// lblFileName
			// 
			resources.ApplyResources(this.lblFileName, "lblFileName");
			this.lblFileName.Name = "lblFileName";
			this.lblFileName.TextChanged += new System.EventHandler(this.lblFileName_TextChanged);
			this.lblFileName.Resize += new System.EventHandler(this.lblFileName_Resize);
			// 
			// lblFileType
			// 
			resources.ApplyResources(this.lblFileType, "lblFileType");
			this.lblFileType.Name = "lblFileType";
			// 
			// renderControl1
			// 
			this.renderControl1.AllowRotation = true;
			resources.ApplyResources(this.renderControl1, "renderControl1");
			this.renderControl1.BackColor = System.Drawing.Color.DarkGray;
			this.renderControl1.BlackOnWhite = false;
			this.renderControl1.CloseTolerance = 0.1F;
			this.renderControl1.CopyPrimeContainers = true;
			this.renderControl1.DisableHotSelect = false;
			this.renderControl1.DragDropTempFileName = "";
			this.renderControl1.EnableDragDrop = true;
			this.renderControl1.ExportDimensionLine = true;
			this.renderControl1.ExportDXFLayerInfo = false;
			this.renderControl1.ExportPolylineAsLineArcs = false;
			this.renderControl1.FallbackBackgroundColor = System.Drawing.Color.Black;
			this.renderControl1.HideDimensions = false;
			this.renderControl1.HideTextPrimes = false;
			this.renderControl1.HotColor = System.Drawing.Color.Red;
			this.renderControl1.HotLayerSelectable = false;
			this.renderControl1.LineColorInsteadOfWhite = System.Drawing.Color.White;
			this.renderControl1.MultiSelect = false;
			this.renderControl1.Name = "renderControl1";
			this.renderControl1.NotHotOpacity = ((byte)(255));
			this.renderControl1.OffsetX = 0;
			this.renderControl1.OffsetY = 0;
			this.renderControl1.PCasLayer = false;
			this.renderControl1.PrimeContainers = null;
			this.renderControl1.RemoveLeadingSpace = false;
			this.renderControl1.SelectedImageID = new System.Guid("00000000-0000-0000-0000-000000000000");
			this.renderControl1.ShowCursorPosition = false;
			this.renderControl1.SkipDuplicateCustomBackgroundSettings = false;
			this.renderControl1.UseVectorDrawLib = false;
			this.renderControl1.WindowFillInnerColor = System.Drawing.Color.White;
			this.renderControl1.WindowFillOption = DorroTo.RenderControl.Primes.WindowFillOptions.SolidForeground;
			this.renderControl1.WindowFillOuterColor = System.Drawing.Color.Blue;
			this.renderControl1.WindowFillWithHotColor = true;
			this.renderControl1.WireOnly = false;
			this.renderControl1.ZeroStartPoint = true;
			this.renderControl1.Zoom = 1;
			// 
			// btnLoadConfiguration
			// 
			resources.ApplyResources(this.btnLoadConfiguration, "btnLoadConfiguration");
			this.btnLoadConfiguration.Name = "btnLoadConfiguration";
			this.btnLoadConfiguration.TabStop = false;
			this.btnLoadConfiguration.Click += new System.EventHandler(this.btnLoadConfiguration_Click);
			// 
			// panel5
			// 
			this.panel5.Controls.Add(this.limitationContainer1);
			this.panel5.Controls.Add(this.statusBar1);
			resources.ApplyResources(this.panel5, "panel5");
			this.panel5.Name = "panel5";
			// 
			// limitationContainer1
			// 
			resources.ApplyResources(this.limitationContainer1, "limitationContainer1");
			this.limitationContainer1.Name = "limitationContainer1";
			// 
			// statusBar1
			// 
			resources.ApplyResources(this.statusBar1, "statusBar1");
			this.statusBar1.Name = "statusBar1";
			this.statusBar1.Panels.AddRange(new System.Windows.Forms.StatusBarPanel[] {
																						   this.statusBarPanel1});
			this.statusBar1.ShowPanels = true;
			// 
			// statusBarPanel1
			// 
			this.statusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring;
			resources.ApplyResources(this.statusBarPanel1, "statusBarPanel1");
			// 
			// cmLoadMenu
			// 
			this.cmLoadMenu.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					   this.menuChooseShape,
																					   this.menuLoadFromDXF,
																					   this.menuLoadFromDatabase});
			// 
			// menuChooseShape
			// 
			this.menuChooseShape.Index = 0;
			resources.ApplyResources(this.menuChooseShape, "menuChooseShape");
			this.menuChooseShape.Click += new System.EventHandler(this.menuChooseShape_Click);
			// 
			// menuLoadFromDXF
			// 
			this.menuLoadFromDXF.Index = 1;
			resources.ApplyResources(this.menuLoadFromDXF, "menuLoadFromDXF");
			this.menuLoadFromDXF.Click += new System.EventHandler(this.menuLoadFromDXF_Click);
			// 
			// menuLoadFromDatabase
			// 
			this.menuLoadFromDatabase.Index = 2;
			resources.ApplyResources(this.menuLoadFromDatabase, "menuLoadFromDatabase");
			this.menuLoadFromDatabase.Click += new System.EventHandler(this.menuLoadFromDatabase_Click);
			// 
			// mnuDatabase
			// 
			this.mnuDatabase.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
																						 this.mnuItemLocal,
																						 this.mnuItemRemote});
			this.mnuDatabase.Name = "mnuDatabase";
			resources.ApplyResources(this.mnuDatabase, "mnuDatabase");
			// 
			// mnuItemLocal
			// 
			this.mnuItemLocal.Name = "mnuItemLocal";
			resources.ApplyResources(this.mnuItemLocal, "mnuItemLocal");
			this.mnuItemLocal.Click += new System.EventHandler(this.mnuItemLocal_Click);
			// 
			// mnuItemRemote
			// 
			this.mnuItemRemote.Name = "mnuItemRemote";
			resources.ApplyResources(this.mnuItemRemote, "mnuItemRemote");
			this.mnuItemRemote.Click += new System.EventHandler(this.mnuItemRemote_Click);
			// 
			// StainedGlassConfigurator
			// 
			this.AcceptButton = this.btnDone;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.panel1);
			this.Name = "StainedGlassConfigurator";
			this.Load += new System.EventHandler(this.StainedGlassConfigurator_Load);
			this.DragDrop += new System.Windows.Forms.DragEventHandler(this.StainedGlassConfigurator_DragDrop);
			this.DragEnter += new System.Windows.Forms.DragEventHandler(this.StainedGlassConfigurator_DragEnter);
			this.panel1.ResumeLayout(false);
			this.panel3.ResumeLayout(false);
			this.panel4.ResumeLayout(false);
			this.panel2.ResumeLayout(false);
			this.panel5.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.statusBarPanel1)).EndInit();
			this.mnuDatabase.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion

		#region -- Instance Data --
		/// <summary>
		/// Filled by reference in oDA.ApplyPreferences during menuChooseShape_Click and exposed
		/// through WindowPrefsUsed.
		/// </summary>
		private int m_iWindowPrefsUsed = 0;

		/// <summary>
		/// Passed by reference to ChooseNewShape and replaced by the first window's ID after
		/// product selection; sent with ShowBOM.
		/// </summary>
		private Guid m_gWindowID;

		/// <summary>
		/// oDA serves reading and the question window. oSaveDA is the target for loading and saving
		/// configurations; when it stays null, the Save button and the database load item are
		/// removed.
		/// </summary>
		private IDataAccess oDA, oSaveDA;
        /// <summary>
        /// Created lazily in RequestDA and emptied in Dispose.
        /// </summary>
        private List<IDataAccess> m_lDAToRelease;

        /// <summary>
        /// The configuration being edited; null means nothing is loaded. UpdateLimitations reloads
        /// it from SGHelper.oSG, so the question window can replace it.
        /// </summary>
        private StainedGlass m_oSG;
		/// <summary>
		/// DXF path set by the file dialog or a drop and read by btnReload_Click.
		/// </summary>
		private string sFilename;
		/// <summary>
		/// alLimitations is rebuilt by every UpdateLimitations call; only an empty, non-null list
		/// allows saving.
		/// </summary>
		private ArrayList alLimitations, alPrimeContainers;
		private SGConfiguration oSGConf = null;
		/// <summary>
		/// Set only by OnConfigurationSaved and cleared by every UpdateLimitations call; while
		/// true, SaveVerify skips its prompt.
		/// </summary>
		private bool bSaved = false;

		private Guid m_gLineItemMasterID = Guid.Empty;

		#endregion

		#region -- Public Properties --
		/// <summary>
		/// Reading stamps the stored action string onto the configuration. Setting it also
		/// publishes the value to SGHelper.oSG and binds it to the render control.
		/// </summary>
		public StainedGlass StainedGlassObj
		{
			get
			{
				if (m_oSG !=null)
				{
					m_oSG.ActionString = _actionString;
				}

				return m_oSG;
			}
			set
			{
				m_oSG					= value;
				SGHelper.oSG			= value;
				m_oSG.RD				= renderControl1;
			}
		}

		/// <summary>
		/// Returns 0, as does WrapPrefsUsed; only window preferences are counted here.
		/// </summary>
		public int GrillePrefsUsed
		{
			get
			{
				return 0;
			}
		}

		public int WindowPrefsUsed
		{
			get
			{
				return m_iWindowPrefsUsed;
			}
		}

		public int WrapPrefsUsed
		{
			get
			{
				return 0;
			}
		}
		#endregion
		#region -- Constructor(s) --
		/// <summary>
		/// Chains to the main constructor with no icon.
		/// </summary>
		public StainedGlassConfigurator(Guid WindowID, IDataAccess DataAccess, string ActionString, System.Guid lineItemMasterID) :
            this(WindowID, DataAccess, ActionString, null, lineItemMasterID)
		{
		}
        /// <summary>
        /// Builds the controls and help wiring, then stores the IDs and data access. DataAccess may
        /// be null; Load then asks the parent for one.
        /// </summary>
        public StainedGlassConfigurator(Guid WindowID, IDataAccess DataAccess, string ActionString, System.Drawing.Icon AppIcon, System.Guid lineItemMasterID)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			//creates and initializes the instance of the helpprovider
			hpHelpProvider = new HelpProvider();
			this.HelpButton = true;

			//assigns the value of the help file to the helpprovider
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

			//assigns the help file topic to the control with the focus
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);

			//assigns the help file message type to the control
			hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);

			//assigns a boolean to the control determining whether the help file contents are available
			hpHelpProvider.SetShowHelp(this, true);

            if (AppIcon != null)
            {
                this.Icon = AppIcon;
            }

			_actionString = ActionString;
			// The first status panel (statusBarPanel1) is the one UpdateStatus writes to.
			oStatusPanel = statusBar1.Panels[0];
			oSGConf = new SGConfiguration();
			m_gWindowID = WindowID;
			m_gLineItemMasterID = lineItemMasterID;
			// Shared app config used for rotation, name normalisation and DXF export options.
			SGHelper.oAppConfig = new ParadigmPlusAppConfig(string.Empty);
			renderControl1.AllowRotation = SGHelper.oAppConfig.AllowRotationInRenderControl;

			oDA = DataAccess;	
		}
		#endregion 

		#region -- Form Events --
		/// <summary>
		/// Resolves the data access objects, configures the render control, wires the question
		/// window and limitation events, then shows any configuration set through StainedGlassObj.
		/// </summary>
		private void StainedGlassConfigurator_Load(object sender, System.EventArgs e)
		{
			CenterToParent();

			if (oDA == null)
			{
				// With none supplied, a local one is requested from the parent.
				oDA = LoadLocalDataAccess();
			}

			// With no data access at all, Load, Save and Done are hidden and Close moves into
			// Done's place. The rest of the setup still runs.
			if (oDA == null)
			{
				MessageBox.Show(Strings.ErrorLoadingDatabaseCannotContinue,  Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
				UpdateStatus("Error loading database. Cannot continue.");
				btnLoadConfiguration.Visible = false;
				btnSave.Visible = false;
				btnDone.Visible = false;
				btnClose.Left = btnDone.Left;
			}
			else
			{
				String sMode = "";

                if (oDA is LocalDataAccess)
                {
                    sMode = "Using local database. ";
                }
                else if (oDA is RemoteDataAccess)
                {
                    sMode = "Using remote database. ";
                }

                // If we are loading versioned, then use loaded oDA for save
                if (oDA is RemoteDataAccess)
                {
                    oSaveDA = oDA;
                }
				// Else if we are in remote mode, we need to load a remote DA
				else if (oDA.UserObject!=null)
				{
					if (!oDA.UserObject.LocalMode)
						oSaveDA = LoadRemoteDataAccess();   // not versioned
				}

				if (oSaveDA == null)
				{
					MessageBox.Show(Strings.RemoteDatabaseNotFoundCannotSaveToRemoteDatabase,  this.Text,  MessageBoxButtons.OK, MessageBoxIcon.Warning);
					sMode += "Remote database not found. Cannot save to remote database.";
					btnSave.Visible = false;
					btnClose.Left = btnSave.Left;
					// Index 2 is menuLoadFromDatabase, following the order the items are added in
					// InitializeComponent.
					cmLoadMenu.MenuItems.RemoveAt(2);
				}
				else
				{
					sMode += "Saving to remote database.";
				}
				
				SGHelper.oDA = oDA;
				SGHelper.oSaveDA = oSaveDA;
				// Reuses oDA when it is local, otherwise requests a separate local object; this
				// may be null, which changes what btnDatabase_Click offers.
				SGHelper.oLocalDA = (oDA is LocalDataAccess) ? oDA : LoadLocalDataAccess();

				UpdateStatus(sMode);
			}
			
			lblFileType.Text = String.Empty;
			limitationContainer1.Visible = true;

			// These values override the designer settings, for example MultiSelect becomes true
			// and CopyPrimeContainers false.
			renderControl1.ResetImage();
			renderControl1.DisableHotSelect = false;
			renderControl1.HotLayerSelectable = true;                  
			renderControl1.MultiSelect = true;
			renderControl1.CopyPrimeContainers = false;
			// DXF layer info is exported only when polylines are not exported as line arcs.
			renderControl1.ExportDXFLayerInfo = !SGHelper.oAppConfig.ExportPolylineAsLineArcs;
			renderControl1.EnableDragDrop = true;
			renderControl1.ExportDimensionLine = true;
			renderControl1.AllowRotation = true;
			renderControl1.PCasLayer = false;
			renderControl1.ExportPolylineAsLineArcs = SGHelper.oAppConfig.ExportPolylineAsLineArcs;
			renderControl1.UseVectorDrawLib = SGHelper.oAppConfig.EnableVectorDrawLib;

			renderControl1.OnSelectedImage += new DorroTo.RenderControl.RenderControl.OnSelectedImageHandler(OnSelectedImage);

			SGHelper.oRD = renderControl1;
			if (oDA != null) 
			{                                                            
				SGHelper.sDefaultVisibleLayers = oDA.GetDefaultVisibleLayers();
			}
			else 
				SGHelper.sDefaultVisibleLayers = "";

			sgQuestionWindow1.PartsChanged += new WeltaRia.DEC.SGQuestionWindow.OnPartsChanged(this.UpdateLimitations);
			sgQuestionWindow1.PartsChangedDb += new WeltaRia.DEC.SGQuestionWindow.OnPartsChangedDb(this.UpdateLimitations);
			sgQuestionWindow1.UpdateStatus += new WeltaRia.DEC.SGQuestionWindow.OnUpdateStatus(this.UpdateStatus);
			limitationContainer1.LimitationDoubleClick += new LimitationEventHandler(this.OnLimitationSelected);
			// Shows the configuration assigned through StainedGlassObj before the form was shown,
			// or the empty state when none was assigned.
			LoadStainedGlass();
		}
		#endregion 
		#region -- Data Handling --
        /// <summary>
        /// Asks the parent for a data access object and treats any exception as a null result.
        /// Non-null results are recorded for release at Dispose.
        /// </summary>
        private IDataAccess RequestDA(bool Remote)
		{
			IDataAccess oDA = null;

			if (this.RequestNewDataAccess != null)
			{
				try
				{
                    oDA = RequestNewDataAccess(Remote, true);
				}
				catch {}

				if (oDA != null)
				{
                    // Add DA to list so we can release at dispose
                    if (m_lDAToRelease == null)
                        m_lDAToRelease = new List<IDataAccess>(2);
					m_lDAToRelease.Add(oDA);
				}
			}
			return oDA;
		}

        private IDataAccess LoadLocalDataAccess()
		{
			return RequestDA(false);
		}

		private IDataAccess LoadRemoteDataAccess()
		{
			return RequestDA(true);
		}
		#endregion 
		#region -- Form Operation(s) --
		/// <summary>
		/// With a configuration, binds it to the render control and question window, resets
		/// oSGConf.ID to -1 and checks limitations against the database. Without one, clears the
		/// display and publishes null to SGHelper.
		/// </summary>
		private void LoadStainedGlass()
		{
			if (m_oSG != null)
			{
				UpdateStatus("Loading configuration ...");
				renderControl1.ResetImage();
				renderControl1.PrimeContainers = m_oSG.PrimeContainers;
				sgQuestionWindow1.Initialize(ref m_oSG, ref renderControl1, ref oDA);
				Refresh();

				SGHelper.ViewDefaultLayers();

				oSGConf.ID = -1;

				sgQuestionWindow1.ReloadAll(false);
				// Passing true makes the limitation check also run against the database.
				UpdateLimitations(true);
			}
			else
			{
				btnReload.Visible = false;
				renderControl1.ResetImage();
				renderControl1.PrimeContainers = new ArrayList();
				sgQuestionWindow1.ResetData();

				// Publishing null here makes the next UpdateLimitations disable both Save and
				// Done.
				SGHelper.oSG = m_oSG;
				SGHelper.oRD = renderControl1;

				ClearFileLabels();

				UpdateLimitations(true);
			}
		}
		#endregion 
		#region -- Button Handling --
		/// <summary>
		/// Clears any loaded configuration only after SaveVerify agrees, then pops up the load menu
		/// beside the button.
		/// </summary>
		private void btnLoadConfiguration_Click(object sender, System.EventArgs e)
		{
			if(SaveVerify())
			{
				if(m_oSG != null)
				{
					m_oSG = null;
					LoadStainedGlass();
				}

				// The menu does not always position itself correctly, hence the 2 * ButtonWidth offset.
				cmLoadMenu.Show((Control)sender, new System.Drawing.Point(-2 * btnLoadConfiguration.Width, btnLoadConfiguration.Height-6));
			}
		}
		#endregion
		#region -- Menu Handling --
		/// <summary>
		/// CheckFileExists is off, so existence is tested here. The reload is called with null
		/// arguments because SaveVerify already ran in btnLoadConfiguration_Click.
		/// </summary>
		private void menuLoadFromDXF_Click(object sender, System.EventArgs e)
		{
			OpenFileDialog ofdLoad = new OpenFileDialog();
			
			ofdLoad.CheckFileExists		= false;
			ofdLoad.Filter				= "AutoCAD Files (*.dxf)|*.dxf|All Files (*.*)|*.*";
			ofdLoad.FilterIndex			= 0 ;
			ofdLoad.RestoreDirectory	= true ;

			if (ofdLoad.ShowDialog() == DialogResult.OK)
			{
				if (new FileInfo(ofdLoad.FileName).Exists)
				{
					sFilename = ofdLoad.FileName;
					btnReload_Click(null, null);
				}
				else
				{
					ZALDETIABox.Show(ofdLoad.FileName + Strings.DoesNOTExist, Strings.Error);
				}
			}
		}	

		private void btnReload_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Only a real click or drop has a sender or event args; the null/null call from
				// the file dialog skips the prompt.
				if (sender != null || e != null)
				{
					if(!SaveVerify())	// Do not carry out the action (other than reading the file)
						return;			// UNLESS the data was loaded on the fly (i.e. don't destroy it!)
				}

				UpdateStatus("Loading " +sFilename);
				StreamReader streamReader = File.OpenText(sFilename);
				ArrayList alTemp = new ArrayList();
				
				DorroTo.RenderControl.DrawDXF.RenderDXF rendererDXF = new DorroTo.RenderControl.DrawDXF.RenderDXF();
				rendererDXF.RenderDFXDrawingToLayers(streamReader, ref alTemp, true);
				streamReader.Close();

				streamReader = null;
				btnReload.Visible = true;

				if (alTemp != null)
				{
					Cursor.Current = Cursors.WaitCursor;

					lblFileType.Text = Strings.CurrentDXFFile;
					// Strips the directory: "C:\dxf\arch.dxf" has its last backslash at index 6,
					// so the substring from 7 is "arch.dxf". A name with no backslash gives -1 + 1
					// = 0 and shows whole.
					lblFileName.Text = sFilename.Substring(sFilename.LastIndexOf(@"\")+1);
					ttpStainedGlass.SetToolTip(lblFileName, lblFileName.Text);

					CorrectTypes(ref alTemp);

					alPrimeContainers = alTemp;

					// Each reload builds a new configuration from the parsed layers and discards
					// the previous SGConfiguration.
					m_oSG = new StainedGlass(alPrimeContainers, renderControl1);
					oSGConf = new SGConfiguration();

					LoadStainedGlass();

					Cursor.Current = Cursors.Default;
				}
			}
			catch (Exception ex)
			{
				// Debug mode shows the full exception text; otherwise only the message is shown.
				if ((oDA != null) && (oDA.DebugMode))
					MessageBox.Show(Strings.ReadCADFileAtReload + ex.ToString(), this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
				else
					ZALDETIABox.Show(ex.Message, Strings.ReadCADFileExceptionHandler);
			}
			Cursor.Current = Cursors.Default;
			UpdateStatus(string.Empty);
		}	
	
		/// <summary>
		/// Loads a stored configuration through oSaveDA, which this menu item only offers when
		/// oSaveDA exists. The result is deserialised, its names are normalised, and it is bound
		/// directly instead of going through LoadStainedGlass.
		/// </summary>
		private void menuLoadFromDatabase_Click(object sender, System.EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;
			btnReload.Visible = false;
			UpdateStatus("Loading saved configurations ...");

			SGConfigurations oForm = new SGConfigurations(oSaveDA);
			oForm.FunctionTo = SGConfigurations.Function.Load;

			UpdateStatus(string.Empty);
			Cursor.Current = Cursors.Default;
			oForm.ShowDialog();

			if (oForm.DialogResult == DialogResult.OK)
			{
				m_oSG = new StainedGlass();
				m_oSG.LoadSerialization(oForm.SelectedEntry.Data);

				ArrayList alPrimeContainers = m_oSG.PrimeContainers;
				CorrectTypes(ref alPrimeContainers);

				lblFileType.Text = Strings.ConfigurationTip;
				lblFileName.Text = oForm.SelectedEntryPath;
				ttpStainedGlass.SetToolTip(lblFileName, lblFileName.Text);

				renderControl1.PrimeContainers = m_oSG.PrimeContainers;
				sgQuestionWindow1.Initialize(ref m_oSG, ref renderControl1, ref oDA);
				Refresh();

				UpdateLimitations(true);
			}
			Cursor.Current = Cursors.Default;
			UpdateStatus(string.Empty);
		}
		/// <summary>
		/// Gets prime containers either from the parent's ChooseNewShape handler or from a local
		/// product selection and SGConfigureShape dialog. Then it builds the configuration or
		/// clears it if nothing came back.
		/// </summary>
		private void menuChooseShape_Click(object sender, System.EventArgs e)
		{
			alPrimeContainers = null;
			WeltaRia.WindowTypes eShape = WeltaRia.WindowTypes.Other;
			SGUnitTypeOption ytoSelectedOption = null;
				
			if (ChooseNewShape != null)
				ChooseNewShape(ref alPrimeContainers, ref m_gWindowID, ref eShape, ref ytoSelectedOption, this.m_gLineItemMasterID);
			else
			{
				Cursor.Current = Cursors.WaitCursor;

				AWindowGroup oWG		= new WindowGroup();
				oWG.DataAccess			= oDA;
				oWG.ParadigmPlusAppConfig = SGHelper.oAppConfig;
				oWG.LineItemMasterID = m_gLineItemMasterID;
				
				ProductSelectionForm oForm = new ProductSelectionForm(oWG, false, false, 0, new NumericDisplayParameters(
					CommonLibrary.ManufacturerMeasurementTypes.Imperial, 
					CommonLibrary.ManufacturerMeasurementTypes.Imperial, CommonFunctions.GetTolerance(ZALDETIA.CommonLibrary.MeasurementTypesFractionTolerance.SixtyFour)), 
					null, false, this.Icon, this.Handle);

				Cursor.Current = Cursors.Default;
								
				// ShowDialog returns a nullable bool here; GetValueOrDefault treats null like a
				// cancel.
				if (oForm.ShowDialog().GetValueOrDefault())
				{
					// Always load prefs before launch the configurator
					// The configurator also expects the window type to be set
					Cursor.Current = Cursors.WaitCursor;

					oDA.ApplyPreferences(oWG, ref m_iWindowPrefsUsed);
					Interrogator2Q.UpdateLegacyCommonStructures(oWG, false, false);
				
					SGConfigureShape oForm2 = new SGConfigureShape(ref oWG, oDA, SGHelper.oAppConfig);

					if (oWG.LibraryObject != null)
					{
						oForm2.AvailableUnitTypes = oWG.LibraryObject.GetStainedGlassUnitTypes(oWG);
					}

					oForm2.ShowDialog();

					if (oForm2.DialogResult == DialogResult.OK)
						alPrimeContainers = oForm2.alPrimeContainers;

					// The window ID and type come from the first window of the first set. If there
					// is none, the existing ID and WindowTypes.Other remain.
					if (oWG.WindowSets.Count > 0 
						&& oWG.WindowSets[0].Windows.Count > 0)
					{
						m_gWindowID = oWG.WindowSets[0].Windows[0].ID;
						eShape = oWG.WindowSets[0].Windows[0].WindowType;
					}
					ytoSelectedOption = oForm2.SelectedUnitType;
				}
				
			}

			oSGConf = new SGConfiguration();	

			if (alPrimeContainers != null)
			{
				CorrectTypes(ref alPrimeContainers);
                
				m_oSG = new StainedGlass(alPrimeContainers, renderControl1);
				m_oSG.UnitTypeOption = ytoSelectedOption;
				// The unit type is stored in the drawing as a layer named after the option,
				// holding a tiny 0.01 by 0.01 line so the layer is not empty. The layer is
				// added only when a unit type was chosen.
				if (ytoSelectedOption != null)
				{
					DorroTo.RenderControl.Primes.PrimeContainer oPrimeContainer = new DorroTo.RenderControl.Primes.PrimeContainer();
					DorroTo.RenderControl.Primes.LayerContainer oContainerLayer = new DorroTo.RenderControl.Primes.LayerContainer("(UTYPE) Type of Unit - " + ytoSelectedOption.GetLayerIdentifierString());
					oContainerLayer.AddPrime(new DorroTo.RenderControl.Primes.DrawLine(0,0, 0.01f, 0.01f, 0, Color.White, 0));
					oPrimeContainer.AddLayer(oContainerLayer);
					alPrimeContainers.Add(oPrimeContainer);
				}
				LoadStainedGlass();
				// The shape is set after LoadStainedGlass, on the configuration it loaded.
				m_oSG.WindowShape = eShape;
			}
			else
			{
				// Reached when the parent or a dialog returned no containers, which leaves the
				// form in its empty state.
				m_oSG = null;
				LoadStainedGlass();
			}
			
		}

        /// <summary>
        /// Copies the naming flags from the app config into SGHelper, then rewrites every non-empty
        /// container and layer name in place through GetCorrectNameForm. Empty names are left as
        /// they are.
        /// </summary>
        private void CorrectTypes(ref ArrayList alPrimeContainers)
        {
            SGHelper.bAllNamesCapitalized = SGHelper.oAppConfig.AllNamesCapitalized;
            SGHelper.bUseUnderscore = SGHelper.oAppConfig.UseUnderscore;

            foreach (DorroTo.RenderControl.Primes.PrimeContainer oContainer in alPrimeContainers)
            {
                if (oContainer.sName.Length > 0)
                    oContainer.sName = SGHelper.GetCorrectNameForm(oContainer.sName);

                foreach (DorroTo.RenderControl.Primes.LayerContainer oLayer in oContainer.oLayers)
                {
                    if (oLayer.sLayerName.Length > 0)
                        oLayer.sLayerName = SGHelper.GetCorrectNameForm(oLayer.sLayerName);
                }
            }
            
        }		
        #endregion 
        #region -- Button Handling --
		/// <summary>
		/// Does nothing unless the parent subscribed and a configuration is loaded.
		/// </summary>
		private void btnBOM_Click(object sender, System.EventArgs e)
		{
			if (ShowBOM != null && m_oSG != null)
			{
				this.ShowBOM(m_oSG, this.m_gWindowID);
			}
		}
		
		/// <summary>
		/// Done closes with OK without asking; Close asks SaveVerify first and returns Cancel.
		/// </summary>
		private void btnDone_Click(object sender, System.EventArgs e)
		{
			CloseForm(DialogResult.OK);
		}

		private void btnClose_Click(object sender, System.EventArgs e)
		{
			if (SaveVerify())
				CloseForm(DialogResult.Cancel);
		}
		
		private void CloseForm(DialogResult dr)
		{
			this.DialogResult = dr;
			this.Close();
		}

		#endregion

		#region -- Data Manipulation --
		/// <summary>
		/// Redisplays the current limitations and stops when any exist or the list is null. Only
		/// then does it open the save dialog on oSaveDA.
		/// </summary>
		private void btnSave_Click(object sender, System.EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;
			limitationContainer1.Initialize(alLimitations, false);
			Cursor.Current = Cursors.Default;
			if(alLimitations == null || alLimitations.Count > 0)
				return;
			SGConfigurations oForm = new SGConfigurations(oSaveDA);
			oForm.FunctionTo = SGConfigurations.Function.Save;
			oForm.ShowDialog();
		}

		/// <summary>
		/// With both local and save databases it offers a menu; with one it opens that one
		/// directly; with neither it reports an error.
		/// </summary>
		private void btnDatabase_Click(object sender, System.EventArgs e)
		{
			if (SGHelper.oLocalDA != null && SGHelper.oSaveDA != null)
			{
				this.mnuDatabase.Show(btnDatabase, new System.Drawing.Point(0, 0));
			}
			else if (SGHelper.oLocalDA != null)
			{
				this.mnuItemLocal_Click(sender, e);
			}
			else if (SGHelper.oSaveDA != null)
			{
				this.mnuItemRemote_Click(sender, e);
			}
			else
			{
				//   NO DATABASE AVAILABLE
				ZALDETIABox.Show(Strings.AValidDatabaseConnectionDoesNotExist, Strings.DatabaseError, MessageBoxButtons.OK);
			}
		}
		#endregion 

		#region -- UI Event Handling --

		/// <summary>
		/// Takes the first dropped file and accepts it when "dxf" appears anywhere in its
		/// extension, in any case, and it is not the render control's own drag temp file. For
		/// example, ".DXF" matches.
		/// </summary>
		private void StainedGlassConfigurator_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
		{
			if (e.Data.GetDataPresent(DataFormats.FileDrop, false))
			{
				FileInfo oFileInfo = new FileInfo(((string[])e.Data.GetData(DataFormats.FileDrop))[0]);
				UpdateStatus("Reading " + oFileInfo.FullName);

				Regex rDXF = new Regex("dxf", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
				if (!oFileInfo.Name.Equals(renderControl1.DragDropTempFileName) && rDXF.IsMatch(oFileInfo.Extension))
				{
					e.Effect=DragDropEffects.All;
				}

				// When something is hot or selected in the render control, the question window's
				// GroupDragGlass is called.
				if (renderControl1.HotLCList.Count > 0 || renderControl1.SelectedImageID != Guid.Empty)
				{
					sgQuestionWindow1.GroupDragGlass();
				}
			}
			UpdateStatus(string.Empty);
		}

		private void StainedGlassConfigurator_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			if(SaveVerify())
			{
				string sTemp = ((string[])e.Data.GetData(DataFormats.FileDrop))[0];
				if (new FileInfo(sTemp).Exists)
				{
					sFilename = sTemp;
					// The real sender and args are passed on, so btnReload_Click runs its own
					// SaveVerify check.
					btnReload_Click(sender, e);
				}
				else
				{
					ZALDETIABox.Show(sTemp + Strings.DoesNOTExist, Strings.Error);
				}

			}
		}

		private void OnSelectedImage(object o)
		{
			sgQuestionWindow1.OnImageSelected();
		}

		/// <summary>
		/// Records the saved configuration and marks it saved; the label then shows its family and
		/// ID through the DatabaseTip format.
		/// </summary>
		private void OnConfigurationSaved(SGConfiguration SGConf)
		{
			oSGConf  = SGConf;
			bSaved = true;
			lblFileType.Text = Strings.ConfigurationTip;
			lblFileName.Text = string.Format(Strings.DatabaseTip, oSGConf.Family, oSGConf.ID.ToString());
			ttpStainedGlass.SetToolTip(lblFileName, lblFileName.Text);
		}

		private void ClearFileLabels()
		{
			lblFileType.Text = String.Empty;
			lblFileName.Text = String.Empty;
			ttpStainedGlass.SetToolTip(lblFileName, String.Empty);
		}

		/// <summary>
		/// Checks limitations without the database.
		/// </summary>
		private void UpdateLimitations()
		{
			UpdateLimitations(false);
		}

		/// <summary>
		/// Clears bSaved, reloads m_oSG from SGHelper and sets the buttons. For example, a loaded
		/// configuration with 0 limitations enables Save and shows "Finish". With 2 limitations
		/// Save is disabled and Done reads "Done". With no configuration both are disabled.
		/// </summary>
		private void UpdateLimitations(bool bAgainstDatabase)
		{
			UpdateStatus("Updating warning list ...");
			bSaved = false;
			alLimitations = new ArrayList();
			m_oSG = (StainedGlass)SGHelper.oSG;
			
			if(m_oSG != null)
				alLimitations.AddRange(sgQuestionWindow1.UpdateLimitations(bAgainstDatabase));

			limitationContainer1.Initialize(alLimitations, false);

			bool bCompleted = true;
			bool bLimitations = false;

			if(alLimitations == null || alLimitations.Count > 0)
				bLimitations = true;

			if(m_oSG == null)
				bCompleted = false;

			btnSave.Enabled = bCompleted && !bLimitations;
			btnDone.Enabled = bCompleted;
			btnDone.Text = (bLimitations || !bCompleted) ? "Done" : "Finish";
			// True only when a configuration exists and still has limitations.
			sgQuestionWindow1.UpdateConfigurationStatuses(bCompleted && bLimitations);

			UpdateStatus(string.Empty);
		}
		/// <summary>
		/// Returns true without a prompt when the work is saved or nothing is loaded; otherwise the
		/// user's Yes or No decides.
		/// </summary>
		private bool SaveVerify()
		{
			if(bSaved || m_oSG == null || SGHelper.YesNoDialog("This configuration has not been saved. Any changes will be lost.\r\nClear current data and continue?", "Verify"))
				return true;
			else
				return false;
		}

		private void UpdateStatus(string status)
		{
			oStatusPanel.Text	= status;
		}

		/// <summary>
		/// ReferenceToSource is tried first as a string and then as a Guid, and each failed cast is
		/// swallowed. The type that fits is the one that focuses the question. Other errors are
		/// shown only in debug mode.
		/// </summary>
		void OnLimitationSelected(object selectedLimitation)
		{
			try
			{
				LimitationControl lc = (LimitationControl)selectedLimitation;
				if (lc.LimitationObject.ReferenceToSource == null)
					return;
	
				try
				{
					sgQuestionWindow1.FocusQA((string)lc.LimitationObject.ReferenceToSource);
				}
				catch{}

				try
				{
                    sgQuestionWindow1.FocusQA((Guid)lc.LimitationObject.ReferenceToSource);
				}
				catch {}
			}
			catch (Exception ex)
			{
				if ((oDA != null) && (oDA.DebugMode))
					MessageBox.Show(ex.ToString(), this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		/// <summary>
		/// true opens the local database view, while mnuItemRemote_Click passes false for the
		/// remote one. Both dispose the dialog after it closes.
		/// </summary>
		private void mnuItemLocal_Click(object sender, EventArgs e)
		{
			using (SGDatabase f = new SGDatabase(true))
			{
				f.ShowDialog(this);
			}
		}

		private void mnuItemRemote_Click(object sender, EventArgs e)
		{
			using (SGDatabase f = new SGDatabase(false))
			{
				f.ShowDialog(this);
			}
		}

		private void lblFileName_Resize(object sender, System.EventArgs e)
		{
			CheckFileNameText();
		}

		private void lblFileName_TextChanged(object sender, System.EventArgs e)
		{
			CheckFileNameText();
		}

		/// <summary>
		/// Shows lblEtc when the text is wider than the label: text measuring 250 pixels in a
		/// 200-pixel label makes it visible.
		/// </summary>
		private void CheckFileNameText()
		{
			SizeF szf = lblFileName.CreateGraphics().MeasureString(lblFileName.Text, lblFileName.Font);

			lblEtc.Visible = (szf.Width > lblFileName.Width);
		}

		/// <summary>
		/// Requests from the question window recheck limitations without the database.
		/// </summary>
		private void sgQuestionWindow1_UpdateLimitationsRequested(object sender, System.EventArgs e)
		{
			UpdateLimitations();
		}
		#endregion
	}
}
