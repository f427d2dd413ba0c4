/*
 * A Windows Forms dialog that searches the remoting audit log and lists the results in a read-only
 * grid. On Load it fills the event combo from the LoginEvents enum, and fills the user and machine
 * combos from lists fetched through the application object. The Search button turns the filter
 * controls into an AuditRemotingMessageLogSearch, sends it to RemoteDataAccessSQL, and replaces
 * the grid rows with the returned records. Clear empties the grid and resets the event, machine,
 * user and token filters. Because every load and search goes through
 * m_oAppObject.RemoteDataAccessSQL, that object must be usable before the form loads.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary.NameValue;

namespace WeltaRia
{
	/// <summary>
	/// A form that will display a Remoting Log.
	/// </summary>
	public class RemotingAuditLog : System.Windows.Forms.Form
	{
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const String HELP_FILE_NAME = "CenterPoint.chm";
        private const String HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Server_Logs.htm";
        private System.Windows.Forms.Panel panelTop;
		private System.Windows.Forms.Panel panelMain;
		private System.Windows.Forms.Button buttonClear;
		private System.Windows.Forms.TextBox textBoxTokenID;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.ComboBox comboBoxMachines;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.ComboBox comboBoxUsers;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.ComboBox comboBoxEvent;
		private System.Windows.Forms.TextBox textMaxRecords;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.Button butSearch;
		private System.Windows.Forms.DateTimePicker DtEnd;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.DateTimePicker dtStart;
		private System.Windows.Forms.Label label1;
        private DataGridView dataGridViewFunctions;
        private DataGridViewTextBoxColumn ColumnToken;
        private DataGridViewTextBoxColumn ColumnUserName;
        private DataGridViewTextBoxColumn ColumnMachineName;
        private DataGridViewTextBoxColumn ColumnEntryDate;
        private DataGridViewTextBoxColumn ColumnEvent;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// Set once in the constructor and dereferenced without a null check by LoadUsers,
        /// LoadMachines and Search.
        /// </summary>
        private clsApplicationObject m_oAppObject=null;

		public RemotingAuditLog(System.Drawing.Icon icon, clsApplicationObject AppObject)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
            // The help button and F1 open HELP_FILE_TOPIC as a topic inside HELP_FILE_NAME,
            // because the navigator is set to Topic.
            this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
            Icon = icon;
            m_oAppObject = AppObject;
		}

        private void RemotingAuditLog_Load(object sender, System.EventArgs e)
        {
            // All three combos are filled here rather than in the constructor, so the remote calls
            // run when the form is first shown.
            LoadEvents();
            LoadUsers();
            LoadMachines();
        }

		private void butSearch_Click(object sender, System.EventArgs e)
		{
			Search();
		}

		private void KeyPressedInt(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			TextBox t = (TextBox)sender;
            // A key is let through only if the text with that key typed at the caret still converts
            // to Int32, so a lone '-' or an overflowing digit is dropped. Backspace is always allowed.
            if (e.KeyChar != Convert.ToChar(Keys.Back))
            {
                // Example: with text "12", the caret after the '1' and nothing selected, typing
                // '5' tests "152", which passes; typing 'a' tests "1a2", which fails, so the key
                // is swallowed. The token box uses this same Int32 check, even though
                // GetSearchObject parses its text as long.
                string x = t.Text.Remove(t.SelectionStart, t.SelectionLength).Insert(t.SelectionStart, e.KeyChar.ToString());
                try
                {
                    Convert.ToInt32(x);
                }
                catch
                {
                    e.Handled = true;
                }
            }
		}

        private void buttonClear_Click(object sender, EventArgs e)
        {
            ClearDataGrids();
            // An index of -1 leaves SelectedItem null, so GetSearchObject skips these filters. The
            // date pickers and the max-records box are not reset.
            comboBoxEvent.SelectedIndex = -1;
            comboBoxMachines.SelectedIndex = -1;
            comboBoxUsers.SelectedIndex = -1;
            textBoxTokenID.Text = "";
        }

        private void LoadEvents()
        {
            comboBoxEvent.BeginUpdate();
            comboBoxEvent.Items.Clear();
            // Boxed enum values are stored as the items, so GetSearchObject can convert the
            // selection straight back to its integer. The combo's Sorted flag orders the items by
            // their text, not by value.
            foreach (LoginEvents evt in Enum.GetValues(typeof(LoginEvents)))
            {
                comboBoxEvent.Items.Add(evt);
            }
            comboBoxEvent.SelectedItem = null;
            comboBoxEvent.EndUpdate();
        }

        private void ClearDataGrids()
        {
            dataGridViewFunctions.Rows.Clear();
        }

        private void LoadUsers()
        {
            comboBoxUsers.BeginUpdate();
            comboBoxUsers.Items.Clear();
            // The GuidName objects themselves become the items, so GetSearchObject can cast the
            // selection back and read its ID.
            List<GuidName> list = m_oAppObject.RemoteDataAccessSQL.GetLimitedUserList();
            foreach (var item in list)
            {
                comboBoxUsers.Items.Add(item);
            }
            comboBoxUsers.EndUpdate();
        }

        private void LoadMachines()
        {
            comboBoxMachines.BeginUpdate();
            comboBoxMachines.Items.Clear();
            List<GuidName> list = m_oAppObject.RemoteDataAccessSQL.GetLimitedMachineList();
            foreach (var item in list)
            {
                comboBoxMachines.Items.Add(item);
            }
            comboBoxMachines.EndUpdate();
        }

        private void Search()
        {
            // The grid is cleared first, so each search replaces the earlier results instead of
            // adding to them.
            ClearDataGrids();
            AuditRemotingMessageLogSearch search = GetSearchObject();
            List<AuditRemotingMessageLogDisplay> list = m_oAppObject.RemoteDataAccessSQL.GetRemotingMessageLogForDisplay(search);
            foreach (var item in list)
            {
                int intIndex = dataGridViewFunctions.Rows.Add();
                var row = dataGridViewFunctions.Rows[intIndex];
                row.Cells[this.ColumnToken.Index].Value=item.TokenID.ToString();
                row.Cells[this.ColumnUserName.Index].Value = item.UserName;
                row.Cells[this.ColumnMachineName.Index].Value = item.MachineName;
                // The stored integer is cast to LoginEvents to show its name. A value with no
                // matching member shows as the plain number.
                row.Cells[this.ColumnEvent.Index].Value = ((LoginEvents)item.Event).ToString();
                row.Cells[this.ColumnEntryDate.Index].Value = item.EntryDate.ToString();
                // The whole record is kept on the row. Nothing in this form reads it back.
                row.Tag = item;
            }

            // Only runs when the search returned rows. It leaves the first row selected and puts
            // the current cell in column 1, which is the user-name column given the AddRange
            // order.
            if (dataGridViewFunctions.Rows.Count > 0)
            {
                dataGridViewFunctions.Rows[0].Selected = false;
                dataGridViewFunctions.Rows[0].Selected = true;
                dataGridViewFunctions.CurrentCell = dataGridViewFunctions.CurrentRow.Cells[1];
            }
        }

        private AuditRemotingMessageLogSearch GetSearchObject()
        {
            AuditRemotingMessageLogSearch search = new AuditRemotingMessageLogSearch();
            if (comboBoxEvent.SelectedItem!=null)
            {
                search.Event = Convert.ToInt32(comboBoxEvent.SelectedItem);
            }
            else
            {
                // -1 is the value sent when no event is chosen.
                search.Event = -1;
            }
            // When no machine, user, max-records or token value is given, that property keeps
            // whatever default the search object has.
            if (comboBoxMachines.SelectedItem != null)
            {
                search.MachineID = ((GuidName)comboBoxMachines.SelectedItem).ID;
            }
            if (comboBoxUsers.SelectedItem != null)
            {
                search.UserID = ((GuidName)comboBoxUsers.SelectedItem).ID;
            }
            if (textMaxRecords.Text.Length > 0)
            {
                search.MaxRecords = int.Parse(textMaxRecords.Text);
            }
            if (textBoxTokenID.Text.Length > 0)
            {
                search.TokenID = long.Parse(textBoxTokenID.Text);
            }
            search.StartDate = dtStart.Value;
            search.StopDate = DtEnd.Value;
            // The pickers' times are discarded so whole days are searched. Example: a start of day
            // D at 14:20 becomes D 00:00:00, and an end of day E at 09:00 becomes E 23:59:59,
            // which includes all of the end day.
            search.StartDate = search.StartDate.Date;
            search.StopDate = search.StopDate.Date.AddDays(1).AddSeconds(-1);
            return search;
        }

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Only disposes the components container when called from Dispose(), not from the
			// finalizer. The base class always runs last.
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RemotingAuditLog));
            this.panelTop = new System.Windows.Forms.Panel();
            this.buttonClear = new System.Windows.Forms.Button();
            this.textBoxTokenID = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.comboBoxMachines = new System.Windows.Forms.ComboBox();
            this.label7 = new System.Windows.Forms.Label();
            this.comboBoxUsers = new System.Windows.Forms.ComboBox();
            this.label4 = new System.Windows.Forms.Label();
            this.comboBoxEvent = new System.Windows.Forms.ComboBox();
            this.textMaxRecords = new System.Windows.Forms.TextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.butSearch = new System.Windows.Forms.Button();
            this.DtEnd = new System.Windows.Forms.DateTimePicker();
            this.label2 = new System.Windows.Forms.Label();
            this.dtStart = new System.Windows.Forms.DateTimePicker();
            this.label1 = new System.Windows.Forms.Label();
            this.panelMain = new System.Windows.Forms.Panel();
            this.dataGridViewFunctions = new System.Windows.Forms.DataGridView();
            this.ColumnToken = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColumnUserName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColumnMachineName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColumnEntryDate = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColumnEvent = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.panelTop.SuspendLayout();
            this.panelMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewFunctions)).BeginInit();
            this.SuspendLayout();
            // 
            // panelTop
            // 
            this.panelTop.Controls.Add(this.buttonClear);
            this.panelTop.Controls.Add(this.textBoxTokenID);
            this.panelTop.Controls.Add(this.label3);
            this.panelTop.Controls.Add(this.comboBoxMachines);
            this.panelTop.Controls.Add(this.label7);
            this.panelTop.Controls.Add(this.comboBoxUsers);
            this.panelTop.Controls.Add(this.label4);
            this.panelTop.Controls.Add(this.comboBoxEvent);
            this.panelTop.Controls.Add(this.textMaxRecords);
            this.panelTop.Controls.Add(this.label6);
            this.panelTop.Controls.Add(this.label5);
            this.panelTop.Controls.Add(this.butSearch);
            this.panelTop.Controls.Add(this.DtEnd);
            this.panelTop.Controls.Add(this.label2);
            this.panelTop.Controls.Add(this.dtStart);
            this.panelTop.Controls.Add(this.label1);
            resources.ApplyResources(this.panelTop, "panelTop");
            this.panelTop.Name = "panelTop";
            // 
            // buttonClear
            // 
            resources.ApplyResources(this.buttonClear, "buttonClear");
            this.buttonClear.Name = "buttonClear";
            this.buttonClear.Click += new System.EventHandler(this.buttonClear_Click);
            // 
            // textBoxTokenID
            // 
            resources.ApplyResources(this.textBoxTokenID, "textBoxTokenID");
            this.textBoxTokenID.Name = "textBoxTokenID";
            this.textBoxTokenID.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KeyPressedInt);
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // comboBoxMachines
            // 
            this.comboBoxMachines.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboBoxMachines, "comboBoxMachines");
            this.comboBoxMachines.Name = "comboBoxMachines";
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // comboBoxUsers
            // 
            this.comboBoxUsers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboBoxUsers, "comboBoxUsers");
            this.comboBoxUsers.Name = "comboBoxUsers";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // comboBoxEvent
            // 
            this.comboBoxEvent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxEvent.FormattingEnabled = true;
            resources.ApplyResources(this.comboBoxEvent, "comboBoxEvent");
            this.comboBoxEvent.Name = "comboBoxEvent";
            this.comboBoxEvent.Sorted = true;
            // 
            // textMaxRecords
            // 
            resources.ApplyResources(this.textMaxRecords, "textMaxRecords");
            this.textMaxRecords.Name = "textMaxRecords";
            this.textMaxRecords.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KeyPressedInt);
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // butSearch
            // 
            resources.ApplyResources(this.butSearch, "butSearch");
            this.butSearch.Name = "butSearch";
            this.butSearch.Click += new System.EventHandler(this.butSearch_Click);
            // 
            // DtEnd
            // 
            this.DtEnd.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            resources.ApplyResources(this.DtEnd, "DtEnd");
            this.DtEnd.Name = "DtEnd";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // dtStart
            // 
            this.dtStart.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            resources.ApplyResources(this.dtStart, "dtStart");
            this.dtStart.Name = "dtStart";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // panelMain
            // 
            this.panelMain.Controls.Add(this.dataGridViewFunctions);
            resources.ApplyResources(this.panelMain, "panelMain");
            this.panelMain.Name = "panelMain";
            // 
            // dataGridViewFunctions
            // 
            this.dataGridViewFunctions.AllowUserToAddRows = false;
            this.dataGridViewFunctions.AllowUserToDeleteRows = false;
            this.dataGridViewFunctions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridViewFunctions.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.ColumnToken,
            this.ColumnUserName,
            this.ColumnMachineName,
            this.ColumnEntryDate,
            this.ColumnEvent});
            resources.ApplyResources(this.dataGridViewFunctions, "dataGridViewFunctions");
            this.dataGridViewFunctions.MultiSelect = false;
            this.dataGridViewFunctions.Name = "dataGridViewFunctions";
            this.dataGridViewFunctions.ReadOnly = true;
            this.dataGridViewFunctions.RowHeadersVisible = false;
            this.dataGridViewFunctions.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            // 
            // ColumnToken
            // 
            this.ColumnToken.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.ColumnToken, "ColumnToken");
            this.ColumnToken.Name = "ColumnToken";
            this.ColumnToken.ReadOnly = true;
            // 
            // ColumnUserName
            // 
            this.ColumnUserName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.ColumnUserName, "ColumnUserName");
            this.ColumnUserName.Name = "ColumnUserName";
            this.ColumnUserName.ReadOnly = true;
            // 
            // ColumnMachineName
            // 
            this.ColumnMachineName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.ColumnMachineName, "ColumnMachineName");
            this.ColumnMachineName.Name = "ColumnMachineName";
            this.ColumnMachineName.ReadOnly = true;
            // 
            // ColumnEntryDate
            // 
            this.ColumnEntryDate.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.ColumnEntryDate, "ColumnEntryDate");
            this.ColumnEntryDate.Name = "ColumnEntryDate";
            this.ColumnEntryDate.ReadOnly = true;
            // 
            // ColumnEvent
            // 
            this.ColumnEvent.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(this.ColumnEvent, "ColumnEvent");
            this.ColumnEvent.Name = "ColumnEvent";
            this.ColumnEvent.ReadOnly = true;
            // 
            // RemotingAuditLog
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panelMain);
            this.Controls.Add(this.panelTop);
            this.Name = "RemotingAuditLog";
            this.Load += new System.EventHandler(this.RemotingAuditLog_Load);
            this.panelTop.ResumeLayout(false);
            this.panelTop.PerformLayout();
            this.panelMain.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewFunctions)).EndInit();
            this.ResumeLayout(false);

		}
		#endregion
	}
}
