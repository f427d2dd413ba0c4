/*
 * Lets the user filter special-order part sequences by part code (single value or range), quote,
 * work order, sequence, customer PO, PK version, quantity and line-number bounds, customer name,
 * rework and two dates, then returns the IDs of the rows they pick. Find runs EditFields, builds
 * the query text with BuildSQLStatement_V2, passes it to the data-access object's
 * SearchForSpecialOrderPart and fills the list through LoadResults, then saves the field values as
 * preferences that the Load handler restores next time. Double-clicking or the add button runs
 * OpenSelectedItems, which copies each selected row's Tag into SelectedItemIDs and closes the
 * dialog with OK. Clicking a column header sorts the list through ListViewItemComparer, using the
 * shared sort state and per-column types set up in the constructor.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.SchedulerNET;

namespace ZALDETIA.InventoryManager.CommonLibrary
{
    public class FormSearchSpecialPartOrder : Form
    {
        private HelpProvider hpHelpProvider;
        /// <summary>
        /// Index of the column last sorted; together with m_eSortOrder it decides whether a header
        /// click restarts at ascending or flips the direction.
        /// </summary>
        int m_iColumn;
        SortOrder m_eSortOrder;
        /// <summary>
        /// Type handed to the comparer for each list column, indexed by the clicked column number,
        /// so it needs an entry for every column in listView1.
        /// </summary>
        Type[] m_oTypes;
        /// <summary>
        /// Data-access object supplied by the caller; it runs the search query and loads and saves
        /// the preference list.
        /// </summary>
        BaseDataAccess oDataAccess;
        /// <summary>
        /// Taken from the data-access object; only its ApplicationPath is used, as the location for
        /// saving and loading preferences.
        /// </summary>
        SchedulerConfiguration m_oConfig;
        /// <summary>
        /// Part sequence IDs gathered by OpenSelectedItems from the Tag of each selected row.
        /// </summary>
        List<int> m_alSelectedIemIDs;
        private GroupBox groupBox1;
        private GroupBox groupBox2;
        private ListView listView1;
        private Label label11;
        private Label label10;
        private Label label9;
        private Label label6;
        private Label label7;
        private Label label8;
        private Label label3;
        private Label label2;
        private Label label1;
        private TextBox textCode;
        private TextBox TextQTYStart;
        private TextBox textQTYEnd;
        private ColumnHeader columnHeader1;
        private ColumnHeader columnHeader2;
        private ColumnHeader columnHeader3;
        private ColumnHeader columnHeader5;
        private ColumnHeader columnHeader6;
        private ColumnHeader columnHeader7;
        private ColumnHeader columnHeader8;
        private Panel panel1;
        private Panel panel2;
        private Button btnOpen;
        private Label label5;
        private Button btnCancel;
        private Button btnClear;
        private Button btnSearch;
        private Label label12;
        private System.ComponentModel.Container components;
        private ColumnHeader columnHeader10;
        private Label label13;
        private Label label14;
        private ColumnHeader columnHeader9;
        private Label label16;
        private Label label17;
        private TextBox textCode2;
        private GroupBox groupBox3;
        private TextBox txtCode1;
        private CheckBox chkUseRange;
        private TextBox textLineStart;
        private TextBox textWorkOrder;
        private TextBox textQuote;
        private ColumnHeader columnHeader11;
        private ColumnHeader columnHeader12;
        private ColumnHeader columnHeader13;
        private ColumnHeader columnHeader14;
        private TextBox textPartSeq;
        private TextBox textCustPO;
        private TextBox textPKVer;
        private TextBox textCustName;
        private DateTimePicker dtpCompletionDate;
        private TextBox textWallDepth;
        private DateTimePicker dtpRequestedDate;
        private Label label4;
        private TextBox textLineEnd;
        private ColumnHeader columnHeader4;
        private ColumnHeader columnHeader15;
        private ComboBox cboRework;
        private CheckBox chkRequestDate;
        private CheckBox chkCompletionDate;
        /// <summary>
        /// Returns the form's own list rather than a copy, so it holds whatever OpenSelectedItems
        /// added before the dialog closed.
        /// </summary>
        public List<int> SelectedItemIDs
        {
            get { return m_alSelectedIemIDs; }
        }

        /// <summary>
        /// Help file and topic used by the help provider set up in the constructor.
        /// </summary>
        private const string HELP_FILE_NAME = "CalnoVio.chm";
        private const string HELP_FILE_TOPIC = "CalnoVio/Intro_to_CalnoVio/Introduction_to_CalnoVio.htm";

        /// <summary>
        /// InitializeComponent has to run first because the later lines touch listView1 and
        /// btnOpen, which it creates.
        /// </summary>
        public FormSearchSpecialPartOrder(BaseDataAccess dataAccess)
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            //Initialize Help
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // dataAccess is dereferenced on the next line, so passing null throws here.
            oDataAccess = dataAccess;
            m_oConfig = dataAccess.SchedulerConfiguration;

            // Sorting starts as column 0 ascending, so the first click on column 0 turns it
            // descending: m_iColumn equals 0, the order is Ascending, and the toggle branch in
            // listView1_ColumnClick flips it.
            m_iColumn = 0;
            m_eSortOrder = SortOrder.Ascending;
            m_alSelectedIemIDs = new List<int>();

            // Fifteen entries, one per column added in InitializeComponent, all String, so every
            // column is compared as text.
            m_oTypes = new Type[15];
            m_oTypes[0] = typeof(String);
            m_oTypes[1] = typeof(String);
            m_oTypes[2] = typeof(String);
            m_oTypes[3] = typeof(String);
            m_oTypes[4] = typeof(String);
            m_oTypes[5] = typeof(String);
            m_oTypes[6] = typeof(String);
            m_oTypes[7] = typeof(String);
            m_oTypes[8] = typeof(String);
            m_oTypes[9] = typeof(String);
            m_oTypes[10] = typeof(String);
            m_oTypes[11] = typeof(String);
            m_oTypes[12] = typeof(String);
            m_oTypes[13] = typeof(String);
            m_oTypes[14] = typeof(String);

            // Hooked here rather than in the designer code; the handler relies on m_oTypes, which
            // is filled just above.
            this.listView1.ColumnClick += new ColumnClickEventHandler(listView1_ColumnClick);
            // Replaces the designer captions "Open" and "Search for Item" with the captions used
            // by this form.
            this.btnOpen.Text = "Add item(s)";
            this.Text = "Get item(s) to add purchase part list";
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Components are released only on an explicit Dispose, not when called from a
            // finalizer.
            if (disposing)
            {
                if (components != null) 
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSearchSpecialPartOrder));
            this.groupBox1 = new GroupBox();
            this.chkCompletionDate = new CheckBox();
            this.chkRequestDate = new CheckBox();
            this.cboRework = new ComboBox();
            this.textLineEnd = new TextBox();
            this.label4 = new Label();
            this.dtpRequestedDate = new DateTimePicker();
            this.textWallDepth = new TextBox();
            this.dtpCompletionDate = new DateTimePicker();
            this.textCustName = new TextBox();
            this.textPKVer = new TextBox();
            this.textCustPO = new TextBox();
            this.textPartSeq = new TextBox();
            this.txtCode1 = new TextBox();
            this.groupBox3 = new GroupBox();
            this.textCode2 = new TextBox();
            this.textCode = new TextBox();
            this.label17 = new Label();
            this.chkUseRange = new CheckBox();
            this.textLineStart = new TextBox();
            this.label14 = new Label();
            this.label13 = new Label();
            this.textWorkOrder = new TextBox();
            this.label12 = new Label();
            this.label5 = new Label();
            this.label1 = new Label();
            this.label2 = new Label();
            this.textQuote = new TextBox();
            this.btnClear = new Button();
            this.label11 = new Label();
            this.label10 = new Label();
            this.TextQTYStart = new TextBox();
            this.label9 = new Label();
            this.label6 = new Label();
            this.label7 = new Label();
            this.label8 = new Label();
            this.btnSearch = new Button();
            this.textQTYEnd = new TextBox();
            this.btnCancel = new Button();
            this.label3 = new Label();
            this.label16 = new Label();
            this.groupBox2 = new GroupBox();
            this.btnOpen = new Button();
            this.listView1 = new ListView();
            this.columnHeader1 = new ColumnHeader();
            this.columnHeader2 = new ColumnHeader();
            this.columnHeader9 = new ColumnHeader();
            this.columnHeader3 = new ColumnHeader();
            this.columnHeader15 = new ColumnHeader();
            this.columnHeader5 = new ColumnHeader();
            this.columnHeader4 = new ColumnHeader();
            this.columnHeader6 = new ColumnHeader();
            this.columnHeader7 = new ColumnHeader();
            this.columnHeader8 = new ColumnHeader();
            this.columnHeader10 = new ColumnHeader();
            this.columnHeader11 = new ColumnHeader();
            this.columnHeader12 = new ColumnHeader();
            this.columnHeader13 = new ColumnHeader();
            this.columnHeader14 = new ColumnHeader();
            this.panel1 = new Panel();
            this.panel2 = new Panel();
            this.groupBox1.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.chkCompletionDate);
            this.groupBox1.Controls.Add(this.chkRequestDate);
            this.groupBox1.Controls.Add(this.cboRework);
            this.groupBox1.Controls.Add(this.textLineEnd);
            this.groupBox1.Controls.Add(this.label4);
            this.groupBox1.Controls.Add(this.dtpRequestedDate);
            this.groupBox1.Controls.Add(this.textWallDepth);
            this.groupBox1.Controls.Add(this.dtpCompletionDate);
            this.groupBox1.Controls.Add(this.textCustName);
            this.groupBox1.Controls.Add(this.textPKVer);
            this.groupBox1.Controls.Add(this.textCustPO);
            this.groupBox1.Controls.Add(this.textPartSeq);
            this.groupBox1.Controls.Add(this.txtCode1);
            this.groupBox1.Controls.Add(this.groupBox3);
            this.groupBox1.Controls.Add(this.textLineStart);
            this.groupBox1.Controls.Add(this.label14);
            this.groupBox1.Controls.Add(this.label13);
            this.groupBox1.Controls.Add(this.textWorkOrder);
            this.groupBox1.Controls.Add(this.label12);
            this.groupBox1.Controls.Add(this.label5);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Controls.Add(this.textQuote);
            this.groupBox1.Controls.Add(this.btnClear);
            this.groupBox1.Controls.Add(this.label11);
            this.groupBox1.Controls.Add(this.label10);
            this.groupBox1.Controls.Add(this.TextQTYStart);
            this.groupBox1.Controls.Add(this.label9);
            this.groupBox1.Controls.Add(this.label6);
            this.groupBox1.Controls.Add(this.label7);
            this.groupBox1.Controls.Add(this.label8);
            this.groupBox1.Controls.Add(this.btnSearch);
            this.groupBox1.Controls.Add(this.textQTYEnd);
            this.groupBox1.Controls.Add(this.btnCancel);
            this.groupBox1.Controls.Add(this.label3);
            this.groupBox1.Controls.Add(this.label16);
            this.groupBox1.Location = new System.Drawing.Point(0, 0);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(792, 256);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Search";
            // 
            // chkCompletionDate
            // 
            this.chkCompletionDate.Location = new System.Drawing.Point(624, 120);
            this.chkCompletionDate.Name = "chkCompletionDate";
            this.chkCompletionDate.Size = new System.Drawing.Size(16, 24);
            this.chkCompletionDate.TabIndex = 51;
            this.chkCompletionDate.CheckedChanged+=new EventHandler(chkCompletionDate_CheckedChanged);
            // 
            // chkRequestDate
            // 
            this.chkRequestDate.Location = new System.Drawing.Point(320, 192);
            this.chkRequestDate.Name = "chkRequestDate";
            this.chkRequestDate.Size = new System.Drawing.Size(16, 24);
            this.chkRequestDate.TabIndex = 50;
            this.chkRequestDate.CheckedChanged+=new EventHandler(chkRequestDate_CheckedChanged);
            // 
            // cboRework
            // 
            this.cboRework.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cboRework.Items.AddRange(new object[] {
            "",
            "Yes",
            "No"});
            this.cboRework.Location = new System.Drawing.Point(440, 144);
            this.cboRework.Name = "cboRework";
            this.cboRework.Size = new System.Drawing.Size(121, 21);
            this.cboRework.TabIndex = 49;
            // 
            // textLineEnd
            // 
            this.textLineEnd.Location = new System.Drawing.Point(552, 72);
            this.textLineEnd.MaxLength = 8;
            this.textLineEnd.Name = "textLineEnd";
            this.textLineEnd.Size = new System.Drawing.Size(88, 20);
            this.textLineEnd.TabIndex = 48;
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(523, 72);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(24, 16);
            this.label4.TabIndex = 47;
            this.label4.Text = "and";
            this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // dtpRequestedDate
            // 
            this.dtpRequestedDate.Format = DateTimePickerFormat.Custom;
            this.dtpRequestedDate.Location = new System.Drawing.Point(136, 192);
            this.dtpRequestedDate.Name = "dtpRequestedDate";
            this.dtpRequestedDate.Size = new System.Drawing.Size(176, 20);
            this.dtpRequestedDate.TabIndex = 46;
            // 
            // textWallDepth
            // 
            this.textWallDepth.Location = new System.Drawing.Point(438, 168);
            this.textWallDepth.MaxLength = 100;
            this.textWallDepth.Name = "textWallDepth";
            this.textWallDepth.Size = new System.Drawing.Size(200, 20);
            this.textWallDepth.TabIndex = 45;
            this.textWallDepth.Visible = false;
            // 
            // dtpCompletionDate
            // 
            this.dtpCompletionDate.Format = DateTimePickerFormat.Short;
            this.dtpCompletionDate.Location = new System.Drawing.Point(438, 120);
            this.dtpCompletionDate.Name = "dtpCompletionDate";
            this.dtpCompletionDate.Size = new System.Drawing.Size(178, 20);
            this.dtpCompletionDate.TabIndex = 43;
            // 
            // textCustName
            // 
            this.textCustName.Location = new System.Drawing.Point(438, 96);
            this.textCustName.MaxLength = 100;
            this.textCustName.Name = "textCustName";
            this.textCustName.Size = new System.Drawing.Size(200, 20);
            this.textCustName.TabIndex = 42;
            // 
            // textPKVer
            // 
            this.textPKVer.Location = new System.Drawing.Point(438, 24);
            this.textPKVer.MaxLength = 100;
            this.textPKVer.Name = "textPKVer";
            this.textPKVer.Size = new System.Drawing.Size(200, 20);
            this.textPKVer.TabIndex = 41;
            // 
            // textCustPO
            // 
            this.textCustPO.Location = new System.Drawing.Point(136, 216);
            this.textCustPO.MaxLength = 100;
            this.textCustPO.Name = "textCustPO";
            this.textCustPO.Size = new System.Drawing.Size(200, 20);
            this.textCustPO.TabIndex = 40;
            // 
            // textPartSeq
            // 
            this.textPartSeq.Location = new System.Drawing.Point(136, 168);
            this.textPartSeq.MaxLength = 100;
            this.textPartSeq.Name = "textPartSeq";
            this.textPartSeq.Size = new System.Drawing.Size(200, 20);
            this.textPartSeq.TabIndex = 38;
            // 
            // txtCode1
            // 
            this.txtCode1.Location = new System.Drawing.Point(136, 24);
            this.txtCode1.MaxLength = 100;
            this.txtCode1.Name = "txtCode1";
            this.txtCode1.Size = new System.Drawing.Size(200, 20);
            this.txtCode1.TabIndex = 1;
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.textCode2);
            this.groupBox3.Controls.Add(this.textCode);
            this.groupBox3.Controls.Add(this.label17);
            this.groupBox3.Controls.Add(this.chkUseRange);
            this.groupBox3.Location = new System.Drawing.Point(136, 48);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(200, 60);
            this.groupBox3.TabIndex = 37;
            this.groupBox3.TabStop = false;
            // 
            // textCode2
            // 
            this.textCode2.Enabled = false;
            this.textCode2.Location = new System.Drawing.Point(112, 32);
            this.textCode2.MaxLength = 50;
            this.textCode2.Name = "textCode2";
            this.textCode2.Size = new System.Drawing.Size(76, 20);
            this.textCode2.TabIndex = 35;
            // 
            // textCode
            // 
            this.textCode.Enabled = false;
            this.textCode.Location = new System.Drawing.Point(8, 32);
            this.textCode.MaxLength = 50;
            this.textCode.Name = "textCode";
            this.textCode.Size = new System.Drawing.Size(76, 20);
            this.textCode.TabIndex = 2;
            // 
            // label17
            // 
            this.label17.Location = new System.Drawing.Point(84, 32);
            this.label17.Name = "label17";
            this.label17.Size = new System.Drawing.Size(24, 16);
            this.label17.TabIndex = 36;
            this.label17.Text = "and";
            this.label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // chkUseRange
            // 
            this.chkUseRange.Location = new System.Drawing.Point(8, 8);
            this.chkUseRange.Name = "chkUseRange";
            this.chkUseRange.Size = new System.Drawing.Size(104, 24);
            this.chkUseRange.TabIndex = 0;
            this.chkUseRange.Text = "Use range";
            this.chkUseRange.CheckedChanged += new System.EventHandler(this.chkUseRange_CheckedChanged);
            // 
            // textLineStart
            // 
            this.textLineStart.Location = new System.Drawing.Point(438, 72);
            this.textLineStart.MaxLength = 100;
            this.textLineStart.Name = "textLineStart";
            this.textLineStart.Size = new System.Drawing.Size(82, 20);
            this.textLineStart.TabIndex = 34;
            // 
            // label14
            // 
            this.label14.Location = new System.Drawing.Point(32, 216);
            this.label14.Name = "label14";
            this.label14.Size = new System.Drawing.Size(96, 16);
            this.label14.TabIndex = 30;
            this.label14.Text = "Customer PO #:";
            this.label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // label13
            // 
            this.label13.Location = new System.Drawing.Point(32, 144);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(96, 16);
            this.label13.TabIndex = 27;
            this.label13.Text = "Work Order #:";
            this.label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // textWorkOrder
            // 
            this.textWorkOrder.Location = new System.Drawing.Point(136, 144);
            this.textWorkOrder.MaxLength = 100;
            this.textWorkOrder.Name = "textWorkOrder";
            this.textWorkOrder.Size = new System.Drawing.Size(200, 20);
            this.textWorkOrder.TabIndex = 28;
            // 
            // label12
            // 
            this.label12.Location = new System.Drawing.Point(32, 192);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(96, 16);
            this.label12.TabIndex = 26;
            this.label12.Text = "Requested Date:";
            this.label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // label5
            // 
            this.label5.Location = new System.Drawing.Point(32, 168);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(96, 16);
            this.label5.TabIndex = 5;
            this.label5.Text = "Part Sequence #:";
            this.label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(32, 24);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(96, 16);
            this.label1.TabIndex = 1;
            this.label1.Text = "Part #:";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(32, 120);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(96, 16);
            this.label2.TabIndex = 3;
            this.label2.Text = "Quote #:";
            this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // textQuote
            // 
            this.textQuote.Location = new System.Drawing.Point(136, 120);
            this.textQuote.MaxLength = 100;
            this.textQuote.Name = "textQuote";
            this.textQuote.Size = new System.Drawing.Size(200, 20);
            this.textQuote.TabIndex = 4;
            // 
            // btnClear
            // 
            this.btnClear.Location = new System.Drawing.Point(672, 64);
            this.btnClear.Name = "btnClear";
            this.btnClear.Size = new System.Drawing.Size(96, 23);
            this.btnClear.TabIndex = 23;
            this.btnClear.Text = "Clear";
            this.btnClear.Click += new System.EventHandler(this.btnClear_Click);
            // 
            // label11
            // 
            this.label11.Location = new System.Drawing.Point(522, 48);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(24, 16);
            this.label11.TabIndex = 20;
            this.label11.Text = "and";
            this.label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // label10
            // 
            this.label10.Location = new System.Drawing.Point(334, 48);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(96, 16);
            this.label10.TabIndex = 22;
            this.label10.Text = "Qty Between:";
            this.label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // TextQTYStart
            // 
            this.TextQTYStart.Location = new System.Drawing.Point(438, 48);
            this.TextQTYStart.MaxLength = 8;
            this.TextQTYStart.Name = "TextQTYStart";
            this.TextQTYStart.Size = new System.Drawing.Size(82, 20);
            this.TextQTYStart.TabIndex = 11;
            // 
            // label9
            // 
            this.label9.Location = new System.Drawing.Point(334, 168);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(96, 16);
            this.label9.TabIndex = 17;
            this.label9.Text = "Wall Depth:";
            this.label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.label9.Visible = false;
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(334, 144);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(96, 16);
            this.label6.TabIndex = 15;
            this.label6.Text = "Rework:";
            this.label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // label7
            // 
            this.label7.Location = new System.Drawing.Point(334, 120);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(96, 16);
            this.label7.TabIndex = 13;
            this.label7.Text = "Completion Date:";
            this.label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // label8
            // 
            this.label8.Location = new System.Drawing.Point(334, 96);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(96, 16);
            this.label8.TabIndex = 11;
            this.label8.Text = "Customer Name:";
            this.label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // btnSearch
            // 
            this.btnSearch.Location = new System.Drawing.Point(672, 32);
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.Size = new System.Drawing.Size(96, 23);
            this.btnSearch.TabIndex = 24;
            this.btnSearch.Text = "Find";
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            // 
            // textQTYEnd
            // 
            this.textQTYEnd.Location = new System.Drawing.Point(550, 48);
            this.textQTYEnd.MaxLength = 8;
            this.textQTYEnd.Name = "textQTYEnd";
            this.textQTYEnd.Size = new System.Drawing.Size(88, 20);
            this.textQTYEnd.TabIndex = 12;
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(672, 96);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(96, 23);
            this.btnCancel.TabIndex = 25;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(334, 24);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(96, 16);
            this.label3.TabIndex = 7;
            this.label3.Text = "PK Version:";
            this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // label16
            // 
            this.label16.Location = new System.Drawing.Point(334, 72);
            this.label16.Name = "label16";
            this.label16.Size = new System.Drawing.Size(96, 16);
            this.label16.TabIndex = 33;
            this.label16.Text = "Line Number:";
            this.label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.btnOpen);
            this.groupBox2.Controls.Add(this.listView1);
            this.groupBox2.Location = new System.Drawing.Point(0, 0);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(792, 406);
            this.groupBox2.TabIndex = 0;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Results";
            // 
            // btnOpen
            // 
            this.btnOpen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOpen.Location = new System.Drawing.Point(656, 368);
            this.btnOpen.Name = "btnOpen";
            this.btnOpen.Size = new System.Drawing.Size(96, 23);
            this.btnOpen.TabIndex = 1;
            this.btnOpen.Text = "Open";
            this.btnOpen.Click += new System.EventHandler(this.btnOpen_Click);
            // 
            // listView1
            // 
            this.listView1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.listView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader9,
            this.columnHeader3,
            this.columnHeader15,
            this.columnHeader5,
            this.columnHeader4,
            this.columnHeader6,
            this.columnHeader7,
            this.columnHeader8,
            this.columnHeader10,
            this.columnHeader11,
            this.columnHeader12,
            this.columnHeader13,
            this.columnHeader14});
            this.listView1.FullRowSelect = true;
            this.listView1.Location = new System.Drawing.Point(8, 16);
            this.listView1.Name = "listView1";
            this.listView1.Size = new System.Drawing.Size(776, 344);
            this.listView1.TabIndex = 0;
            this.listView1.UseCompatibleStateImageBehavior = false;
            this.listView1.View = System.Windows.Forms.View.Details;
            this.listView1.DoubleClick += new System.EventHandler(this.listView1_DoubleClick);
            // 
            // columnHeader1
            // 
            this.columnHeader1.Text = "Part #";
            this.columnHeader1.Width = 80;
            // 
            // columnHeader2
            // 
            this.columnHeader2.Text = "Quote #";
            // 
            // columnHeader9
            // 
            this.columnHeader9.Text = "Work Order #";
            // 
            // columnHeader3
            // 
            this.columnHeader3.Text = "Part Sequence #";
            // 
            // columnHeader15
            // 
            this.columnHeader15.Text = "Purchase Status";
            // 
            // columnHeader5
            // 
            this.columnHeader5.Text = "Requested Date";
            // 
            // columnHeader4
            // 
            this.columnHeader4.Text = "PO #(s)";
            // 
            // columnHeader6
            // 
            this.columnHeader6.Text = "Customer PO #";
            // 
            // columnHeader7
            // 
            this.columnHeader7.Text = "PK Version";
            this.columnHeader7.Width = 80;
            // 
            // columnHeader8
            // 
            this.columnHeader8.Text = "Quantity";
            this.columnHeader8.Width = 80;
            // 
            // columnHeader10
            // 
            this.columnHeader10.Text = "LI Line Item";
            this.columnHeader10.Width = 230;
            // 
            // columnHeader11
            // 
            this.columnHeader11.Text = "Customer Name";
            // 
            // columnHeader12
            // 
            this.columnHeader12.Text = "Completion Date";
            // 
            // columnHeader13
            // 
            this.columnHeader13.Text = "Rework";
            // 
            // columnHeader14
            // 
            this.columnHeader14.Text = "Wall Depth";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.groupBox1);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(792, 256);
            this.panel1.TabIndex = 14;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.groupBox2);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel2.Location = new System.Drawing.Point(0, 256);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(792, 398);
            this.panel2.TabIndex = 15;
            // 
            // FormSearchSpecialPartOrder
            // 
            this.AcceptButton = this.btnSearch;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(792, 654);
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "FormSearchSpecialPartOrder";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Search for Item";
            this.Load += new System.EventHandler(this.FormSearchSpecialPartOrder_Load);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// Returns false if any check fails and shows one message per failure, so several boxes can
        /// report errors in a row. Each numeric box is checked by itself, and an empty box counts
        /// as valid. Int32.Parse throws on text such as "12a" or "1.5", which the catch turns into
        /// the error flag; text such as "-5" passes.
        /// </summary>
        private bool EditFields()
        {
            bool bGood = true;

            try
            {
                if (TextQTYStart.Text.Length > 0)
                {
                    // The parsed number is not kept; the test is only whether Parse throws.
                    int iQty = Int32.Parse(TextQTYStart.Text);
                }
            }
            catch
            {
                bGood = false;
                ZALDETIABox.Show("Start QTY must be numeric", "Error");
            }

            try
            {
                if (textQTYEnd.Text.Length > 0)
                {
                    int iQty = Int32.Parse(textQTYEnd.Text);
                }
            }
            catch
            {
                bGood = false;
                ZALDETIABox.Show("End QTY must be numeric", "Error");
            }

            try
            {
                if (textLineStart.Text.Length > 0)
                {
                    int iLineNumber = Int32.Parse(textLineStart.Text);
                }
            }
            catch
            {
                bGood = false;
                ZALDETIABox.Show("Start Line Number must be numeric", "Error");
            }

            try
            {
                if (textLineEnd.Text.Length > 0)
                {
                    int iLineNumber = Int32.Parse(textLineEnd.Text);
                }
            }
            catch
            {
                bGood = false;
                ZALDETIABox.Show("End Line Number must be numeric", "Error");
            }

            // In range mode both bounds must be non-empty after passing through the helper; a
            // single filled bound blocks the search.
            if (chkUseRange.Checked)
            {
                if (SQLHelper.MakeSQLStatementSafeQuotesAllowed(textCode.Text).Length == 0 ||
                        SQLHelper.MakeSQLStatementSafeQuotesAllowed(textCode2.Text).Length == 0)
                {
                    bGood = false;
                    ZALDETIABox.Show("Code range must be filled", "Error");
                }
            }

            return bGood;
        }//EditFields

        /// <summary>
        /// Rebuilds the list from the first table of the result, reading each column by the alias
        /// that BuildSQLStatement_V2 gives it. The sub-items are added in the same order as the
        /// column headers (part, quote, work order, sequence, purchase status, requested date, PO
        /// numbers, customer PO, PK version, quantity, line, customer, completion date, rework,
        /// wall depth), so any new column must go in at the matching position.
        /// </summary>
        private void LoadResults(DataSet ds)
        {
            // BeginUpdate holds off repainting until EndUpdate, so the list is drawn once after
            // all rows are added.
            this.listView1.BeginUpdate();
            this.listView1.Items.Clear();

            if (ds.Tables[0].Rows.Count > 0)
            {
                foreach (System.Data.DataRow row in ds.Tables[0].Rows)
                {
                    ListViewItem lvi = new ListViewItem();
                    lvi.Text = row["Part_Code_PartNumber"] != DBNull.Value ? row["Part_Code_PartNumber"].ToString() : "";
                    lvi.SubItems.Add(row["Quotes_QuoteNumber_QuoteNumber"] != DBNull.Value ? row["Quotes_QuoteNumber_QuoteNumber"].ToString() : "");
                    lvi.SubItems.Add(row["WorkOrders_WorkOrderNumber_WorkOrderNumber"] != DBNull.Value ? row["WorkOrders_WorkOrderNumber_WorkOrderNumber"].ToString() : "");
                    lvi.SubItems.Add(row["PartSequence_SequenceNumber_PartSequenceNumber"] != DBNull.Value ? row["PartSequence_SequenceNumber_PartSequenceNumber"].ToString() : "");
                    lvi.SubItems.Add(row["PartSequence_Status_PurchaseStatus"] != DBNull.Value ? row["PartSequence_Status_PurchaseStatus"].ToString() : "");
                    // Dates are shown as MM/dd/yyyy; a null date leaves the cell empty.
                    lvi.SubItems.Add(row["WorkOrders_DateRequested_RequestedDate"] != DBNull.Value ? Convert.ToDateTime(row["WorkOrders_DateRequested_RequestedDate"]).ToString("MM/dd/yyyy") : "");
                    lvi.SubItems.Add(row["PartSequence_PONumbers_PONumbers"] != DBNull.Value ? row["PartSequence_PONumbers_PONumbers"].ToString() : "");
                    lvi.SubItems.Add(row["Quotes_PONumber_PONumber"] != DBNull.Value ? row["Quotes_PONumber_PONumber"].ToString() : "");
                    lvi.SubItems.Add(row["LineItemMaster_PKVersion_PKVersion"] != DBNull.Value ? row["LineItemMaster_PKVersion_PKVersion"].ToString() : "");
                    lvi.SubItems.Add(row["WorkOrders_WOQuantity_WorkOrderQuantity"] != DBNull.Value ? row["WorkOrders_WOQuantity_WorkOrderQuantity"].ToString() : "");
                    lvi.SubItems.Add(row["LineItems_LineNumber_LILineNumber"] != DBNull.Value ? row["LineItems_LineNumber_LILineNumber"].ToString() : "");
                    lvi.SubItems.Add(row["WorkOrders_ClientID_CustomerName"] != DBNull.Value ? row["WorkOrders_ClientID_CustomerName"].ToString() : "");
                    lvi.SubItems.Add(row["WorkOrders_DateCompleted_CompletionDate"] != DBNull.Value ? Convert.ToDateTime(row["WorkOrders_DateCompleted_CompletionDate"]).ToString("MM/dd/yyyy") : "");
                    // Null or 0 shows "NO" and any value of 1 or more shows "YES"; for example 2
                    // gives "YES".
                    lvi.SubItems.Add(row["None_Rework_Rework"] != DBNull.Value ? Convert.ToInt32(row["None_Rework_Rework"]) >= 1 ? "YES" : "NO" : "NO");
                    // A null wall-depth value shows "NOT FOUND" instead of a blank cell.
                    lvi.SubItems.Add(row["InstrWALLDEPTH1"] != DBNull.Value ? row["InstrWALLDEPTH1"].ToString() : "NOT FOUND");
                    
                    // The unboxing cast needs PartSequenceID to come back as a boxed int; any
                    // other numeric type throws InvalidCastException.
                    lvi.Tag = (int)row["PartSequenceID"];

                    this.listView1.Items.Add(lvi);
                }
            }
            else
            {
                // Placeholder row with no Tag; OpenSelectedItems spots it by this exact text and
                // does not read its Tag.
                ListViewItem lvi = new ListViewItem();
                lvi.Text = "No items found.";
                this.listView1.Items.Add(lvi);
            }
            this.listView1.EndUpdate();

        }

        /// <summary>
        /// Returns true only if every character is a Unicode number per Char.IsNumber, which
        /// accepts more than the digits 0–9; an empty string gives true because the loop never
        /// runs.
        /// </summary>
        private static bool IsNumber(string text)
        {
            foreach (char p in text.ToCharArray())
            {
                if (!(Char.IsNumber(p)))
                    return false;
            }

            return true;
        }

        /// <summary>
        /// Builds a query whose inner SELECT, aliased SpecialOrder, joins part sequences to parts,
        /// assembly instances, work orders, assemblies, line items, line item masters and quotes,
        /// with fixed conditions on quote status, manufacturing status, sequence status and the
        /// special-order flag. The outer WHERE built from the form filters on the inner aliases, so
        /// filter column names must match those aliases. Example: quote "Q1*" and work order "W5"
        /// filled gives "... SpecialOrder where Quotes_QuoteNumber_QuoteNumber LIKE 'Q1%' and
        /// WorkOrders_WorkOrderNumber_WorkOrderNumber LIKE 'W5' ORDER BY ...".
        /// </summary>
        private string BuildSQLStatement_V2()
        {
            StringBuilder sb = new StringBuilder();
            // Tracks whether the outer " where " is already written, so that AddWhereOrAnd writes
            // " and " before every later filter.
            bool bAddedWhere = false;

            sb.Append("SELECT * FROM ( SELECT  PSeq.PartSequenceID, Ass.WindowID AS Assembly_WindowID, ");
            sb.Append("PSeq.PartID, PSeq.AssemblyInstanceID, PSeq.Status, ");
            sb.Append("AInstances.WorkOrderID , AInstances.AssemblyID AS AssmID, LI.LineItemID, ");
            sb.Append("LIM.LineItemMasterID, Q.QuoteID, IM.ID , P.Code AS Part_Code_PartNumber , ");
            sb.Append("Q.QuoteNumber AS Quotes_QuoteNumber_QuoteNumber , ");
            sb.Append("WO.WorkOrderNumber AS WorkOrders_WorkOrderNumber_WorkOrderNumber , ");
            sb.Append("PSeq.SequenceNumber AS PartSequence_SequenceNumber_PartSequenceNumber , ");
            sb.Append("PSeq.Status AS PartSequence_Status_PurchaseStatus , ");
            sb.Append("WO.DateRequested AS WorkOrders_DateRequested_RequestedDate , ");
            // The alias on the next line is appended right after the text returned by the helper,
            // so that text must form one complete column expression.
            sb.Append(ZALDETIA.View.ViewHelper.GetPONumbersBasedOnSpecialOrderPartsForPartSequenceSubquery("PSeq.PartSequenceID"));
            sb.Append("AS PartSequence_PONumbers_PONumbers , ");
            // An empty customer PO shows as 'NOT FOUND', and the customer PO filter below tests
            // this aliased value, not the raw column.
            sb.Append("CASE Q.PONumber WHEN '' THEN 'NOT FOUND' ELSE Q.PONumber END  AS Quotes_PONumber_PONumber, ");
            sb.Append("LIM.PKVersion AS LineItemMaster_PKVersion_PKVersion , ");
            sb.Append("WO.WOQuantity AS WorkOrders_WOQuantity_WorkOrderQuantity , ");
            sb.Append("LI.LineNumber AS LineItems_LineNumber_LILineNumber ,");
            // TOP 1 returns a single client name per row, so the subquery can stand as a column
            // value.
            sb.Append("(SELECT TOP 1 C.ClientName FROM dbo.Clients C ");
                sb.Append("WHERE C.ClientID = Q.ClientID) AS WorkOrders_ClientID_CustomerName , ");
            sb.Append("WO.DateCompleted AS WorkOrders_DateCompleted_CompletionDate , ");
            // A null rework value becomes 0, so choosing "No" in the rework filter also matches
            // those rows.
            sb.Append("COALESCE(AInstances.Rework,0) AS None_Rework_Rework , ");
            sb.Append("dbo.GetAssemblyWrapInstructionValue('WALL.DEPTH','',LI.LineItemID) AS InstrWALLDEPTH1 ");
            sb.Append("FROM dbo.PartSequences PSeq ");
            sb.Append("INNER JOIN dbo.Parts P ON P.PartID = PSeq.PartID ");
            sb.Append("INNER JOIN dbo.AssemblyInstances AInstances ON AInstances.AssemblyInstanceID = PSeq.AssemblyInstanceID ");
            sb.Append("INNER JOIN dbo.WorkOrders WO ON WO.WorkOrderID = AInstances.WorkOrderID ");
            sb.Append("INNER JOIN dbo.Assemblies Ass ON Ass.AssemblyID = AInstances.AssemblyID ");
            sb.Append("INNER JOIN dbo.LineItems LI ON LI.LineItemID = WO.LineItemID ");
            sb.Append("INNER JOIN dbo.LineItemMaster LIM ON LI.LineItemMasterID = LIM.LineItemMasterID ");
            sb.Append("INNER JOIN dbo.Quotes Q ON LIM.QuoteID = Q.QuoteID  ");
            // Left join, so parts with no matching item master row still appear.
            sb.Append("LEFT OUTER JOIN dbo.ItemMasters IM "); 
            sb.Append(" ON P.Code = IM.Code ");
            sb.Append("WHERE Q.Status=4  AND ( WO.ManufacturingStatus IN (0,1,2,4,5) ");
            sb.Append("AND PSeq.Status = 0  AND P.SpecialOrder = 1   )) SpecialOrder ");

            // The single part code is used only when range mode is off; in range mode the else-if
            // branch runs instead and needs both bounds.
            if (SQLHelper.MakeSQLStatementSafeQuotesAllowed(txtCode1.Text).Length > 0 && !chkUseRange.Checked)
            {
                bAddedWhere=AddWhereOrAnd(sb,bAddedWhere);
                sb.Append("Part_Code_PartNumber LIKE  '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(txtCode1.Text) + "' ");
            }
            else if (SQLHelper.MakeSQLStatementSafeQuotesAllowed(textCode2.Text).Length > 0 && SQLHelper.MakeSQLStatementSafeQuotesAllowed(textCode.Text).Length > 0 && chkUseRange.Checked)
            {
                bAddedWhere=AddWhereOrAnd(sb,bAddedWhere);
                // The bounds are put into ascending order for BETWEEN: with textCode "B100" and
                // textCode2 "A200", Compare returns below zero and the else branch writes BETWEEN
                // 'A200' and 'B100'.
                if (String.Compare(SQLHelper.MakeSQLStatementSafeQuotesAllowed(textCode2.Text),SQLHelper.MakeSQLStatementSafeQuotesAllowed(textCode.Text))>=0)
                {
                    sb.Append("Part_Code_PartNumber   BETWEEN '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(textCode.Text) + "' and '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(textCode2.Text) + "' ");
                }
                else
                {
                    sb.Append("Part_Code_PartNumber  BETWEEN '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(textCode2.Text) + "' and '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(textCode.Text) + "' ");
                }
            } 
            // Text filters use LIKE with the user's text, so an entry with no wildcard acts as an
            // exact match; a '*' typed by the user becomes '%' at the end of the method.
            if (SQLHelper.MakeSQLStatementSafeQuotesAllowed(textQuote.Text).Length > 0)
            {
                bAddedWhere=AddWhereOrAnd(sb,bAddedWhere);
                sb.Append("Quotes_QuoteNumber_QuoteNumber LIKE '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(textQuote.Text) + "' ");
            }
            if (SQLHelper.MakeSQLStatementSafeQuotesAllowed(textWorkOrder.Text).Length > 0)
            {
                bAddedWhere=AddWhereOrAnd(sb,bAddedWhere);
                sb.Append("WorkOrders_WorkOrderNumber_WorkOrderNumber LIKE '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(textWorkOrder.Text) + "' ");
            }
            if (SQLHelper.MakeSQLStatementSafeQuotesAllowed(textPartSeq.Text).Length > 0)
            {
                bAddedWhere=AddWhereOrAnd(sb,bAddedWhere);
                sb.Append("PartSequence_SequenceNumber_PartSequenceNumber LIKE '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(textPartSeq.Text) + "' ");
            }
            if (SQLHelper.MakeSQLStatementSafeQuotesAllowed(textCustPO.Text).Length > 0)
            {
                bAddedWhere=AddWhereOrAnd(sb,bAddedWhere);
                sb.Append("Quotes_PONumber_PONumber LIKE '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(textCustPO.Text) + "' ");
            }
            if (SQLHelper.MakeSQLStatementSafeQuotesAllowed(textPKVer.Text).Length > 0)
            {
                bAddedWhere=AddWhereOrAnd(sb,bAddedWhere);
                sb.Append("LineItemMaster_PKVersion_PKVersion LIKE '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(textPKVer.Text) + "' ");
            }

            // Quantity and line-number bounds are inclusive (>= and <=) and are written inside
            // quotes; EditFields has already checked that the raw text parses as an integer.
            if (SQLHelper.MakeSQLStatementSafeNoQuotes(TextQTYStart.Text).Length > 0)
            {
                bAddedWhere=AddWhereOrAnd(sb,bAddedWhere);
                sb.Append("WorkOrders_WOQuantity_WorkOrderQuantity >= '" + SQLHelper.MakeSQLStatementSafeNoQuotes(TextQTYStart.Text) + "' ");
            }
            if (SQLHelper.MakeSQLStatementSafeNoQuotes(textQTYEnd.Text).Length > 0)
            {
                bAddedWhere=AddWhereOrAnd(sb,bAddedWhere);
                sb.Append("WorkOrders_WOQuantity_WorkOrderQuantity <= '" + SQLHelper.MakeSQLStatementSafeNoQuotes(textQTYEnd.Text) + "' ");
            }

            if (SQLHelper.MakeSQLStatementSafeNoQuotes(textLineStart.Text).Length > 0)
            {
                bAddedWhere=AddWhereOrAnd(sb,bAddedWhere);
                sb.Append("LineItems_LineNumber_LILineNumber >= '" + SQLHelper.MakeSQLStatementSafeNoQuotes(textLineStart.Text) + "' ");
            }

            if (SQLHelper.MakeSQLStatementSafeNoQuotes(textLineEnd.Text).Length > 0)
            {
                bAddedWhere=AddWhereOrAnd(sb,bAddedWhere);
                sb.Append("LineItems_LineNumber_LILineNumber <= '" + SQLHelper.MakeSQLStatementSafeNoQuotes(textLineEnd.Text) + "' ");
            }

            if (SQLHelper.MakeSQLStatementSafeQuotesAllowed(textCustName.Text).Length > 0)
            {
                bAddedWhere=AddWhereOrAnd(sb,bAddedWhere);
                sb.Append("WorkOrders_ClientID_CustomerName LIKE '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(textCustName.Text) + "' ");
            }

            // The combo box is a drop-down list holding "", "Yes" and "No": blank adds no filter,
            // "Yes" maps to 1 and anything else to 0, tested against the COALESCEd rework value.
            if (SQLHelper.MakeSQLStatementSafeQuotesAllowed(cboRework.Text).Length > 0)
            {
                bAddedWhere=AddWhereOrAnd(sb,bAddedWhere);
                int ireworkVal = 0;
                
                if (cboRework.Text.ToLower().Trim() == "yes")
                {
                    ireworkVal = 1;
                }
                else
                {
                    ireworkVal = 0;
                }

                sb.Append("None_Rework_Rework LIKE '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(ireworkVal.ToString()) + "' ");
            }

            // textWallDepth is hidden in the designer, so this filter applies only if its text is
            // set some other way.
            if (SQLHelper.MakeSQLStatementSafeQuotesAllowed(textWallDepth.Text).Length > 0)
            {
                bAddedWhere = AddWhereOrAnd(sb, bAddedWhere);
                sb.Append("InstrWALLDEPTH1 LIKE '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(textWallDepth.Text) + "' ");
            }

            // Date filters apply only while their checkbox is ticked and compare the column for
            // equality with the picker's date as MM/dd/yyyy.
            if (chkCompletionDate.Checked)
            {
                bAddedWhere=AddWhereOrAnd(sb,bAddedWhere);
                sb.Append("WorkOrders_DateCompleted_CompletionDate = '" + dtpCompletionDate.Value.ToString("MM/dd/yyyy") + "' ");
            }

            if (chkRequestDate.Checked)
            {
                bAddedWhere=AddWhereOrAnd(sb,bAddedWhere);
                sb.Append("WorkOrders_DateRequested_RequestedDate = '" + dtpRequestedDate.Value.ToString("MM/dd/yyyy") + "' ");
            }
            sb.Append(" ORDER BY Part_Code_PartNumber ASC ");

            // Changes '*' to '%' from index 20 up to the second-to-last character, which leaves
            // out the leading "SELECT * " (its '*' is at index 7) and turns user wildcards such as
            // "AB*" into LIKE 'AB%'.
            sb.Replace("*", "%", 20, sb.Length - 21);
            return sb.ToString();
        }

        /// <summary>
        /// The first call appends " where " and returns true; later calls append " and " and return
        /// true again. Callers must store the result back into their flag, or every filter would
        /// start with " where ".
        /// </summary>
        private static bool AddWhereOrAnd(StringBuilder sb, bool bAddedWhere)
        {
            if (!(bAddedWhere))
            {
                sb.Append(" where ");
                bAddedWhere = true;
            }
            else
            {
                sb.Append(" and ");
            }
            return bAddedWhere;
        }

        /// <summary>
        /// A click on a new column sorts it ascending; a repeat click on the same column flips the
        /// direction. Assigning ListViewItemSorter makes the ListView sort at once, and a new
        /// comparer is created on each click.
        /// </summary>
        private void listView1_ColumnClick(object sender,System.Windows.Forms.ColumnClickEventArgs e)
        {
            Type type = m_oTypes[e.Column];

            if (e.Column != m_iColumn)
            {
                m_iColumn = e.Column;
                m_eSortOrder = SortOrder.Ascending;
            }
            else
            {
                if (m_eSortOrder == SortOrder.Ascending)
                    m_eSortOrder = SortOrder.Descending;
                else
                    m_eSortOrder = SortOrder.Ascending;
            }
            this.listView1.ListViewItemSorter = new ListViewItemComparer(e.Column, m_eSortOrder, type);
        }

        private void listView1_DoubleClick(object sender, System.EventArgs e)
        {
            this.OpenSelectedItems();
        }

        /// <summary>
        /// Setting DialogResult closes the form when it is shown modally; the designer also gives
        /// btnCancel a Cancel result and makes it the form's CancelButton.
        /// </summary>
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
        }

        /// <summary>
        /// Empties the results and every filter box, selects the blank rework entry and resets both
        /// dates to today. The Use range checkbox is left as it is.
        /// </summary>
        private void btnClear_Click(object sender, EventArgs e)
        {
            this.listView1.BeginUpdate();
            this.listView1.Items.Clear();
            this.listView1.EndUpdate();
            this.txtCode1.Text = "";
            this.textCode.Text = "";
            this.textCode2.Text = "";
            this.textCustName.Text = "";
            this.textCustPO.Text = "";
            this.textLineEnd.Text = "";
            this.textLineStart.Text = "";
            this.textPartSeq.Text = "";
            this.textPKVer.Text = "";
            this.textQTYEnd.Text = "";
            this.TextQTYStart.Text = "";
            this.textQuote.Text = "";
            this.cboRework.SelectedIndex = 0;
            this.textWallDepth.Text = "";
            this.textWorkOrder.Text = "";
            this.dtpCompletionDate.Value = DateTime.Today.Date;
            this.dtpRequestedDate.Value = DateTime.Today.Date;
            // Unticking fires the CheckedChanged handlers, which disable the pickers; the explicit
            // disables below cover boxes that were already unticked, where no event fires.
            chkRequestDate.Checked = false;
            chkCompletionDate.Checked = false;
            this.dtpCompletionDate.Enabled = false;
            this.dtpRequestedDate.Enabled = false;
        }

        /// <summary>
        /// The query runs only when EditFields passes. Preferences are saved and the first row is
        /// selected even when validation fails, in which case the rows from the previous search
        /// stay in the list.
        /// </summary>
        private void btnSearch_Click(object sender, System.EventArgs e)
        {
            if (EditFields())	//checks for right input
            {
                // Shows the wait cursor during the query and list refresh; an exception in either
                // skips the line that restores the default cursor.
                Cursor.Current = Cursors.WaitCursor;
                //Create the SQL Statement to be run
                string sSQL = string.Empty;

                sSQL = BuildSQLStatement_V2();
                //Run the search using the SQL statement
                DataSet ds = oDataAccess.SearchForSpecialOrderPart(sSQL);

                //show  the results
                LoadResults(ds);

                Cursor.Current = Cursors.Default;
            }

            SavePreferences();

            // Focusing the list and selecting the first row lets Enter or the add button act at
            // once; the "No items found." placeholder gets selected too.
            if (this.listView1.Items.Count > 0)
            {
                this.listView1.Select();
                this.listView1.Items[0].Selected = true;
            }
        }

        /// <summary>
        /// Needs at least one selected row. If the first row is the placeholder, it reports that
        /// there is nothing to open. Otherwise it appends each selected row's Tag to the ID list
        /// and sets DialogResult to OK, which closes a modal dialog. A later call appends to the
        /// same list without clearing it.
        /// </summary>
        private void OpenSelectedItems()
        {
            if (this.listView1.SelectedItems.Count > 0)
            {
                if (listView1.Items[0].Text.Equals("No items found."))
                {
                    ZALDETIABox.Show("There is no item to open.", "");
                }
                else
                {
                    foreach (ListViewItem lvi in listView1.SelectedItems)
                    {
                        m_alSelectedIemIDs.Add((int)lvi.Tag);
                    }

                    DialogResult = DialogResult.OK;
                }
            }
            else
                ZALDETIABox.Show("Please select item(s) to continue.", "");
        }

      

        private void btnOpen_Click(object sender, System.EventArgs e)
        {
            this.OpenSelectedItems();
        }

      

        /// <summary>
        /// Runs the same selection path as the add button and the double-click.
        /// </summary>
        private void menuItem1_Click(object sender, System.EventArgs e)
        {
            this.OpenSelectedItems();
        }

        /// <summary>
        /// Range mode enables the two range boxes and disables the single code box, or the reverse.
        /// The boxes just enabled are cleared and focused, so whatever they held earlier is
        /// dropped.
        /// </summary>
        private void chkUseRange_CheckedChanged(object sender, EventArgs e)
        {
            textCode.Enabled = chkUseRange.Checked;
            textCode2.Enabled = chkUseRange.Checked;
            txtCode1.Enabled = !chkUseRange.Checked;

            if (textCode.Enabled)
            {
                textCode.Text = "";
                textCode2.Text = "";
                textCode.Focus();
            }
            else
            {
                txtCode1.Text = "";
                txtCode1.Focus();
            }
        }

        /// <summary>
        /// Pickers start disabled and unticked. LoadPreference then ticks the boxes from saved
        /// values, and the CheckedChanged handlers enable the matching pickers.
        /// </summary>
        private void FormSearchSpecialPartOrder_Load(object sender, EventArgs e)
        {
            dtpRequestedDate.Enabled = chkRequestDate.Checked = 
                dtpCompletionDate.Enabled = chkCompletionDate.Checked = false;

            LoadPreference();
        }

        /// <summary>
        /// Keeps the completion-date picker enabled exactly while its checkbox is ticked.
        /// </summary>
        private void chkCompletionDate_CheckedChanged(object sender, EventArgs e)
        {
            if (chkCompletionDate.Checked)
            {
                dtpCompletionDate.Enabled = true;
            }
            else
            {
                dtpCompletionDate.Enabled = false;
            }
        }

        /// <summary>
        /// Keeps the requested-date picker enabled exactly while its checkbox is ticked.
        /// </summary>
        private void chkRequestDate_CheckedChanged(object sender, EventArgs e)
        {
            if (chkRequestDate.Checked)
            {
                dtpRequestedDate.Enabled = true;
            }
            else
            {
                dtpRequestedDate.Enabled = false;
            }
        }

        /// <summary>
        /// Saves each filter as a name/value pair under the SearchSpecialParts key in the
        /// application path. The names must match those read in LoadPreference. Checkbox states are
        /// stored as "true"/"false" and dates as long date strings in the current culture. Wall
        /// depth is not saved.
        /// </summary>
        private void SavePreferences()
        {
            ScanPreferencesList scanPL = new ScanPreferencesList();
            scanPL.ScanPreferencesEnum = ScanPreferencesEnum.SearchSpecialParts;

            ScanPreferences SP = new ScanPreferences();
            SP.Name = "PartCode";
            SP.Value = txtCode1.Text;

            scanPL.Add(SP);

            SP = new ScanPreferences();
            SP.Name = "UseRange";
            SP.Value = chkUseRange.Checked.ToString().ToLower();

            scanPL.Add(SP);

            SP = new ScanPreferences();
            SP.Name = "RangePartCode1";
            SP.Value = textCode.Text;

            scanPL.Add(SP);

            SP = new ScanPreferences();
            SP.Name = "RangePartCode2";
            SP.Value = textCode2.Text;

            scanPL.Add(SP);

            SP = new ScanPreferences();
            SP.Name = "QuoteNumber";
            SP.Value = textQuote.Text;

            scanPL.Add(SP);

            SP = new ScanPreferences();
            SP.Name = "WorkOrderNumber";
            SP.Value = textWorkOrder.Text;

            scanPL.Add(SP);

            SP = new ScanPreferences();
            SP.Name = "PartSequenceNumber";
            SP.Value = textPartSeq.Text;

            scanPL.Add(SP);

            SP = new ScanPreferences();
            SP.Name = "RequestedDate";
            SP.Value = dtpRequestedDate.Value.ToLongDateString();

            scanPL.Add(SP);

            SP = new ScanPreferences();
            SP.Name = "UseRequestedDate";
            SP.Value = chkRequestDate.Checked.ToString().ToLower();

            scanPL.Add(SP);

            SP = new ScanPreferences();
            SP.Name = "CustomerPO";
            SP.Value = textCustPO.Text;

            scanPL.Add(SP);

            SP = new ScanPreferences();
            SP.Name = "PKVersion";
            SP.Value = textPKVer.Text;

            scanPL.Add(SP);

            SP = new ScanPreferences();
            SP.Name = "QtyStart";
            SP.Value = TextQTYStart.Text;

            scanPL.Add(SP);

            SP = new ScanPreferences();
            SP.Name = "QtyEnd";
            SP.Value = textQTYEnd.Text;

            scanPL.Add(SP);

            SP = new ScanPreferences();
            SP.Name = "LineNumberStart";
            SP.Value = textLineStart.Text;

            scanPL.Add(SP);

            SP = new ScanPreferences();
            SP.Name = "LineNumberEnd";
            SP.Value = textLineEnd.Text;

            scanPL.Add(SP);

            SP = new ScanPreferences();
            SP.Name = "CustomerName";
            SP.Value = textCustName.Text;

            scanPL.Add(SP);

            SP = new ScanPreferences();
            SP.Name = "CompletionDate";
            SP.Value = dtpCompletionDate.Value.ToLongDateString();

            scanPL.Add(SP);

            SP = new ScanPreferences();
            SP.Name = "UseCompletionDate";
            SP.Value = chkCompletionDate.Checked.ToString().ToLower();

            scanPL.Add(SP);

            SP = new ScanPreferences();
            SP.Name = "Rework";
            SP.Value = cboRework.Text;

            scanPL.Add(SP);

            oDataAccess.SavePreferencesScanning(scanPL, m_oConfig.ApplicationPath);
        }
        /// <summary>
        /// Restores the saved filters by name, skipping names that are missing from the list. The
        /// order matters: UseRange is applied before the range codes because ticking it fires
        /// chkUseRange_CheckedChanged, which empties both range boxes. The single part code and
        /// UseRange are skipped when their saved value is empty; other values are applied even when
        /// empty.
        /// </summary>
        private void LoadPreference()
        {
            ScanPreferencesList scanPL = oDataAccess.LoadPreferencesScanning(ScanPreferencesEnum.SearchSpecialParts, m_oConfig.ApplicationPath);

            // Any exception, such as a saved date that Convert.ToDateTime cannot parse in the
            // current culture, ends the restore without a message; fields set before it keep their
            // restored values and the rest stay as they were.
            try
            {
                if (scanPL != null)
                {
                    if (scanPL.Count > 0)
                    {
                        ScanPreferences SP = null;

                        SP = scanPL["PartCode"];

                        if (SP != null)
                        {
                            if (SP.Value != string.Empty)
                            {
                                txtCode1.Text = SP.Value;
                            }
                        }

                        SP = scanPL["UseRange"];

                        if (SP != null)
                        {
                            if (SP.Value != string.Empty)
                            {
                                chkUseRange.Checked = Convert.ToBoolean(SP.Value);
                            }
                        }

                        SP = scanPL["RangePartCode1"];

                        if (SP != null)
                        {
                            textCode.Text = SP.Value;
                        }

                        SP = scanPL["RangePartCode2"];

                        if (SP != null)
                        {
                            textCode2.Text = SP.Value;
                        }

                        SP = scanPL["QuoteNumber"];

                        if (SP != null)
                        {
                            textQuote.Text = SP.Value;
                        }

                        SP = scanPL["WorkOrderNumber"];

                        if (SP != null)
                        {
                            textWorkOrder.Text = SP.Value;
                        }

                        SP = scanPL["PartSequenceNumber"];

                        if (SP != null)
                        {
                            textPartSeq.Text = SP.Value;
                        }

                        SP = scanPL["RequestedDate"];

                        if (SP != null)
                        {
                            dtpRequestedDate.Value = Convert.ToDateTime(SP.Value);
                        }

                        SP = scanPL["UseRequestedDate"];

                        if (SP != null)
                        {
                            chkRequestDate.Checked = Convert.ToBoolean(SP.Value);
                        }

                        SP = scanPL["CustomerPO"];

                        if (SP != null)
                        {
                            textCustPO.Text = SP.Value;
                        }

                        SP = scanPL["PKVersion"];

                        if (SP != null)
                        {
                            textPKVer.Text = SP.Value;
                        }

                        SP = scanPL["QtyStart"];

                        if (SP != null)
                        {
                            TextQTYStart.Text = SP.Value;
                        }

                        SP = scanPL["QtyEnd"];

                        if (SP != null)
                        {
                            textQTYEnd.Text = SP.Value;
                        }

                        SP = scanPL["LineNumberStart"];

                        if (SP != null)
                        {
                            textLineStart.Text = SP.Value;
                        }

                        SP = scanPL["LineNumberEnd"];

                        if (SP != null)
                        {
                            textLineEnd.Text = SP.Value;
                        }

                        SP = scanPL["CustomerName"];

                        if (SP != null)
                        {
                            textCustName.Text = SP.Value;
                        }

                        SP = scanPL["CompletionDate"];

                        if (SP != null)
                        {
                            dtpCompletionDate.Value = Convert.ToDateTime(SP.Value);
                        }

                        SP = scanPL["UseCompletionDate"];

                        if (SP != null)
                        {
                            chkCompletionDate.Checked = Convert.ToBoolean(SP.Value);
                        }

                        SP = scanPL["Rework"];

                        if (SP != null)
                        {
                            cboRework.Text = SP.Value;
                        }
                    }
                }
            }
            catch
            {
            }

            scanPL = null;
        }
    }
}
