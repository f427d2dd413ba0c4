namespace ZALDETIA.UserManagement
{
    partial class EditDataCacheOptions
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose( bool disposing )
        {
            if( disposing && (components != null) )
            {
                components.Dispose();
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ZALDETIA.UserManagement.EditDataCacheOptions));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            this.chkAutoloaderCache = new System.Windows.Forms.CheckBox();
            this.ttpOptions = new System.Windows.Forms.ToolTip(this.components);
            this.chkQuoteCache = new System.Windows.Forms.CheckBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnSubmit = new System.Windows.Forms.Button();
            this.gbxUsers = new System.Windows.Forms.GroupBox();
            this.dgvUsers = new System.Windows.Forms.DataGridView();
            this.colChecked = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.colUserName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colFullName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colCompany = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colUserID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.lblCachePath = new System.Windows.Forms.Label();
            this.pnlOptions = new System.Windows.Forms.Panel();
            this.gbxOptions = new System.Windows.Forms.GroupBox();
            this.btnBrowse = new System.Windows.Forms.Button();
            this.txtCachePath = new System.Windows.Forms.TextBox();
            this.pnlAll = new System.Windows.Forms.Panel();
            this.pnlUsers = new System.Windows.Forms.Panel();
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.folderBrowserDialogCache = new System.Windows.Forms.FolderBrowserDialog();
            this.gbxUsers.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvUsers)).BeginInit();
            this.pnlOptions.SuspendLayout();
            this.gbxOptions.SuspendLayout();
            this.pnlAll.SuspendLayout();
            this.pnlUsers.SuspendLayout();
            this.pnlBottom.SuspendLayout();
            this.SuspendLayout();
            // 
            // chkAutoloaderCache
            // 
            resources.ApplyResources(this.chkAutoloaderCache, "chkAutoloaderCache");
            this.chkAutoloaderCache.Name = "chkAutoloaderCache";
            this.ttpOptions.SetToolTip(this.chkAutoloaderCache, resources.GetString("chkAutoloaderCache.ToolTip"));
            this.chkAutoloaderCache.UseVisualStyleBackColor = true;
            // 
            // chkQuoteCache
            // 
            resources.ApplyResources(this.chkQuoteCache, "chkQuoteCache");
            this.chkQuoteCache.Name = "chkQuoteCache";
            this.ttpOptions.SetToolTip(this.chkQuoteCache, resources.GetString("chkQuoteCache.ToolTip"));
            this.chkQuoteCache.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.ttpOptions.SetToolTip(this.btnCancel, resources.GetString("btnCancel.ToolTip"));
            // 
            // btnSubmit
            // 
            resources.ApplyResources(this.btnSubmit, "btnSubmit");
            this.btnSubmit.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnSubmit.Name = "btnSubmit";
            this.ttpOptions.SetToolTip(this.btnSubmit, resources.GetString("btnSubmit.ToolTip"));
            this.btnSubmit.Click += new System.EventHandler(this.btnSubmit_Click);
            // 
            // gbxUsers
            // 
            resources.ApplyResources(this.gbxUsers, "gbxUsers");
            this.gbxUsers.Controls.Add(this.dgvUsers);
            this.gbxUsers.Name = "gbxUsers";
            this.gbxUsers.TabStop = false;
            this.ttpOptions.SetToolTip(this.gbxUsers, resources.GetString("gbxUsers.ToolTip"));
            // 
            // dgvUsers
            // 
            this.dgvUsers.AllowUserToAddRows = false;
            this.dgvUsers.AllowUserToDeleteRows = false;
            this.dgvUsers.AllowUserToOrderColumns = true;
            this.dgvUsers.AllowUserToResizeRows = false;
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.LightGreen;
            this.dgvUsers.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            resources.ApplyResources(this.dgvUsers, "dgvUsers");
            this.dgvUsers.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvUsers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvUsers.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colChecked,
            this.colUserName,
            this.colFullName,
            this.colCompany,
            this.colUserID});
            this.dgvUsers.Name = "dgvUsers";
            this.dgvUsers.ReadOnly = true;
            this.dgvUsers.RowHeadersVisible = false;
            this.dgvUsers.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvUsers.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvUsers_CellContentClick);
            this.dgvUsers.CellMouseDown += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dgvUsers_CellMouseDown);
            // 
            // colChecked
            // 
            this.colChecked.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            this.colChecked.FalseValue = false;
            this.colChecked.FillWeight = 101.5228F;
            this.colChecked.Frozen = true;
            resources.ApplyResources(this.colChecked, "colChecked");
            this.colChecked.Name = "colChecked";
            this.colChecked.ReadOnly = true;
            this.colChecked.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.colChecked.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.colChecked.TrueValue = true;
            // 
            // colUserName
            // 
            this.colUserName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            this.colUserName.FillWeight = 99.49239F;
            this.colUserName.Frozen = true;
            resources.ApplyResources(this.colUserName, "colUserName");
            this.colUserName.Name = "colUserName";
            this.colUserName.ReadOnly = true;
            // 
            // colFullName
            // 
            this.colFullName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            this.colFullName.FillWeight = 99.49239F;
            this.colFullName.Frozen = true;
            resources.ApplyResources(this.colFullName, "colFullName");
            this.colFullName.Name = "colFullName";
            this.colFullName.ReadOnly = true;
            // 
            // colCompany
            // 
            this.colCompany.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            this.colCompany.FillWeight = 99.49239F;
            this.colCompany.Frozen = true;
            resources.ApplyResources(this.colCompany, "colCompany");
            this.colCompany.Name = "colCompany";
            this.colCompany.ReadOnly = true;
            // 
            // colUserID
            // 
            this.colUserID.Frozen = true;
            resources.ApplyResources(this.colUserID, "colUserID");
            this.colUserID.Name = "colUserID";
            this.colUserID.ReadOnly = true;
            // 
            // lblCachePath
            // 
            resources.ApplyResources(this.lblCachePath, "lblCachePath");
            this.lblCachePath.Name = "lblCachePath";
            this.ttpOptions.SetToolTip(this.lblCachePath, resources.GetString("lblCachePath.ToolTip"));
            // 
            // pnlOptions
            // 
            this.pnlOptions.Controls.Add(this.gbxOptions);
            resources.ApplyResources(this.pnlOptions, "pnlOptions");
            this.pnlOptions.Name = "pnlOptions";
            // 
            // gbxOptions
            // 
            resources.ApplyResources(this.gbxOptions, "gbxOptions");
            this.gbxOptions.Controls.Add(this.chkAutoloaderCache);
            this.gbxOptions.Controls.Add(this.btnBrowse);
            this.gbxOptions.Controls.Add(this.chkQuoteCache);
            this.gbxOptions.Controls.Add(this.txtCachePath);
            this.gbxOptions.Controls.Add(this.lblCachePath);
            this.gbxOptions.Name = "gbxOptions";
            this.gbxOptions.TabStop = false;
            // 
            // btnBrowse
            // 
            resources.ApplyResources(this.btnBrowse, "btnBrowse");
            this.btnBrowse.Name = "btnBrowse";
            this.btnBrowse.Click += new System.EventHandler(this.btnBrowse_Click);
            // 
            // txtCachePath
            // 
            resources.ApplyResources(this.txtCachePath, "txtCachePath");
            this.txtCachePath.Name = "txtCachePath";
            // 
            // pnlAll
            // 
            this.pnlAll.Controls.Add(this.pnlUsers);
            this.pnlAll.Controls.Add(this.pnlBottom);
            this.pnlAll.Controls.Add(this.pnlOptions);
            resources.ApplyResources(this.pnlAll, "pnlAll");
            this.pnlAll.Name = "pnlAll";
            // 
            // pnlUsers
            // 
            this.pnlUsers.Controls.Add(this.gbxUsers);
            resources.ApplyResources(this.pnlUsers, "pnlUsers");
            this.pnlUsers.Name = "pnlUsers";
            // 
            // pnlBottom
            // 
            this.pnlBottom.Controls.Add(this.btnCancel);
            this.pnlBottom.Controls.Add(this.btnSubmit);
            resources.ApplyResources(this.pnlBottom, "pnlBottom");
            this.pnlBottom.Name = "pnlBottom";
            // 
            // folderBrowserDialogCache
            // 
            resources.ApplyResources(this.folderBrowserDialogCache, "folderBrowserDialogCache");
            // 
            // EditDataCacheOptions
            // 
            this.AcceptButton = this.btnSubmit;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.pnlAll);
            this.MinimizeBox = false;
            this.Name = "EditDataCacheOptions";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.EditDataCacheOptions_Load);
            this.gbxUsers.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvUsers)).EndInit();
            this.pnlOptions.ResumeLayout(false);
            this.gbxOptions.ResumeLayout(false);
            this.gbxOptions.PerformLayout();
            this.pnlAll.ResumeLayout(false);
            this.pnlUsers.ResumeLayout(false);
            this.pnlBottom.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.CheckBox chkAutoloaderCache;
        private System.Windows.Forms.ToolTip ttpOptions;
        private System.Windows.Forms.Panel pnlOptions;
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnSubmit;
        private System.Windows.Forms.Button btnBrowse;
        private System.Windows.Forms.TextBox txtCachePath;
        private System.Windows.Forms.Label lblCachePath;
        private System.Windows.Forms.CheckBox chkQuoteCache;
        private System.Windows.Forms.FolderBrowserDialog folderBrowserDialogCache;
        private System.Windows.Forms.Panel pnlUsers;
        private System.Windows.Forms.GroupBox gbxUsers;
        private System.Windows.Forms.GroupBox gbxOptions;
        private System.Windows.Forms.DataGridView dgvUsers;
        private System.Windows.Forms.Panel pnlAll;
        private System.Windows.Forms.DataGridViewCheckBoxColumn colChecked;
        private System.Windows.Forms.DataGridViewTextBoxColumn colUserName;
        private System.Windows.Forms.DataGridViewTextBoxColumn colFullName;
        private System.Windows.Forms.DataGridViewTextBoxColumn colCompany;
        private System.Windows.Forms.DataGridViewTextBoxColumn colUserID;
    }
}
