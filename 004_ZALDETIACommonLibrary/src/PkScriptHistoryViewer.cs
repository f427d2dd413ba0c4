/*
 * Shows a script history list in a read-only grid and can copy the selected rows to the clipboard
 * as comma-separated text. The constructor sets up the help topic and row shading. The caller must
 * then call Initialize once, before showing the form. Initialize builds a DataTable with these
 * columns: Index and Source (left out for the QA history), RuleID, one column per data field, and
 * Action. It fills one row per entry and binds the table to the grid.
 */
#region Using directives

using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

#endregion

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Displays a <see cref="PkScriptHistoryList"/> as a table so users can understand actions the script takes.
    /// </summary>
    public class PkScriptHistoryViewer : System.Windows.Forms.Form
    {
        #region Constructors

        /// <summary>
        /// Instantiates a new <see cref="PkScriptHistoryViewer"/>.
        /// </summary>
        public PkScriptHistoryViewer()
            : base()
        {
            InitializeComponent();
            // The provider is attached to the form itself, so a help request opens HELP_FILE_TOPIC
            // inside HELP_FILE_NAME.
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = PkScriptHistoryViewer.HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, PkScriptHistoryViewer.HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            dgvHistoryLog.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(225, 255, 255);
        }

        /// <summary>
        /// Instantiates a new <see cref="PkScriptHistoryViewer"/>.
        /// </summary>
        /// <param name="icon">The icon to display on the form. </param>
        public PkScriptHistoryViewer(System.Drawing.Icon icon)
            : this()
        {
            Icon = icon;
        }
        #endregion

        #region Public Interface

        /// <summary>
        /// Gets called after the window is initialized via constructor with the history and fields to display, before the window is shown.
        /// </summary>
        /// <param name="history"> to be displayted. </param>
        public void Initialize(PkScriptHistoryList history)
        {

            // Each column goes into both the table and the grid under one name, and
            // DataPropertyName links them; a second call would add names the table already holds,
            // which DataTable rejects with an exception.
            string sColumn = string.Empty;
            if (history.Name != QA_HISTORY)
            {
                sColumn = "Index";
                m_dtHistory.Columns.Add(sColumn);
                // Typing Index as int makes the later sort numeric, so entries 2, 10, 1 show as 1,
                // 2, 10 rather than the text order 1, 10, 2.
                m_dtHistory.Columns[sColumn].DataType = typeof(int);
                dgvHistoryLog.Columns.Add(new DataGridViewTextBoxColumn() { Name = sColumn, DataPropertyName = sColumn, Width = 50, ValueType = typeof(int) });
                sColumn = "Source";
                m_dtHistory.Columns.Add(sColumn);
                dgvHistoryLog.Columns.Add(new DataGridViewTextBoxColumn() { Name = sColumn, DataPropertyName = sColumn, Width = 50 });
            }

            sColumn = "RuleID";
            m_dtHistory.Columns.Add(sColumn);
            m_dtHistory.Columns[sColumn].DataType = typeof(int);
            dgvHistoryLog.Columns.Add(new DataGridViewTextBoxColumn() { Name = sColumn, DataPropertyName = sColumn, Width = 50, ValueType = typeof(int) });

            foreach (string sFieldName in history.GetDataFields())
            {
                m_dtHistory.Columns.Add(sFieldName);
                dgvHistoryLog.Columns.Add(new DataGridViewTextBoxColumn()
                        { Name = sFieldName, DataPropertyName = sFieldName, Width = 100 });
            }

            sColumn = "Action";
            m_dtHistory.Columns.Add(sColumn);
            dgvHistoryLog.Columns.Add(new DataGridViewTextBoxColumn()
                    { Name = sColumn, DataPropertyName = sColumn, Width = 200 });

            foreach (IPkScriptHistoryEntry log in history)
            {
                DataRow dr = m_dtHistory.NewRow();
                if (history.Name != QA_HISTORY)
                {
                    dr["Index"] = log.Index;
                    dr["Source"] = log.Source;
                }
                dr["Action"] = log.Action;
                // Entries without a rule ID leave the cell as DBNull, so it shows blank; the label
                // set below is visible exactly when at least one such entry exists.
                if (log.RuleID.HasValue)
                    dr["RuleID"] = log.RuleID;
                // Each AdditionalData key must name a column created from GetDataFields, because
                // the DataRow indexer throws for an unknown column name.
                foreach (KeyValuePair<string, string> kv in log.AdditionalData)
                {
                    dr[kv.Key] = kv.Value;
                }
                m_dtHistory.Rows.Add(dr);
            }
            // Sorting the default view changes only the displayed order; the QA history has no
            // Index column, so it keeps insertion order.
            if (history.Name != QA_HISTORY)
                m_dtHistory.DefaultView.Sort = "Index";

            // Turned off before binding so the grid shows only the columns built above, with their
            // widths.
            dgvHistoryLog.AutoGenerateColumns = false;
            dgvHistoryLog.DataSource = m_dtHistory;
            lblRuleIDHelpText.Visible = history.Exists(x => x.RuleID == null);
        }
        #endregion

        #region Private Helpers
        private void btnClose_Click(object sender, EventArgs e)
        {
            // Setting OK here replaces the Cancel result the designer gives this button, so
            // closing by the button, Enter or Escape reports OK.
            DialogResult = DialogResult.OK;
            Close();
        }

        private void btnCopySelected_Click(object sender, EventArgs e)
        {
            if (dgvHistoryLog.SelectedRows.Count > 0)
            {
                StringBuilder sb = new StringBuilder();
                bool bFirstCell = true;
                // Headers follow the grid's collection order, the same order used for each row's
                // cells, so they stay aligned even when the user drags columns into a different
                // display order.
                foreach (DataGridViewColumn column in dgvHistoryLog.Columns)
                {
                    if (bFirstCell) bFirstCell = false;
                    else sb.Append(',');
                    AppendCSVFieldValue(sb, column.Name);
                }

                foreach (DataGridViewRow row in dgvHistoryLog.SelectedRows)
                {
                    // Each selected row starts a new line, giving one header line and then one
                    // line per row, with no trailing newline.
                    sb.AppendLine();
                    bFirstCell = true;
                    foreach (DataGridViewCell cell in row.Cells)
                    {
                        if (bFirstCell) bFirstCell = false;
                        else sb.Append(',');
                        AppendCSVFieldValue(sb, cell.Value);
                    }

                }
                Clipboard.SetText(sb.ToString());
            }
        }

        /// <summary>
        /// Appends one CSV field. A null value adds nothing, leaving an empty field, and DBNull
        /// becomes an empty string. Only values containing a comma are quoted, with inner quotes
        /// doubled, so a,"b" becomes "a,""b""". A value with quotes but no comma is written as is.
        /// </summary>
        private void AppendCSVFieldValue(StringBuilder sb, object value)
        {
            if (value != null)
            {
                string sValue = value.ToString();
                // If the string contains a comma, need to wrap it in double quotes
                if (sValue.IndexOf(',') >= 0)
                {
                    sb.Append('"');
                    sb.Append(sValue.Replace("\"", "\"\""));
                    sb.Append('"');
                }
                else
                    sb.Append(sValue);
            }
        }
        #endregion

        #region Auto-Generated Methods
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

        /// <summary>
        /// This method is required for Windows Forms designer support.
        /// Do not change the method contents inside the source code editor. The Forms designer might
        /// not be able to load this method if it was changed manually.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PkScriptHistoryViewer));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            this.btnClose = new System.Windows.Forms.Button();
            this.btnCopySelected = new System.Windows.Forms.Button();
            this.lblRuleIDHelpText = new System.Windows.Forms.Label();
            this.dgvHistoryLog = new System.Windows.Forms.DataGridView();
            ((System.ComponentModel.ISupportInitialize)(this.dgvHistoryLog)).BeginInit();
            this.SuspendLayout();
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // btnCopySelected
            // 
            resources.ApplyResources(this.btnCopySelected, "btnCopySelected");
            this.btnCopySelected.Name = "btnCopySelected";
            this.btnCopySelected.UseVisualStyleBackColor = true;
            this.btnCopySelected.Click += new System.EventHandler(this.btnCopySelected_Click);
            // 
            // lblRuleIDHelpText
            // 
            resources.ApplyResources(this.lblRuleIDHelpText, "lblRuleIDHelpText");
            this.lblRuleIDHelpText.Name = "lblRuleIDHelpText";
            // 
            // dgvHistoryLog
            // 
            this.dgvHistoryLog.AllowUserToAddRows = false;
            this.dgvHistoryLog.AllowUserToDeleteRows = false;
            this.dgvHistoryLog.AllowUserToOrderColumns = true;
            this.dgvHistoryLog.AllowUserToResizeRows = false;
            resources.ApplyResources(this.dgvHistoryLog, "dgvHistoryLog");
            this.dgvHistoryLog.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvHistoryLog.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.dgvHistoryLog.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvHistoryLog.DefaultCellStyle = dataGridViewCellStyle1;
            this.dgvHistoryLog.Name = "dgvHistoryLog";
            this.dgvHistoryLog.ReadOnly = true;
            this.dgvHistoryLog.RowHeadersVisible = false;
            this.dgvHistoryLog.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            // 
            // PkScriptHistoryViewer
            // 
            this.AcceptButton = this.btnClose;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.Controls.Add(this.lblRuleIDHelpText);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.btnCopySelected);
            this.Controls.Add(this.dgvHistoryLog);
            this.Name = "PkScriptHistoryViewer";
            ((System.ComponentModel.ISupportInitialize)(this.dgvHistoryLog)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private System.Windows.Forms.HelpProvider hpHelpProvider;
        #endregion

        #region Protected Fields

        /// <summary>
        /// The first two constants configure the help provider; QA_HISTORY is the history name for
        /// which Initialize leaves out Index and Source.
        /// </summary>
        private const string HELP_FILE_NAME = "Product Knowledge.chm";
        private const string HELP_FILE_TOPIC = "Product_Knowledge/The_PK_Test_Harness/Introduction8.htm";
        private const string QA_HISTORY = "QAHistory";

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;



        DataTable m_dtHistory = new DataTable("HistoryData");
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Button btnCopySelected;
        private System.Windows.Forms.DataGridView dgvHistoryLog;
        private System.Windows.Forms.Label lblRuleIDHelpText;
        #endregion

    }
}
