/*
 * Lets a user filter a log of remote function calls by function, user, machine, token, record
 * limit and date range, then drill down through three linked grids. On load, the function combo is
 * filled by reflection over the IRemotedDataAccess interface, and the user and machine combos are
 * filled from the application object's remote data access. Search turns the filter controls into a
 * search object and fills the top grid, one row per log entry. Selecting a top row fills the
 * detail grid for that entry, and selecting a detail row fills the name/value grid. Each row's Tag
 * holds the display object that the next level reads, so rows must keep their Tag set.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
   public class RemotingFunctionLogViewer : Form
   {
      #region Constructors
      /// <summary>
      /// Sets up context help for this form from the help file and topic constants, shown as a
      /// topic, and keeps the icon and application object. The application object is used later by
      /// every data query.
      /// </summary>
      public RemotingFunctionLogViewer( Icon icon, clsApplicationObject AppObject )
      {
         InitializeComponent();
         hpHelpProvider = new HelpProvider();
         HelpButton = true;
         hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
         hpHelpProvider.SetHelpKeyword( this, HELP_FILE_TOPIC );
         hpHelpProvider.SetHelpNavigator( this, System.Windows.Forms.HelpNavigator.Topic );
         hpHelpProvider.SetShowHelp( this, true );
         Icon = icon;
         this.m_oAppObject = AppObject;
      }
      #endregion

      #region Private Methods
      /// <summary>
      /// Fills the three filter combos before the form is shown. The function list needs no server
      /// call, while users and machines each make one remote call.
      /// </summary>
      private void RemotingFunctionLog_Load( object sender, EventArgs e )
      {
         LoadFunctions();
         LoadUsers();
         LoadMachines();
      }

      /// <summary>
      /// Runs the same search as filling the grids anew; any earlier results and details are
      /// cleared first.
      /// </summary>
      private void butSearch_Click( object sender, EventArgs e )
      {
         Search();
      }

      /// <summary>
      /// Rejects any key that would leave the box text unparseable as an int, so only digits within
      /// int range get in. Backspace (char 8) is always let through. The key is tested where it is
      /// typed, at the caret over any selection; a lone minus sign fails to parse.
      /// </summary>
      private void KeyPressedInt( object sender, KeyPressEventArgs e )
      {
         TextBox txt = (TextBox)sender;
         if ( e.KeyChar != (char)8 )
         {
            // Builds the text as it would look after the key. For example, text "12" with the
            // caret at the end and "3" typed gives "123", which parses and is kept, while typing
            // "a" gives "12a", which fails and the key is dropped. The token box uses this filter
            // too, so only token values within int range can be typed there.
            string strVal = txt.Text.Remove( txt.SelectionStart, txt.SelectionLength ).Insert( txt.SelectionStart, e.KeyChar.ToString() );
            try
            {
               int.Parse( strVal );
            }
            catch
            {
               e.Handled = true;
            }
         }
      }

      /// <summary>
      /// Resets the combos to no selection and empties the token box, so the next search leaves
      /// those filters unset. The dates and the max-records box keep their values.
      /// </summary>
      private void buttonClear_Click( object sender, EventArgs e )
      {
         ClearDataGrids();
         comboBoxFunctions.SelectedIndex = -1;
         comboBoxMachines.SelectedIndex = -1;
         comboBoxUsers.SelectedIndex = -1;
         textBoxTokenID.Text = "";
      }

      /// <summary>
      /// Type.GetMethods on an interface type returns only the methods declared on that interface,
      /// not those of interfaces it extends. Overloads share a name, so the SortedList keeps each
      /// name once and yields them in key order.
      /// </summary>
      private void LoadFunctions()
      {
         this.comboBoxFunctions.BeginUpdate();
         this.comboBoxFunctions.Items.Clear();
         MethodInfo[] Methods = typeof( IRemotedDataAccess ).GetMethods();
         SortedList<string, string> sortedFunctions = new SortedList<string, string>();
         foreach ( MethodInfo method in Methods )
         {
            if ( !sortedFunctions.ContainsKey( method.Name ) )
               sortedFunctions.Add( method.Name, method.Name );
         }
			foreach(KeyValuePair<string, string> pair in sortedFunctions)
         {
            this.comboBoxFunctions.Items.Add( pair.Value );
         }
         this.comboBoxFunctions.EndUpdate();
      }
      /// <summary>
      /// Items are the GuidName objects themselves, so GetSearchObject can read the ID back from
      /// the selected item.
      /// </summary>
      private void LoadUsers()
      {
         this.comboBoxUsers.BeginUpdate();
         this.comboBoxUsers.Items.Clear();
         foreach ( GuidName user in m_oAppObject.RemoteDataAccessSQL.GetLimitedUserList() )
         {
            this.comboBoxUsers.Items.Add( user );
         }
         this.comboBoxUsers.EndUpdate();

      }
      private void LoadMachines()
      {
         this.comboBoxMachines.BeginUpdate();
         this.comboBoxMachines.Items.Clear();
         foreach ( GuidName machine in m_oAppObject.RemoteDataAccessSQL.GetLimitedMachineList() )
         {
            this.comboBoxMachines.Items.Add( machine );
         }
         this.comboBoxMachines.EndUpdate();
      }
      /// <summary>
      /// Clears all three grids before adding rows, so results from an earlier search never mix
      /// with new ones.
      /// </summary>
      private void Search()
      {
         ClearDataGrids();
         FunctionRemotingMessageLogSearch search = GetSearchObject();
         foreach ( FunctionRemotingMessageLogDisplay display in m_oAppObject.RemoteDataAccessSQL.GetRemotingMessageLogForDisplay( search ) )
         {
            int newRow = dataGridViewFunctions.Rows.Add();
            DataGridViewRow row = dataGridViewFunctions.Rows[newRow];

            row.Cells[ColumnToken.Index].Value = display.TokenID.ToString();
            row.Cells[ColumnUserName.Index].Value = display.UserName;
            row.Cells[ColumnMachineName.Index].Value = display.MachineName;
            row.Cells[ColumnFunctionName.Index].Value = display.MethodName;
            row.Cells[ColumnEntryDate.Index].Value = display.EntryDate.ToString();
            // The Tag carries the display object, and its ID is what the selection handler passes
            // to LoadFunctionDetails.
            row.Tag = display;
         }
         // Making the first row selected and current lets the selection handler see it as the
         // current row and load its details, so the detail grid is filled without a click.
         if ( dataGridViewFunctions.Rows.Count > 0 )
         {
            dataGridViewFunctions.Rows[0].Selected = false;
            dataGridViewFunctions.Rows[0].Selected = true;
            dataGridViewFunctions.CurrentCell = dataGridViewFunctions.CurrentRow.Cells[1]; // the 2nd column
         }
      }
      /// <summary>
      /// Each filter is set only when its control has a value; an empty combo or box leaves that
      /// field unset.
      /// </summary>
      private FunctionRemotingMessageLogSearch GetSearchObject()
      {
         FunctionRemotingMessageLogSearch search = new FunctionRemotingMessageLogSearch();
         if ( comboBoxFunctions.SelectedItem != null )
            search.MethodName = (string)( comboBoxFunctions.SelectedItem );
         if ( comboBoxMachines.SelectedItem != null )
            search.MachineID = ( (GuidName)( comboBoxMachines.SelectedItem ) ).ID;
         if ( comboBoxUsers.SelectedItem != null )
            search.UserID = ( (GuidName)( comboBoxUsers.SelectedItem ) ).ID;
         if ( textMaxRecords.Text.Length > 0 )
            search.MaxRecords = int.Parse( textMaxRecords.Text );
         if ( textBoxTokenID.Text.Length > 0 )
            search.TokenID = long.Parse( textBoxTokenID.Text );
         search.StartDate = dtStart.Value;
         search.StopDate = DtEnd.Value;
         // The start is cut to midnight, so the whole first day is included.
         search.StartDate = search.StartDate.Date;
         // The end becomes the last second of its day. For example, an end of 5 March 14:20
         // becomes 5 March 00:00, then 6 March 00:00, then 5 March 23:59:59.
         search.StopDate = search.StopDate.Date.AddDays( 1 ).AddSeconds( -1 );
         return search;
      }
      /// <summary>
      /// Fills the name/value grid from one detail record's DetailData. Each row's Tag holds the
      /// DetailData item that the view actions open.
      /// </summary>
      private void LoadFunctionDetails( BaseRemotingMessageLogDetailDisplay display )
      {
         dataGridViewFunctionNameValue.Rows.Clear();
         foreach ( DetailData data in display.DetailData )
         {
            int newRow = dataGridViewFunctionNameValue.Rows.Add();
            DataGridViewRow row = dataGridViewFunctionNameValue.Rows[newRow];

            row.Cells[ColumnDetailName.Index].Value = data.Name;
            row.Cells[ColumnDetailValue.Index].Value = data.Value;
            row.Tag = data;
         }
         if ( dataGridViewFunctionNameValue.Rows.Count > 0 )
         {
            dataGridViewFunctionNameValue.Rows[0].Selected = false;
            dataGridViewFunctionNameValue.Rows[0].Selected = true;
            dataGridViewFunctionNameValue.CurrentCell = dataGridViewFunctionNameValue.CurrentRow.Cells[1]; // the 2nd column
         }
      }
      /// <summary>
      /// Clears both lower grids first, so name/value rows from the previously chosen entry do not
      /// stay when the new entry has no details. The size column shows DetailData.Size for each
      /// record.
      /// </summary>
      private void LoadFunctionDetails( int ID )
      {
         dataGridViewFunctionDetail.Rows.Clear();
         dataGridViewFunctionNameValue.Rows.Clear();
         foreach ( BaseRemotingMessageLogDetailDisplay display in m_oAppObject.RemoteDataAccessSQL.GetRemotingMessageLogDetailForDisplay( ID ) )
         {
            int newRow = dataGridViewFunctionDetail.Rows.Add();
            DataGridViewRow row = dataGridViewFunctionDetail.Rows[newRow];

            row.Cells[ColumnDetailTime.Index].Value = display.EntryTime.ToString();
            row.Cells[ColumnDetailType.Index].Value = display.RemotingMessageLogType.ToString();
            row.Cells[ColumnDetailSize.Index].Value = display.DetailData.Size.ToString();
            row.Tag = display;
         }
         if ( dataGridViewFunctionDetail.Rows.Count > 0 )
         {
            dataGridViewFunctionDetail.Rows[0].Selected = false;
            dataGridViewFunctionDetail.Rows[0].Selected = true;
            dataGridViewFunctionDetail.CurrentCell = dataGridViewFunctionDetail.CurrentRow.Cells[1]; // the 2nd column
         }

      }
      /// <summary>
      /// Empties the grids from the lowest level up to the top grid.
      /// </summary>
      private void ClearDataGrids()
      {
         dataGridViewFunctionDetail.Rows.Clear();
         dataGridViewFunctionNameValue.Rows.Clear();
         dataGridViewFunctions.Rows.Clear();
      }

      /// <summary>
      /// The Tag stored by Search is read through its base display type to get the entry ID. With
      /// no current row, both lower grids are emptied so they never show details of a row that is
      /// gone.
      /// </summary>
      private void dataGridViewFunctions_SelectionChanged( object sender, EventArgs e )
      {
         if ( dataGridViewFunctions.CurrentRow != null )
         {
            DataGridViewRow row = dataGridViewFunctions.CurrentRow;
            if ( row.Tag != null )
            {
               BaseRemotingMessageLogDisplay display = (BaseRemotingMessageLogDisplay)row.Tag;
               this.LoadFunctionDetails( display.ID );
            }
         }
         else
         {
            dataGridViewFunctionDetail.Rows.Clear();
            dataGridViewFunctionNameValue.Rows.Clear();
         }
      }

      /// <summary>
      /// Second level of the drill-down: the current detail row's Tag supplies the name/value
      /// pairs. With no current row, the name/value grid is emptied.
      /// </summary>
      private void dataGridViewFunctionDetail_SelectionChanged( object sender, EventArgs e )
      {
         if ( dataGridViewFunctionDetail.CurrentRow != null )
         {
            DataGridViewRow row = dataGridViewFunctionDetail.CurrentRow;
            if ( row.Tag != null )
            {
               BaseRemotingMessageLogDetailDisplay display = (BaseRemotingMessageLogDetailDisplay)row.Tag;
               this.LoadFunctionDetails( display );
            }
         }
         else
         {
            dataGridViewFunctionNameValue.Rows.Clear();
         }
      }

      /// <summary>
      /// Opens a modal dialog, owned by this form and using its icon, for the current name/value
      /// row. It does nothing when no row is current or the row has no Tag.
      /// </summary>
      private void toolStripButtonViewDetail_Click( object sender, EventArgs e )
      {
         if ( dataGridViewFunctionNameValue.CurrentRow != null )
         {
            if ( dataGridViewFunctionNameValue.CurrentRow.Tag != null )
            {
               DetailData data = (DetailData)dataGridViewFunctionNameValue.CurrentRow.Tag;
               RemotingAuditFunctionDetail frm = new RemotingAuditFunctionDetail( this.Icon, data.Name, data.Value );
               frm.ShowDialog( this );
            }
         }
      }

      /// <summary>
      /// Does the same as the toolbar button. It reads CurrentRow rather than the row index of the
      /// clicked cell.
      /// </summary>
      private void dataGridViewFunctionNameValue_CellDoubleClick( object sender, DataGridViewCellEventArgs e )
      {
         if ( dataGridViewFunctionNameValue.CurrentRow != null )
         {
            if ( dataGridViewFunctionNameValue.CurrentRow.Tag != null )
            {
               DetailData data = (DetailData)dataGridViewFunctionNameValue.CurrentRow.Tag;
               RemotingAuditFunctionDetail frm = new RemotingAuditFunctionDetail( this.Icon, data.Name, data.Value );
               frm.ShowDialog( this );
            }
         }
      }
      #endregion

      #region Private Methods
      /// <summary>
      /// Disposes the designer's component container, if one was created, before the base form.
      /// </summary>
      protected override void Dispose( bool disposing )
      {
         if (disposing && (components != null))
         {
            components.Dispose();
         }
         base.Dispose( disposing );
      }

      /// <summary>
      /// Creates the controls, applies their layout and text from the form's resources, and hooks
      /// up the events. These are Load, the search and clear buttons, KeyPressedInt on the token
      /// and max-records boxes, SelectionChanged on the top and detail grids, and the double-click
      /// and toolbar click for the name/value grid. The combos use DropDownList, so only loaded
      /// items can be picked.
      /// </summary>
      private void InitializeComponent()
      {
         System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RemotingFunctionLogViewer));
         this.panelTop = new System.Windows.Forms.Panel();
         this.buttonClear = new System.Windows.Forms.Button();
         this.textBoxTokenID = new System.Windows.Forms.TextBox();
         this.label3 = new System.Windows.Forms.Label();
         this.comboBoxMachines = new System.Windows.Forms.ComboBox();
         this.label7 = new System.Windows.Forms.Label();
         this.comboBoxUsers = new System.Windows.Forms.ComboBox();
         this.label4 = new System.Windows.Forms.Label();
         this.comboBoxFunctions = new System.Windows.Forms.ComboBox();
         this.textMaxRecords = new System.Windows.Forms.TextBox();
         this.label6 = new System.Windows.Forms.Label();
         this.label5 = new System.Windows.Forms.Label();
         this.butSearch = new System.Windows.Forms.Button();
         this.DtEnd = new System.Windows.Forms.DateTimePicker();
         this.label2 = new System.Windows.Forms.Label();
         this.dtStart = new System.Windows.Forms.DateTimePicker();
         this.label1 = new System.Windows.Forms.Label();
         this.panelFunctions = new System.Windows.Forms.Panel();
         this.dataGridViewFunctions = new System.Windows.Forms.DataGridView();
         this.ColumnToken = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.ColumnUserName = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.ColumnMachineName = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.ColumnEntryDate = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.ColumnFunctionName = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.splitterMain = new System.Windows.Forms.Splitter();
         this.panelFunctionDetail = new System.Windows.Forms.Panel();
         this.dataGridViewFunctionNameValue = new System.Windows.Forms.DataGridView();
         this.ColumnDetailName = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.ColumnDetailValue = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.toolStrip1 = new System.Windows.Forms.ToolStrip();
         this.toolStripButtonViewDetail = new System.Windows.Forms.ToolStripButton();
         this.splitter1 = new System.Windows.Forms.Splitter();
         this.panelFunctionDetailList = new System.Windows.Forms.Panel();
         this.dataGridViewFunctionDetail = new System.Windows.Forms.DataGridView();
         this.ColumnDetailTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.ColumnDetailType = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.ColumnDetailSize = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.dataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.dataGridViewTextBoxColumn5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.dataGridViewTextBoxColumn6 = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.dataGridViewTextBoxColumn7 = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.dataGridViewTextBoxColumn8 = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.dataGridViewTextBoxColumn9 = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.dataGridViewTextBoxColumn10 = new System.Windows.Forms.DataGridViewTextBoxColumn();
         this.panelTop.SuspendLayout();
         this.panelFunctions.SuspendLayout();
         ((System.ComponentModel.ISupportInitialize)(this.dataGridViewFunctions)).BeginInit();
         this.panelFunctionDetail.SuspendLayout();
         ((System.ComponentModel.ISupportInitialize)(this.dataGridViewFunctionNameValue)).BeginInit();
         this.toolStrip1.SuspendLayout();
         this.panelFunctionDetailList.SuspendLayout();
         ((System.ComponentModel.ISupportInitialize)(this.dataGridViewFunctionDetail)).BeginInit();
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
         this.panelTop.Controls.Add(this.comboBoxFunctions);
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
         // comboBoxFunctions
         // 
         this.comboBoxFunctions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
         this.comboBoxFunctions.FormattingEnabled = true;
         resources.ApplyResources(this.comboBoxFunctions, "comboBoxFunctions");
         this.comboBoxFunctions.Name = "comboBoxFunctions";
         this.comboBoxFunctions.Sorted = true;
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
         // panelFunctions
         // 
         this.panelFunctions.Controls.Add(this.dataGridViewFunctions);
         resources.ApplyResources(this.panelFunctions, "panelFunctions");
         this.panelFunctions.Name = "panelFunctions";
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
            this.ColumnFunctionName});
         resources.ApplyResources(this.dataGridViewFunctions, "dataGridViewFunctions");
         this.dataGridViewFunctions.MultiSelect = false;
         this.dataGridViewFunctions.Name = "dataGridViewFunctions";
         this.dataGridViewFunctions.ReadOnly = true;
         this.dataGridViewFunctions.RowHeadersVisible = false;
         this.dataGridViewFunctions.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
         this.dataGridViewFunctions.SelectionChanged += new System.EventHandler(this.dataGridViewFunctions_SelectionChanged);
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
         // ColumnFunctionName
         // 
         this.ColumnFunctionName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
         resources.ApplyResources(this.ColumnFunctionName, "ColumnFunctionName");
         this.ColumnFunctionName.Name = "ColumnFunctionName";
         this.ColumnFunctionName.ReadOnly = true;
         // 
         // splitterMain
         // 
         resources.ApplyResources(this.splitterMain, "splitterMain");
         this.splitterMain.Name = "splitterMain";
         this.splitterMain.TabStop = false;
         // 
         // panelFunctionDetail
         // 
         this.panelFunctionDetail.Controls.Add(this.dataGridViewFunctionNameValue);
         this.panelFunctionDetail.Controls.Add(this.toolStrip1);
         this.panelFunctionDetail.Controls.Add(this.splitter1);
         this.panelFunctionDetail.Controls.Add(this.panelFunctionDetailList);
         resources.ApplyResources(this.panelFunctionDetail, "panelFunctionDetail");
         this.panelFunctionDetail.Name = "panelFunctionDetail";
         // 
         // dataGridViewFunctionNameValue
         // 
         this.dataGridViewFunctionNameValue.AllowUserToAddRows = false;
         this.dataGridViewFunctionNameValue.AllowUserToDeleteRows = false;
         this.dataGridViewFunctionNameValue.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
         this.dataGridViewFunctionNameValue.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.ColumnDetailName,
            this.ColumnDetailValue});
         resources.ApplyResources(this.dataGridViewFunctionNameValue, "dataGridViewFunctionNameValue");
         this.dataGridViewFunctionNameValue.MultiSelect = false;
         this.dataGridViewFunctionNameValue.Name = "dataGridViewFunctionNameValue";
         this.dataGridViewFunctionNameValue.ReadOnly = true;
         this.dataGridViewFunctionNameValue.RowHeadersVisible = false;
         this.dataGridViewFunctionNameValue.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
         this.dataGridViewFunctionNameValue.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridViewFunctionNameValue_CellDoubleClick);
         // 
         // ColumnDetailName
         // 
         this.ColumnDetailName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
         resources.ApplyResources(this.ColumnDetailName, "ColumnDetailName");
         this.ColumnDetailName.Name = "ColumnDetailName";
         this.ColumnDetailName.ReadOnly = true;
         // 
         // ColumnDetailValue
         // 
         this.ColumnDetailValue.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
         resources.ApplyResources(this.ColumnDetailValue, "ColumnDetailValue");
         this.ColumnDetailValue.Name = "ColumnDetailValue";
         this.ColumnDetailValue.ReadOnly = true;
         // 
         // toolStrip1
         // 
         this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonViewDetail});
         resources.ApplyResources(this.toolStrip1, "toolStrip1");
         this.toolStrip1.Name = "toolStrip1";
         // 
         // toolStripButtonViewDetail
         // 
         resources.ApplyResources(this.toolStripButtonViewDetail, "toolStripButtonViewDetail");
         this.toolStripButtonViewDetail.Name = "toolStripButtonViewDetail";
         this.toolStripButtonViewDetail.Click += new System.EventHandler(this.toolStripButtonViewDetail_Click);
         // 
         // splitter1
         // 
         resources.ApplyResources(this.splitter1, "splitter1");
         this.splitter1.Name = "splitter1";
         this.splitter1.TabStop = false;
         // 
         // panelFunctionDetailList
         // 
         this.panelFunctionDetailList.Controls.Add(this.dataGridViewFunctionDetail);
         resources.ApplyResources(this.panelFunctionDetailList, "panelFunctionDetailList");
         this.panelFunctionDetailList.Name = "panelFunctionDetailList";
         // 
         // dataGridViewFunctionDetail
         // 
         this.dataGridViewFunctionDetail.AllowUserToAddRows = false;
         this.dataGridViewFunctionDetail.AllowUserToDeleteRows = false;
         this.dataGridViewFunctionDetail.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
         this.dataGridViewFunctionDetail.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.ColumnDetailTime,
            this.ColumnDetailType,
            this.ColumnDetailSize});
         resources.ApplyResources(this.dataGridViewFunctionDetail, "dataGridViewFunctionDetail");
         this.dataGridViewFunctionDetail.MultiSelect = false;
         this.dataGridViewFunctionDetail.Name = "dataGridViewFunctionDetail";
         this.dataGridViewFunctionDetail.ReadOnly = true;
         this.dataGridViewFunctionDetail.RowHeadersVisible = false;
         this.dataGridViewFunctionDetail.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
         this.dataGridViewFunctionDetail.SelectionChanged += new System.EventHandler(this.dataGridViewFunctionDetail_SelectionChanged);
         // 
         // ColumnDetailTime
         // 
         this.ColumnDetailTime.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
         resources.ApplyResources(this.ColumnDetailTime, "ColumnDetailTime");
         this.ColumnDetailTime.Name = "ColumnDetailTime";
         this.ColumnDetailTime.ReadOnly = true;
         // 
         // ColumnDetailType
         // 
         resources.ApplyResources(this.ColumnDetailType, "ColumnDetailType");
         this.ColumnDetailType.Name = "ColumnDetailType";
         this.ColumnDetailType.ReadOnly = true;
         // 
         // ColumnDetailSize
         // 
         this.ColumnDetailSize.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
         resources.ApplyResources(this.ColumnDetailSize, "ColumnDetailSize");
         this.ColumnDetailSize.Name = "ColumnDetailSize";
         this.ColumnDetailSize.ReadOnly = true;
         // 
         // dataGridViewTextBoxColumn1
         // 
         this.dataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
         resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
         this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
         this.dataGridViewTextBoxColumn1.ReadOnly = true;
         // 
         // dataGridViewTextBoxColumn2
         // 
         this.dataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
         resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
         this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
         this.dataGridViewTextBoxColumn2.ReadOnly = true;
         // 
         // dataGridViewTextBoxColumn3
         // 
         this.dataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
         resources.ApplyResources(this.dataGridViewTextBoxColumn3, "dataGridViewTextBoxColumn3");
         this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
         this.dataGridViewTextBoxColumn3.ReadOnly = true;
         // 
         // dataGridViewTextBoxColumn4
         // 
         this.dataGridViewTextBoxColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
         resources.ApplyResources(this.dataGridViewTextBoxColumn4, "dataGridViewTextBoxColumn4");
         this.dataGridViewTextBoxColumn4.Name = "dataGridViewTextBoxColumn4";
         this.dataGridViewTextBoxColumn4.ReadOnly = true;
         // 
         // dataGridViewTextBoxColumn5
         // 
         this.dataGridViewTextBoxColumn5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
         resources.ApplyResources(this.dataGridViewTextBoxColumn5, "dataGridViewTextBoxColumn5");
         this.dataGridViewTextBoxColumn5.Name = "dataGridViewTextBoxColumn5";
         this.dataGridViewTextBoxColumn5.ReadOnly = true;
         // 
         // dataGridViewTextBoxColumn6
         // 
         this.dataGridViewTextBoxColumn6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
         resources.ApplyResources(this.dataGridViewTextBoxColumn6, "dataGridViewTextBoxColumn6");
         this.dataGridViewTextBoxColumn6.Name = "dataGridViewTextBoxColumn6";
         this.dataGridViewTextBoxColumn6.ReadOnly = true;
         // 
         // dataGridViewTextBoxColumn7
         // 
         this.dataGridViewTextBoxColumn7.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
         resources.ApplyResources(this.dataGridViewTextBoxColumn7, "dataGridViewTextBoxColumn7");
         this.dataGridViewTextBoxColumn7.Name = "dataGridViewTextBoxColumn7";
         this.dataGridViewTextBoxColumn7.ReadOnly = true;
         // 
         // dataGridViewTextBoxColumn8
         // 
         this.dataGridViewTextBoxColumn8.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
         resources.ApplyResources(this.dataGridViewTextBoxColumn8, "dataGridViewTextBoxColumn8");
         this.dataGridViewTextBoxColumn8.Name = "dataGridViewTextBoxColumn8";
         this.dataGridViewTextBoxColumn8.ReadOnly = true;
         // 
         // dataGridViewTextBoxColumn9
         // 
         this.dataGridViewTextBoxColumn9.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
         resources.ApplyResources(this.dataGridViewTextBoxColumn9, "dataGridViewTextBoxColumn9");
         this.dataGridViewTextBoxColumn9.Name = "dataGridViewTextBoxColumn9";
         this.dataGridViewTextBoxColumn9.ReadOnly = true;
         // 
         // dataGridViewTextBoxColumn10
         // 
         this.dataGridViewTextBoxColumn10.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
         resources.ApplyResources(this.dataGridViewTextBoxColumn10, "dataGridViewTextBoxColumn10");
         this.dataGridViewTextBoxColumn10.Name = "dataGridViewTextBoxColumn10";
         this.dataGridViewTextBoxColumn10.ReadOnly = true;
         // 
         // RemotingFunctionLogViewer
         // 
         resources.ApplyResources(this, "$this");
         this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
         this.Controls.Add(this.panelFunctionDetail);
         this.Controls.Add(this.splitterMain);
         this.Controls.Add(this.panelFunctions);
         this.Controls.Add(this.panelTop);
         this.Name = "RemotingFunctionLogViewer";
         this.Load += new System.EventHandler(this.RemotingFunctionLog_Load);
         this.panelTop.ResumeLayout(false);
         this.panelTop.PerformLayout();
         this.panelFunctions.ResumeLayout(false);
         ((System.ComponentModel.ISupportInitialize)(this.dataGridViewFunctions)).EndInit();
         this.panelFunctionDetail.ResumeLayout(false);
         this.panelFunctionDetail.PerformLayout();
         ((System.ComponentModel.ISupportInitialize)(this.dataGridViewFunctionNameValue)).EndInit();
         this.toolStrip1.ResumeLayout(false);
         this.toolStrip1.PerformLayout();
         this.panelFunctionDetailList.ResumeLayout(false);
         ((System.ComponentModel.ISupportInitialize)(this.dataGridViewFunctionDetail)).EndInit();
         this.ResumeLayout(false);

      }
      #endregion

      #region Private Data
      /// <summary>
      /// Created in the constructor rather than in InitializeComponent.
      /// </summary>
      private HelpProvider hpHelpProvider;
      /// <summary>
      /// Required designer variable.
      /// </summary>
		private IContainer components;
      private Panel panelTop;
      private Panel panelFunctions;
      /// <summary>
      /// Top-level result grid, with one row per log entry.
      /// </summary>
      private DataGridView dataGridViewFunctions;
      private Splitter splitterMain;
      private Panel panelFunctionDetail;
      private TextBox textMaxRecords;
      private Label label6;
      private Label label5;
      private Button butSearch;
      private DateTimePicker DtEnd;
      private Label label2;
      private DateTimePicker dtStart;
      private Label label1;
      private ComboBox comboBoxMachines;
      private Label label7;
      private ComboBox comboBoxUsers;
      private Label label4;
      private ComboBox comboBoxFunctions;
      private Splitter splitter1;
      private Panel panelFunctionDetailList;
      /// <summary>
      /// Middle grid, filled by LoadFunctionDetails(int) for the selected entry.
      /// </summary>
      private DataGridView dataGridViewFunctionDetail;
      /// <summary>
      /// Lowest grid, with the name/value pairs of the selected detail record.
      /// </summary>
      private DataGridView dataGridViewFunctionNameValue;
      private DataGridViewTextBoxColumn ColumnDetailName;
      private DataGridViewTextBoxColumn ColumnDetailValue;
      private ToolStrip toolStrip1;
      private ToolStripButton toolStripButtonViewDetail;
      private DataGridViewTextBoxColumn ColumnDetailTime;
      private DataGridViewTextBoxColumn ColumnDetailType;
      private DataGridViewTextBoxColumn ColumnDetailSize;
      private TextBox textBoxTokenID;
      private Label label3;
      private DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
      private DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
      private DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
      private DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;
      private DataGridViewTextBoxColumn dataGridViewTextBoxColumn5;
      private DataGridViewTextBoxColumn dataGridViewTextBoxColumn6;
      private DataGridViewTextBoxColumn dataGridViewTextBoxColumn7;
      private DataGridViewTextBoxColumn dataGridViewTextBoxColumn8;
      private DataGridViewTextBoxColumn dataGridViewTextBoxColumn9;
      /// <summary>
      /// Search writes cells through each column's Index, so reordering these columns keeps values
      /// in the right cells.
      /// </summary>
      private DataGridViewTextBoxColumn ColumnToken;
      private DataGridViewTextBoxColumn ColumnUserName;
      private DataGridViewTextBoxColumn ColumnMachineName;
      private DataGridViewTextBoxColumn ColumnEntryDate;
      private DataGridViewTextBoxColumn ColumnFunctionName;
      private Button buttonClear;
      private DataGridViewTextBoxColumn dataGridViewTextBoxColumn10;
      /// <summary>
      /// Help file and topic that the constructor hands to the help provider.
      /// </summary>
      private const string HELP_FILE_NAME = "CenterPoint.chm";
      private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Server_Logs.htm";
      /// <summary>
      /// Source of the remote data access used for the user and machine lists, the log search and
      /// the entry details.
      /// </summary>
      private clsApplicationObject m_oAppObject;
      #endregion
   }
}
