using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using System.Timers;
using System.Windows.Forms;
using System.Xml;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
	/// <summary>
	/// A form that runs the unit tests for a list of window sets and shows the results.
	/// </summary>
	public class UnitTestProcess : System.Windows.Forms.Form
	{
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        private System.Windows.Forms.HelpProvider hpHelpProvider;
		private System.Threading.Thread targetThread;
		private bool aborting;
		private ArrayList alWSIDList = null;
		private bool bRemote = false;
		private bool bApplyGrillePattern = false;
		private bool bGenerateBOMAfterEveryQuestion = false;
		private LocalDataAccessTypes eLocalDataAccessType = LocalDataAccessTypes.Local_Unknown;
		private CompiledPKDLLTypes m_eCompiledPKDLLType = CompiledPKDLLTypes.None;
		private bool bCheckStandards = false;
		private int iRandomQuestionCount = 0;
		private Random m_Random = null;
		private bool mbOkDisabled = false;

		private bool bSoftWarnings = false;
		private bool bHardWarnings = false;
        private PKDataCache m_oPKDataCache = null;

        private string m_sAppPath = null;	// location of app
		private string m_sPKPath = null;	// location of configurator

		private string m_sUserXML;          // xml for RSUserLib and SecurityMapping
		private string m_sUserObject;       // xml for login of user

	    private int m_iCurrentBrandID = 0;

		private const int lineHeight = 15;
		private const int minHeight = 16;
		private const int imageColumnWidth = 4;
		private System.Windows.Forms.ImageList imageList1;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Button butViewXML;
		private System.Windows.Forms.Button butEdit;
		private System.Windows.Forms.Button butReport;
		private System.Windows.Forms.Button butView;
		private System.Windows.Forms.Button butCancel;
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.Panel panel3;
		private System.Windows.Forms.ListView listView1;
		private System.Windows.Forms.ColumnHeader columnHeader1;
		private System.Windows.Forms.ColumnHeader columnHeader2;
		private System.Windows.Forms.ColumnHeader columnHeader3;
        private ColumnHeader columnHeader4;
        private Panel panel4;
        private RichTextBox textError;
		private System.ComponentModel.IContainer components;
		private Button butSaveResults;

		/// <summary>
		/// Initializes a new instance of the <see cref="UnitTestProcess"/> class.
		/// </summary>
		/// <param name="WSIDList">The WSI ds.</param>
		/// <param name="RandomQuestionCount">The random question count.</param>
		/// <param name="Remote">if set to <c>true</c> [remote].</param>
		/// <param name="ApplyGrillePattern">if set to <c>true</c> [apply grille pattern].</param>
		/// <param name="SoftWarnings">if set to <c>true</c> [soft warnings].</param>
		/// <param name="HardWarnings">if set to <c>true</c> [hard warnings].</param>
		/// <param name="GenerateBOMAfterEveryQuestion">if set to <c>true</c> [generate BOM after every question].</param>
		/// <param name="eType">Type of the e.</param>
		/// <param name="CheckStandards">if set to <c>true</c> [check standards].</param>
		/// <param name="CompiledPKDLLType">Type of the compiled PKDLL.</param>
		/// <param name="oPKDataCache">The o PK data cache.</param>
		/// <param name="iCurrentBrandID">The i current brand ID.</param>
		public UnitTestProcess(ArrayList WSIDList, int RandomQuestionCount, bool Remote,
			bool ApplyGrillePattern, bool SoftWarnings, bool HardWarnings, bool GenerateBOMAfterEveryQuestion,
			LocalDataAccessTypes eType, bool CheckStandards, CompiledPKDLLTypes CompiledPKDLLType, PKDataCache oPKDataCache,
			int iCurrentBrandID) 
		{
			InitializeComponent();

			// -----------------------------
			// Setup HelpProvider for this dialog
			// -----------------------------
			this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
			this.HelpButton = true;				// show help button on dialog
			this.hpHelpProvider.HelpNamespace = UnitTestProcess.HELP_FILE_NAME;
			this.hpHelpProvider.SetHelpKeyword(this, UnitTestProcess.HELP_FILE_TOPIC);
			this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			this.hpHelpProvider.SetShowHelp(this, true);

			// One Random instance is shared across the whole run for choosing questions and
			// numeric answers.
			m_Random = new Random();
			alWSIDList = WSIDList;
			iRandomQuestionCount = RandomQuestionCount;
			bRemote = Remote;
			bApplyGrillePattern = ApplyGrillePattern;
			bSoftWarnings = SoftWarnings;
			bHardWarnings = HardWarnings;
			bGenerateBOMAfterEveryQuestion = GenerateBOMAfterEveryQuestion;
			eLocalDataAccessType = eType;
			bCheckStandards = CheckStandards;
            m_eCompiledPKDLLType = CompiledPKDLLType;
            m_oPKDataCache = oPKDataCache;
        	m_iCurrentBrandID = iCurrentBrandID;
	        m_sAppPath = Application.StartupPath;
            // This is the same subfolder that CreateConfigurator sets as PrivatePath, joined to
            // the startup path.
            m_sPKPath = m_sAppPath + "\\Configurators\\PP\\PP1";
        }

	
        /// <summary>
        /// Releases unmanaged and - optionally - managed resources
        /// </summary>
        /// <param name="disposing"><c>true</c> to release both managed and unmanaged resources; <c>false</c> to release only unmanaged resources.</param>
        protected override void Dispose( bool disposing ) 
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

        private bool requiresClose = true;

        /// <summary>
        /// Raises the <see cref="E:System.Windows.Forms.Form.Closing"></see> event.
        /// </summary>
        /// <param name="e">A <see cref="T:System.ComponentModel.CancelEventArgs"></see> that contains the event data.</param>
        protected override void OnClosing(CancelEventArgs e) 
		{
            // Cleared first so that Terminate does not call Close again while the form is already
            // closing.
            requiresClose = false;
			// Shares the lock with SetTargetThread, so the thread cannot be swapped while it is
			// being aborted.
			lock (this) 
			{
				if (!aborting) 
				{
					AbortWork();
				}
			}
			base.OnClosing(e);
		}

		/// <summary>
		/// Initializes this instance.
		/// </summary>
		public void Initialize()
		{
			// The thread that calls Initialize is the one AbortWork will abort when the form
			// closes.
			SetTargetThread(System.Threading.Thread.CurrentThread);
		}
	
		/// <summary>
		/// Terminates this instance.
		/// </summary>
		public void Terminate() 
		{
            if (requiresClose) Close();
        }
		
		/// <summary>
		/// Sets the target thread.
		/// </summary>
		/// <param name="target">The target.</param>
		private void SetTargetThread(System.Threading.Thread target) 
		{
			lock (this) 
			{
				targetThread = target;
			}
		}
	
		/// <summary>
		/// Aborts the work.
		/// </summary>
		private void AbortWork() 
		{
			// Set before aborting, so a second close does not try to abort again.
			aborting = true;
				
			if (targetThread != null && targetThread.IsAlive) 
			{
				targetThread.Abort();
				targetThread = null;
			}
		}

		#region Win Code

		/// <summary>
		/// Gets or sets the OK button.
		/// </summary>
		/// <value>The OK button.</value>
		public System.Windows.Forms.Button OKButton 
		{
			get 
			{ 
				return btnOK; 
			}
			set 
			{ 
				btnOK = value; 
				// A replacement button picks up the disabled state when mbOkDisabled is set.
				if (mbOkDisabled) btnOK.Enabled = false;
			}
		}

		/// <summary>
		/// Gets or sets the cancel BTN.
		/// </summary>
		/// <value>The cancel BTN.</value>
		public System.Windows.Forms.Button CancelBtn 
		{
			get 
			{ 
				return this.butCancel; 
			}
			set 
			{ 
				this.butCancel = value; 
			}
		}

		private bool mbContinueWithOutUserClick = true;

		/// <summary>
		/// Gets a value indicating whether [continue with out user click].
		/// </summary>
		/// <value>
		/// 	<c>true</c> if [continue with out user click]; otherwise, <c>false</c>.
		/// </value>
		public bool ContinueWithOutUserClick
		{
			get
			{
				return mbContinueWithOutUserClick;
			}
		}
		/// <summary>
		/// Finishes this instance.
		/// </summary>
		public void Finish() 
		{
			DialogResult = DialogResult.OK;
		}


		#endregion

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UnitTestProcess));
			this.imageList1 = new System.Windows.Forms.ImageList(this.components);
			this.panel1 = new System.Windows.Forms.Panel();
			this.butSaveResults = new System.Windows.Forms.Button();
			this.butViewXML = new System.Windows.Forms.Button();
			this.butEdit = new System.Windows.Forms.Button();
			this.butReport = new System.Windows.Forms.Button();
			this.butView = new System.Windows.Forms.Button();
			this.butCancel = new System.Windows.Forms.Button();
			this.btnOK = new System.Windows.Forms.Button();
			this.panel2 = new System.Windows.Forms.Panel();
			this.panel4 = new System.Windows.Forms.Panel();
			this.textError = new System.Windows.Forms.RichTextBox();
			this.panel3 = new System.Windows.Forms.Panel();
			this.listView1 = new System.Windows.Forms.ListView();
			this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
			this.panel1.SuspendLayout();
			this.panel2.SuspendLayout();
			this.panel4.SuspendLayout();
			this.panel3.SuspendLayout();
			this.SuspendLayout();
			// 
			// imageList1
			// 
			this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
			this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
			this.imageList1.Images.SetKeyName(0, "");
			this.imageList1.Images.SetKeyName(1, "");
			this.imageList1.Images.SetKeyName(2, "");
			this.imageList1.Images.SetKeyName(3, "");
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.butSaveResults);
			this.panel1.Controls.Add(this.butViewXML);
			this.panel1.Controls.Add(this.butEdit);
			this.panel1.Controls.Add(this.butReport);
			this.panel1.Controls.Add(this.butView);
			this.panel1.Controls.Add(this.butCancel);
			this.panel1.Controls.Add(this.btnOK);
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			// 
			// butSaveResults
			// 
			resources.ApplyResources(this.butSaveResults, "butSaveResults");
			this.butSaveResults.Name = "butSaveResults";
			this.butSaveResults.Click += new System.EventHandler(this.butSaveResults_Click);
			// 
			// butViewXML
			// 
			resources.ApplyResources(this.butViewXML, "butViewXML");
			this.butViewXML.Name = "butViewXML";
			this.butViewXML.Click += new System.EventHandler(this.butViewXML_Click);
			// 
			// butEdit
			// 
			resources.ApplyResources(this.butEdit, "butEdit");
			this.butEdit.Name = "butEdit";
			this.butEdit.Click += new System.EventHandler(this.butEdit_Click);
			// 
			// butReport
			// 
			resources.ApplyResources(this.butReport, "butReport");
			this.butReport.Name = "butReport";
			this.butReport.Click += new System.EventHandler(this.butReport_Click);
			// 
			// butView
			// 
			resources.ApplyResources(this.butView, "butView");
			this.butView.Name = "butView";
			this.butView.Click += new System.EventHandler(this.butView_Click);
			// 
			// butCancel
			// 
			resources.ApplyResources(this.butCancel, "butCancel");
			this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.butCancel.Name = "butCancel";
			// 
			// btnOK
			// 
			resources.ApplyResources(this.btnOK, "btnOK");
			this.btnOK.Name = "btnOK";
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// panel2
			// 
			this.panel2.Controls.Add(this.panel4);
			this.panel2.Controls.Add(this.panel3);
			resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Name = "panel2";
			// 
			// panel4
			// 
			this.panel4.Controls.Add(this.textError);
			resources.ApplyResources(this.panel4, "panel4");
			this.panel4.Name = "panel4";
			// 
			// textError
			// 
			resources.ApplyResources(this.textError, "textError");
			this.textError.Name = "textError";
			// 
			// panel3
			// 
			this.panel3.Controls.Add(this.listView1);
			resources.ApplyResources(this.panel3, "panel3");
			this.panel3.Name = "panel3";
			// 
			// listView1
			// 
			this.listView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader4});
			resources.ApplyResources(this.listView1, "listView1");
			this.listView1.FullRowSelect = true;
			this.listView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
			this.listView1.MultiSelect = false;
			this.listView1.Name = "listView1";
			this.listView1.UseCompatibleStateImageBehavior = false;
			this.listView1.View = System.Windows.Forms.View.Details;
			this.listView1.SelectedIndexChanged += new System.EventHandler(this.listView1_SelectedIndexChanged);
			// 
			// columnHeader1
			// 
			resources.ApplyResources(this.columnHeader1, "columnHeader1");
			// 
			// columnHeader2
			// 
			resources.ApplyResources(this.columnHeader2, "columnHeader2");
			// 
			// columnHeader3
			// 
			resources.ApplyResources(this.columnHeader3, "columnHeader3");
			// 
			// columnHeader4
			// 
			resources.ApplyResources(this.columnHeader4, "columnHeader4");
			// 
			// UnitTestProcess
			// 
			resources.ApplyResources(this, "$this");
			this.Controls.Add(this.panel2);
			this.Controls.Add(this.panel1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "UnitTestProcess";
			this.panel1.ResumeLayout(false);
			this.panel2.ResumeLayout(false);
			this.panel4.ResumeLayout(false);
			this.panel3.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion
		#region Run Conversion

		/// <summary>
		/// Runs the conversion.
		/// </summary>
		public void RunConversion()	
		{
			//Start Processing
			butView.Enabled = false;
			// Buttons stay disabled while the units run, because rows have no tag data until
			// processed.
			btnOK.Enabled = false;
			butReport.Enabled = false;
			butEdit.Enabled = false;
			butViewXML.Enabled = false;

			// Load all the projects
			LoadTable();

			//Convert your stuff
			ProcessLineItems();

			butView.Enabled = true;
			btnOK.Enabled = true;
			butReport.Enabled = true;
			butEdit.Enabled = true;
			butViewXML.Enabled = true;
		}

		/// <summary>
		/// Loads the table.
		/// </summary>
		private void LoadTable() 
		{			
			listView1.BeginUpdate();
			listView1.Items.Clear();

			ListViewItem item;
			foreach (WindowSetData wdata in alWSIDList) 
			{
				item = new ListViewItem (wdata.WSID.ToString ());
				item.SubItems.Add ("Waiting...");
                item.SubItems.Add(wdata.Name);
                item.SubItems.Add("");
				listView1.Items.Add (item);
			}

			listView1.EndUpdate();
			// Refresh repaints at once, as the processing loop that follows keeps this thread
			// busy.
			this.Refresh();
		}

		/// <summary>
		/// Processes the line items.
		/// </summary>
		private void ProcessLineItems() 
		{
			ListViewItem item;
			int count = 0;
			bool passed = false;

			mbOkDisabled = false;
			for (int i=0; i < alWSIDList.Count; i++) 
			{
				string ErrorMessage = "";
				string reportxml = "";
				string Limits = "";
				// For quick code rows this is seeded from the list entry and loaded by
				// ProcessQuickCode. For WSID rows it is filled during processing.
				string UnitXML = ""; // Only used for editing - not a part of the report!

				// Repaints between units so each row's status shows while the run is still going.
				this.Refresh();

				// get the info from the array list!
				WindowSetData wd = (WindowSetData) alWSIDList[i];
				// get the values from the WSID string
				int NumberWide = wd.NumberWide;
				int n = wd.WSID;

                // it is quick code - intialize the version with it
                if (wd.IsQuickCode) UnitXML = wd.UnitXML;

				// count moves in step with i. LoadTable added one row per list entry in the same
				// order, so it must run before this method.
				item = listView1.Items[count];
				item.SubItems[1].Text = "Processing...";
				this.Refresh();

				ParadigmPerformance pp = new ParadigmPerformance();
				pp.Start();

                // convert to lineitem
                if (wd.IsQuickCode)
                    passed = ProcessQuickCode(ref ErrorMessage, ref reportxml, item.SubItems[2].Text, ref UnitXML, ref Limits); 
                else
				    passed = ProcessWSID(n, NumberWide, ref ErrorMessage, ref reportxml, item.SubItems[2].Text, ref UnitXML, ref Limits);
				pp.Stop();
				// Elapsed time is shown as text and parsed back when results are saved.
				item.SubItems[3].Text = pp.Time.ToString();

				TagObject tag = new TagObject ();

				// Add Results to XML
				try 
				{
					tag.ErrorMessage = ErrorMessage;
					tag.ReportXML = reportxml;
					tag.Limts = Limits;

                    // Add unit xml to test ... call zip method
                    if (UnitXML != null && UnitXML.Length > 0) 
                    {
                        tag.UnitData = Zip.ZipData(UnitXML);
                    }
				}
				catch(Exception ex) 
				{
					passed = false;
					tag.ErrorMessage = ex.ToString();
				}

                // A row is OK only when processing passed and no limit text was produced.
                // Otherwise an error message takes precedence over limits, giving ERROR in red
                // before LIMIT ERR in yellow. This test uses the local ErrorMessage, not
                // tag.ErrorMessage set in the catch above. When neither string is set, the status
                // text is left as it was.
                if (passed && (Limits == null || Limits.Length == 0)) 
                {
                    item.SubItems[1].Text = "OK";
                }
                else 
                {
                    if (ErrorMessage != null && ErrorMessage.Length > 0) 
                    {
                        item.SubItems[1].Text = "ERROR";
                        item.BackColor = Color.Red;
                    }
                    else if (Limits != null && Limits.Length > 0) 
                    {
                        item.SubItems[1].Text = "LIMIT ERR";
                        item.BackColor = Color.Yellow;
                    }
                }
				// Set Tag Data
				item.Tag = tag;

				this.Refresh();
				count++;	
			}
		}

        /// <summary>
        /// Edits the unit.
        /// </summary>
        /// <param name="sUnitConfig">The s unit config.</param>
        private void EditUnit(string sUnitConfig) 
        {
            clsLineItemMaster LM = null;
            WindowAndDoorConfigurator windowconfigurator = null;


            try 
            {
                LM = new clsLineItemMaster (100);
                LM.UnitConfiguration = sUnitConfig;

                windowconfigurator = CreateConfigurator ();		// Create NEW configurataor to load this with rather than use the old one!
                windowconfigurator.PKDataCache = m_oPKDataCache;
                                        
                // The serialization call's result is not used before editing. Any failure in
                // editing is swallowed, so the user sees no message.
                LM.GetSerialization ();
                windowconfigurator.ShowPKErrorDialog = true;
                windowconfigurator.EditLineItemMaster(new ConfiguratorLineItemMasterParams { LineItemMaster = LM });
                windowconfigurator.Dispose();
                windowconfigurator = null;    
            }
            catch 
            {

            }
        }

        /// <summary>
        /// Processes the WSID.
        /// </summary>
        /// <param name="WSID">The WSI d.</param>
        /// <param name="NumberWide">The number wide.</param>
        /// <param name="ErrorMessage">The error message.</param>
        /// <param name="ReportXML">The report XML.</param>
        /// <param name="DisplayName">Display name of the.</param>
        /// <param name="UnitXML">The unit XML.</param>
        /// <param name="sLimits">The s limits.</param>
        /// <returns></returns>
		private bool ProcessWSID(int WSID, int NumberWide, ref string ErrorMessage, ref string ReportXML, string DisplayName, ref string UnitXML, ref string sLimits) 
		{
			bool processOk = true;
			clsLineItemMaster LM = null;
			WindowAndDoorConfigurator windowconfigurator = null;
			AWindowGroup wg = null;

			try 
			{
                LM = new clsLineItemMaster (100);
                LM.IsUnitConfigurationLoaded = true;
                // The configurator is disposed in finally with the error dialog switched back on,
                // whether or not processing failed.
                windowconfigurator = CreateConfigurator ();		// Create NEW configurataor to load this with rather than use the old one!
                windowconfigurator.PKDataCache = m_oPKDataCache;
				string sDefaultUnitConfig = LM.GetSerialization ();
				windowconfigurator.ShowPKErrorDialog = false;
                // The configurator fills both sDefaultUnitConfig and UnitXML by ref for this WSID.
                // LM is then reloaded from the filled configuration.
                windowconfigurator.NewLineItemMasterFromWSID(ref sDefaultUnitConfig, WSID, NumberWide, ref UnitXML, new SelectUnitTestDimensionsParameters());

                LM.LoadSerialization(sDefaultUnitConfig);
                // Limits are read from the line items as first created, before grilles, random
                // answers or standards are applied. The list status and the report therefore
                // reflect the starting unit.
                sLimits = GetLimitations(LM);
                sDefaultUnitConfig = LM.GetSerialization();
                windowconfigurator.LoadLineItemMaster(sDefaultUnitConfig);
				windowconfigurator.ShowPKErrorDialog = false;

				// Apply Grille Pattern
				if (bApplyGrillePattern) 
				{
					wg = windowconfigurator.Windowgroup;
                    for (int iWSCount = 0; iWSCount < wg.WindowSets.Count; ++iWSCount)
                    {
                        AWindowset ws = wg.WindowSets[iWSCount];

                        for (int iWCount = 0; iWCount < ws.Windows.Count; ++iWCount)
                        {
                            AWindow w = ws.Windows[iWCount];
                            // Steps are set up before any grille app is applied to the window.
                            w.GrilleEngine.SetupSteps();
                            // Only the first visible grille app whose name is not "NONE" (compared
                            // in upper case) is applied to each window.
                            foreach (AGrilleApp ga in w.AllGrilleApps) 
                            {
                                if (ga.DisplayName.ToUpper() != "NONE" && ga.Visible) 
                                {
                                    w.GrilleEngine.ApplyGrilleAppToWindow(w, ga);
                                    break;
                                }
                            }
                        }

                        // The second pass runs after every window in the set has its app. It
                        // applies patterns only to windows that ended with a real app, taking the
                        // first pattern not named "NONE".
                        for (int iWCount = 0; iWCount < ws.Windows.Count; ++iWCount)
                        {
                            AWindow w = ws.Windows[iWCount];
                            if (w.Grilleapp != null && w.Grilleapp.DisplayName.ToUpper() != "NONE") 
                            {
                                foreach (AGrillePattern gp in w.AllGrillePatterns) 
                                {
                                    if (gp.DisplayName.ToUpper() != "NONE") 
                                    {
                                        w.GrilleEngine.ApplyGrillePatternToWindow(w, gp);
                                        w.GrilleEngine.ApplyGrilles();
                                        break;
                                    }
                                }
                            }
                        }
                    }

                    wg.DrawMe();
					windowconfigurator.Windowgroup = wg;                    
				}

				// Apply Questions
				if (iRandomQuestionCount > 0) 
				{
					wg = windowconfigurator.Windowgroup;
                    for (int iWSCount = 0; iWSCount < wg.WindowSets.Count; ++iWSCount)
                    {
                        AWindowset ws = wg.WindowSets[iWSCount];

                        for (int iWCount = 0; iWCount < ws.Windows.Count; ++iWCount)
                        {
                            AWindow w = ws.Windows[iWCount];
                            ProcessWindowQuestions(wg, ws, w);
                        }
                    }

                    windowconfigurator.Windowgroup = wg;
                }

				// Apply Standard
				if (bCheckStandards) 
				{
					wg = windowconfigurator.Windowgroup;
                    for (int iWSCount = 0; iWSCount < wg.WindowSets.Count; ++iWSCount)
                    {
                        AWindowset ws = wg.WindowSets[iWSCount];

                        for (int iStandardCount = 0; iStandardCount < ws.Standards.Count; ++iStandardCount)
                        {
                            Standard standard = ws.Standards[iStandardCount];
                            if (standard.standardType == StandardTypes.WindowBased) 
                            {
                                // Mull groups are recalculated before each standard and again only
                                // when applying it reports a change.
                                wg.CalcMullWindowGroups(false);

                                string sStandardXML = null;
                                sStandardXML = wg.DataAccess.GetWindowSetStandard(standard.ID);
                                ApplyStandard aStandard = new ApplyStandard();

                                if (aStandard.ApplyStandardToWindowSet(ws, sStandardXML, wg.DataAccess, false, false, standard)) 
                                {
                                    wg.CalcMullWindowGroups(false);
                                }
                                RunChangeScripts(wg, ws);
                                if (bGenerateBOMAfterEveryQuestion) 
                                {
                                    RunScripts(wg);
                                }
                            }
                            else 
                            {
                                wg.CalcMullWindowGroups(false);

                                ApplyStandard aStandard = new ApplyStandard();
                                if (aStandard.ApplyStandardToWindowSet(ws, wg.DataAccess, standard, AnsweredBy.Standard)) 
                                {
                                    wg.CalcMullWindowGroups(false);
                                }
                                RunChangeScripts(wg, ws);
                                if (bGenerateBOMAfterEveryQuestion) 
                                {
                                    RunScripts(wg);
                                }
                            }
                        }
                    }

                    // Apply Visual Standards
                    for (int iWSCount = 0; iWSCount < wg.WindowSets.Count; ++iWSCount)
                    {
                        AWindowset ws = wg.WindowSets[iWSCount];

                        for (int iWCount = 0; iWCount < ws.Windows.Count; ++iWCount)
                        {
                            AWindow w = ws.Windows[iWCount];
                            // Window standards are walked only when StandardsCouldBeNull is
                            // non-null.
                            if (w.StandardsCouldBeNull != null) 
                            {
                                for (int iStandardCount = 0; iStandardCount < w.Standards.Count; ++iStandardCount)
                                {
                                    Standard standard = w.Standards[iStandardCount];
                                    string sStandardXML = null;
                                    sStandardXML = wg.DataAccess.GetWindowStandard(standard.ID);
                                    ApplyStandard aStandard = new ApplyStandard();
                                    aStandard.ApplyStandardToWindow(ws, w, sStandardXML, wg.DataAccess, false, true, standard.GroupID, standard);
                                    wg.CalcMullWindowGroups(false);
                                    if (bGenerateBOMAfterEveryQuestion) 
                                    {
                                        RunScripts(wg);
                                    }
                                }
                            }
                        }
                    }
					windowconfigurator.Windowgroup = wg;
				}

				// Now create reports!

				// reset to remove all error messages
				windowconfigurator.ShowPKErrorDialog = false;
				// The value itself is not used here.
				object oBOM = windowconfigurator.BillOfMaterials;

				// reset to remove all error messages
				windowconfigurator.ShowPKErrorDialog = false;
				// Lead time is given the serialization taken right after loading, before grilles,
				// answers or standards were applied.
				windowconfigurator.GetLeadTime(sDefaultUnitConfig);
	
				// reset to remove all error messages
				windowconfigurator.ShowPKErrorDialog = false;
				// sDefaultUnitConfig is overwritten by ref with the configurator's current line
				// item master. The fresh LM below is loaded from that state.
				windowconfigurator.GetLineItemMaster(ref sDefaultUnitConfig);

				LM = new clsLineItemMaster ();
				LM.LoadSerialization (sDefaultUnitConfig);
				wg = windowconfigurator.Windowgroup;

                // BOM generation and validation run on every mull group before the unit XML and
                // report are taken, so errors from them land in the catch below.
                foreach (AMullWindowGroup wgMull in wg.mullWindowGroups)
                {
                    wgMull.CommonDLL.GenerateBOM();
                    wgMull.CommonDLL.ValidateOutput();
                }
				UnitXML = LM.UnitConfiguration ;
				ReportXML = CreateReportXML (LM, wg, "", WSID, NumberWide, DisplayName, sLimits);
			}
			catch(Exception ex) 
			{
				// ErrorMessage is set first so that the fallback report carries it. Any failure
				// while building that fallback is swallowed, so the original error is the one
				// recorded and the method still returns false.
				ErrorMessage = ex.ToString();

				//Try to create the xml anyway if the DLL threw an error
	
				try 
				{
					// wg is non-null only if a grille, question, standard or report step had
					// already fetched the window group. Otherwise UnitXML keeps whatever value it
					// held.
					if (wg != null) UnitXML = wg.GetSerialization(false, true, -1);
					if (windowconfigurator != null && LM != null) 
					{
						wg = windowconfigurator.Windowgroup;

						ReportXML = CreateReportXML (LM, wg, ErrorMessage, WSID, NumberWide, DisplayName, sLimits);
					}
				}
				catch 
				{

				}

				processOk = false;	
			}
			finally 
			{
				if (windowconfigurator != null) 
				{
					windowconfigurator.ShowPKErrorDialog = true;
					windowconfigurator.Dispose ();
					windowconfigurator = null;
				}	
			}
			return processOk;
		}

        /// <summary>
        /// Processes the quick code.
        /// </summary>
        /// <param name="ErrorMessage">The error message.</param>
        /// <param name="ReportXML">The report XML.</param>
        /// <param name="DisplayName">Display name of the.</param>
        /// <param name="UnitXML">The unit XML.</param>
        /// <param name="Limits">The limits.</param>
        /// <returns></returns>
        private bool ProcessQuickCode(ref string ErrorMessage, ref string ReportXML, string DisplayName, ref string UnitXML, ref string Limits) 
        {
            bool processOk = true;
            clsLineItemMaster LM = null;
            WindowAndDoorConfigurator windowconfigurator = null;
            AWindowGroup wg = null;

            try 
            {
                LM = new clsLineItemMaster(100);
                LM.IsUnitConfigurationLoaded = true;
                windowconfigurator = CreateConfigurator(); // Create NEW configurataor to load this with rather than use the old one!
                windowconfigurator.PKDataCache = m_oPKDataCache;
                string sDefaultUnitConfig = LM.GetSerialization();
                windowconfigurator.ShowPKErrorDialog = false;

                // A quick code unit starts from the XML handed in by the caller instead of a WSID.
                // The serialization taken above is replaced by the one below.
                LM.LoadSerialization(UnitXML);
                Limits = GetLimitations(LM);
                sDefaultUnitConfig = LM.GetSerialization();
                windowconfigurator.LoadLineItemMaster(LM);
                windowconfigurator.ShowPKErrorDialog = false;

                // Apply Grille Pattern
                if (bApplyGrillePattern) 
                {
                    wg = windowconfigurator.Windowgroup;
                    for (int iWSCount = 0; iWSCount < wg.WindowSets.Count; ++iWSCount)
                    {
                        AWindowset ws = wg.WindowSets[iWSCount];

                        for (int iWCount = 0; iWCount < ws.Windows.Count; ++iWCount)
                        {
                            AWindow w = ws.Windows[iWCount];
                            w.GrilleEngine.SetupSteps();
                            foreach (AGrilleApp ga in w.AllGrilleApps) 
                            {
                                if (ga.DisplayName.ToUpper() != "NONE" && ga.Visible) 
                                {
                                    w.GrilleEngine.ApplyGrilleAppToWindow(w, ga);
                                    break;
                                }
                            }
                        }

                        for (int iWCount = 0; iWCount < ws.Windows.Count; ++iWCount)
                        {
                            AWindow w = ws.Windows[iWCount];
                            if (w.Grilleapp != null && w.Grilleapp.DisplayName.ToUpper() != "NONE") 
                            {
                                foreach (AGrillePattern gp in w.AllGrillePatterns) 
                                {
                                    if (gp.DisplayName.ToUpper() != "NONE") 
                                    {
                                        w.GrilleEngine.ApplyGrillePatternToWindow(w, gp);
                                        w.GrilleEngine.ApplyGrilles();
                                        break;
                                    }
                                }
                            }
                        }
                    }

                    wg.DrawMe();
                    windowconfigurator.Windowgroup = wg;                    
                }

                // Apply Questions
                if (iRandomQuestionCount > 0) 
                {
                    wg = windowconfigurator.Windowgroup;
                    for (int iWSCount = 0; iWSCount < wg.WindowSets.Count; ++iWSCount)
                    {
                        AWindowset ws = wg.WindowSets[iWSCount];

                        for (int iWCount = 0; iWCount < ws.Windows.Count; ++iWCount)
                        {
                            AWindow w = ws.Windows[iWCount];
                            ProcessWindowQuestions(wg, ws, w);
                        }
                    }

                    windowconfigurator.Windowgroup = wg;
                }

                // Apply Standard
                if (bCheckStandards) 
                {
                    wg = windowconfigurator.Windowgroup;
                    for (int iWSCount = 0; iWSCount < wg.WindowSets.Count; ++iWSCount)
                    {
                        AWindowset ws = wg.WindowSets[iWSCount];

                        for (int iStandardCount = 0; iStandardCount < ws.Standards.Count; ++iStandardCount)
                        {
                            Standard standard = ws.Standards[iStandardCount];
                            if (standard.standardType == StandardTypes.WindowBased) 
                            {
                                wg.CalcMullWindowGroups(false);

                                string sStandardXML = null;
                                sStandardXML = wg.DataAccess.GetWindowSetStandard(standard.ID);
                                ApplyStandard aStandard = new ApplyStandard();

                                if (aStandard.ApplyStandardToWindowSet(ws, sStandardXML, wg.DataAccess, false, false, standard)) 
                                {
                                    wg.CalcMullWindowGroups(false);
                                }
                                RunChangeScripts(wg, ws);
                                if (bGenerateBOMAfterEveryQuestion) 
                                {
                                    RunScripts(wg);
                                }
                            }
                            else 
                            {
                                wg.CalcMullWindowGroups(false);

                                ApplyStandard aStandard = new ApplyStandard();
                                if (aStandard.ApplyStandardToWindowSet(ws, wg.DataAccess, standard, AnsweredBy.Standard)) 
                                {
                                    wg.CalcMullWindowGroups(false);
                                }
                                RunChangeScripts(wg, ws);
                                if (bGenerateBOMAfterEveryQuestion) 
                                {
                                    RunScripts(wg);
                                }
                            }
                        }
                    }

                    // Apply Visual Standards
                    for (int iWSCount = 0; iWSCount < wg.WindowSets.Count; ++iWSCount)
                    {
                        AWindowset ws = wg.WindowSets[iWSCount];

                        for (int iWCount = 0; iWCount < ws.Windows.Count; ++iWCount)
                        {
                            AWindow w = ws.Windows[iWCount];
                            if (w.StandardsCouldBeNull != null) 
                            {
                                for (int iStandardCount = 0; iStandardCount < w.Standards.Count; ++iStandardCount)
                                {
                                    Standard standard = w.Standards[iStandardCount];
                                    string sStandardXML = null;
                                    sStandardXML = wg.DataAccess.GetWindowStandard(standard.ID);
                                    ApplyStandard aStandard = new ApplyStandard();
                                    aStandard.ApplyStandardToWindow(ws, w, sStandardXML, wg.DataAccess, false, true, standard.GroupID, standard);
                                    wg.CalcMullWindowGroups(false);
                                    if (bGenerateBOMAfterEveryQuestion) 
                                    {
                                        RunScripts(wg);
                                    }
                                }
                            }
                        }
                    }
                    windowconfigurator.Windowgroup = wg;
                }

                // Now create reports!

                // reset to remove all error messages
                windowconfigurator.ShowPKErrorDialog = false;
                object oBOM = windowconfigurator.BillOfMaterials;

                // reset to remove all error messages
                windowconfigurator.ShowPKErrorDialog = false;
                windowconfigurator.GetLeadTime(sDefaultUnitConfig);

                // reset to remove all error messages
                windowconfigurator.ShowPKErrorDialog = false;
                windowconfigurator.GetLineItemMaster(ref sDefaultUnitConfig);

                LM = new clsLineItemMaster();
                LM.LoadSerialization(sDefaultUnitConfig);
                wg = windowconfigurator.Windowgroup;

                foreach (AMullWindowGroup wgMull in wg.mullWindowGroups)
                {
                    wgMull.CommonDLL.GenerateBOM();
                    wgMull.CommonDLL.ValidateOutput();
                }
                UnitXML = LM.UnitConfiguration;
                // Quick code units have no WSID, so the report's ID and NumberWide are written as
                // "0".
                ReportXML = CreateReportXML(LM, wg, "", 0, 0, DisplayName, Limits);
            }
            catch (Exception ex) 
            {
                ErrorMessage = ex.ToString();

                //Try to create the xml anyway if the DLL threw an error

                try 
                {
                    if (wg != null) UnitXML = wg.GetSerialization(false, true, -1);
                    if (windowconfigurator != null && LM != null) 
                    {
                        wg = windowconfigurator.Windowgroup;

                        ReportXML = CreateReportXML(LM, wg, ErrorMessage, 0, 0, DisplayName, Limits);
                    }
                }
                catch 
                {

                }

                processOk = false;	
            }
            finally 
            {
                if (windowconfigurator != null) 
                {
                    windowconfigurator.ShowPKErrorDialog = true;
                    windowconfigurator.Dispose();
                    windowconfigurator = null;
                }	
            }
            return processOk;
        }

		#endregion

		#region Private Functions

		/// <summary>
		/// Creates the configurator.
		/// </summary>
		/// <returns></returns>
		private WindowAndDoorConfigurator CreateConfigurator() 
		{
			WindowAndDoorConfigurator config = new WindowAndDoorConfigurator();
			config.DebugMode = true;
			config.DataAccessMode = bRemote ? ConfiguratorDataAccessModes.Remote : ConfiguratorDataAccessModes.Local;
			// Each configurator gets a new version GUID. A fresh configurator is built per unit,
			// and per edit, so no state carries over between units.
			config.CurrentVersion = Guid.NewGuid();
			config.CurrentVersionNumber = 1;
			config.PKVersionNumber = -1;
			config.LocalDataAccessType = eLocalDataAccessType;
			config.PrivatePath = "Configurators\\PP\\PP1";
			config.OperatingPath = m_sPKPath;
			config.PKPath = m_sPKPath;
			config.CompiledPKDLLType = Convert.ToInt32(m_eCompiledPKDLLType);

		    config.CurrentBrandID = m_iCurrentBrandID;

            // -------------------------------------------
			// load User Libarary info
			// -------------------------------------------
			if (m_sUserXML == null)
			{
				// Both user files are read from the startup folder once, then cached in fields for
				// later configurators. A missing file throws out of this method into the caller's
				// catch.
				string sFilePath = m_sAppPath + "\\UserSecurity.xml";

				StreamReader reader = File.OpenText(sFilePath);
				m_sUserXML = reader.ReadToEnd();
				reader.Close();
			}
			config.UserXML = m_sUserXML;

            // -------------------------------------------
			// load user info for login
			// -------------------------------------------
			if (m_sUserObject == null)
			{
				string sFilePath = m_sAppPath + "\\UserObject.xml";

				StreamReader reader = File.OpenText(sFilePath);
				m_sUserObject = reader.ReadToEnd();
				reader.Close();
			}
			config.UserObj = m_sUserObject;

            // Initialize runs last, after all paths, mode and user data are set.
            config.Initialize((string)null);

			return config;
		} // End Create Config

		/// <summary>
		/// Processes the window questions.
		/// </summary>
		/// <param name="wg">The wg.</param>
		/// <param name="ws">The ws.</param>
		/// <param name="w">The w.</param>
		private void ProcessWindowQuestions(AWindowGroup wg, AWindowset ws, AWindow w)
		{
			// A window with no question groups is left unchanged.
			if (w.QuestionGroups.Count == 0) 
			{
				return;
			}

			List<string> lProcessedQGBackendNames = new List<string>(w.QuestionGroups.Count);

			QuestionGroup qg = w.QuestionGroups[0];

			// The group list is searched again after each group instead of being iterated once.
			// Groups are marked done by BackendName, not by position, so a name is processed only
			// once even if the collection changes or repeats a name.
			while (qg != null) 
			{
				ProcessQuestionGroup(wg, ws, w, qg);
				lProcessedQGBackendNames.Add(qg.BackendName);
				qg = null;
				
				// find a group we have not yet processed!
				foreach (QuestionGroup qgTemp in w.QuestionGroups) 
				{
					if (!lProcessedQGBackendNames.Contains(qgTemp.BackendName)) 
					{
						qg = qgTemp;
						break;
					}
				}
			}
		} // End Process Window Questions


		/// <summary>
		/// Processes the question group.
		/// </summary>
		/// <param name="wg">The wg.</param>
		/// <param name="ws">The ws.</param>
		/// <param name="w">The w.</param>
		/// <param name="qg">The qg.</param>
		private void ProcessQuestionGroup(AWindowGroup wg, AWindowset ws, AWindow w, QuestionGroup qg) 
		{
			// Empty groups, and a random count of zero or less, leave the window unchanged.
			if (qg.Questions.Count == 0) return;
			if (iRandomQuestionCount <= 0) return;

			List<string> lProcessedQBackendNames = new List<string>(qg.Questions.Count);

			Question q = ChooseRandomQuestion(qg, lProcessedQBackendNames);

			while (q != null) 
			{
				bool bDoneChanges = false;
			    switch(q.QuestionType)
			    {
			        case QuestionTypes.SingleSelect:
			        case QuestionTypes.SingleSelectWithImage:
			            // Single select questions with no visible answer are skipped, since
			            // ApplyRandomVisibleAnswer needs at least one answer.
			            if(q.VisibleAnswerCount() > 0)
			            {
			                ApplyRandomVisibleAnswer(w, q);
			                bDoneChanges = true;
			            }
			            break;
			        case QuestionTypes.NumericWithDecimals:
			            // Next(-1100, 1100) gives a whole number from -1100 to 1099, and
			            // NextDouble gives a value in [0, 1). The answer therefore lies between
			            // -1100 and 1099 and can be negative or fractional. For example, -500 *
			            // 0.4 gives -200.0 and 37 * 0.25 gives 9.25.
			            float iAns = Convert.ToSingle((m_Random.Next(-1100, 1100)) * m_Random.NextDouble()); //Higher Multiplier increases chances.
			            w.TrackQuestionChange(q, iAns);
			            bDoneChanges = true;
			            break;
			        case QuestionTypes.Text:
			            w.TrackQuestionChange(q, "qwertyuiop[]\\QWERTYUIOP{}|asdfghjkl;'ASDFGHJKL:\"zxcvbnm,./ZXCVBNM<>?1234567890-=`~!@#$%^&*()_+");
			            bDoneChanges = true;
			            break;
			    } // End Switch

			    // Change scripts, and optionally the full script run, follow only an answer that
			    // was actually applied.
			    if (bDoneChanges) 
				{
					RunChangeScripts(wg, ws);
					if (bGenerateBOMAfterEveryQuestion) 
					{
						RunScripts(wg);
					}
				}

				lProcessedQBackendNames.Add(q.BackendName);
				q = null;
		        // The loop for a group stops once iRandomQuestionCount questions have been tried,
		        // or once ChooseRandomQuestion finds no visible, unlocked and untried question.
		        // For example, with a count of 3 and a group of 5 such questions, at most 3 are
		        // answered. A question counts as tried even when nothing was changed, such as a
		        // single select with no visible answers.
		        if (lProcessedQBackendNames.Count < iRandomQuestionCount) 
				{
					q = ChooseRandomQuestion(qg, lProcessedQBackendNames);
				}
			}
		} // End Process Question Group




	    private Question ChooseRandomQuestion(QuestionGroup qg, List<string> lAlreadyProcessed) 
		{
			List<Question> lToUse = new List<Question>();
			foreach (Question q in qg.Questions) 
			{
				if (q.Visible && !q.Locked && !lAlreadyProcessed.Contains(q.BackendName)) 
				{
					lToUse.Add(q);
				}
			}

			Question retval = null;
			int iChoice;
			// A single candidate is returned without a random draw. Next(0, Count) excludes Count,
			// so the index is always valid. An empty candidate list returns null, which ends the
			// caller's loop.
			if (lToUse.Count == 1) 
			{
				retval = lToUse[0];
			} 
			else if (lToUse.Count > 0) 
			{
				iChoice = m_Random.Next(0, lToUse.Count);
				retval = lToUse[iChoice];
			}
			return retval;
		} // End Choose Random Question


		private void RunChangeScripts(AWindowGroup windowgroup, AWindowset ws) 
		{
			// Recalc Windowset Locations
			ws.FillWindowsWrap();

			// recalc heights and redraw
			if (!windowgroup.DrawMeUpdatesStartYs) windowgroup.CalculateStartYs();
			windowgroup.DrawMe();
			// Grilles are reapplied after the redraw, so they follow the recalculated layout.
			windowgroup.GrilleEngine.ApplyGrilles();

            // Limitations are calculated after the redraw and grille application. The DrawMe below
            // must stay after this call.
            windowgroup.CalcAllLimitations(false, true);

            //hack for CP-5324
            windowgroup.DrawMe();

		} // End Run Change Scripts

		/// <summary>
		/// Runs the scripts.
		/// </summary>
		/// <param name="windowgroup">The windowgroup.</param>
		private void RunScripts(AWindowGroup windowgroup) 
		{
            foreach (AMullWindowGroup mwg in windowgroup.mullWindowGroups)
            {
                mwg.CommonDLL.GenerateBOM();
                mwg.CommonDLL.Pricing();
                mwg.CommonDLL.GenerateDescriptions();
                mwg.CommonDLL.GetLeadTime(0);
                mwg.CommonDLL.ValidateOutput();
            }
		} // END Run Script

		/// <summary>
		/// Gets the limitations.
		/// </summary>
		/// <param name="oLM">The o LM.</param>
		/// <returns></returns>
		private string GetLimitations(clsLineItemMaster oLM) 
		{
			StringBuilder sbLimits = new StringBuilder();

			// When neither warning flag is set, the result is empty, so limits never produce LIMIT
			// ERR. Any level other than SoftWarning is reported as HARD. Each message is followed
			// by a blank line.
			if (bHardWarnings || bSoftWarnings) 
			{
				foreach (clsLineItem li in oLM.LineItems) 
				{
					if ((li.Limitations != null) && (li.Limitations.Length > 0)) 
					{
						ArrayList al = Limitations.LoadSerialization (li.Limitations);
						foreach (Limitations lim in al) 
						{
							LimitationLevels ll = lim.LimitationLevel;
							if (ll == LimitationLevels.SoftWarning) 
							{
								if (bSoftWarnings) 
								{
									sbLimits.Append ("SOFT WARNING: " + lim.Message);
									sbLimits.Append (Environment.NewLine);
									sbLimits.Append (Environment.NewLine);

								}
							} 
							else 
							{
								if (bHardWarnings) 
								{
									sbLimits.Append ("HARD WARNING: " + lim.Message);
									sbLimits.Append (Environment.NewLine);
									sbLimits.Append (Environment.NewLine);

								}
							}
						}
					}
				}
			}

			return sbLimits.ToString();
		} // End Get Limitations

		/// <summary>
		/// Creates the report XML.
		/// </summary>
		/// <param name="LM">The LM.</param>
		/// <param name="wg">The wg.</param>
		/// <param name="ErrorMessage">The error message.</param>
		/// <param name="WSID">The WSI d.</param>
		/// <param name="NumberWide">The number wide.</param>
		/// <param name="DisplayName">Display name of the.</param>
		/// <param name="Limits">The limits.</param>
		/// <returns></returns>
		private string CreateReportXML (clsLineItemMaster LM, AWindowGroup wg, string ErrorMessage, int WSID,
			int NumberWide, string DisplayName, string Limits) 
		{
			StringBuilder xml = new StringBuilder ();
            XmlWriter writer = XmlWriter.Create(xml, XmlSettingHelper.GetSettings());
			// Header data
		
			writer.WriteStartElement ("WSID");
			// The output is a single WSID element holding ID, DisplayName, NumberWide and
			// ErrorMessage, in that order.
			writer.WriteStartElement ("ID");
			writer.WriteString (WSID.ToString ());
			writer.WriteEndElement ();
		
			writer.WriteStartElement ("DisplayName");
			writer.WriteString (DisplayName);
			writer.WriteEndElement ();
			
			writer.WriteStartElement ("NumberWide");
			writer.WriteString (NumberWide.ToString ());
			writer.WriteEndElement ();

			// add error message (if any)
			writer.WriteStartElement ("ErrorMessage");
			// The message element holds the error when it is not blank, otherwise the limit text,
			// otherwise "No Errors". For example, an empty error with limits "SOFT WARNING: x"
			// writes that limit text.
			if ((ErrorMessage == null) || (ErrorMessage.Trim().Length == 0)) 
			{
				if ((Limits != null) && (Limits.Length > 0)) 
				{
					writer.WriteString (Limits);
				} 
				else 
				{
					writer.WriteString ("No Errors");
				}
			} 
			else 
			{
				writer.WriteString (ErrorMessage);
			}
			writer.WriteEndElement ();

			writer.WriteEndElement ();
			writer.Flush();
			writer.Close ();

			return xml.ToString ();
		}

        /// <summary>
        /// Creates the report XML.
        /// </summary>
        /// <param name="LM">The LM.</param>
        /// <param name="wg">The wg.</param>
        /// <param name="ErrorMessage">The error message.</param>
        /// <param name="QuickCodeName">The WSI d.</param>
        /// <param name="DisplayName">Display name of the.</param>
        /// <param name="Limits">The limits.</param>
        /// <returns></returns>
        private string CreateReportXML(clsLineItemMaster LM, AWindowGroup wg, string ErrorMessage, string QuickCodeName,
            string DisplayName, string Limits) 
        {
            StringBuilder xml = new StringBuilder ();
            XmlWriter writer = XmlWriter.Create(xml, XmlSettingHelper.GetSettings());
            // Header data

            writer.WriteStartElement("WSID");
            writer.WriteStartElement("ID");
            writer.WriteString(QuickCodeName);
            writer.WriteEndElement();

            writer.WriteStartElement("DisplayName");
            writer.WriteString(DisplayName);
            writer.WriteEndElement();

            // add error message (if any)
            writer.WriteStartElement("ErrorMessage");
            if ((ErrorMessage == null) || (ErrorMessage.Trim().Length == 0)) 
            {
                if ((Limits != null) && (Limits.Length > 0)) 
                {
                    writer.WriteString(Limits);
                } 
                else 
                {
                    writer.WriteString("No Errors");
                }
            } 
            else 
            {
                writer.WriteString(ErrorMessage);
            }
            writer.WriteEndElement();

            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return xml.ToString();
        }

        /// <summary>
        /// Applies the random visible answer.
        /// </summary>
        /// <param name="w">The w.</param>
        /// <param name="q">The q.</param>
		private void ApplyRandomVisibleAnswer(AWindow w, Question q) 
		{
			AnswerList answers = q.GetVisibleAnswers();
			// The caller only calls this after VisibleAnswerCount() > 0, so answers[0] exists.
			// When there are two or more answers, one is drawn with Next(0, Count), whose upper
			// bound is exclusive. It draws from the run's shared m_Random.
			if (answers.Count > 1) 
			{
				int Ansid = m_Random.Next(0, answers.Count);
				w.TrackQuestionChange(q, answers[Ansid]);
			} 
			else 
			{
				w.TrackQuestionChange(q, answers[0]);
			}
		}// End Apply Random Visible Anser

		
        /// <summary>
        /// Gets the line item I ds.
        /// </summary>
        /// <param name="master">The master.</param>
        /// <returns></returns>
		private ArrayList GetLineItemIDS (clsLineItemMaster master) 
		{
			// IDs are listed in the same order as the master's line items.
			ArrayList list = new ArrayList ();
			foreach (clsLineItem li in master.LineItems) 
			{
				list.Add (li.LineItemID);
			}
			return list;
		} // End Get LineItem IDs

        /// <summary>
        /// Gets the attr value.
        /// </summary>
        /// <param name="node">The node.</param>
        /// <param name="Count">The count.</param>
        /// <returns></returns>
        private string GetAttrValue (XmlNode node, int Count) 
		{
			// Count is a zero-based attribute index. An index out of range makes Item return null,
			// and reading Value then throws.
			XmlNamedNodeMap map = node.Attributes;
			return map.Item(Count).Value;
		}
		#endregion

		#region Events

		/// <summary>
		/// Handles the Click event of the btnOK control.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		private void btnOK_Click(object sender, System.EventArgs e)
		{
			DialogResult = DialogResult.OK;
		}

		/// <summary>
		/// Handles the Click event of the butView control.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		private void butView_Click(object sender, System.EventArgs e)
		{
			if (listView1.SelectedItems.Count == 1) 
			{
				string errorLogData = ((TagObject)listView1.SelectedItems[0].Tag).ErrorMessage;
				if (errorLogData.Length > 0) 
				{
					formViewError viewError = new formViewError(errorLogData);
					viewError.ShowDialog(this);
				}
				else 
				{
					errorLogData = ((TagObject)listView1.SelectedItems[0].Tag).Limts;
					if (errorLogData.Length > 0) 
					{
						formViewError viewError = new formViewError(errorLogData);
						viewError.ShowDialog(this);
					}
				}
			}
		}

		/// <summary>
		/// Handles the Click event of the btnReport control.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		private void butReport_Click(object sender, System.EventArgs e)
		{
			// create a arraylist of all report xml to send back

			System.Collections.ArrayList reportlist = new System.Collections.ArrayList ();
			foreach (ListViewItem item in listView1.Items) 
			{
				ReportData data = new ReportData();
				TagObject tag = (TagObject) item.Tag;
				data.ErrorMessage = tag.ErrorMessage;
				data.ReportXML = tag.ReportXML;
				// Row text always holds WSID.ToString() from LoadTable, so it parses as an
				// integer, including "0" for quick codes.
				data.WSID = Int32.Parse (item.Text);
				reportlist.Add (data);
			}
			if (reportlist.Count > 0) 
			{
				formReport report = new formReport(reportlist);
				report.ShowDialog (this);
			}
		}

		/// <summary>
		/// Handles the Click event of the butEdit control.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		private void butEdit_Click(object sender, System.EventArgs e)
		{
			if (listView1.SelectedItems.Count == 1) 
			{
				if (((TagObject)listView1.SelectedItems[0].Tag).UnitData != null) 
				{
					// Unit data is kept zipped in the tag and unzipped only when needed.
					string sUnitConfig = Zip.UnZipData(((TagObject)listView1.SelectedItems[0].Tag).UnitData);
					EditUnit(sUnitConfig);					
				}
				else 
				{
                    ZALDETIABox.Show("No Data - this WSID could not be created", "Error");
				}
			}
			else 
			{
                ZALDETIABox.Show("A WSID must be selected", "Error");
			}
		}

		/// <summary>
		/// Handles the Click event of the butViewXML control.
		/// </summary>
		/// <param name="sender">The source of the event.</param>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		private void butViewXML_Click(object sender, EventArgs e)
		{
			if (listView1.SelectedItems.Count == 1) 
			{
				if (((TagObject)listView1.SelectedItems[0].Tag).UnitData != null) 
				{
					string sUnitConfig = Zip.UnZipData(((TagObject)listView1.SelectedItems[0].Tag).UnitData);
					if (sUnitConfig.Length > 0) 
					{
						formViewError viewError = new formViewError(sUnitConfig);
						viewError.ShowDialog(this);
					}
				}
				else 
				{
                    ZALDETIABox.Show("No Data - this WSID could not be created", "Error");
				}
			}
			else 
			{
                ZALDETIABox.Show("A WSID must be selected", "Error");
			}
		
		}

        /// <summary>
        /// Handles the SelectedIndexChanged event of the listView1 control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		private void listView1_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Show error message
			textError.Text = "";
			// Rows that are still waiting have no Tag yet.
			if ((listView1.SelectedItems.Count == 1) && (listView1.SelectedItems[0].Tag != null)) 
			{
				string errorLogData = ((TagObject)listView1.SelectedItems[0].Tag).ErrorMessage;
				if (errorLogData.Length > 0) 
				{
					textError.Text = errorLogData;
				}
				else 
				{
					errorLogData = ((TagObject)listView1.SelectedItems[0].Tag).Limts;
					if (errorLogData.Length > 0) 
					{
						textError.Text = errorLogData;
					}
				}
			}
		}

        /// <summary>
        /// Handles the Click event of the butSaveResults control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		private void butSaveResults_Click(object sender, EventArgs e)
		{
			SaveFileDialog SaveDialog = new SaveFileDialog();
			// RestoreDirectory puts the process's current directory back after the dialog closes.
			SaveDialog.InitialDirectory = ".";
			SaveDialog.Filter = "XML files (*.xml)|*.xml|All files (*.*)|*.*";
			SaveDialog.FilterIndex = 1;
			SaveDialog.OverwritePrompt = true;
			SaveDialog.RestoreDirectory = true;

			if (SaveDialog.ShowDialog () == DialogResult.OK) 
			{
				UnitTestResultList list = CreateUnitTestResults ();
				string xml = list.GetSerialization ();
				SaveFile (SaveDialog.FileName, xml);
				
				MessageBox.Show (this, "File Saved");
			}
		}

		/// <summary>
		/// Creates the unit test results.
		/// </summary>
		/// <returns></returns>
		private UnitTestResultList CreateUnitTestResults () 
		{
			UnitTestResultList list = new UnitTestResultList ();

			foreach (ListViewItem item in listView1.Items) 
			{
				UnitTestResult data = new UnitTestResult();
				data.WSID = Int32.Parse (item.SubItems [0].Text);
				// Only rows showing "OK" are saved as passed. LIMIT ERR and ERROR rows keep the
				// default value.
				if (item.SubItems[1].Text == "OK") 
				{
					data.Passed =true;
				}
				data.Name = item.SubItems[2].Text;
				// The time text was written with pp.Time.ToString() in this same process, so
				// parsing it back uses the same culture.
				data.Time = Double.Parse(item.SubItems[3].Text);
				list.Add (data);
			}

			return list;
		}

        /// <summary>
        /// Saves the file.
        /// </summary>
        /// <param name="FileName">Name of the file.</param>
        /// <param name="Data">The data.</param>
		private void SaveFile(string FileName, string Data) 
		{
			// false means an existing file is overwritten, not appended to.
			StreamWriter writer = new StreamWriter (FileName, false);
			writer.Write (Data);
			writer.Close ();
		}
		#endregion

		/// <summary>
		/// Large TagObject to Hold all Data that need to be pass around in a Row object class
		/// </summary>
		private class TagObject 
		{
			/// <summary>
			/// All strings start empty, not null, so the Length checks in the click handlers can
			/// read them directly. UnitData stays null when no unit XML was produced.
			/// </summary>
			public string ErrorMessage; 
			public string ReportXML;
			public string Limts;
			public byte[] UnitData;

			public TagObject () 
			{				
				ErrorMessage = "";
				ReportXML = "";
				UnitData= null;
				Limts = "";
			}
		}
	}
}
