/*
 * Lets a user choose a set of units (window set IDs, fully configured quick codes or configurable
 * parts), read either from a local database file or from SQL Server and optionally limited to one
 * brand, and then start a unit-test run on the checked rows. The Load handler reads the app
 * configuration, resolves the local database folder, fills the brand combo and then loads the
 * list. The list is loaded through a data access object that is rebuilt each time the source,
 * brand or test type changes. While bLoading is set, the source, visible-only and brand handlers
 * skip reloading. Run turns checked rows into WindowSetData objects, starts the work on a
 * thread-pool thread and shows the process dialog modally.
 */
using System;
using System.Windows.Forms;
using System.Collections;
using System.Data.OleDb;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.TerminalServer;

namespace WeltaRia
{
    /// <summary>
    /// One list view serves all three test types, so its columns and row layout are rebuilt
    /// whenever the type changes, and the handlers share the chosen type, data access object and
    /// brand state kept in these fields.
    /// </summary>
    public class formUnitTest : System.Windows.Forms.Form
    {
        /// <summary>
        /// Help file and topic for the form's help button, which the constructor wires up.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button butRun;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Panel panel3;
        /// <summary>
        /// Created only in LoadConfig during Load and null before then, so path, brand and
        /// data-access lookups that read it must run after Load has started.
        /// </summary>
        private ParadigmPlusAppConfig AppConfig;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.CheckBox checkGrilles;
        private System.Windows.Forms.TextBox textRandomQuestionCount;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.Panel panel5;
        private System.Windows.Forms.ListView listWSID;
        private System.Windows.Forms.Button butSelectAll;
        private System.Windows.Forms.Button butEditNumberWide;
        private System.Windows.Forms.CheckBox checkVisibleUnitsOnly;
        private System.Windows.Forms.Label lblUnitCount;
        private System.Windows.Forms.CheckBox checkSoftLimit;
        private System.Windows.Forms.CheckBox checkHardLimit;
        /// <summary>
        /// Replaced on every LoadData call, so it always matches the source and brand of the last
        /// load; Run uses it again to fetch quick-code XML for the rows that load produced.
        /// </summary>
        private IUnitTestDataAccess oDA;
        private System.Windows.Forms.CheckBox checkBOM;
        private System.Windows.Forms.CheckBox checkStandards;
        /// <summary>
        /// Supplied by the caller and passed unchanged to each UnitTestProcess; here only whether
        /// it is null is shown.
        /// </summary>
        private PKDataCache m_oPKDataCache = null;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.RadioButton radioRemote;
        private System.Windows.Forms.RadioButton radioLocal;
        private System.Windows.Forms.RadioButton radioButtonVSA;
        private System.Windows.Forms.RadioButton radioButtonVBNET;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.Label labelPKCacheStatus;
        private System.Windows.Forms.ComboBox cboBrands;
        private System.Windows.Forms.Label lblBrand;
        /// <summary>
        /// Set while the constructor and Load handler change controls, so the source, visible-only
        /// and brand handlers do not reload before configuration and brands exist.
        /// </summary>
        private bool bLoading = false;
        /// <summary>
        /// Cached base folder for local databases, filled by SetPKMDBPath either from Load or
        /// lazily through PKMDBPath.
        /// </summary>
        private string m_sPKMDBPath = null;
        private int m_iDefaultBrandID;
        private enum TestType
        {
            WSID,
            ConfiguredQuickCodes,
            ConfigurableParts
        }
        /// <summary>
        /// Chooses which loader LoadData calls and which columns SetVisibleColumns builds; only
        /// TestType_CheckedChanged changes it.
        /// </summary>
        private TestType m_eTestType = TestType.WSID;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.GroupBox gbTestType;
        private System.Windows.Forms.RadioButton rbConfiguredQuickCodes;
        private System.Windows.Forms.RadioButton rbWSID;
        private System.Windows.Forms.RadioButton rbConfigurableParts;
        private System.Windows.Forms.Button btSelectNone;
        /// <summary>
        /// Read only for VersionValidationIsHardWarning, which decides whether a failed version
        /// check reverts the brand or exits.
        /// </summary>
        private PKToolsConfig m_oToolsConfig;
        /// <summary>
        /// Combo index of the last brand that passed validation or was accepted after a soft
        /// warning; -1 until a remote selection has been validated.
        /// </summary>
        private int m_iPreviousBrand = -1;
        private System.ComponentModel.Container components = null;

		/// <summary>
		/// LocalOnly disables the remote radio, and LoadBrands later reads that Enabled state to
		/// decide whether brands come from SQL Server or the local main database. No data is loaded
		/// here; the Load handler does that once AppConfig exists.
		/// </summary>
		public formUnitTest( PKDataCache oPKDataCache, bool LocalOnly, int DefaultBrandID )
		{
			InitializeComponent();
            this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            // Setting radioLocal.Checked below raises its CheckedChanged handler, which would call
            // LoadData while AppConfig is still null; the flag makes the handler skip that.
            bLoading = true;
            m_iDefaultBrandID = DefaultBrandID;
            radioLocal.Checked = true;
            checkVisibleUnitsOnly.Checked = true;
            radioRemote.Enabled = ( !LocalOnly );
            m_oPKDataCache = oPKDataCache;
            UpdatePKCacheStatus();
            // Loaded now so the version-check policy is ready before any brand change.
            m_oToolsConfig = new PKToolsConfig( PKToolsConfig.PKTools.MDC );
            m_oToolsConfig.LoadConfiguration();
            bLoading = false;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
        protected override void Dispose(bool disposing)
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

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formUnitTest));
            this.panel1 = new System.Windows.Forms.Panel();
            this.butRun = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            this.gbTestType = new System.Windows.Forms.GroupBox();
            this.rbConfigurableParts = new System.Windows.Forms.RadioButton();
            this.rbConfiguredQuickCodes = new System.Windows.Forms.RadioButton();
            this.rbWSID = new System.Windows.Forms.RadioButton();
            this.cboBrands = new System.Windows.Forms.ComboBox();
            this.lblBrand = new System.Windows.Forms.Label();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.labelPKCacheStatus = new System.Windows.Forms.Label();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.radioButtonVSA = new System.Windows.Forms.RadioButton();
            this.radioButtonVBNET = new System.Windows.Forms.RadioButton();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.radioRemote = new System.Windows.Forms.RadioButton();
            this.radioLocal = new System.Windows.Forms.RadioButton();
            this.checkStandards = new System.Windows.Forms.CheckBox();
            this.checkBOM = new System.Windows.Forms.CheckBox();
            this.checkHardLimit = new System.Windows.Forms.CheckBox();
            this.checkSoftLimit = new System.Windows.Forms.CheckBox();
            this.checkVisibleUnitsOnly = new System.Windows.Forms.CheckBox();
            this.textRandomQuestionCount = new System.Windows.Forms.TextBox();
            this.checkGrilles = new System.Windows.Forms.CheckBox();
            this.label1 = new System.Windows.Forms.Label();
            this.panel3 = new System.Windows.Forms.Panel();
            this.panel5 = new System.Windows.Forms.Panel();
            this.listWSID = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.panel4 = new System.Windows.Forms.Panel();
            this.btSelectNone = new System.Windows.Forms.Button();
            this.lblUnitCount = new System.Windows.Forms.Label();
            this.butEditNumberWide = new System.Windows.Forms.Button();
            this.butSelectAll = new System.Windows.Forms.Button();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.gbTestType.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.panel3.SuspendLayout();
            this.panel5.SuspendLayout();
            this.panel4.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.butRun);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // butRun
            // 
            resources.ApplyResources(this.butRun, "butRun");
            this.butRun.Name = "butRun";
            this.butRun.Click += new System.EventHandler(this.butRun_Click);
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.gbTestType);
            this.panel2.Controls.Add(this.cboBrands);
            this.panel2.Controls.Add(this.lblBrand);
            this.panel2.Controls.Add(this.groupBox3);
            this.panel2.Controls.Add(this.groupBox2);
            this.panel2.Controls.Add(this.groupBox1);
            this.panel2.Controls.Add(this.checkStandards);
            this.panel2.Controls.Add(this.checkBOM);
            this.panel2.Controls.Add(this.checkHardLimit);
            this.panel2.Controls.Add(this.checkSoftLimit);
            this.panel2.Controls.Add(this.checkVisibleUnitsOnly);
            this.panel2.Controls.Add(this.textRandomQuestionCount);
            this.panel2.Controls.Add(this.checkGrilles);
            this.panel2.Controls.Add(this.label1);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // gbTestType
            // 
            this.gbTestType.Controls.Add(this.rbConfigurableParts);
            this.gbTestType.Controls.Add(this.rbConfiguredQuickCodes);
            this.gbTestType.Controls.Add(this.rbWSID);
            resources.ApplyResources(this.gbTestType, "gbTestType");
            this.gbTestType.Name = "gbTestType";
            this.gbTestType.TabStop = false;
            // 
            // rbConfigurableParts
            // 
            resources.ApplyResources(this.rbConfigurableParts, "rbConfigurableParts");
            this.rbConfigurableParts.Name = "rbConfigurableParts";
            this.rbConfigurableParts.TabStop = true;
            this.rbConfigurableParts.UseVisualStyleBackColor = true;
            this.rbConfigurableParts.CheckedChanged += new System.EventHandler(this.TestType_CheckedChanged);
            // 
            // rbConfiguredQuickCodes
            // 
            resources.ApplyResources(this.rbConfiguredQuickCodes, "rbConfiguredQuickCodes");
            this.rbConfiguredQuickCodes.Name = "rbConfiguredQuickCodes";
            this.rbConfiguredQuickCodes.UseVisualStyleBackColor = true;
            this.rbConfiguredQuickCodes.CheckedChanged += new System.EventHandler(this.TestType_CheckedChanged);
            // 
            // rbWSID
            // 
            resources.ApplyResources(this.rbWSID, "rbWSID");
            this.rbWSID.Checked = true;
            this.rbWSID.Name = "rbWSID";
            this.rbWSID.TabStop = true;
            this.rbWSID.UseVisualStyleBackColor = true;
            this.rbWSID.CheckedChanged += new System.EventHandler(this.TestType_CheckedChanged);
            // 
            // cboBrands
            // 
            this.cboBrands.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboBrands.FormattingEnabled = true;
            resources.ApplyResources(this.cboBrands, "cboBrands");
            this.cboBrands.Name = "cboBrands";
            this.cboBrands.SelectedIndexChanged += new System.EventHandler(this.cboBrands_SelectedIndexChanged);
            // 
            // lblBrand
            // 
            resources.ApplyResources(this.lblBrand, "lblBrand");
            this.lblBrand.Name = "lblBrand";
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.labelPKCacheStatus);
            resources.ApplyResources(this.groupBox3, "groupBox3");
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.TabStop = false;
            // 
            // labelPKCacheStatus
            // 
            resources.ApplyResources(this.labelPKCacheStatus, "labelPKCacheStatus");
            this.labelPKCacheStatus.Name = "labelPKCacheStatus";
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.radioButtonVSA);
            this.groupBox2.Controls.Add(this.radioButtonVBNET);
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // radioButtonVSA
            // 
            resources.ApplyResources(this.radioButtonVSA, "radioButtonVSA");
            this.radioButtonVSA.Name = "radioButtonVSA";
            // 
            // radioButtonVBNET
            // 
            this.radioButtonVBNET.Checked = true;
            resources.ApplyResources(this.radioButtonVBNET, "radioButtonVBNET");
            this.radioButtonVBNET.Name = "radioButtonVBNET";
            this.radioButtonVBNET.TabStop = true;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.radioRemote);
            this.groupBox1.Controls.Add(this.radioLocal);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // radioRemote
            // 
            resources.ApplyResources(this.radioRemote, "radioRemote");
            this.radioRemote.Name = "radioRemote";
            this.radioRemote.CheckedChanged += new System.EventHandler(this.radioRemote_CheckedChanged);
            // 
            // radioLocal
            // 
            resources.ApplyResources(this.radioLocal, "radioLocal");
            this.radioLocal.Name = "radioLocal";
            this.radioLocal.CheckedChanged += new System.EventHandler(this.radioLocal_CheckedChanged);
            // 
            // checkStandards
            // 
            resources.ApplyResources(this.checkStandards, "checkStandards");
            this.checkStandards.Name = "checkStandards";
            // 
            // checkBOM
            // 
            resources.ApplyResources(this.checkBOM, "checkBOM");
            this.checkBOM.Name = "checkBOM";
            // 
            // checkHardLimit
            // 
            resources.ApplyResources(this.checkHardLimit, "checkHardLimit");
            this.checkHardLimit.Name = "checkHardLimit";
            // 
            // checkSoftLimit
            // 
            resources.ApplyResources(this.checkSoftLimit, "checkSoftLimit");
            this.checkSoftLimit.Name = "checkSoftLimit";
            // 
            // checkVisibleUnitsOnly
            // 
            resources.ApplyResources(this.checkVisibleUnitsOnly, "checkVisibleUnitsOnly");
            this.checkVisibleUnitsOnly.Name = "checkVisibleUnitsOnly";
            this.checkVisibleUnitsOnly.CheckedChanged += new System.EventHandler(this.checkVisibleUnitsOnly_CheckedChanged);
            // 
            // textRandomQuestionCount
            // 
            resources.ApplyResources(this.textRandomQuestionCount, "textRandomQuestionCount");
            this.textRandomQuestionCount.Name = "textRandomQuestionCount";
            this.textRandomQuestionCount.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KeyPressedInt);
            // 
            // checkGrilles
            // 
            resources.ApplyResources(this.checkGrilles, "checkGrilles");
            this.checkGrilles.Name = "checkGrilles";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.panel5);
            this.panel3.Controls.Add(this.panel4);
            resources.ApplyResources(this.panel3, "panel3");
            this.panel3.Name = "panel3";
            // 
            // panel5
            // 
            this.panel5.Controls.Add(this.listWSID);
            resources.ApplyResources(this.panel5, "panel5");
            this.panel5.Name = "panel5";
            // 
            // listWSID
            // 
            this.listWSID.CheckBoxes = true;
            this.listWSID.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3});
            resources.ApplyResources(this.listWSID, "listWSID");
            this.listWSID.FullRowSelect = true;
            this.listWSID.Name = "listWSID";
            this.listWSID.UseCompatibleStateImageBehavior = false;
            this.listWSID.View = System.Windows.Forms.View.Details;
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
            // panel4
            // 
            this.panel4.Controls.Add(this.btSelectNone);
            this.panel4.Controls.Add(this.lblUnitCount);
            this.panel4.Controls.Add(this.butEditNumberWide);
            this.panel4.Controls.Add(this.butSelectAll);
            resources.ApplyResources(this.panel4, "panel4");
            this.panel4.Name = "panel4";
            // 
            // btSelectNone
            // 
            resources.ApplyResources(this.btSelectNone, "btSelectNone");
            this.btSelectNone.Name = "btSelectNone";
            this.btSelectNone.UseVisualStyleBackColor = true;
            this.btSelectNone.Click += new System.EventHandler(this.btSelectNone_Click);
            // 
            // lblUnitCount
            // 
            resources.ApplyResources(this.lblUnitCount, "lblUnitCount");
            this.lblUnitCount.Name = "lblUnitCount";
            // 
            // butEditNumberWide
            // 
            resources.ApplyResources(this.butEditNumberWide, "butEditNumberWide");
            this.butEditNumberWide.Name = "butEditNumberWide";
            this.butEditNumberWide.Click += new System.EventHandler(this.butEditNumberWide_Click);
            // 
            // butSelectAll
            // 
            resources.ApplyResources(this.butSelectAll, "butSelectAll");
            this.butSelectAll.Name = "butSelectAll";
            this.butSelectAll.Click += new System.EventHandler(this.butSelectAll_Click);
            // 
            // formUnitTest
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.panel3);
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "formUnitTest";
            this.Load += new System.EventHandler(this.formUnitTest_Load);
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.gbTestType.ResumeLayout(false);
            this.gbTestType.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            this.panel5.ResumeLayout(false);
            this.panel4.ResumeLayout(false);
            this.ResumeLayout(false);

        }
		#endregion

        /// <summary>
        /// Returns the cached folder, resolving it through SetPKMDBPath when nothing, or an empty
        /// string, has been cached yet.
        /// </summary>
        private string PKMDBPath
        {
            get
            {
                if ( string.IsNullOrEmpty( m_sPKMDBPath ) )
                    SetPKMDBPath();
                return m_sPKMDBPath;
            }
        }

        /// <summary>
        /// Only reports whether a cache was supplied; the constructor is the only caller shown.
        /// </summary>
        private void UpdatePKCacheStatus()
        {
            if ( m_oPKDataCache != null )
            {
                labelPKCacheStatus.Text = "Loaded";
            }
            else
            {
                labelPKCacheStatus.Text = "Not Loaded";
            }
        }

        /// <summary>
        /// Rejects a typed key when the text it would produce does not parse as an int. The
        /// candidate replaces the current selection with the key, e.g. text "12" with "2" selected
        /// and key '5' gives "15", which is accepted, while key 'x' gives "1x", which is rejected.
        /// Backspace (char 8) always passes. Pasted text is not filtered here, so Run parses the
        /// box again.
        /// </summary>
        private void KeyPressedInt(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            TextBox oText = (TextBox) sender;
            string sTest;
            //check for allowed keys:
            if( e.KeyChar == 8 )
                return;
            //check for valid int
            sTest = oText.Text.Remove( oText.SelectionStart, oText.SelectionLength ).Insert( oText.SelectionStart, e.KeyChar.ToString() );
            // int.Parse throws both on non-numeric text and on values beyond int range, so
            // "99999999999" is rejected just like letters are.
            try
            {
                int iValue = int.Parse( sTest );
            }
            catch
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// The order matters: LoadConfig creates AppConfig, which the next three calls read, and
        /// LoadBrands must fill the combo before GetSelectedBrand reads it. bLoading also stops
        /// LoadBrands' selection change from running version validation and a second load.
        /// </summary>
        private void formUnitTest_Load(object sender, System.EventArgs e)
        {
            bLoading = true;

            LoadConfig();
            SetPKMDBPath();
            LoadBrands();
            LoadData( GetSelectedBrand() );
            bLoading = false;
        }

        /// <summary>
        /// A null brand means the main database. The wait cursor is restored even if data access or
        /// loading throws.
        /// </summary>
        private void LoadData(Brand oCurrentBrand)
        {
            this.Cursor = Cursors.WaitCursor;
            try
            {
                InitDataAccess(oCurrentBrand);

                if( m_eTestType == TestType.WSID )
                    LoadWSIDs();
                else
                    LoadQuickCodes();

            }
            finally
            {
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Each row holds the WSID, the name and a number-wide count. Run and butEditNumberWide
        /// parse the first and third columns back with int.Parse.
        /// </summary>
        private void LoadWSIDs()
        {
            listWSID.BeginUpdate();
            listWSID.Items.Clear();

            ZALDETIA.CommonLibrary.NameValue.clsNameValueList oList = oDA.GetAllWSID( checkVisibleUnitsOnly.Checked );
            foreach( ZALDETIA.CommonLibrary.NameValue.clsNameValue oItem in oList )
            {
                ListViewItem lvItem = new ListViewItem();
                lvItem.Text = oItem.Value;
                lvItem.SubItems.Add( oItem.Name );
                // Every unit starts with a number wide of 1 until it is edited through
                // butEditNumberWide.
                lvItem.SubItems.Add( "1" );
                listWSID.Items.Add( lvItem );
            }

            listWSID.EndUpdate();

            lblUnitCount.Text = "Unit Count : " + listWSID.Items.Count.ToString();
        }

        private void LoadQuickCodes()
        {
            listWSID.BeginUpdate();
            listWSID.Items.Clear();
                        
            // Passing true asks for configurable parts rather than fully configured quick codes.
            QuickCodeList oList = oDA.GetAllConfiguredQuickCodes( m_eTestType == TestType.ConfigurableParts );
            foreach( QuickCode oQC in oList )
            {
                ListViewItem lvItem = new ListViewItem();
                lvItem.Text = oQC.Code;
                lvItem.SubItems.Add( oQC.Description );
                if( m_eTestType == TestType.ConfigurableParts )
                    lvItem.SubItems.Add( "Configurable Part" );
                else
                    lvItem.SubItems.Add( "Fully Configured Quick Code" );
                // The QuickCode is kept on the row so Run can look up its XML by ID.
                lvItem.Tag = oQC;
                listWSID.Items.Add( lvItem );
            }
            listWSID.EndUpdate();

            lblUnitCount.Text = "Unit Count : " + listWSID.Items.Count.ToString();
        }

        /// <summary>
        /// Builds the local or remote implementation according to which radio is checked. With no
        /// brand it uses the main database file or the main SQL connection string; otherwise it
        /// uses the per-brand location that LoadBrands set. If neither radio is checked, oDA keeps
        /// its previous value.
        /// </summary>
        private void InitDataAccess( Brand oCurrentBrand )
        {
            //initialize data access
            if( radioLocal.Checked )
            {
                //we run a local data set
                string sPath;
                if ( oCurrentBrand == null )
                    sPath = PKMDBPath + "\\paradigmplus.mdb";
                else
                    sPath = oCurrentBrand.LocalDatabaseLocation;
                             
                oDA = new UnitTestLocalDataAccess();
                oDA.Initialize( sPath );
            }
            else if( radioRemote.Checked )
            {
                //remote
                string sPath;
                if ( oCurrentBrand == null )
                    sPath = AppConfig.SqlSeverConnectionString;
                else
                    sPath = oCurrentBrand.SqlConnectionString;

                oDA = new UnitTestRemoteDataAccess();
                oDA.Initialize( sPath );
            }
        }

        /// <summary>
        /// In a terminal-services session with the shared-folder option on, the root comes from
        /// configuration; otherwise it is the executable's folder. Both append the same relative
        /// subpath.
        /// </summary>
        private void SetPKMDBPath()
        {
            if (AppConfig.UseSharedAppFolderForTerminalServices && TerminalServer.IsTerminalSession())
                m_sPKMDBPath = AppConfig.TerminalServerDatabaseDirectory + "\\Configurators\\PP\\PP1\\PK-1";
            else
                m_sPKMDBPath = System.Windows.Forms.Application.StartupPath + "\\Configurators\\PP\\PP1\\PK-1";
        }

        /// <summary>
        /// Remembers the selected brand ID (index 0 is the blank main-database entry), rebuilds the
        /// list, and reselects the brand with that ID if it is still present.
        /// </summary>
        private void LoadBrands()
        {
            int iSelectedBrandID = 0;
            if( cboBrands.SelectedIndex > 0 )
            {
                iSelectedBrandID = ((Brand) cboBrands.SelectedItem).BrandID;
            }

            string connectionStringMainDB;
            // The brand source follows whether the remote radio is enabled, that is the
            // constructor's LocalOnly flag, not which radio is checked.
            if( radioRemote.Enabled )
                connectionStringMainDB = AppConfig.SqlSeverConnectionString;
            else
                connectionStringMainDB = PKMDBPath + "\\paradigmplus.mdb";

            BrandList oBrands = BrandsHelper.GetBrands( connectionStringMainDB, radioRemote.Enabled, BrandStatus.Admin, false, null );

            cboBrands.Items.Clear();
            // The blank entry at index 0 stands for the main database; it is not a Brand, so
            // GetSelectedBrand returns null for it.
            cboBrands.Items.Add( string.Empty );
            foreach( Brand oCurrentBrand in oBrands )
            {
                // Each brand gets a SQL connection derived from the main one and a local file
                // under the database folder, e.g. backend name B gives <PKMDBPath>\B\ plus the
                // same file name used for the main database.
                oCurrentBrand.SetSqlConnectionFromParadigmConnection( AppConfig.SqlSeverConnectionString );
                oCurrentBrand.LocalDatabaseLocation = PKMDBPath + "\\" + oCurrentBrand.BackendName + "\\paradigmplus.mdb";
                cboBrands.Items.Add( oCurrentBrand );

                if( oCurrentBrand.BrandID == iSelectedBrandID )
                {
                    // Changing the selection raises cboBrands_SelectedIndexChanged, which
                    // validates and reloads unless bLoading is set.
                    cboBrands.SelectedItem = oCurrentBrand;
                }
            }
            // Clearing the items leaves the index at -1, so when no brand matches, the blank
            // main-database entry is selected.
            if( cboBrands.SelectedIndex < 0 )
                cboBrands.SelectedIndex = 0;
            
            // With only the blank entry there is nothing to choose, so the combo is disabled.
            cboBrands.Enabled = ( cboBrands.Items.Count > 1 );
        }

        /// <summary>
        /// Returns 0 for the blank entry or for no selection; the value is passed to
        /// UnitTestProcess.
        /// </summary>
        private int GetSelectedBrandID()
        {
            int iBrandID = 0;
            if( cboBrands.SelectedItem is Brand )
            {
                iBrandID = ((Brand) cboBrands.SelectedItem ).BrandID;
            }
            return iBrandID;
        }

        private Brand GetSelectedBrand()
        {
            if( cboBrands.SelectedItem is Brand )
            {
                return (Brand) cboBrands.SelectedItem;
            }
            return null;
        }

        /// <summary>
        /// Must run before SetPKMDBPath, LoadBrands and InitDataAccess, all of which read
        /// AppConfig.
        /// </summary>
        private void LoadConfig()
        {
            AppConfig = new ParadigmPlusAppConfig( string.Empty );
        }

        private void radioLocal_CheckedChanged(object sender, System.EventArgs e)
        {
            if( !bLoading )
            {
                LoadData( GetSelectedBrand() );
            }
        }

        /// <summary>
        /// Rebuilds the brand list before reloading, whereas the local handler only reloads data.
        /// </summary>
        private void radioRemote_CheckedChanged(object sender, System.EventArgs e)
        {
            if( !bLoading )
            {
                LoadBrands();
                LoadData( GetSelectedBrand() );
            }
        }

        /// <summary>
        /// Run uses only checked rows, so this selects every loaded unit for the test.
        /// </summary>
        private void butSelectAll_Click(object sender, System.EventArgs e)
        {
            foreach( ListViewItem lvItem in listWSID.Items )
            {
                lvItem.Checked = true;
            }
        }

        private void butRun_Click(object sender, System.EventArgs e)
        {
            Run();
        }

        /// <summary>
        /// Builds one WindowSetData per checked row. For quick-code types the unit XML is fetched
        /// through oDA by the quick code's ID; for WSIDs the three columns are parsed back, e.g. a
        /// row "1234", name, "2" gives WSID 1234 and NumberWide 2. If no row is checked, nothing
        /// runs.
        /// </summary>
        private void Run()
        {
            //build list of WSIDs or Quick Codes
            ArrayList al = new ArrayList();
            WindowSetData oData;
            foreach( ListViewItem lvItem in listWSID.Items )
            {
                if( lvItem.Checked )
                {
                    oData = new WindowSetData();
                    // The type is read from the radio buttons here, not from m_eTestType, so it
                    // must agree with how the list was loaded for the Tag cast to hold.
                    if (rbConfigurableParts.Checked || rbConfiguredQuickCodes.Checked)
                    {
                        QuickCode oQC = (QuickCode)lvItem.Tag;
                        oData.IsQuickCode = true;
                        oData.UnitXML = oDA.GetConfiguredQuickCodeXML(oQC.ID.ToString());
                        oData.QuickCodeID = oQC.Code;
                        oData.Name = oQC.Description;

                    }
                    else //it must be rbWSID == true
                    {
                        oData.WSID = int.Parse(lvItem.Text);
                        oData.Name = lvItem.SubItems[1].Text;
                        oData.NumberWide = int.Parse(lvItem.SubItems[2].Text);
                    }
                    al.Add(oData);
                }
            }
            if ( al.Count > 0 )
            {
                this.Run(al);
            }
        }
        /// <summary>
        /// The local source maps to CodeBase and the remote source to Access. An unparsable
        /// question count, such as an empty box, moves focus to the box and returns without
        /// starting.
        /// </summary>
        private void Run(ArrayList alWSID)
        {
            UnitTestProcess oProcess;
            LocalDataAccessTypes eDataAccessType;
            if( radioLocal.Checked )
                eDataAccessType = LocalDataAccessTypes.CodeBase;
            else
                eDataAccessType = LocalDataAccessTypes.Access;
            int iRandomQuestionCount;
            if (!Int32.TryParse(textRandomQuestionCount.Text, out iRandomQuestionCount))
            {
                textRandomQuestionCount.Focus();
                return;
            }
            CompiledPKDLLTypes eCompiledDLLType;
            if (radioButtonVBNET.Checked)
                eCompiledDLLType = CompiledPKDLLTypes.VBNET;
            else
                eCompiledDLLType = CompiledPKDLLTypes.VSA;

            oProcess = new UnitTestProcess(
                alWSID,
                iRandomQuestionCount,
                radioRemote.Checked,
                checkGrilles.Checked,
                checkSoftLimit.Checked,
                checkHardLimit.Checked,
                checkBOM.Checked,
                eDataAccessType,
                checkStandards.Checked,
                eCompiledDLLType,
                m_oPKDataCache,
                GetSelectedBrandID());

            // The work runs on a pool thread while ShowDialog blocks this form modally; the dialog
            // is disposed once it closes.
            System.Threading.ThreadPool.QueueUserWorkItem(new System.Threading.WaitCallback(RunThread), oProcess);

            oProcess.ShowDialog();

            oProcess.Dispose();
        }

        /// <summary>
        /// Initialize must come before RunConversion on the same process object. A
        /// ThreadAbortException is caught here; no other exception type is.
        /// </summary>
        private void RunThread(object o)
        {
            UnitTestProcess oUTP = o as UnitTestProcess;
            try
            {
                oUTP.Initialize();
                oUTP.RunConversion();
            }
            catch (System.Threading.ThreadAbortException)
            {
            }
            finally
            {
            }
        }

        /// <summary>
        /// Opens the editor with the first selected row's number wide and, on OK, writes the new
        /// value to every selected row. The button is disabled for quick-code types, whose third
        /// column holds a type label rather than a number.
        /// </summary>
        private void butEditNumberWide_Click(object sender, System.EventArgs e)
        {
            if( listWSID.SelectedItems.Count > 0 )
            {
                formEditNumberWide oFrm = new formEditNumberWide( int.Parse( listWSID.SelectedItems[0].SubItems[2].Text ) );
                if( oFrm.ShowDialog( this ) == DialogResult.OK )
                {
                    foreach ( ListViewItem lvItem in listWSID.SelectedItems )
                    {
                        lvItem.SubItems[2].Text = oFrm.NumberWide.ToString();
                    }
                }
            }
        }

        private void checkVisibleUnitsOnly_CheckedChanged(object sender, System.EventArgs e)
        {
            // Only the WSID list depends on this option, so it is reloaded only when WSIDs are showing.
            if( !bLoading && m_eTestType == TestType.WSID ) LoadWSIDs();
        }

        /// <summary>
        /// For remote sources, checks the database version of a newly chosen entry and skips the
        /// check when the index equals the last accepted one. If the check fails and some entry
        /// validates, an error is shown; a hard warning then reverts the selection and a soft one
        /// accepts it. If no entry validates, an error is shown and a hard warning exits the
        /// application. Data is reloaded after every non-loading change.
        /// </summary>
        private void cboBrands_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if( !bLoading )
            {
                // Check for correct database versions
                if (radioRemote.Checked)
                {
                    // Index 0 (blank) or -1 uses the main connection string.
                    string sPath = (cboBrands.SelectedIndex > 0) ? 
                        ((Brand) cboBrands.SelectedItem).SqlConnectionString : 
                        AppConfig.SqlSeverConnectionString;

                    if (m_iPreviousBrand != cboBrands.SelectedIndex) 
                    {
                        if (PKToolsVersionValidation.Validate(sPath, true))
                        {
                            m_iPreviousBrand = cboBrands.SelectedIndex;
                        }
                        else 
                        {
                            // With no earlier valid entry, every entry is tested and the last
                            // valid index wins, e.g. if entries 0 and 2 validate, 2 is kept.
                            if (m_iPreviousBrand == -1)
                            {
                            for( int i = 0; i < cboBrands.Items.Count; i++ ) 
                            {
                                int j = i;
                                if (j == 0)
                                {
                                    if (PKToolsVersionValidation.Validate(AppConfig.SqlSeverConnectionString, true))
                                    {
                                        m_iPreviousBrand = i;
                                    }
                                }
                                else if (PKToolsVersionValidation.Validate((Brand) cboBrands.Items[i], true))
                                {
                                    m_iPreviousBrand = i;
                                }
                            }
                            }

                            if (m_iPreviousBrand > -1)
                            {
                                if (cboBrands.SelectedIndex == 0)
                                {
                                    PKToolsVersionValidation.DisplayBrandErrorMessage("Main PK", this.Text);
                                }
                                else 
                                {
                                    PKToolsVersionValidation.DisplayBrandErrorMessage((Brand) cboBrands.SelectedItem, this.Text);
                                }

                                if (m_oToolsConfig.VersionValidationIsHardWarning)
                                {
                                    // Reverting the index re-enters this handler; there the index
                                    // equals m_iPreviousBrand, so validation is skipped and the
                                    // reverted brand is loaded, and this call then loads it too.
                                    cboBrands.SelectedIndex = m_iPreviousBrand;

                                }
                                else
                                {
                                    m_iPreviousBrand = cboBrands.SelectedIndex;
                                }
                            }
                            else
                            {
                                PKToolsVersionValidation.DisplayNoMatchingBrandsErrorMessage(this.Text);
                                if (m_oToolsConfig.VersionValidationIsHardWarning)
                                {
                                    System.Windows.Forms.Application.Exit();
                                }
                            }
                        }
                    }
                }

                // Proceed with brand selection
                LoadData( GetSelectedBrand() );
            }
        }

        /// <summary>
        /// All three type radios share this handler. Only the radio that became checked updates
        /// m_eTestType and the number-wide button. The handler also fires for the radio being
        /// unchecked; then the branch is skipped, but columns and data are still rebuilt for the
        /// current m_eTestType. It does not check bLoading.
        /// </summary>
        private void TestType_CheckedChanged(object sender, EventArgs e)
        {
            //this is a little bit different so we don't have to create event handlers for each radio button.
            if (sender == rbWSID)
            {
                if (rbWSID.Checked)
                {
                    m_eTestType = TestType.WSID;
                    // uncheck the others
                    rbConfiguredQuickCodes.Checked = false;
                    rbConfigurableParts.Checked = false;

                    butEditNumberWide.Enabled = true;
                }
            }
            else if (sender == rbConfiguredQuickCodes)
            {
                if (rbConfiguredQuickCodes.Checked)
                {
                    m_eTestType = TestType.ConfiguredQuickCodes;
                    // uncheck the others
                    rbConfigurableParts.Checked = false;
                    rbWSID.Checked = false;

                    butEditNumberWide.Enabled = false;
                }
            }
            else
            {
                // must be rbConfigurableParts.  Just check it anyways to be safe
                if (rbConfigurableParts.Checked)
                {
                    m_eTestType = TestType.ConfigurableParts;
                    // uncheck the others
                    rbConfiguredQuickCodes.Checked = false;
                    rbWSID.Checked = false;

                    butEditNumberWide.Enabled = false;
                }
            }

            SetVisibleColumns();
            LoadData(GetSelectedBrand());
        }

        /// <summary>
        /// Column order must match the subitems that LoadWSIDs and LoadQuickCodes add, because Run
        /// and butEditNumberWide read those subitems by index.
        /// </summary>
        private void SetVisibleColumns()
        {
            listWSID.Columns.Clear();
            if (m_eTestType == TestType.WSID)
            {
                listWSID.Columns.Add("WSID", 90);
                listWSID.Columns.Add("Name", 400);
                listWSID.Columns.Add("Number Wide", 180);
            }
            else
            {
                listWSID.Columns.Add("Code", 90);
                listWSID.Columns.Add("Description", 400);
                listWSID.Columns.Add("Type", 180);
            }
        }

        /// <summary>
        /// Unchecks every row, so Run builds an empty list and starts nothing until rows are
        /// checked again.
        /// </summary>
        private void btSelectNone_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem lvItem in listWSID.Items)
            {
                lvItem.Checked = false;
            }
        }
    }
}
