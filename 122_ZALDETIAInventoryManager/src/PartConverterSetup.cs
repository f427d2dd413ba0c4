/*
 * Lets the user pick a source inventory item and edit the items it converts to, each with a
 * factor. Picking the source, by typing a code and pressing Enter or by the search button, loads
 * its conversion rows into a DataTable through a data adapter. The table is bound to the grid, and
 * row-change events on it enable Apply. A small search button floats over first-column cells so a
 * target item can be chosen by search, and leaving a cell validates that row by setting column
 * errors. Apply and OK write the table back through the same adapter, refusing while a live row
 * has errors, and unsaved edits prompt before a new source replaces them.
 */
namespace ZALDETIA.InventoryManager
{
	using System;
	using System.Drawing;
	using System.Data;
	using System.Data.SqlClient;
	using System.ComponentModel;
	using System.Windows.Forms;
	using System.Security.Permissions;
	using System.Collections.Generic;

	using ZALDETIA.Errorhandler;
	using ZALDETIA.ApplicationObject;

	/// <summary>
	/// Summary description for PartConverterSetup.
	/// </summary>
	public class PartConverterSetup : System.Windows.Forms.Form
    {
        /// <summary>
        /// Help file and topic that F1 help on the form opens; both are attached in the
        /// constructor.
        /// </summary>
        private const string HELP_FILE_NAME = "CalnoVio.chm";
        private const string HELP_FILE_TOPIC = "CalnoVio/Intro_to_CalnoVio/Introduction_to_CalnoVio.htm";

        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox tPartNumber;
        private System.Windows.Forms.DataGrid dgTable;
        private System.Windows.Forms.TextBox tDescription;
        private System.Windows.Forms.Button btnApply;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnSearch;
        private System.Windows.Forms.Button btnSearchCell;
        private System.Windows.Forms.ContextMenu contextMenu1;
        private System.Windows.Forms.MenuItem menuItemDeleteRow;
        private System.ComponentModel.Container components;

        /// <summary>
        /// m_oConvertFromItem is the source item whose conversions are shown; it is null until a
        /// lookup succeeds, and SaveData refuses to run without it.
        /// </summary>
        private ApplicationObject		m_oAppObject;
        private clsApplicationObject	m_oClsAppObject;
        private SqlConnection			m_oDbConnection;
        /// <summary>
        /// m_oDbDataAdapter is the adapter from the latest GetDataTable call; SaveData calls Update
        /// on it, so it must belong to the table currently bound.
        /// </summary>
        private SqlDataAdapter			m_oDbDataAdapter;
        private DataTable				m_oDataTable;
        private InventoryItem			m_oConvertFromItem;
        private DataGridTableStyle		m_oGridTableStyle;
        /// <summary>
        /// m_oValidateCell is the first-column cell last put under the floating button;
        /// ValidatePrevCell checks the row it names.
        /// </summary>
        private DataGridCell			m_oValidateCell;
        private Rectangle				m_oRect;
        /// <summary>
        /// m_iColWidth is the width given to each of the two visible grid columns; it is -1 until
        /// KeepColumnWidth first computes it.
        /// </summary>
        private int						m_iColWidth;

        private ZALDETIA.SchedulerNET.SchedulerConfiguration	m_oSchedulerConfig;
        private ZALDETIA.SchedulerNET.BaseDataAccess         m_oDataAccess;

		protected override void Dispose(bool disposing)
        {
			if (disposing)
            {
				if (this.components != null)
					this.components.Dispose();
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
            System.Resources.ResourceManager Resources = new System.Resources.ResourceManager(typeof(PartConverterSetup));
            this.label1 = new System.Windows.Forms.Label();
            this.tPartNumber = new System.Windows.Forms.TextBox();
            this.dgTable = new System.Windows.Forms.DataGrid();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.tDescription = new System.Windows.Forms.TextBox();
            this.btnApply = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnSearch = new System.Windows.Forms.Button();
            this.btnSearchCell = new System.Windows.Forms.Button();
            this.contextMenu1 = new System.Windows.Forms.ContextMenu();
            this.menuItemDeleteRow = new System.Windows.Forms.MenuItem();
            ((System.ComponentModel.ISupportInitialize)(this.dgTable)).BeginInit();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(8, 8);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(76, 16);
            this.label1.TabIndex = 0;
            this.label1.Text = "Convert from:";
            // 
            // tPartNumber
            // 
            this.tPartNumber.Location = new System.Drawing.Point(88, 8);
            this.tPartNumber.Name = "tPartNumber";
            this.tPartNumber.Size = new System.Drawing.Size(208, 20);
            this.tPartNumber.TabIndex = 0;
            this.tPartNumber.Text = "";
            this.tPartNumber.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.tPartNumber_KeyPress);
            // 
            // dgTable
            // 
            this.dgTable.CaptionVisible = false;
            this.dgTable.DataMember = "";
            this.dgTable.HeaderFont = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.dgTable.HeaderForeColor = System.Drawing.SystemColors.ControlText;
            this.dgTable.Location = new System.Drawing.Point(8, 100);
            this.dgTable.Name = "dgTable";
            this.dgTable.PreferredRowHeight = 20;
            this.dgTable.RowHeaderWidth = 20;
            this.dgTable.Size = new System.Drawing.Size(312, 184);
            this.dgTable.TabIndex = 2;
            this.dgTable.MouseDown += new System.Windows.Forms.MouseEventHandler(this.dgTable_MouseDown);
            this.dgTable.CurrentCellChanged += new System.EventHandler(this.dgTable_CurrentCellChanged);
            this.dgTable.Leave += new System.EventHandler(this.dgTable_Leave);
            this.dgTable.Paint += new System.Windows.Forms.PaintEventHandler(this.dgTable_Paint);
            this.dgTable.Scroll += new System.EventHandler(this.dgTable_Scroll);
            this.dgTable.Enter += new System.EventHandler(this.dgTable_Enter);
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(8, 84);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(120, 16);
            this.label2.TabIndex = 3;
            this.label2.Text = "Available conversions:";
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(8, 32);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(80, 16);
            this.label3.TabIndex = 4;
            this.label3.Text = "Description:";
            // 
            // tDescription
            // 
            this.tDescription.Location = new System.Drawing.Point(88, 32);
            this.tDescription.Multiline = true;
            this.tDescription.Name = "tDescription";
            this.tDescription.ReadOnly = true;
            this.tDescription.Size = new System.Drawing.Size(232, 48);
            this.tDescription.TabIndex = 5;
            this.tDescription.TabStop = false;
            this.tDescription.Text = "";
            // 
            // btnApply
            // 
            this.btnApply.Enabled = false;
            this.btnApply.Location = new System.Drawing.Point(248, 288);
            this.btnApply.Name = "btnApply";
            this.btnApply.Size = new System.Drawing.Size(72, 24);
            this.btnApply.TabIndex = 3;
            this.btnApply.Text = "Apply";
            this.btnApply.Click += new System.EventHandler(this.btnApply_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(172, 288);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(72, 24);
            this.btnCancel.TabIndex = 5;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(96, 288);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(72, 24);
            this.btnOK.TabIndex = 4;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnSearch
            // 
            this.btnSearch.Image = ((System.Drawing.Image)(Resources.GetObject("btnSearch.Image")));
            this.btnSearch.Location = new System.Drawing.Point(300, 8);
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.Size = new System.Drawing.Size(20, 20);
            this.btnSearch.TabIndex = 1;
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            // 
            // btnSearchCell
            // 
            this.btnSearchCell.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
            this.btnSearchCell.Image = ((System.Drawing.Image)(Resources.GetObject("btnSearchCell.Image")));
            this.btnSearchCell.Location = new System.Drawing.Point(16, 112);
            this.btnSearchCell.Name = "btnSearchCell";
            this.btnSearchCell.Size = new System.Drawing.Size(20, 20);
            this.btnSearchCell.TabIndex = 6;
            this.btnSearchCell.Visible = false;
            this.btnSearchCell.Click += new System.EventHandler(this.btnSearchCell_Click);
            // 
            // contextMenu1
            // 
            this.contextMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																						  this.menuItemDeleteRow});
            // 
            // menuItemDeleteRow
            // 
            this.menuItemDeleteRow.Index = 0;
            this.menuItemDeleteRow.Text = "Delete";
            this.menuItemDeleteRow.Click += new System.EventHandler(this.menuItemDeleteRow_Click);
            // 
            // PartConverterSetup
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(326, 320);
            this.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                           this.btnSearchCell,
                                                                           this.btnSearch,
                                                                           this.btnOK,
                                                                           this.btnCancel,
                                                                           this.btnApply,
                                                                           this.tDescription,
                                                                           this.label3,
                                                                           this.label2,
                                                                           this.dgTable,
                                                                           this.tPartNumber,
                                                                           this.label1});
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(Resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "PartConverterSetup";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Part Converter Setup";
            this.Load += new System.EventHandler(this.PartConverterSetup_Load);
            ((System.ComponentModel.ISupportInitialize)(this.dgTable)).EndInit();
            this.ResumeLayout(false);

        }
		#endregion

        /// <summary>
        /// Builds the controls, attaches help, and picks the connection and the grid mapping name
        /// from the schema flag; the mapping name must equal the table name GetDataTable fills, or
        /// the style is not applied to the bound table.
        /// </summary>
        public PartConverterSetup(ZALDETIA.SchedulerNET.SchedulerConfiguration oSchedulerConfiguration,
                                  clsApplicationObject oClsAppObject,
                                  ZALDETIA.SchedulerNET.BaseDataAccess DataAccess)
		{
            InitializeComponent();

            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            m_oAppObject = new ApplicationObject();
            m_oAppObject.Initialize(oSchedulerConfiguration);
            m_oClsAppObject = oClsAppObject;
            m_oSchedulerConfig = new ZALDETIA.SchedulerNET.SchedulerConfiguration();
            // UseFENMEROSchema on this instance selects stored-procedure or table access and the
            // table name the grid style maps.
            if(m_oSchedulerConfig.UseFENMEROSchema)
            {
                // GetFENMEROConn returns the connection already open; the finally block in
                // GetDataTable closes it after the first load, and SaveData reopens it.
                m_oDbConnection = GetFENMEROConn();
            }
            else
            {
                m_oDbConnection = new SqlConnection(oSchedulerConfiguration.InventoryConnectionString);
            }
            m_oConvertFromItem = null;
            m_oGridTableStyle = new DataGridTableStyle();
            if(m_oSchedulerConfig.UseFENMEROSchema)
            {
		        m_oGridTableStyle.MappingName = "PartConversions";
            }
            else
            {
                m_oGridTableStyle.MappingName = "PartConversion";
            }
            m_oDataAccess = DataAccess;
        }

        /// <summary>
        /// The search button is added into the grid so that the grid-relative bounds from
        /// GetCellBounds place it directly. Row height matches the button so it fits inside a cell,
        /// and the column width is marked as not yet computed.
        /// </summary>
        private void PartConverterSetup_Load(object sender, System.EventArgs e)
        {
            tPartNumber.Focus();
            dgTable.Controls.Add(btnSearchCell);
            m_oGridTableStyle.PreferredRowHeight = btnSearchCell.Height;
            m_iColWidth = -1;
        }

        private void btnSearch_Click(object sender, System.EventArgs e)
        {
            // With a source already loaded, IsConfirmed may first ask to save; Cancel or a failed
            // save keeps the current item and table.
            if (m_oConvertFromItem == null || IsConfirmed() == true)
            {
                m_oConvertFromItem = PartConverterUtil.SearchItem(this, m_oAppObject, 
                    m_oClsAppObject, m_oDataAccess);
                if (m_oConvertFromItem != null)
                {
                    FillData();
                }
            }
        }

        private void btnApply_Click(object sender, System.EventArgs e)
        {
            // Apply stays enabled when the save fails, so errors can be fixed and the save
            // retried.
            if (SaveData() == true)
            {
                btnApply.Enabled =false;
            }
        }

        private void btnOK_Click(object sender, System.EventArgs e)
        {
            // Closes at once when nothing is pending; otherwise it closes only after a successful
            // save.
            if (btnApply.Enabled == false || SaveData() == true)
            {
                Close();
            }
        }

        private void btnCancel_Click(object sender, System.EventArgs e)
        {
        }

        /// <summary>
        /// Writes the searched item's id and code into the current row; these writes raise
        /// RowChanged, which enables Apply.
        /// </summary>
        private void btnSearchCell_Click(object sender, System.EventArgs e)
        {
            InventoryItem item = PartConverterUtil.SearchItem(this, m_oAppObject, 
                m_oClsAppObject, m_oDataAccess);
            DataGridCell cell = dgTable.CurrentCell;
            if (item != null && m_oDataTable != null)
            {
                // The current cell can sit on the grid's new-row placeholder, past the rows the
                // grid shows, so a real row is added first. Grid rows map to the table's default
                // view, which leaves out deleted rows.
                DataRow row;
                // Example: with three rows showing, row number 3 is the placeholder, so a new row
                // is appended and filled.
                if (cell.RowNumber >= m_oDataTable.DefaultView.Count)
                {
                    row = m_oDataTable.NewRow();
                    m_oDataTable.Rows.Add(row);
                }
                else
                {
                    row = m_oDataTable.DefaultView[cell.RowNumber].Row;
                }
                row["ConvertToID"]=item.ItemID;
                row["ConvertTo"]=item.Code;
            }
        }

        /// <summary>
        /// On Enter, looks up the typed code. If the user cancels the unsaved-changes prompt, the
        /// box is reset to the current source code instead.
        /// </summary>
        private void tPartNumber_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            try 
            {
                if (e.KeyChar == '\r')
                {
                    if (m_oConvertFromItem == null || IsConfirmed() == true)
                    {
                        // The trimmed code goes to GetItemByCode, and FillData runs even on a null
                        // result so the not-found message is shown.
                        m_oConvertFromItem = PartConverterUtil.GetItemByCode(m_oDataAccess, tPartNumber.Text.Trim());
                        FillData();
                    }
                    else
                    {
                        tPartNumber.Text = m_oConvertFromItem.Code;
                    }
                }
            }
            catch (System.Exception) 
            {
            }
        }

        private void dgTable_Enter(object sender, System.EventArgs e)
        {
            ProcessCurrentCell();
        }

        private void dgTable_CurrentCellChanged(object sender, System.EventArgs e)
        {
            ProcessCurrentCell();
        }

        /// <summary>
        /// Any repaint while focus is outside the grid hides the floating button, for example after
        /// focus moves to another control.
        /// </summary>
        private void dgTable_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
        {
            if (!dgTable.ContainsFocus)
            {
                btnSearchCell.Visible = false;
            }
        }

        /// <summary>
        /// Scrolling moves the cells away from the button's fixed position, so the button stays
        /// hidden until the next cell change places it again.
        /// </summary>
        private void dgTable_Scroll(object sender, System.EventArgs e)
        {
            btnSearchCell.Visible = false;
        }

        private void dgTable_Leave(object sender, System.EventArgs e)
        {
            ValidatePrevCell();
        }

        /// <summary>
        /// A left click validates the row being left before the grid moves the current cell. A
        /// right click on a row header selects that row and opens the Delete menu.
        /// </summary>
        private void dgTable_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (e.Button == System.Windows.Forms.MouseButtons.Left)
            {
                ValidatePrevCell();
            }
            else if (e.Button == System.Windows.Forms.MouseButtons.Right)
            {
                DataGrid.HitTestInfo hti = dgTable.HitTest (e.X, e.Y);
                if (hti.Type == System.Windows.Forms.DataGrid.HitTestType.RowHeader)
                {
                    // UnSelect clears the highlight on the previous current row, so only the
                    // clicked row appears selected.
                    dgTable.UnSelect (dgTable.CurrentRowIndex);
                    dgTable.Select (hti.Row);
                    dgTable.CurrentRowIndex = hti.Row;
                    contextMenu1.Show (dgTable, new Point (e.X, e.Y));
                }
            }
        }

        private void menuItemDeleteRow_Click(object sender, System.EventArgs e)
        {
            // The index is checked against the default view, since grid row numbers refer to it.
            // Deleting through the view marks the row Deleted, or removes it if it was newly
            // added, and RowDeleted then enables Apply.
            if (m_oDataTable != null && dgTable.CurrentRowIndex >= 0 && dgTable.CurrentRowIndex < m_oDataTable.DefaultView.Count)
            {
                m_oDataTable.DefaultView[dgTable.CurrentRowIndex].Delete();
            }
        }

        /// <summary>
        /// Handler for RowChanged and RowDeleted on each loaded table; any edit, add or delete
        /// marks the form as having unsaved changes.
        /// </summary>
        private void DataRowChanged(object sender, DataRowChangeEventArgs e)
        {
            btnApply.Enabled = true;
        }

        /// <summary>
        /// Validates the row being left, then places the search button at the right edge of a
        /// first-column cell and remembers that cell for the next validation. Other columns hide
        /// the button, so a row is rechecked only after its ConvertTo cell was current.
        /// </summary>
        private void ProcessCurrentCell()
        {
            ValidatePrevCell();
            DataGridCell cell = dgTable.CurrentCell;
            if (cell.ColumnNumber == 0)
            {
                m_oRect = dgTable.GetCellBounds(cell);
                // Example: a cell spanning x 20 to 166 with a 20-wide button puts the button's
                // left edge at 146.
                btnSearchCell.Left = m_oRect.Right - btnSearchCell.Width;
                btnSearchCell.Top = m_oRect.Top;
                btnSearchCell.Visible = true;
                m_oValidateCell = cell;
            }
            else
            {
                btnSearchCell.Visible = false;
            }
        }

        /// <summary>
        /// Returns true when the loaded data may be replaced: nothing is pending, the user chose
        /// No, or the user chose Yes and the save succeeded.
        /// </summary>
        private bool IsConfirmed()
        {
            // Warn user to save unsaved changes.
            if (btnApply.Enabled)
            {
                DialogResult res = MessageBox.Show("Changes haven't been saved. Save?", "Part Converter Setup", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning);
                if (res == DialogResult.Cancel) 
                {
                    return false;
                }
                else if (res == DialogResult.Yes) 
                {
                    if (!SaveData())
                    {
                        return false;
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Checks the row at m_oValidateCell. ConvertTo must resolve to an item other than the
        /// source, Factor must be non-empty, and a blank ConvertToID is filled from the lookup.
        /// SaveData blocks on the errors set here.
        /// </summary>
        private void ValidatePrevCell()
        {
            // Row -1, set by FillData, or a row past the view count skips validation.
            if (m_oDataTable != null && m_oValidateCell.RowNumber >= 0 && m_oValidateCell.RowNumber < m_oDataTable.DefaultView.Count)
            {
                DataRow row = m_oDataTable.DefaultView[m_oValidateCell.RowNumber].Row;
                if (row.RowState != DataRowState.Deleted)
                {
                    // The cell value is passed as an object, and GetItemByCode returns null unless
                    // it is a string, so a DBNull cell ends in the not-found branch.
                    InventoryItem item = PartConverterUtil.GetItemByCode(m_oDataAccess, row["ConvertTo"]);
                    if (item != null)
                    {
                        if (m_oConvertFromItem != null && item.ItemID.Equals(m_oConvertFromItem.ItemID))
                        {
                            row.SetColumnError("ConvertTo", "Invalid item code. Cannot be the same as ConvertFrom.");
                        }
                        else if (row.HasErrors)
                        {
                            // ClearErrors removes every error on the row, including a Factor
                            // error; the Factor check below sets it again if the factor is still
                            // empty.
                            row.ClearErrors();
                        }
                        if (row["ConvertToID"].ToString().Length <= 0)
                        {
                            row["ConvertToID"] = item.ItemID;
                        }
                    }
                    else
                    {
                        row.SetColumnError("ConvertTo", "Item code not found");
                    }
                    if (row["Factor"].ToString().Length <= 0)
                    {
                        row.SetColumnError("Factor", "Missing conversion factor.");
                    }
                    KeepColumnWidth();
                }
            }
        }

        /// <summary>
        /// Loads the conversion rows for the source code into m_oDataTable and keeps the adapter
        /// for SaveData. With no source it returns early and leaves the previous table in place.
        /// </summary>
        private void GetDataTable()
        {
            if(m_oConvertFromItem == null)
                return;
            if(m_oSchedulerConfig.UseFENMEROSchema)
            {
                SqlCommand oSPCommand = null;                
                DataSet oDataSet = new DataSet();
                try
                {
                    oSPCommand = new SqlCommand("GetPartConversion", m_oDbConnection);
                    oSPCommand.CommandType = CommandType.StoredProcedure;                                       

                    AddParams(ref oSPCommand, "@ConvertFrom",System.Data.SqlDbType.VarChar, m_oConvertFromItem.Code);                       
                    SetCommandTimeout(ref oSPCommand);

                    m_oDbDataAdapter = new SqlDataAdapter(oSPCommand);
                    m_oDbDataAdapter.Fill(oDataSet, "PartConversions");
                    m_oDataTable = oDataSet.Tables["PartConversions"];
                    // Handlers are attached after Fill, so loading the rows does not count as an
                    // edit and enable Apply.
                    m_oDataTable.RowChanged += new DataRowChangeEventHandler(DataRowChanged);
                    m_oDataTable.RowDeleted += new DataRowChangeEventHandler(DataRowChanged);
                }
                catch(Exception ex)
                {
                    ErrorHandler oErrorHandler = new ErrorHandler(ex);
                    oErrorHandler.ShowDialog();
                    oErrorHandler.Dispose();                    
                }
                finally
                {
                    // The connection is closed whether or not the fill worked.
                    if(m_oDbConnection != null)
                        m_oDbConnection.Close();
                }
            }
            else
            {
                try 
                {
                    m_oDbConnection.Open();

                    string sqlString = "SELECT * FROM PartConversion";
                    sqlString += " WHERE ConvertFrom = @ConvertFrom";
                    SqlCommand sqlCommand = new SqlCommand(sqlString, m_oDbConnection);
                    sqlCommand.CommandType = CommandType.Text;
                    AddParams(ref sqlCommand, "@ConvertFrom", System.Data.SqlDbType.VarChar, m_oConvertFromItem.Code);

                    m_oDbDataAdapter = new SqlDataAdapter(sqlCommand);
                    // The command builder derives insert, update and delete commands from the
                    // SELECT for the adapter's Update in SaveData; update and delete commands need
                    // the query to return the table's primary key.
                    SqlCommandBuilder oSqlCommandBuilder = new SqlCommandBuilder(m_oDbDataAdapter);	
                    DataSet dataSet = new DataSet();
                    // "PartConversion" must match the MappingName used when the FENMERO schema is
                    // off.
                    m_oDbDataAdapter.Fill(dataSet, "PartConversion");
                    m_oDataTable = dataSet.Tables["PartConversion"];
                    m_oDataTable.RowChanged += new DataRowChangeEventHandler(DataRowChanged);
                    m_oDataTable.RowDeleted += new DataRowChangeEventHandler(DataRowChanged);

                    m_oDbConnection.Close();
                }
                catch (System.Exception) 
                {
                }
            }
        }

        /// <summary>
        /// Shows the source's code and description, or a not-found message, then reloads and binds
        /// the table. On the first binding the grid generates column styles from the table; the ID
        /// columns and ConvertFrom are then removed, leaving ConvertTo and Factor, which
        /// KeepColumnWidth sizes.
        /// </summary>
        private void FillData()
        {
            if (m_oConvertFromItem != null)
            {
                tPartNumber.Text = m_oConvertFromItem.Code;
                tDescription.Text = m_oConvertFromItem.Description;
            }
            else
            {
                tDescription.Text = "";
                MessageBox.Show("Item code not found.", "Part Converter Setup", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                tPartNumber.Select(0, tPartNumber.Text.Length);
            }
            GetDataTable();
            if (dgTable.TableStyles.Count <= 0)
            {
                dgTable.TableStyles.Add(m_oGridTableStyle);
            }
            dgTable.SetDataBinding(m_oDataTable, "");
            // ConvertFrom is present only before the first trim, so this block runs once per form.
            if (m_oGridTableStyle.GridColumnStyles.Contains("ConvertFrom"))
            {
                m_oGridTableStyle.GridColumnStyles["ConvertTo"].HeaderText = "Convert To";
                m_oGridTableStyle.GridColumnStyles.Remove(m_oGridTableStyle.GridColumnStyles["ConvertFromID"]);
                m_oGridTableStyle.GridColumnStyles.Remove(m_oGridTableStyle.GridColumnStyles["ConvertToID"]);
                m_oGridTableStyle.GridColumnStyles.Remove(m_oGridTableStyle.GridColumnStyles["ConvertFrom"]);
                // Empty NullText shows DBNull cells as blank instead of the grid's default null
                // text.
                m_oGridTableStyle.GridColumnStyles["ConvertTo"].NullText = "";
                m_oGridTableStyle.GridColumnStyles["Factor"].NullText = "";
                KeepColumnWidth();
            }
            // Setting the row to -1 stops ValidatePrevCell from checking an index that belonged to
            // the previous table.
            m_oValidateCell.RowNumber = -1;
        }

        /// <summary>
        /// Returns true only when a source exists, no row that is not deleted has errors, and the
        /// adapter update succeeds.
        /// </summary>
        private bool SaveData()
        {
            if (m_oConvertFromItem == null)
            {
                MessageBox.Show("ConvertFrom item is not valid.", "Part Converter Setup", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                return false;
            }
            bool bError = false;
            foreach (DataRow row in m_oDataTable.Rows)
            {
                // Errors on rows marked Deleted do not block saving.
                if (row.HasErrors && row.RowState != DataRowState.Deleted)
                {
                    bError = true;
                    break;
                }
            }
            if (bError == false)
            {
                try
                {
                    foreach (DataRow row in m_oDataTable.Rows)
                    {
                        // New rows get the source id and code, which the grid hides, just before
                        // the update.
                        if (row.RowState == DataRowState.Added)
                        {
                            row["ConvertFromID"] = m_oConvertFromItem.ItemID;
                            row["ConvertFrom"] = m_oConvertFromItem.Code;
                        }
                    }
                    m_oDbConnection.Open();
                    m_oDbDataAdapter.Update(m_oDataTable);
                    btnApply.Enabled = false;
                }
                catch (System.Exception ex) 
                {
                    bError = true;
                    // A duplicate key is recognised by the SQL Server message text; rows already
                    // carrying errors from the failed update get a row-level message.
                    if (ex.Message.IndexOf("Violation of PRIMARY KEY constraint") >= 0)
                    {
                        foreach (DataRow row in m_oDataTable.Rows)
                        {
                            if (row.HasErrors)
                            {
                                row.RowError = "This item code has been entered.";
                            }
                        }
                    }
                    KeepColumnWidth();
                }
                finally
                {
                    m_oDbConnection.Close();
                }
            }
            else
            {
                MessageBox.Show("Missing required conversion data.", "Part Converter Setup", MessageBoxButtons.OK, MessageBoxIcon.Stop);
            }
            return !bError;
        }

        /// <summary>
        /// Computes the width once, then reapplies it to both visible columns. Example: a grid 312
        /// wide with a row header width of 20 gives (312 - 20) / 2 - 2 = 144 per column.
        /// </summary>
        private void KeepColumnWidth()
        {
            if (m_iColWidth <= 0)
            {
                m_iColWidth = (dgTable.Width - m_oGridTableStyle.RowHeaderWidth) / 2 - 2;
            }
            m_oGridTableStyle.RowHeaderWidth = 20; 
            // Indexes 0 and 1 rely on FillData's trim leaving exactly ConvertTo and Factor.
            m_oGridTableStyle.GridColumnStyles[0].Width = m_iColWidth;
            m_oGridTableStyle.GridColumnStyles[1].Width = m_iColWidth;
        }
        protected SqlConnection GetFENMEROConn()
        {
            SqlConnection FENMEROSqlConn = new SqlConnection();
            FENMEROSqlConn.ConnectionString = m_oSchedulerConfig.FENMEROConnectionString;
            FENMEROSqlConn.Open();
            return FENMEROSqlConn;
        }
        /// <summary>
        /// Adds a named parameter of the given SQL type and assigns its value.
        /// </summary>
        private void AddParams(ref SqlCommand Command, string PropertyName, SqlDbType Type, Object Value)
        {
            Command.Parameters.Add(PropertyName, Type);
            Command.Parameters[PropertyName].Value = Value;
        }
        private void SetCommandTimeout(ref SqlCommand oCommand)
        {
            // The configured timeout in seconds is used, or 600 when there is no configuration.
            if(m_oSchedulerConfig!=null)
                oCommand.CommandTimeout = m_oSchedulerConfig.CommandTimeOut;
            else
                oCommand.CommandTimeout = 600;
        }                
	}
}
