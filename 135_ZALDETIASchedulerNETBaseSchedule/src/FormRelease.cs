/*
 * A modal "Release To WIP" dialog. Initialize fills a shift combo box and four checkbox list views
 * (paperwork, cut lists, machines and labels); each non-empty list gets a "Select All" row at
 * index 0. Checking a row in one list can check or toggle linked rows in the same and the other
 * lists, following the groups in the LinkToReportListGroupList. Two flags keep these cascades from
 * re-entering the handlers. OK validates the input, then copies the date, shift, notes and checked
 * row tags into fields that the caller reads through the public properties.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
	/// <summary>
	/// Summary description for FormRelease.
	/// </summary>
	public class FormRelease : Form
	{
		/// <summary>
		/// The constructor passes these to the HelpProvider, so the help key opens this topic in
		/// the compiled help file.
		/// </summary>
		private const string HELP_FILE_NAME = "CalnoVio.chm";
		private const string HELP_FILE_TOPIC = "CalnoVio/Schedules_Module/Release_to_WIP_Form_Child_Schedule.htm";

		/// <summary>
		/// Every list view uses this as the text of row 0, but the handlers find the select-all row
		/// by its position (index 0), not by this text.
		/// </summary>
		private const string SELECT_ALL = "Select All";
		private System.Windows.Forms.HelpProvider hpHelpProvider;
		/// <summary>
		/// True while a select-all row is marking its list, so CheckAllListView skips same-type
		/// propagation during a bulk mark; it still runs the cross-list toggles.
		/// </summary>
		private bool m_SkipAction = false;
        /// <summary>
        /// Only one of m_alShifts and m_alIntShifts is filled, chosen by
        /// m_oSchedConfig.UseFENMEROSchema in Initialize; the other stays null.
        /// </summary>
        private NameGUIDList m_alShifts;
        private NameIntList m_alIntShifts;
        /// <summary>
        /// Set in Initialize. The Shift property and btnOK_Click read its schema flag, so both
        /// throw if Initialize was never called.
        /// </summary>
        private ZALDETIA.SchedulerNET.SchedulerConfiguration m_oSchedConfig;

		/// <summary>
		/// These stay at their defaults until OK passes validation; Cancel leaves them as they
		/// were.
		/// </summary>
		private string m_sNotes = string.Empty;
		/// <summary>
		/// The source lists as passed to Initialize. The row Tags hold their elements, so quantity
		/// edits change the caller's objects.
		/// </summary>
		private ArrayList m_alPaperworks;
		private ArrayList m_alLabels;
		private ArrayList m_alMachines;
		private ArrayList m_alCutLists;
		private View.ViewTypes m_eViewType;

		/// <summary>
		/// Taken from the date picker only when OK succeeds.
		/// </summary>
		private DateTime m_dtStartDate;
        private NameGUID m_oShift;
        private NameInt m_oIntShift;

		/// <summary>
		/// These stay null until OK succeeds. After that each holds the Tags of the checked rows,
		/// never the select-all row.
		/// </summary>
		private ArrayList m_alSelectedPaperworks;
		private ArrayList m_alSelectedLabels;
		private ArrayList m_alSelectedMachines;
		private ArrayList m_alSelectedCutLists;

		/// <summary>
		/// These hold the row-0 items when they are created; the handlers use e.Index == 0 rather
		/// than these references.
		/// </summary>
		private ListViewItem m_oSelectedAllPaperworks;
		private ListViewItem m_oSelectedAllLabels;
		private ListViewItem m_oSelectedAllMachines;
		private ListViewItem m_oSelectedAllCutLists;

		/// <summary>
		/// True while CheckAuto is running. Row changes made by the cascade raise ItemCheck again,
		/// and this flag makes those handlers return at once instead of recursing.
		/// </summary>
		private bool mSkipCheck = false;

		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.DateTimePicker dateTimePicker1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.GroupBox gbxPaperwork;
		private System.Windows.Forms.GroupBox gbxMachine;
		private System.Windows.Forms.GroupBox gbxLabel;
		private System.Windows.Forms.CheckBox ckxReleaseAll;
		private System.Windows.Forms.ColumnHeader columnHeader1;
		private System.Windows.Forms.ColumnHeader columnHeader2;
		private System.Windows.Forms.ColumnHeader columnHeader3;
		private System.Windows.Forms.ColumnHeader columnHeader4;
		private System.Windows.Forms.ColumnHeader columnHeader5;
		private System.Windows.Forms.ColumnHeader columnHeader6;
		private System.Windows.Forms.ListView lvMachines;
		private System.Windows.Forms.ListView lvLabels;
		private System.Windows.Forms.ListView lvPaperworks;
		private System.Windows.Forms.ComboBox cbxShift;
		private System.Windows.Forms.ColumnHeader columnHeader8;
		private System.Windows.Forms.ColumnHeader columnHeader7;
		private System.Windows.Forms.ContextMenu contextMenu1;
		private System.Windows.Forms.MenuItem miEditQuantity;
		private System.Windows.Forms.ContextMenu contextMenu2;
		private System.Windows.Forms.MenuItem miQuantityToPrintLabel;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label lblBatch;
		private System.Windows.Forms.GroupBox gbxCutList;
		private System.Windows.Forms.ColumnHeader columnHeader9;
		private System.Windows.Forms.ColumnHeader columnHeader10;
		private System.Windows.Forms.ColumnHeader columnHeader11;
		private System.Windows.Forms.ListView lvCutList;
		private System.Windows.Forms.ContextMenu contextMenu3;
		private System.Windows.Forms.MenuItem miEditCutListQuantity;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.TextBox txtNotes;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Builds the controls, then wires context help for the whole form to the topic in
		/// HELP_FILE_TOPIC.
		/// </summary>
		public FormRelease()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			hpHelpProvider = new HelpProvider();

			// Windows shows the title-bar help button only when MinimizeBox and MaximizeBox are
			// false, and InitializeComponent sets both to false.
			HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Only managed components are released here; disposing is false when this runs from a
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

		#region Web Form Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.label1 = new System.Windows.Forms.Label();
			this.dateTimePicker1 = new System.Windows.Forms.DateTimePicker();
			this.label2 = new System.Windows.Forms.Label();
			this.cbxShift = new System.Windows.Forms.ComboBox();
			this.btnOK = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.ckxReleaseAll = new System.Windows.Forms.CheckBox();
			this.gbxPaperwork = new System.Windows.Forms.GroupBox();
			this.lvPaperworks = new System.Windows.Forms.ListView();
			this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader8 = new System.Windows.Forms.ColumnHeader();
			this.contextMenu1 = new System.Windows.Forms.ContextMenu();
			this.miEditQuantity = new System.Windows.Forms.MenuItem();
			this.gbxMachine = new System.Windows.Forms.GroupBox();
			this.lvMachines = new System.Windows.Forms.ListView();
			this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
			this.gbxLabel = new System.Windows.Forms.GroupBox();
			this.lvLabels = new System.Windows.Forms.ListView();
			this.columnHeader5 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader6 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader7 = new System.Windows.Forms.ColumnHeader();
			this.contextMenu2 = new System.Windows.Forms.ContextMenu();
			this.miQuantityToPrintLabel = new System.Windows.Forms.MenuItem();
			this.label3 = new System.Windows.Forms.Label();
			this.lblBatch = new System.Windows.Forms.Label();
			this.gbxCutList = new System.Windows.Forms.GroupBox();
			this.lvCutList = new System.Windows.Forms.ListView();
			this.columnHeader9 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader10 = new System.Windows.Forms.ColumnHeader();
			this.columnHeader11 = new System.Windows.Forms.ColumnHeader();
			this.contextMenu3 = new System.Windows.Forms.ContextMenu();
			this.miEditCutListQuantity = new System.Windows.Forms.MenuItem();
			this.label4 = new System.Windows.Forms.Label();
			this.txtNotes = new System.Windows.Forms.TextBox();
			this.gbxPaperwork.SuspendLayout();
			this.gbxMachine.SuspendLayout();
			this.gbxLabel.SuspendLayout();
			this.gbxCutList.SuspendLayout();
			this.SuspendLayout();
			// 
			// label1
			// 
			this.label1.AutoSize = true;
			this.label1.Location = new System.Drawing.Point(24, 35);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(56, 13);
			this.label1.TabIndex = 0;
			this.label1.Text = "Start date:";
			// 
			// dateTimePicker1
			// 
			this.dateTimePicker1.Location = new System.Drawing.Point(103, 32);
			this.dateTimePicker1.Name = "dateTimePicker1";
			this.dateTimePicker1.Size = new System.Drawing.Size(192, 20);
			this.dateTimePicker1.TabIndex = 1;
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(24, 59);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(64, 16);
			this.label2.TabIndex = 2;
			this.label2.Text = "Shift #:";
			// 
			// cbxShift
			// 
			this.cbxShift.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbxShift.Location = new System.Drawing.Point(103, 56);
			this.cbxShift.Name = "cbxShift";
			this.cbxShift.Size = new System.Drawing.Size(192, 21);
			this.cbxShift.TabIndex = 3;
			// 
			// btnOK
			// 
			this.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnOK.Location = new System.Drawing.Point(716, 396);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(96, 23);
			this.btnOK.TabIndex = 8;
			this.btnOK.Text = "OK";
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// btnCancel
			// 
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnCancel.Location = new System.Drawing.Point(820, 396);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(96, 23);
			this.btnCancel.TabIndex = 9;
			this.btnCancel.Text = "Cancel";
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// ckxReleaseAll
			// 
			this.ckxReleaseAll.Location = new System.Drawing.Point(24, 87);
			this.ckxReleaseAll.Name = "ckxReleaseAll";
			this.ckxReleaseAll.Size = new System.Drawing.Size(192, 16);
			this.ckxReleaseAll.TabIndex = 5;
			this.ckxReleaseAll.Text = "Release all";
			this.ckxReleaseAll.CheckedChanged += new System.EventHandler(this.ckxReleaseAll_CheckedChanged);
			// 
			// gbxPaperwork
			// 
			this.gbxPaperwork.Controls.Add(this.lvPaperworks);
			this.gbxPaperwork.Location = new System.Drawing.Point(16, 112);
			this.gbxPaperwork.Name = "gbxPaperwork";
			this.gbxPaperwork.Size = new System.Drawing.Size(444, 136);
			this.gbxPaperwork.TabIndex = 13;
			this.gbxPaperwork.TabStop = false;
			this.gbxPaperwork.Text = "Paperwork release";
			// 
			// lvPaperworks
			// 
			this.lvPaperworks.CheckBoxes = true;
			this.lvPaperworks.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader8});
			this.lvPaperworks.ContextMenu = this.contextMenu1;
			this.lvPaperworks.FullRowSelect = true;
			this.lvPaperworks.Location = new System.Drawing.Point(8, 20);
			this.lvPaperworks.MultiSelect = false;
			this.lvPaperworks.Name = "lvPaperworks";
			this.lvPaperworks.Size = new System.Drawing.Size(432, 112);
			this.lvPaperworks.TabIndex = 16;
			this.lvPaperworks.UseCompatibleStateImageBehavior = false;
			this.lvPaperworks.View = System.Windows.Forms.View.Details;
			this.lvPaperworks.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.lvPaperworks_ItemCheck);
			// 
			// columnHeader1
			// 
			this.columnHeader1.Text = "Name";
			this.columnHeader1.Width = 150;
			// 
			// columnHeader2
			// 
			this.columnHeader2.Text = "Printer Name";
			this.columnHeader2.Width = 200;
			// 
			// columnHeader8
			// 
			this.columnHeader8.Text = "Qty";
			// 
			// contextMenu1
			// 
			this.contextMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.miEditQuantity});
			// 
			// miEditQuantity
			// 
			this.miEditQuantity.Index = 0;
			this.miEditQuantity.Text = "Edit Quantity to Print...";
			this.miEditQuantity.Click += new System.EventHandler(this.miEditQuantity_Click);
			// 
			// gbxMachine
			// 
			this.gbxMachine.Controls.Add(this.lvMachines);
			this.gbxMachine.Location = new System.Drawing.Point(468, 112);
			this.gbxMachine.Name = "gbxMachine";
			this.gbxMachine.Size = new System.Drawing.Size(448, 136);
			this.gbxMachine.TabIndex = 14;
			this.gbxMachine.TabStop = false;
			this.gbxMachine.Text = "Machine release";
			// 
			// lvMachines
			// 
			this.lvMachines.CheckBoxes = true;
			this.lvMachines.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader3,
            this.columnHeader4});
			this.lvMachines.FullRowSelect = true;
			this.lvMachines.Location = new System.Drawing.Point(8, 20);
			this.lvMachines.MultiSelect = false;
			this.lvMachines.Name = "lvMachines";
			this.lvMachines.Size = new System.Drawing.Size(432, 112);
			this.lvMachines.TabIndex = 17;
			this.lvMachines.UseCompatibleStateImageBehavior = false;
			this.lvMachines.View = System.Windows.Forms.View.Details;
			this.lvMachines.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.lvMachines_ItemCheck);
			// 
			// columnHeader3
			// 
			this.columnHeader3.Text = "Name";
			this.columnHeader3.Width = 150;
			// 
			// columnHeader4
			// 
			this.columnHeader4.Text = "Description";
			this.columnHeader4.Width = 200;
			// 
			// gbxLabel
			// 
			this.gbxLabel.Controls.Add(this.lvLabels);
			this.gbxLabel.Location = new System.Drawing.Point(16, 252);
			this.gbxLabel.Name = "gbxLabel";
			this.gbxLabel.Size = new System.Drawing.Size(448, 135);
			this.gbxLabel.TabIndex = 15;
			this.gbxLabel.TabStop = false;
			this.gbxLabel.Text = "Label release";
			// 
			// lvLabels
			// 
			this.lvLabels.CheckBoxes = true;
			this.lvLabels.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader5,
            this.columnHeader6,
            this.columnHeader7});
			this.lvLabels.ContextMenu = this.contextMenu2;
			this.lvLabels.FullRowSelect = true;
			this.lvLabels.Location = new System.Drawing.Point(8, 20);
			this.lvLabels.MultiSelect = false;
			this.lvLabels.Name = "lvLabels";
			this.lvLabels.Size = new System.Drawing.Size(432, 112);
			this.lvLabels.TabIndex = 18;
			this.lvLabels.UseCompatibleStateImageBehavior = false;
			this.lvLabels.View = System.Windows.Forms.View.Details;
			this.lvLabels.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.lvLabels_ItemCheck);
			// 
			// columnHeader5
			// 
			this.columnHeader5.Text = "Name";
			this.columnHeader5.Width = 150;
			// 
			// columnHeader6
			// 
			this.columnHeader6.Text = "Printer Name";
			this.columnHeader6.Width = 200;
			// 
			// columnHeader7
			// 
			this.columnHeader7.Text = "Qty";
			// 
			// contextMenu2
			// 
			this.contextMenu2.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.miQuantityToPrintLabel});
			// 
			// miQuantityToPrintLabel
			// 
			this.miQuantityToPrintLabel.Index = 0;
			this.miQuantityToPrintLabel.Text = "Edit Quantity to Print Label...";
			this.miQuantityToPrintLabel.Click += new System.EventHandler(this.miQuantityToPrintLabel_Click);
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(24, 10);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(64, 16);
			this.label3.TabIndex = 16;
			this.label3.Text = "Batch #:";
			// 
			// lblBatch
			// 
			this.lblBatch.AutoSize = true;
			this.lblBatch.Location = new System.Drawing.Point(100, 10);
			this.lblBatch.Name = "lblBatch";
			this.lblBatch.Size = new System.Drawing.Size(45, 13);
			this.lblBatch.TabIndex = 17;
			this.lblBatch.Text = "lblBatch";
			this.lblBatch.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// gbxCutList
			// 
			this.gbxCutList.Controls.Add(this.lvCutList);
			this.gbxCutList.Location = new System.Drawing.Point(468, 252);
			this.gbxCutList.Name = "gbxCutList";
			this.gbxCutList.Size = new System.Drawing.Size(448, 135);
			this.gbxCutList.TabIndex = 18;
			this.gbxCutList.TabStop = false;
			this.gbxCutList.Text = "CutList release";
			// 
			// lvCutList
			// 
			this.lvCutList.CheckBoxes = true;
			this.lvCutList.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader9,
            this.columnHeader10,
            this.columnHeader11});
			this.lvCutList.ContextMenu = this.contextMenu3;
			this.lvCutList.FullRowSelect = true;
			this.lvCutList.Location = new System.Drawing.Point(8, 20);
			this.lvCutList.MultiSelect = false;
			this.lvCutList.Name = "lvCutList";
			this.lvCutList.Size = new System.Drawing.Size(432, 112);
			this.lvCutList.TabIndex = 16;
			this.lvCutList.UseCompatibleStateImageBehavior = false;
			this.lvCutList.View = System.Windows.Forms.View.Details;
			this.lvCutList.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.lvCutList_ItemCheck);
			// 
			// columnHeader9
			// 
			this.columnHeader9.Text = "Name";
			this.columnHeader9.Width = 150;
			// 
			// columnHeader10
			// 
			this.columnHeader10.Text = "Printer Name";
			this.columnHeader10.Width = 200;
			// 
			// columnHeader11
			// 
			this.columnHeader11.Text = "Qty";
			// 
			// contextMenu3
			// 
			this.contextMenu3.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.miEditCutListQuantity});
			// 
			// miEditCutListQuantity
			// 
			this.miEditCutListQuantity.Index = 0;
			this.miEditCutListQuantity.Text = "Edit Quantity to Print...";
			this.miEditCutListQuantity.Click += new System.EventHandler(this.miEditCutListQuantity_Click);
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(337, 10);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(64, 16);
			this.label4.TabIndex = 19;
			this.label4.Text = "Notes:";
			// 
			// txtNotes
			// 
			this.txtNotes.Location = new System.Drawing.Point(407, 8);
			this.txtNotes.Multiline = true;
			this.txtNotes.Name = "txtNotes";
			this.txtNotes.Size = new System.Drawing.Size(232, 72);
			this.txtNotes.TabIndex = 4;
			// 
			// FormRelease
			// 
			this.AcceptButton = this.btnOK;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.btnCancel;
			this.ClientSize = new System.Drawing.Size(922, 428);
			this.Controls.Add(this.txtNotes);
			this.Controls.Add(this.label4);
			this.Controls.Add(this.gbxCutList);
			this.Controls.Add(this.lblBatch);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.gbxPaperwork);
			this.Controls.Add(this.ckxReleaseAll);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.cbxShift);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.dateTimePicker1);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.gbxMachine);
			this.Controls.Add(this.gbxLabel);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "FormRelease";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Release To WIP";
			this.gbxPaperwork.ResumeLayout(false);
			this.gbxMachine.ResumeLayout(false);
			this.gbxLabel.ResumeLayout(false);
			this.gbxCutList.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

        /// <summary>
        /// The link groups that drive the auto-check cascade. A null or empty value turns the
        /// cascade off, so each checkbox then acts on its own.
        /// </summary>
        private LinkToReportListGroupList mLinkToReportListGroupList;

		#region Methods

		# region public methods

		/// <summary>
		/// The type of shifts must match the schema flag: a NameIntList when oConfig.UseFENMEROSchema
		/// is true and a NameGUIDList otherwise, or the cast throws. oConfig must not be null.
		/// </summary>
		public void Initialize(View.ViewTypes viewType, object shifts,
            ArrayList paperworkReports,
			ArrayList machines,
			ArrayList labelReports,
			ArrayList cutlistReports,
            string BatchName,
            LinkToReportListGroupList oLinkToReportListGroupList,
            ZALDETIA.SchedulerNET.SchedulerConfiguration oConfig)
		{
		    // The configuration must be stored first, because the schema branch below reads it.
		    m_oSchedConfig = oConfig;
            mLinkToReportListGroupList = oLinkToReportListGroupList;

            lblBatch.Text = BatchName;

			m_eViewType = viewType;
            // The shifts argument is cast to the list type that matches the schema flag.
            if (m_oSchedConfig.UseFENMEROSchema) 
            {
                m_alIntShifts = (NameIntList)shifts;

                //Populate shift
                cbxShift.Items.Clear();
                // Names go into the combo in list order, so SelectedIndex later maps straight back
                // to the same list element in btnOK_Click.
                for (int i=0; i<m_alIntShifts.Count; i++)
                {
                    NameInt shift = m_alIntShifts[i];
                    cbxShift.Items.Add(shift.Name);
                }

                // With no shifts the combo has no selection; ValidateInput then passes and Shift
                // stays null.
                if (cbxShift.Items.Count > 0)
                {
                    cbxShift.SelectedIndex = 0;
                }
            }
            else
            {
                m_alShifts = (NameGUIDList)shifts;

                //Populate shift
                cbxShift.Items.Clear();
                for (int i=0; i<((ArrayList)m_alShifts).Count; i++)
                {
                    NameGUID shift = m_alShifts[i];
                    cbxShift.Items.Add(shift.Name);
                }

                if (cbxShift.Items.Count > 0)
                {
                    cbxShift.SelectedIndex = 0;
                }
            }

			// All four lists must be non-null because PopulateListView reads their Count.
			m_alPaperworks = paperworkReports;
			m_alMachines = machines;
			m_alLabels = labelReports;
			m_alCutLists = cutlistReports;
			// This rebuilds every list view from scratch, so calling Initialize again replaces the
			// rows and clears the checks.
			PopulateListView();
		}

		/// <summary>
		/// Holds the notes text captured when OK was pressed; it is empty until then.
		/// </summary>
		public string Notes
		{
			get { return m_sNotes; }
		}

		/// <summary>
		/// This is DateTime's default value until OK succeeds.
		/// </summary>
		public DateTime StartDate
		{
			get { return m_dtStartDate; }
		}

        /// <summary>
        /// Returns a NameInt when the configuration uses the FENMERO schema and a NameGUID otherwise;
        /// it is null until OK succeeds or when no shifts were given.
        /// </summary>
        public object Shift
        {
            get 
            {
                if (m_oSchedConfig.UseFENMEROSchema)
                {
                    return m_oIntShift;
                }
                else
                {
                    return m_oShift;
                }
            }
        }

		/// <summary>
		/// The elements are the IActiveReport objects from the row Tags, some of which may have had
		/// their QuantityToPrint edited in this dialog.
		/// </summary>
		public ArrayList SelectedPaperwork
		{
			get { return m_alSelectedPaperworks; }
		}

		public ArrayList SelectedCutList
		{
			get { return m_alSelectedCutLists; }
		}

		/// <summary>
		/// Unlike the report lists, these elements are MachineSchedule objects.
		/// </summary>
		public ArrayList SelectedMachines
		{
			get { return m_alSelectedMachines;}
		}

		public ArrayList SelectedLabels
		{
			get { return m_alSelectedLabels; }
		}

		/// <summary>
		/// This reads the live checkbox state, not the stored selection, so it can be called before
		/// OK. The loop starts past row 0 and stops at the first checked row: for rows [Select All,
		/// A, B] with only B checked, i=1 gives false and i=2 gives true, then it stops. An empty
		/// list gives false.
		/// </summary>
		public bool ReleasePaperwork
		{
			get
			{
				bool bPaperwork = false;
				for(int i = 1; i < lvPaperworks.Items.Count && !bPaperwork; i++)
					bPaperwork = lvPaperworks.Items[i].Checked;

				return bPaperwork;
			}
		}

		/// <summary>
		/// Same scan over the machine rows.
		/// </summary>
		public bool ReleaseMachines
		{
			get
			{
				bool bMachines = false;
				for(int i = 1; i < lvMachines.Items.Count && !bMachines; i++)
					bMachines = lvMachines.Items[i].Checked;

				return bMachines;
			}
		}

		/// <summary>
		/// Same scan over the label rows.
		/// </summary>
		public bool ReleaseLabels
		{
			get
			{
				bool bLabels = false;
				for(int i = 1; i < lvLabels.Items.Count && !bLabels; i++)
					bLabels = lvLabels.Items[i].Checked;

				return bLabels;
			}
		}

		/// <summary>
		/// Same scan over the cut-list rows.
		/// </summary>
		public bool ReleaseCutList
		{
			get
			{
				bool bCutList = false;
				for(int i = 1; i < lvCutList.Items.Count && !bCutList; i++)
					bCutList = lvCutList.Items[i].Checked;

				return bCutList;
			}
		}
		#endregion

	    #region private methods

		/// <summary>
		/// Fills the four list views in turn. Each element is cast to IActiveReport, or to
		/// MachineSchedule for machines, so a wrong element type throws here.
		/// </summary>
		private void PopulateListView()
		{
			#region Paperwork
			lvPaperworks.BeginUpdate();
			lvPaperworks.Items.Clear();
			// The select-all row is added only when there are items. An empty list therefore has
			// no rows, and every loop starting at index 1 does nothing.
			if (m_alPaperworks.Count > 0)
			{
				m_oSelectedAllPaperworks = new ListViewItem(SELECT_ALL);
				lvPaperworks.Items.Add(m_oSelectedAllPaperworks);
			}

			for(int i = 0; i < m_alPaperworks.Count; i++)
			{
				IActiveReport oIAR = (IActiveReport)m_alPaperworks[i];

				ListViewItem lvi = new ListViewItem();
				lvi.Tag = oIAR;
				lvi.Text = oIAR.Name;
				lvi.SubItems.Add(oIAR.PrinterName);
				// The quantity goes in subitem 2, the "Qty" column, which the edit-quantity
				// handlers rewrite in place.
				lvi.SubItems.Add(oIAR.QuantityToPrint.ToString());
				lvPaperworks.Items.Add(lvi);
			}
			lvPaperworks.EndUpdate();
            #endregion

            #region CutList

            lvCutList.BeginUpdate();
            lvCutList.Items.Clear();
            if (m_alCutLists.Count > 0)
            {
                m_oSelectedAllCutLists = new ListViewItem(SELECT_ALL);
                lvCutList.Items.Add(m_oSelectedAllCutLists);
            }

            for (int i = 0; i < m_alCutLists.Count; i++)
            {
                // The element is cast a second time into the same variable; the row built below
                // uses that value.
                IActiveReport oIAR = (IActiveReport)m_alCutLists[i];

                oIAR = (IActiveReport)m_alCutLists[i];

                ListViewItem lvi = new ListViewItem();
                lvi.Tag = oIAR;
                lvi.Text = oIAR.Name;
                lvi.SubItems.Add(oIAR.PrinterName);
                lvi.SubItems.Add(oIAR.QuantityToPrint.ToString());
                lvCutList.Items.Add(lvi);
            }
            lvCutList.EndUpdate();

            #endregion
			#region Machine

			lvMachines.BeginUpdate();
			lvMachines.Items.Clear();
			if (m_alMachines.Count > 0)
			{
				m_oSelectedAllMachines = new ListViewItem(SELECT_ALL);
				lvMachines.Items.Add(m_oSelectedAllMachines);
			}

			for(int i = 0; i < m_alMachines.Count; i++)
			{
                MachineSchedule machine = (MachineSchedule)m_alMachines[i];

				ListViewItem lvi = new ListViewItem();
				lvi.Tag = machine;
                lvi.Text = machine.MachineName;
				// Machine rows get a blank second subitem, so their Description column is shown
				// empty.
				lvi.SubItems.Add("");
				lvMachines.Items.Add(lvi);

			}
			lvMachines.EndUpdate();
			#endregion
			#region Label
			lvLabels.BeginUpdate();
			lvLabels.Items.Clear();
			if (m_alLabels.Count > 0)
			{
				m_oSelectedAllLabels = new ListViewItem(SELECT_ALL);
				lvLabels.Items.Add(m_oSelectedAllLabels);
			}

			for(int i = 0; i < m_alLabels.Count; i++)
			{
				IActiveReport oIAR = (IActiveReport)m_alLabels[i];
				ListViewItem lvi = new ListViewItem();
				lvi.Tag = oIAR;
				lvi.Text = oIAR.Name;
				lvi.SubItems.Add(oIAR.PrinterName);
				lvi.SubItems.Add(oIAR.QuantityToPrint.ToString());
				lvLabels.Items.Add(lvi);
			}
			lvLabels.EndUpdate();
			#endregion
		}

		/// <summary>
		/// Shows a warning and returns false at the first failing check; on success it returns true
		/// and shows nothing.
		/// </summary>
		private bool ValidateInput()
		{
			bool bResult = true;
			if(dateTimePicker1.Value == DateTime.MinValue)
			{
				bResult = false;
				ZALDETIABox.Show("Please select a valid start date to continue.","Warning");

				return bResult;
			}

			// A missing shift selection counts as an error only when shifts exist, so an empty
			// shift list never blocks OK.
			if(cbxShift.Items.Count > 0 && cbxShift.SelectedIndex < 0)
			{
				bResult = false;
				ZALDETIABox.Show("Please select a valid shift number to continue.","Warning");

				return bResult;
			}

			return bResult;
		}

		private ArrayList GetCheckedPaperwork()
		{
			return GetCheckedItems(lvPaperworks);
		}

		private ArrayList GetCheckedCutList()
		{
			return GetCheckedItems(lvCutList);
		}

		private ArrayList GetCheckedMachines()
		{
			return GetCheckedItems(lvMachines);
		}

		private ArrayList GetCheckedLabels()
		{
			return GetCheckedItems(lvLabels);
		}
		/// <summary>
		/// Collects the Tag of each checked row from index 1 onward. The result holds report or
		/// machine objects and is empty, never null, when nothing is checked.
		/// </summary>
		private ArrayList GetCheckedItems(ListView lv)
		{
			ArrayList alResult = new ArrayList();
			//Skip "Select All"
			for(int i=1; i<lv.Items.Count; i++)
			{
				ListViewItem lvi = lv.Items[i];
				if(lvi.Checked)
					alResult.Add(lvi.Tag);
			}
			return alResult;
		}

		/// <summary>
		/// Each assignment raises ItemCheck for that row, so the list handler and CheckAuto still
		/// run for every row whose state changes.
		/// </summary>
		private void MarkAllItems(ListView lv, bool isChecked)
		{
			for(int i=1; i<lv.Items.Count; i++)
			{
				ListViewItem lvi = lv.Items[i];
				lvi.Checked = isChecked;
			}
		}
		#endregion

		#region Event Handlers

		/// <summary>
		/// Nothing is stored and the dialog stays open unless ValidateInput passes.
		/// </summary>
		private void btnOK_Click(object sender, System.EventArgs e)
		{
			if(ValidateInput())
			{
				m_dtStartDate = dateTimePicker1.Value;

                // The combo index is used as a list index; this is valid because Initialize added
                // the names in list order.
                if (m_oSchedConfig.UseFENMEROSchema)
                {
                    if (m_alIntShifts.Count > 0)
                        m_oIntShift = m_alIntShifts[cbxShift.SelectedIndex];
                }
                else
                {
                    if (((ArrayList)m_alShifts).Count > 0)
                        m_oShift = m_alShifts[cbxShift.SelectedIndex];
                }

				m_alSelectedPaperworks = GetCheckedPaperwork();
				m_alSelectedMachines = GetCheckedMachines();
				m_alSelectedLabels = GetCheckedLabels();
                m_alSelectedCutLists = GetCheckedCutList();

				m_sNotes = txtNotes.Text;
				// Setting DialogResult on a modal form closes it and returns OK from ShowDialog.
				DialogResult = DialogResult.OK;
			}
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			// Closes the dialog without touching any stored selection.
			DialogResult = DialogResult.Cancel;
		}

		/// <summary>
		/// Every row is set, including row 0. Changing row 0 runs that list's select-all handler,
		/// and each changed row can also start the cross-list cascade through CheckAuto.
		/// </summary>
		private void ckxReleaseAll_CheckedChanged(object sender, System.EventArgs e)
		{
			#region Check All List
			//check all listview
			bool bChecked = ckxReleaseAll.Checked;
			for(int i=0; i<lvPaperworks.Items.Count; i++)
				lvPaperworks.Items[i].Checked = bChecked;

			for(int i=0; i<lvMachines.Items.Count; i++)
				lvMachines.Items[i].Checked = bChecked;

			for(int i=0; i<lvLabels.Items.Count; i++)
				lvLabels.Items[i].Checked = bChecked;

			for(int i=0;i<lvCutList.Items.Count;i++)
				lvCutList.Items[i].Checked = bChecked;
			#endregion

		}

		/// <summary>
		/// Determines if two report links exist in the link list
		/// </summary>
		/// <param name="oScheduleLinkType">ScheduleLinkType</param>
		/// <param name="FromItemID">LinkFromJobID</param>
		/// <param name="ToItemID">LinkToJobID</param>
		/// <returns></returns>
		private bool CheckOnLinkToReportListGroupList(ScheduleLinkType oScheduleLinkType, string FromItemID, string ToItemID)
		{
			bool Result = false;
			// Returns true only for a link in a group whose ScheduleLinkType matches, with exactly
			// this From and To pair. A null or empty link list gives false.
			if (mLinkToReportListGroupList != null &&  mLinkToReportListGroupList.Count > 0)
			{
				foreach(LinkToReportListGroup oLinkToReportListGroup in mLinkToReportListGroupList)
				{
					if (oLinkToReportListGroup.ScheduleLinkType == oScheduleLinkType)
					{
						foreach(LinkToReport oLinkToReport in  oLinkToReportListGroup.LinkToReportList)
						{
							// IDs are compared as strings, so callers pass GUIDs and report IDs in
							// their string form.
							if (oLinkToReport.FromItemID.ToString() == FromItemID && oLinkToReport.ToItemID.ToString() == ToItemID)
							{
								Result = true;
								break;
							}
						}
					}
					// Stops scanning the remaining groups once a match is found.
					if (Result)
					{
						break;
					}
				}
			}
			return Result;
		}

		/// <summary>
		/// To Check ListView auto check series element
		/// </summary>
		/// <param name="ItemID">Checked item</param>
		/// <param name="oScheduleLinkType">Checked item type</param>
		private void CheckAllListView(string ItemID, ScheduleLinkType oScheduleLinkType, bool Checked)
		{
			// Same-type step: other rows in the same list that the clicked item links to (From =
			// ItemID, To = row ID) are set to the clicked state. This step is skipped during a
			// select-all mark.
			if (oScheduleLinkType == ScheduleLinkType.PaperWork && !m_SkipAction)
			{
				for(int i = 1; i < lvPaperworks.Items.Count; i++)
				{
					ListViewItem lvi = lvPaperworks.Items[i];
					IActiveReport activeReport = (IActiveReport)lvi.Tag;

					// The clicked row is skipped; its own state is set by CheckAuto and by the
					// ItemCheck event itself.
					if (ItemID != activeReport.ID)//if Same item it should skip this time
					{
						if (CheckOnLinkToReportListGroupList(ScheduleLinkType.PaperWork, ItemID, activeReport.ID))
						{
							lvi.Checked = Checked;
						}
					}
				}
			}
			if (oScheduleLinkType == ScheduleLinkType.Machine && !m_SkipAction)
			{
				for(int i = 1; i < lvMachines.Items.Count; i++)
				{
					ListViewItem lvi = lvMachines.Items[i];
					MachineSchedule machine = (MachineSchedule)lvi.Tag;

					if (ItemID != machine.MachineID.ToString()) //if Same item it should skip this time
					{
						if (CheckOnLinkToReportListGroupList(ScheduleLinkType.Machine, ItemID, machine.MachineID.ToString()))
						{
							lvi.Checked = Checked;
						}
					}
				}
			}
			if (oScheduleLinkType == ScheduleLinkType.Label && !m_SkipAction)
			{
				for(int i = 1; i < lvLabels.Items.Count; i++)
				{
					ListViewItem lvi = lvLabels.Items[i];
					IActiveReport Labels = (IActiveReport)lvi.Tag;

					if (ItemID != Labels.ID)//if Same item it should skip this time
					{
						if (CheckOnLinkToReportListGroupList(ScheduleLinkType.Label, ItemID, Labels.ID))
						{
							lvi.Checked = Checked;
						}
					}
				}
			}
			if (oScheduleLinkType == ScheduleLinkType.CutList && !m_SkipAction)
			{
				for (int i = 1; i < lvCutList.Items.Count; i++)
				{
					ListViewItem lvi = lvCutList.Items[i];
					IActiveReport CutLists = (IActiveReport)lvi.Tag;

					if (ItemID != CutLists.ID)//if Same item it should skip this time
					{
						if (CheckOnLinkToReportListGroupList(ScheduleLinkType.CutList, ItemID, CutLists.ID))
						{
							lvi.Checked = Checked;
						}
					}
				}
			}

			// Cross-list steps: for each other list, any row that links to the clicked item (From
			// = row ID, To = ItemID, group type = that list's type) has its state inverted, not
			// set to Checked. Example: clicking paperwork P flips machine M when a Machine group
			// holds the pair M to P.
			if (oScheduleLinkType == ScheduleLinkType.Machine||oScheduleLinkType == ScheduleLinkType.Label||oScheduleLinkType == ScheduleLinkType.CutList)
			{
				for(int i = 1; i < lvPaperworks.Items.Count; i++)
				{
					ListViewItem lvi = lvPaperworks.Items[i];
					IActiveReport activeReport = (IActiveReport)lvi.Tag;

					if (CheckOnLinkToReportListGroupList(ScheduleLinkType.PaperWork, activeReport.ID, ItemID))
					{
						if (lvi.Checked == false)
						{
							lvi.Checked = true;
						}
						else
						{
							lvi.Checked = false;
						}
					}
				}

			}			

			// Machine rows are flipped when the clicked item is paperwork, a label or a cut list.
			if (oScheduleLinkType == ScheduleLinkType.PaperWork || oScheduleLinkType == ScheduleLinkType.Label||oScheduleLinkType == ScheduleLinkType.CutList)
			{
				for(int i = 1; i < lvMachines.Items.Count; i++)
				{
					ListViewItem lvi = lvMachines.Items[i];
					MachineSchedule machine = (MachineSchedule)lvi.Tag;

					if (CheckOnLinkToReportListGroupList(ScheduleLinkType.Machine,machine.MachineID.ToString(),ItemID))
					{
						if (lvi.Checked == false)
						{
							lvi.Checked = true;
						}
						else
						{
							lvi.Checked = false;
						}	
					}

				}

			}
			// Label rows are flipped when the clicked item is a machine, paperwork or a cut list.
			if (oScheduleLinkType == ScheduleLinkType.Machine|| oScheduleLinkType == ScheduleLinkType.PaperWork  || oScheduleLinkType == ScheduleLinkType.CutList)
			{
				for(int i = 1; i < lvLabels.Items.Count; i++)
				{
					ListViewItem lvi = lvLabels.Items[i];
					IActiveReport labels = (IActiveReport)lvi.Tag;

					if (CheckOnLinkToReportListGroupList(ScheduleLinkType.Label, labels.ID, ItemID))
					{
						if (lvi.Checked == false)
						{
							lvi.Checked = true;
						}
						else
						{
							lvi.Checked = false;
						}
					}
				}

			}
			// Cut-list rows are flipped when the clicked item is a machine, a label or paperwork.
			if (oScheduleLinkType == ScheduleLinkType.Machine || oScheduleLinkType == ScheduleLinkType.Label|| oScheduleLinkType == ScheduleLinkType.PaperWork)
			{
				for(int i = 1; i < lvCutList.Items.Count; i++)
				{
					ListViewItem lvi = lvCutList.Items[i];
					IActiveReport CutLists = (IActiveReport)lvi.Tag;

					if (CheckOnLinkToReportListGroupList(ScheduleLinkType.CutList, CutLists.ID, ItemID))
					{
						if (lvi.Checked == false)
						{
							lvi.Checked = true;
						}
						else
						{
							lvi.Checked = false;
						}
					}
				}
			}
		}
		/// <summary>
		/// To check ListView auto check series element
		/// </summary>
		/// <param name="Checked">ListView Check State</param>
		/// <param name="Index">Current Item Index</param>
		/// <param name="oScheduleLinkType">Schedule Link Type</param>
		private void CheckAuto(bool Checked, int Index, ScheduleLinkType oScheduleLinkType)
		{
			// Raised before any row is changed, so that every ItemCheck fired by the cascade below
			// returns early; it is cleared at the end.
			this.mSkipCheck = true;
			string ItemID = Guid.Empty.ToString();
			// Without link groups nothing happens here, and the ItemCheck event alone applies the
			// new state to the clicked row.
			if (mLinkToReportListGroupList != null &&  mLinkToReportListGroupList.Count > 0)
			{
				if (oScheduleLinkType ==ScheduleLinkType.Machine)
				{
					for(int i = 1; i < lvMachines.Items.Count; i++)
					{
						ListViewItem lvi = lvMachines.Items[i];
						MachineSchedule machine = (MachineSchedule)lvi.Tag;

						// Index is the row index from ItemCheckEventArgs. The loop starts at 1, so
						// this matches the clicked row and reads its ID.
						if (Index == i)
						{
							ItemID = machine.MachineID.ToString();
							lvi.Checked = Checked;
							break;
						}
					}
				}
				if (oScheduleLinkType == ScheduleLinkType.PaperWork)
				{
					for(int i = 1; i < lvPaperworks.Items.Count; i++)
					{
						ListViewItem lvi = lvPaperworks.Items[i];
						IActiveReport activeReport = (IActiveReport)lvi.Tag;

						if (Index == i) 
						{ 
							ItemID = activeReport.ID;
							lvi.Checked = Checked;
							break;
						}
					}
				}
				if (oScheduleLinkType == ScheduleLinkType.Label)
				{
					for(int i = 1; i < lvLabels.Items.Count; i++)
					{
						ListViewItem lvi = lvLabels.Items[i];
						IActiveReport Labels = (IActiveReport)lvi.Tag;

						if (Index == i)
						{
							ItemID = Labels.ID;
							lvi.Checked = Checked;
							break;
						}
					}
				}
				if (oScheduleLinkType == ScheduleLinkType.CutList)
				{
					for (int i = 1; i < lvCutList.Items.Count; i++)
					{
						ListViewItem lvi = lvCutList.Items[i];
						IActiveReport CutLists = (IActiveReport)lvi.Tag;

						if (Index == i)
						{
							ItemID = CutLists.ID;
							lvi.Checked = Checked;
							break;
						}
					}
				}
				// Runs the cascade with the clicked item's ID and state.
				CheckAllListView(ItemID, oScheduleLinkType, Checked);
			}
			// Cleared so that later user clicks run the cascade again.
			this.mSkipCheck = false;
		}

		/// <summary>
		/// ItemCheck fires before the state changes, so e.NewValue is the state the row is about to
		/// take.
		/// </summary>
		private void lvPaperworks_ItemCheck(object sender, ItemCheckEventArgs e)
		{
			// Row 0 is the select-all row; it marks every other paperwork row and starts no link
			// cascade of its own.
			if (e.Index == 0)
			{
				m_SkipAction = true;
				if (e.NewValue == CheckState.Checked)
				{
					MarkAllItems(lvPaperworks, true);
				}
				else
				{
					MarkAllItems(lvPaperworks, false);
				}
				m_SkipAction = false;
			}
			else
			{
				// This is false for changes made inside a running cascade, which stops recursion.
				if (!this.mSkipCheck)
				{
					if (e.NewValue == CheckState.Checked)
					{
						CheckAuto(true, e.Index, ScheduleLinkType.PaperWork);
					}
					else
					{
						CheckAuto(false, e.Index, ScheduleLinkType.PaperWork);
					}
				}
			}
		}

		/// <summary>
		/// Same pattern as the paperwork handler, applied to the machine list.
		/// </summary>
		private void lvMachines_ItemCheck(object sender, ItemCheckEventArgs e)
		{
			if (e.Index == 0)
			{
				m_SkipAction = true;
				if (e.NewValue == CheckState.Checked)
				{
					MarkAllItems(lvMachines, true);
				}
				else
				{
					MarkAllItems(lvMachines, false);
				}
				m_SkipAction = false;
			}
			else
			{
				if (!this.mSkipCheck)
				{
					if (e.NewValue == CheckState.Checked)
					{
						CheckAuto(true, e.Index, ScheduleLinkType.Machine);
					}
					else
					{
						CheckAuto(false, e.Index, ScheduleLinkType.Machine);
					}
				}
			}
		}

		/// <summary>
		/// Same pattern as the paperwork handler, applied to the label list.
		/// </summary>
		private void lvLabels_ItemCheck(object sender, ItemCheckEventArgs e)
		{
			if (e.Index == 0)
			{
				m_SkipAction = true;
				if (e.NewValue == CheckState.Checked)
				{
					MarkAllItems(lvLabels, true);
				}
				else
				{
					MarkAllItems(lvLabels, false);
				}
				m_SkipAction = false;
			}
			else
			{
				if (!this.mSkipCheck)
				{
					if (e.NewValue == CheckState.Checked)
					{
						CheckAuto(true, e.Index, ScheduleLinkType.Label);
					}
					else
					{
						CheckAuto(false, e.Index, ScheduleLinkType.Label);
					}
				}
			}
		}

		/// <summary>
		/// Edits the print quantity of the selected paperwork row through a FormSetSelectedItems
		/// dialog seeded with the current value.
		/// </summary>
		private void miEditQuantity_Click(object sender, System.EventArgs e)
		{
			// Nothing happens when no row is selected or when the select-all row is selected,
			// because that row has no report in its Tag.
			if(lvPaperworks.SelectedItems.Count <= 0 ||
				lvPaperworks.SelectedIndices[0] == 0)
				return;

			ListViewItem lvi = lvPaperworks.SelectedItems[0];

			IActiveReport oIAR = (IActiveReport)lvi.Tag;

			FormSetSelectedItems sfi = new FormSetSelectedItems();
			sfi.Initialize(oIAR.QuantityToPrint);
			sfi.FormText = "Change Print Quantity";
			sfi.Label = "Quantity To Print";
			// On OK the new quantity is written to the report object itself and to the Qty column;
			// on cancel both are left unchanged.
			if(sfi.ShowDialog(this) == DialogResult.OK)
			{
				//set it
				oIAR.QuantityToPrint = sfi.SelectedItems;
				//update the ui
				lvi.SubItems[2].Text = sfi.SelectedItems.ToString();
			}
		}

		/// <summary>
		/// Same quantity edit as miEditQuantity_Click, applied to the label list.
		/// </summary>
		private void miQuantityToPrintLabel_Click(object sender, System.EventArgs e)
		{
			if(lvLabels.SelectedItems.Count <= 0 ||
				lvLabels.SelectedIndices[0] == 0)
				return;

			ListViewItem lvi = lvLabels.SelectedItems[0];

			IActiveReport oIAR = (IActiveReport)lvi.Tag;

			FormSetSelectedItems sfi = new FormSetSelectedItems();
			sfi.Initialize(oIAR.QuantityToPrint);
			sfi.FormText = "Change Print Quantity";
			sfi.Label = "Quantity To Print";
			if(sfi.ShowDialog(this) == DialogResult.OK)
			{
				//set it
				oIAR.QuantityToPrint = sfi.SelectedItems;
				//update the ui
				lvi.SubItems[2].Text = sfi.SelectedItems.ToString();
			}
		}

        /// <summary>
        /// Same pattern as the paperwork handler, applied to the cut-list list.
        /// </summary>
        private void lvCutList_ItemCheck(object sender, ItemCheckEventArgs e)
        {
            if (e.Index == 0)
            {
                m_SkipAction = true;
                if (e.NewValue == CheckState.Checked)
                {
                    MarkAllItems(lvCutList, true);
                }
                else
                {
                    MarkAllItems(lvCutList, false);
                }
                m_SkipAction = false;
            }
            else
            {
                if (!this.mSkipCheck)
                {
                    if (e.NewValue == CheckState.Checked)
                    {
                        CheckAuto(true, e.Index, ScheduleLinkType.CutList);
                    }
                    else
                    {
                        CheckAuto(false, e.Index, ScheduleLinkType.CutList);
                    }
                }
            }
        }

        /// <summary>
        /// Same quantity edit as miEditQuantity_Click, applied to the cut-list list.
        /// </summary>
        private void miEditCutListQuantity_Click(object sender, System.EventArgs e)
        {
            if (lvCutList.SelectedItems.Count <= 0 ||
                lvCutList.SelectedIndices[0] == 0)
                return;

            ListViewItem lvi = lvCutList.SelectedItems[0];

            IActiveReport oIAR = (IActiveReport)lvi.Tag;

            FormSetSelectedItems sfi = new FormSetSelectedItems();
            sfi.Initialize(oIAR.QuantityToPrint);
            sfi.FormText = "Change Print Quantity";
            sfi.Label = "Quantity To Print";
            if (sfi.ShowDialog(this) == DialogResult.OK)
            {
                //set it
                oIAR.QuantityToPrint = sfi.SelectedItems;
                //update the ui
                lvi.SubItems[2].Text = sfi.SelectedItems.ToString();
            }
        }
		#endregion
		#endregion
    }
}
