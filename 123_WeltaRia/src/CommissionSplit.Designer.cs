using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
  public class CommissionSplit : Form
    {
        private System.Windows.Forms.HelpProvider hpHelpProvider;

        const string HELP_FILE_NAME = "CenterPoint.chm";
        const string HELP_FILE_TOPIC = "CenterPoint/The_Quote_Header/Required_Data_Required_Data_Subtab.htm";

        //Commissions Split
        private List<SalesRep> m_oCommissionsSalesList;
        private SalesRep m_oMajorRep;
        private DataTable m_oDataSource;
        private bool m_bLoading;
        private bool m_bReadOnly;

        private const string FORM_NAME = "Split Commission";
        private const string COLUMN_NAME_SALES = "RepName";
        private const string COLUMN_NAME_SALES_CODE = "SalesRepCode";
        private const string COLUMN_NAME_SALES_ID = "SalesRepID";
        private const string COLUMN_NAME_COMMISSION = "Commission";

        private clsApplicationConfiguration m_oAppConfig;

        //Label currently being used as a header for the Salesperson column.  Used to add 
        //what the user actually calls the "Salesperson" in validation warning messages.
        private string m_sHeaderText = "Salesperson";
        /// <summary>
        /// required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private Button butCancel;
        private Button butAccept;
        private Label lblPercentagelbl;
        private Label lblPercentage;
        private DataGridView dgvCommissionSplit;
        private Button Delete;

        /// <summary>
        /// clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing && ( components != null ) )
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        public CommissionSplit(System.Drawing.Icon AppIcon, clsApplicationConfiguration AppConfig)
        {
            InitializeComponent();

            // help file and context
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            this.Icon = AppIcon;
            m_oAppConfig = AppConfig;
            m_oDataSource = new DataTable();
            m_oDataSource.Columns.Add(COLUMN_NAME_SALES);
            m_oDataSource.Columns.Add(COLUMN_NAME_COMMISSION);
            m_oDataSource.Columns.Add(COLUMN_NAME_SALES_CODE);
            m_oDataSource.Columns.Add(COLUMN_NAME_SALES_ID);

            DataGridViewComboBoxColumn oComboBoxColumn = new DataGridViewComboBoxColumn();
            oComboBoxColumn.Name = COLUMN_NAME_SALES;
            oComboBoxColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            oComboBoxColumn.AutoComplete = true;
            oComboBoxColumn.HeaderText = m_sHeaderText;
            oComboBoxColumn.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox;
            oComboBoxColumn.DisplayStyleForCurrentCellOnly = true;
            oComboBoxColumn.ValueMember = COLUMN_NAME_SALES;
            oComboBoxColumn.DisplayMember = COLUMN_NAME_SALES;
            oComboBoxColumn.DataPropertyName = COLUMN_NAME_SALES;
            dgvCommissionSplit.Columns.Add(oComboBoxColumn);

            DataGridViewTextBoxColumn oTextBoxColumn = new DataGridViewTextBoxColumn();
            oTextBoxColumn.Name = COLUMN_NAME_COMMISSION;
            oTextBoxColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            oTextBoxColumn.MaxInputLength = 5;
            oTextBoxColumn.HeaderText = "% Commission";
            oTextBoxColumn.DataPropertyName = COLUMN_NAME_COMMISSION;
            dgvCommissionSplit.Columns.Add(oTextBoxColumn);
            dgvCommissionSplit.DataSource = m_oDataSource;

            dgvCommissionSplit.Columns[COLUMN_NAME_SALES_CODE].Visible = false;
            dgvCommissionSplit.Columns[COLUMN_NAME_SALES_ID].Visible = false;

        }

        public bool ReadOnly
        {
            set
            {
                if(value)
                {
                    butAccept.Visible = false;
                    m_bReadOnly = true;
                    dgvCommissionSplit.Enabled = false;
                    this.Text = "Split Commission Read only";
                    butCancel.Text = "&OK";
                }
            }
        }

        public ComboBox.ObjectCollection ComboItemList
        {
            set
            {
                var oSalesRepColumn = (DataGridViewComboBoxColumn)dgvCommissionSplit.Columns[COLUMN_NAME_SALES];
                foreach(SalesRep oSalesRep in value)
                    oSalesRepColumn.Items.Add(oSalesRep);
            }
        }
        
        public List<SalesRep> SalesRepList
        {
            get { return m_oCommissionsSalesList; }
            set
            {
                m_oCommissionsSalesList = value;
                LoadGrid();
            }
        }

        public SalesRep MajorSalesRep
        {
            get { return CalcMajorSalesRep(); }
        }

        public string SalesRepLabel
        {
            set
            {
                if((dgvCommissionSplit.Columns[COLUMN_NAME_SALES] != null))
                {
                    dgvCommissionSplit.Columns[COLUMN_NAME_SALES].HeaderText = value;
                    m_sHeaderText = value;
                }
            }

        }

        private void LoadGrid()
        {
            if(m_oCommissionsSalesList == null || m_oCommissionsSalesList.Count == 0) return;
            m_bLoading = true;
            foreach(SalesRep oSalesRep in m_oCommissionsSalesList)
            {
                if(oSalesRep != null)
                {
                    m_oDataSource.Rows.Add(oSalesRep.RepName, oSalesRep.Commission, oSalesRep.SalesRepCode, oSalesRep.SalesRepID);
                }
            }
            dgvCommissionSplit.Refresh();
            if(dgvCommissionSplit.Rows.Count >= m_oAppConfig.MaxCommissionSplitSalesReps)
            {
                dgvCommissionSplit.AllowUserToAddRows = false;
            }
            m_bLoading = false;
        }

        private SalesRep CalcMajorSalesRep()
        {
            return m_oMajorRep;
        }

        private void ValidateDirty()
        {

            if(m_bReadOnly)
            {
                //Not in Edit mode
                lblPercentage.Text = "100%";
                return;
            }

            float fPercentageTotal = 0;
            foreach(DataGridViewRow dr in dgvCommissionSplit.Rows)
            {
                float fCommission = 0;
                try
                {
                    fCommission = float.Parse(dr.Cells[COLUMN_NAME_COMMISSION].Value.ToString());
                }
                catch
                {
                    //Invalid Value in this cell
                }
                fPercentageTotal = fPercentageTotal + fCommission;
                lblPercentage.Text = fPercentageTotal.ToString() + "%";
                if(fPercentageTotal == 100)
                {
                    //Valid, Accept
                    butAccept.Enabled = true;
                    lblPercentagelbl.ForeColor = System.Drawing.SystemColors.ControlText;
                }
                else
                {
                    //Not Valid, Don't accept
                    butAccept.Enabled = false;
                    lblPercentagelbl.ForeColor = System.Drawing.Color.Red;
                }
            }

        }

        private void dgvCommissionSplit_DataError(object sender, System.Windows.Forms.DataGridViewDataErrorEventArgs e)
        {
        }

        private void dgvCommissionSplit_CellValidated(object sender, System.Windows.Forms.DataGridViewCellEventArgs e)
        {
            if(m_bLoading) return;

            if(dgvCommissionSplit.Columns[e.ColumnIndex].Name == COLUMN_NAME_COMMISSION)
            {
                ValidateDirty();
            }
            else if(dgvCommissionSplit.Columns[e.ColumnIndex].Name == COLUMN_NAME_SALES)
            {
                string sOldName = "";
                try
                {
                    sOldName = dgvCommissionSplit.Rows[e.RowIndex].Cells[COLUMN_NAME_SALES].Value.ToString();
                }
                catch 
                {
                    //Bad value, leave this row alone.
                    return;
                }

                if(sOldName == "") return;
                var oComboBoxColumn = (DataGridViewComboBoxColumn)dgvCommissionSplit.Columns[COLUMN_NAME_SALES];
                int iComboIndex = oComboBoxColumn.Items.Cast<SalesRep>().ToList().FindIndex(r => r != null && r.RepName == sOldName);
                if(iComboIndex == -1)
                {
                    //Bad value leave this row alone.
                    return;
                }

                var oSalesRep = (SalesRep)oComboBoxColumn.Items[iComboIndex];
                dgvCommissionSplit.Rows[e.RowIndex].Cells[COLUMN_NAME_SALES_CODE].Value = oSalesRep.SalesRepCode;
                dgvCommissionSplit.Rows[e.RowIndex].Cells[COLUMN_NAME_SALES_ID].Value = oSalesRep.SalesRepID;

            }
        }

        private void dgvCommissionSplit_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {

            if(!m_bLoading && dgvCommissionSplit.Columns[e.ColumnIndex].Name == COLUMN_NAME_SALES)
            {
                string sNewCellValue = e.FormattedValue.ToString();
                foreach(DataGridViewRow oRow in dgvCommissionSplit.Rows)
                {
                    if(oRow.Index != e.RowIndex && oRow.Cells[COLUMN_NAME_SALES].Value != null && oRow.Cells[COLUMN_NAME_SALES].Value.ToString() != "" && oRow.Cells[COLUMN_NAME_SALES].Value.ToString() == sNewCellValue)
                    {
                        MessageBox.Show(string.Format(BaseQuoteHeaderResources.Strings.DuplicateHeaderWarning, m_sHeaderText), FORM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error);
                        e.Cancel = true;
                        return;
                    }
                }
            }
            else if(!m_bLoading && dgvCommissionSplit.Columns[e.ColumnIndex].Name == COLUMN_NAME_COMMISSION)
            {
                string sWarning = "";
                if(dgvCommissionSplit.Rows[e.RowIndex].Cells[COLUMN_NAME_SALES].Value == null || dgvCommissionSplit.Rows[e.RowIndex].Cells[COLUMN_NAME_SALES].Value.ToString() == "")
                    sWarning = string.Format(BaseQuoteHeaderResources.Strings.InvalidHeaderFieldWarning, m_sHeaderText);

                if (sWarning.Length > 0 && e.FormattedValue.ToString().Length == 0)
                    return;

                float fValue = 0;

                bool bValid = false;
                if (float.TryParse(e.FormattedValue.ToString(),out fValue))
                {
                    if (fValue <= 100 && fValue > 0)
                        bValid = true;
                }
                if (!bValid)
                {
                    MessageBox.Show(BaseQuoteHeaderResources.Strings.YouMustSelectAValidNumberBetween1And100, FORM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    e.Cancel = true;
                }
                else 
                {
                    if (sWarning.Length >0)
                        MessageBox.Show(sWarning, FORM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }


            }
        }

        private void CommissionSplit_Load(object sender, EventArgs e)
        {
            ValidateDirty();
        }

        private void butAccept_Click(object sender, EventArgs e)
        {
            SalesRep oMajorSalesRep = null;
            List<SalesRep> oSalesReps = new List<SalesRep>();
            foreach(DataGridViewRow oRow in dgvCommissionSplit.Rows)
            {
                float fCommission = 0;
                try
                {
                    if (oRow.Cells[COLUMN_NAME_COMMISSION].Value != null )
                        fCommission = float.Parse(oRow.Cells[COLUMN_NAME_COMMISSION].Value.ToString());
                }
                catch
                {
                    //Invalid Commission value
                }

                SalesRep oSalesRep = new SalesRep();

                if(fCommission <= 0)
                {
                    //Empty row
                    continue;
                }

                string sRepID = oRow.Cells[COLUMN_NAME_SALES_ID].Value.ToString();
                if(!string.IsNullOrEmpty(sRepID))
                {
                    if(!Guid.Empty.Equals(new Guid(sRepID)))
                    {
                        oSalesRep.Commission = fCommission;
                        oSalesRep.RepName = oRow.Cells[COLUMN_NAME_SALES].Value.ToString();
                        oSalesRep.SalesRepCode = oRow.Cells[COLUMN_NAME_SALES_CODE].Value.ToString();
                        oSalesRep.SalesRepID = new Guid(sRepID);
                        if((oMajorSalesRep == null) || (fCommission > oMajorSalesRep.Commission))
                            oMajorSalesRep = oSalesRep;
                        oSalesReps.Add(oSalesRep);
                        continue;
                    }
                }
                    MessageBox.Show(BaseQuoteHeaderResources.Strings.OneOrMoreRowsRequiresAValidSalesPerson, FORM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    this.DialogResult = DialogResult.None;
                    return;
            }

            m_oMajorRep = oMajorSalesRep;
            m_oCommissionsSalesList = oSalesReps;
        }

        private void dgvCommissionSplit_UserAddedRow(object sender, System.Windows.Forms.DataGridViewRowEventArgs e)
        {
            //At the max number of sales reps do not allow adding new ones
            if(!m_bLoading && dgvCommissionSplit.Rows.Count > m_oAppConfig.MaxCommissionSplitSalesReps)
            {
                if (dgvCommissionSplit.AllowUserToAddRows)
                {
                    dgvCommissionSplit.AllowUserToAddRows = false;
                    m_bLoading = false;
                }
            }
        }

        private void dgvCommissionSplit_UserDeletedRow(object sender, System.Windows.Forms.DataGridViewRowEventArgs e)
        {
            if(!m_bLoading)
            {
                ValidateDirty();
                if(dgvCommissionSplit.Rows.Count < m_oAppConfig.MaxCommissionSplitSalesReps)
                {
                    if (!dgvCommissionSplit.AllowUserToAddRows)
                        dgvCommissionSplit.AllowUserToAddRows = true;
                }
            }
        }

        private void Delete_Click(object sender, EventArgs e)
        {
            if(dgvCommissionSplit.SelectedRows.Count > 0 && dgvCommissionSplit.Rows.Count > 1 && !dgvCommissionSplit.SelectedRows[0].IsNewRow)
            {
                dgvCommissionSplit.Rows.RemoveAt(dgvCommissionSplit.SelectedRows[0].Index);
                ValidateDirty();
                if(dgvCommissionSplit.Rows.Count < m_oAppConfig.MaxCommissionSplitSalesReps)
                {
                    if (!dgvCommissionSplit.AllowUserToAddRows)
                        dgvCommissionSplit.AllowUserToAddRows = true;
                }
            }
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CommissionSplit));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            this.butCancel = new System.Windows.Forms.Button();
            this.butAccept = new System.Windows.Forms.Button();
            this.lblPercentagelbl = new System.Windows.Forms.Label();
            this.lblPercentage = new System.Windows.Forms.Label();
            this.dgvCommissionSplit = new System.Windows.Forms.DataGridView();
            this.Delete = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.dgvCommissionSplit)).BeginInit();
            this.SuspendLayout();
            // 
            // butCancel
            // 
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.butCancel.Name = "butCancel";
            this.butCancel.UseVisualStyleBackColor = true;
            // 
            // butAccept
            // 
            resources.ApplyResources(this.butAccept, "butAccept");
            this.butAccept.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.butAccept.Name = "butAccept";
            this.butAccept.UseVisualStyleBackColor = true;
            this.butAccept.Click += new System.EventHandler(this.butAccept_Click);
            // 
            // lblPercentagelbl
            // 
            resources.ApplyResources(this.lblPercentagelbl, "lblPercentagelbl");
            this.lblPercentagelbl.Name = "lblPercentagelbl";
            // 
            // lblPercentage
            // 
            resources.ApplyResources(this.lblPercentage, "lblPercentage");
            this.lblPercentage.Name = "lblPercentage";
            // 
            // dgvCommissionSplit
            // 
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.PaleGreen;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.PaleGreen;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black;
            this.dgvCommissionSplit.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            resources.ApplyResources(this.dgvCommissionSplit, "dgvCommissionSplit");
            this.dgvCommissionSplit.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvCommissionSplit.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvCommissionSplit.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.dgvCommissionSplit.MultiSelect = false;
            this.dgvCommissionSplit.Name = "dgvCommissionSplit";
            this.dgvCommissionSplit.RowHeadersVisible = false;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.White;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black;
            this.dgvCommissionSplit.RowsDefaultCellStyle = dataGridViewCellStyle2;
            this.dgvCommissionSplit.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvCommissionSplit.ShowCellErrors = false;
            this.dgvCommissionSplit.ShowRowErrors = false;
            this.dgvCommissionSplit.CellValidated += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvCommissionSplit_CellValidated);
            this.dgvCommissionSplit.CellValidating += new System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.dgvCommissionSplit_CellValidating);
            this.dgvCommissionSplit.DataError += new System.Windows.Forms.DataGridViewDataErrorEventHandler(this.dgvCommissionSplit_DataError);
            this.dgvCommissionSplit.UserAddedRow += new System.Windows.Forms.DataGridViewRowEventHandler(this.dgvCommissionSplit_UserAddedRow);
            this.dgvCommissionSplit.UserDeletedRow += new System.Windows.Forms.DataGridViewRowEventHandler(this.dgvCommissionSplit_UserDeletedRow);
            // 
            // Delete
            // 
            resources.ApplyResources(this.Delete, "Delete");
            this.Delete.Name = "Delete";
            this.Delete.UseVisualStyleBackColor = true;
            this.Delete.Click += new System.EventHandler(this.Delete_Click);
            // 
            // CommissionSplit
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.Delete);
            this.Controls.Add(this.dgvCommissionSplit);
            this.Controls.Add(this.lblPercentage);
            this.Controls.Add(this.lblPercentagelbl);
            this.Controls.Add(this.butAccept);
            this.Controls.Add(this.butCancel);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "CommissionSplit";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.CommissionSplit_Load);
            ((System.ComponentModel.ISupportInitialize)(this.dgvCommissionSplit)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
