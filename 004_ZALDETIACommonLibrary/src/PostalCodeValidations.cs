/*
 * Lets the user pick one postal code row from a table supplied by the caller and exposes its city,
 * county, state and country. Initialize binds the table to a grid whose designer columns match
 * fields by name, and it hides the ID column. The OK button and a double-click both copy the
 * selected row into fields that the properties read. The double-click also closes the form with
 * OK.
 */
#region Using Directives

using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

#endregion

namespace ZALDETIA.CommonLibrary
{
    public class PostalCodeValidations : System.Windows.Forms.Form
    {

        #region Constructors

        public PostalCodeValidations()
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = PostalCodeValidations.HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, PostalCodeValidations.HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

        }
        #endregion

        #region Public Methods

        public void Initialize(DataTable PostalCodes, System.Drawing.Icon AppIcon)
        {
            this.Icon = AppIcon;
            dgvPostalCodeList.DataSource = PostalCodes;
            // The table must contain a PostalCodeMasterID field; the grid generates a column for
            // it automatically, and that column is hidden here.
            dgvPostalCodeList.Columns[COLUMN_ID].Visible = false;
            dgvPostalCodeList.Refresh();
        }

        #endregion

        #region EventHandlers
        void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PostalCodeValidations));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            this.lblHelper = new System.Windows.Forms.Label();
            this.dgvPostalCodeList = new System.Windows.Forms.DataGridView();
            this.colPostalCode = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colCity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colCounty = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colState = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colCountry = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.butOK = new System.Windows.Forms.Button();
            this.butCancel = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.dgvPostalCodeList)).BeginInit();
            this.SuspendLayout();
            // 
            // lblHelper
            // 
            resources.ApplyResources(this.lblHelper, "lblHelper");
            this.lblHelper.Name = "lblHelper";
            // 
            // dgvPostalCodeList
            // 
            this.dgvPostalCodeList.AllowUserToAddRows = false;
            this.dgvPostalCodeList.AllowUserToDeleteRows = false;
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.LightGreen;
            this.dgvPostalCodeList.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            this.dgvPostalCodeList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvPostalCodeList.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colPostalCode,
            this.colCity,
            this.colCounty,
            this.colState,
            this.colCountry});
            resources.ApplyResources(this.dgvPostalCodeList, "dgvPostalCodeList");
            this.dgvPostalCodeList.MultiSelect = false;
            this.dgvPostalCodeList.Name = "dgvPostalCodeList";
            this.dgvPostalCodeList.ReadOnly = true;
            this.dgvPostalCodeList.RowHeadersVisible = false;
            this.dgvPostalCodeList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvPostalCodeList.DoubleClick += new System.EventHandler(this.dgvPostalCodeList_DoubleClick);
            // 
            // colPostalCode
            // 
            this.colPostalCode.DataPropertyName = "PostalCode";
            resources.ApplyResources(this.colPostalCode, "colPostalCode");
            this.colPostalCode.Name = "colPostalCode";
            this.colPostalCode.ReadOnly = true;
            // 
            // colCity
            // 
            this.colCity.DataPropertyName = "City";
            resources.ApplyResources(this.colCity, "colCity");
            this.colCity.Name = "colCity";
            this.colCity.ReadOnly = true;
            // 
            // colCounty
            // 
            this.colCounty.DataPropertyName = "County";
            resources.ApplyResources(this.colCounty, "colCounty");
            this.colCounty.Name = "colCounty";
            this.colCounty.ReadOnly = true;
            // 
            // colState
            // 
            this.colState.DataPropertyName = "StateProv";
            resources.ApplyResources(this.colState, "colState");
            this.colState.Name = "colState";
            this.colState.ReadOnly = true;
            // 
            // colCountry
            // 
            this.colCountry.DataPropertyName = "Country";
            resources.ApplyResources(this.colCountry, "colCountry");
            this.colCountry.Name = "colCountry";
            this.colCountry.ReadOnly = true;
            // 
            // butOK
            // 
            this.butOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            resources.ApplyResources(this.butOK, "butOK");
            this.butOK.Name = "butOK";
            this.butOK.UseVisualStyleBackColor = true;
            this.butOK.Click += new System.EventHandler(this.butOK_Click);
            // 
            // butCancel
            // 
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.Name = "butCancel";
            this.butCancel.UseVisualStyleBackColor = true;
            // 
            // PostalCodeValidations
            // 
            this.AcceptButton = this.butOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.butCancel;
            this.Controls.Add(this.butCancel);
            this.Controls.Add(this.butOK);
            this.Controls.Add(this.dgvPostalCodeList);
            this.Controls.Add(this.lblHelper);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "PostalCodeValidations";
            this.ShowInTaskbar = false;
            ((System.ComponentModel.ISupportInitialize)(this.dgvPostalCodeList)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private void butOK_Click(object sender, System.EventArgs e)
        {
            // The result is ignored: the button's OK DialogResult closes the form even with no row
            // selected, and the properties then keep their earlier values, which start out empty.
            SelectedPostalCode();
        }

        private void dgvPostalCodeList_DoubleClick(object sender, System.EventArgs e)
        {
            // The form closes only when a row was selected; otherwise it stays open.
            if (SelectedPostalCode())
            {
                DialogResult = DialogResult.OK;
                Close();
            }
        }
        #endregion

        #region Private Helpers
        /// <summary>
        /// Copies the selected row into the backing fields and returns true, or returns false and
        /// leaves them unchanged. MultiSelect is off, so index 0 is the only selected row. Cells
        /// are found by grid column name, such as colCity, not by table field name, and a DBNull
        /// value becomes an empty string.
        /// </summary>
        private bool SelectedPostalCode()
        {
            if (dgvPostalCodeList.SelectedRows != null && dgvPostalCodeList.SelectedRows.Count > 0)
            {
                DataGridViewRow row = dgvPostalCodeList.SelectedRows[0];
                m_sCity = row.Cells[COLUMN_CITY].Value.ToString();
                m_sCounty = row.Cells[COLUMN_COUNTY].Value.ToString();
                m_sState = row.Cells[COLUMN_STATE].Value.ToString();
                m_sCountry = row.Cells[COLUMN_COUNTRY].Value.ToString();
                return true;
            }
            return false;
        }
        #endregion

        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        #region Fields
        /// <summary>
        /// These fields start empty so the properties never return null before a selection.
        /// </summary>
        private string m_sCity = "";
        private string m_sCounty = "";
        private string m_sState = "";
        private string m_sCountry = "";

        /// <summary>
        /// COLUMN_ID is a table field name that finds the generated column, while the other four
        /// are names of designer columns.
        /// </summary>
        private const string COLUMN_ID = "PostalCodeMasterID";
        private const string COLUMN_CITY = "colCity";
        private const string COLUMN_COUNTY = "colCounty";
        private const string COLUMN_STATE = "colState";
        private const string COLUMN_COUNTRY = "colCountry";
        #endregion

        #region Properties
        public string City
        {
            get { return m_sCity; }
        }

        public string County
        {
            get { return m_sCounty; }
        }

        public string State
        {
            get { return m_sState; }
        }

        public string Country
        {
            get { return m_sCountry; }
        }
        #endregion

        #region Auto Generated Code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private System.Windows.Forms.Label lblHelper;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.DataGridView dgvPostalCodeList;
        private System.Windows.Forms.Button butOK;
        private System.Windows.Forms.Button butCancel;
        private System.Windows.Forms.DataGridViewTextBoxColumn colPostalCode;
        private System.Windows.Forms.DataGridViewTextBoxColumn colCity;
        private System.Windows.Forms.DataGridViewTextBoxColumn colCounty;
        private System.Windows.Forms.DataGridViewTextBoxColumn colState;
        private System.Windows.Forms.DataGridViewTextBoxColumn colCountry;
        #endregion

    }
}
