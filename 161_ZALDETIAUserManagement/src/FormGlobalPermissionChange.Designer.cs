namespace ZALDETIA.UserManagement
{
  partial class FormGlobalPermissionChange
  {
    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.IContainer components = null;
    #region Declerations
    private System.Windows.Forms.GroupBox gbxActionType;
    private System.Windows.Forms.RadioButton radChangeGroup;
    private System.Windows.Forms.RadioButton radRemovePermissions;
    private System.Windows.Forms.RadioButton radAddPermissions;
    private System.Windows.Forms.GroupBox gbxGroupsAndPermissions;
    private System.Windows.Forms.Panel pnlPermissions;
    private System.Windows.Forms.Panel pnlGroups;
    private System.Windows.Forms.GroupBox gbxUsers;
    private System.Windows.Forms.ComboBox cboGroups;
    private System.Windows.Forms.Label lblGroup;
    private System.Windows.Forms.DataGridView dgvPermissions;
    private System.Windows.Forms.DataGridView dgvUsers;
    private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
    private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
    private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
    private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;
    private System.Windows.Forms.DataGridViewCheckBoxColumn colSettingChecked;
    private System.Windows.Forms.DataGridViewTextBoxColumn colSettingName;
    private System.Windows.Forms.DataGridViewTextBoxColumn colSettingDescription;
    private System.Windows.Forms.Panel pnlButtons;
    private System.Windows.Forms.Button btnCancel;
    private System.Windows.Forms.Button btnAccept;
    private System.Windows.Forms.Button btnSave;
    private System.Windows.Forms.DataGridViewCheckBoxColumn colChecked;
    private System.Windows.Forms.DataGridViewTextBoxColumn colUserName;
    private System.Windows.Forms.DataGridViewTextBoxColumn colFullName;
    private System.Windows.Forms.DataGridViewTextBoxColumn colCompany;
    private System.Windows.Forms.DataGridViewTextBoxColumn colGroup;
    private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn5;
    private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn6;
    private System.Windows.Forms.MenuStrip mnuStripUserSelect;
    private System.Windows.Forms.ToolStripMenuItem mnuItemSelectAllUsers;
    private System.Windows.Forms.ToolStripMenuItem mnuItemSelectNoneUsers;
    #endregion Declarations

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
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
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormGlobalPermissionChange));
      this.gbxActionType = new System.Windows.Forms.GroupBox();
      this.radChangeGroup = new System.Windows.Forms.RadioButton();
      this.radRemovePermissions = new System.Windows.Forms.RadioButton();
      this.radAddPermissions = new System.Windows.Forms.RadioButton();
      this.gbxGroupsAndPermissions = new System.Windows.Forms.GroupBox();
      this.pnlPermissions = new System.Windows.Forms.Panel();
      this.dgvPermissions = new System.Windows.Forms.DataGridView();
      this.colSettingChecked = new System.Windows.Forms.DataGridViewCheckBoxColumn();
      this.colSettingName = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.colSettingDescription = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.pnlGroups = new System.Windows.Forms.Panel();
      this.cboGroups = new System.Windows.Forms.ComboBox();
      this.lblGroup = new System.Windows.Forms.Label();
      this.gbxUsers = new System.Windows.Forms.GroupBox();
      this.dgvUsers = new System.Windows.Forms.DataGridView();
      this.colChecked = new System.Windows.Forms.DataGridViewCheckBoxColumn();
      this.colUserName = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.colFullName = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.colCompany = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.colGroup = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.mnuStripUserSelect = new System.Windows.Forms.MenuStrip();
      this.mnuItemSelectAllUsers = new System.Windows.Forms.ToolStripMenuItem();
      this.mnuItemSelectNoneUsers = new System.Windows.Forms.ToolStripMenuItem();
      this.pnlButtons = new System.Windows.Forms.Panel();
      this.btnCancel = new System.Windows.Forms.Button();
      this.btnAccept = new System.Windows.Forms.Button();
      this.btnSave = new System.Windows.Forms.Button();
      this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.dataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.dataGridViewTextBoxColumn5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.dataGridViewTextBoxColumn6 = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.gbxActionType.SuspendLayout();
      this.gbxGroupsAndPermissions.SuspendLayout();
      this.pnlPermissions.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.dgvPermissions)).BeginInit();
      this.pnlGroups.SuspendLayout();
      this.gbxUsers.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.dgvUsers)).BeginInit();
      this.mnuStripUserSelect.SuspendLayout();
      this.pnlButtons.SuspendLayout();
      this.SuspendLayout();
      // 
      // gbxActionType
      // 
      this.gbxActionType.Controls.Add(this.radChangeGroup);
      this.gbxActionType.Controls.Add(this.radRemovePermissions);
      this.gbxActionType.Controls.Add(this.radAddPermissions);
      resources.ApplyResources(this.gbxActionType, "gbxActionType");
      this.gbxActionType.Name = "gbxActionType";
      this.gbxActionType.TabStop = false;
      // 
      // radChangeGroup
      // 
      resources.ApplyResources(this.radChangeGroup, "radChangeGroup");
      this.radChangeGroup.Name = "radChangeGroup";
      this.radChangeGroup.TabStop = true;
      this.radChangeGroup.UseVisualStyleBackColor = true;
      this.radChangeGroup.CheckedChanged += new System.EventHandler(this.radChangeGroup_CheckedChanged);
      // 
      // radRemovePermissions
      // 
      resources.ApplyResources(this.radRemovePermissions, "radRemovePermissions");
      this.radRemovePermissions.Name = "radRemovePermissions";
      this.radRemovePermissions.TabStop = true;
      this.radRemovePermissions.UseVisualStyleBackColor = true;
      this.radRemovePermissions.CheckedChanged += new System.EventHandler(this.radRemovePermissions_CheckedChanged);
      // 
      // radAddPermissions
      // 
      resources.ApplyResources(this.radAddPermissions, "radAddPermissions");
      this.radAddPermissions.Name = "radAddPermissions";
      this.radAddPermissions.TabStop = true;
      this.radAddPermissions.UseVisualStyleBackColor = true;
      this.radAddPermissions.CheckedChanged += new System.EventHandler(this.radAddPermissions_CheckedChanged);
      // 
      // gbxGroupsAndPermissions
      // 
      resources.ApplyResources(this.gbxGroupsAndPermissions, "gbxGroupsAndPermissions");
      this.gbxGroupsAndPermissions.Controls.Add(this.pnlPermissions);
      this.gbxGroupsAndPermissions.Controls.Add(this.pnlGroups);
      this.gbxGroupsAndPermissions.Name = "gbxGroupsAndPermissions";
      this.gbxGroupsAndPermissions.TabStop = false;
      // 
      // pnlPermissions
      // 
      this.pnlPermissions.Controls.Add(this.dgvPermissions);
      resources.ApplyResources(this.pnlPermissions, "pnlPermissions");
      this.pnlPermissions.Name = "pnlPermissions";
      // 
      // dgvPermissions
      // 
      this.dgvPermissions.AllowUserToAddRows = false;
      this.dgvPermissions.AllowUserToDeleteRows = false;
      this.dgvPermissions.AllowUserToResizeColumns = false;
      this.dgvPermissions.AllowUserToResizeRows = false;
      this.dgvPermissions.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
      this.dgvPermissions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
      this.dgvPermissions.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colSettingChecked,
            this.colSettingName,
            this.colSettingDescription});
      resources.ApplyResources(this.dgvPermissions, "dgvPermissions");
      this.dgvPermissions.Name = "dgvPermissions";
      this.dgvPermissions.ReadOnly = true;
      this.dgvPermissions.RowHeadersVisible = false;
      this.dgvPermissions.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
      this.dgvPermissions.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvPermissions_CellContentClick);
      this.dgvPermissions.CellMouseDown += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dgvPermissions_CellMouseDown);
      // 
      // colSettingChecked
      // 
      this.colSettingChecked.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
      this.colSettingChecked.Frozen = true;
      resources.ApplyResources(this.colSettingChecked, "colSettingChecked");
      this.colSettingChecked.Name = "colSettingChecked";
      this.colSettingChecked.ReadOnly = true;
      // 
      // colSettingName
      // 
      this.colSettingName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
      this.colSettingName.Frozen = true;
      resources.ApplyResources(this.colSettingName, "colSettingName");
      this.colSettingName.Name = "colSettingName";
      this.colSettingName.ReadOnly = true;
      // 
      // colSettingDescription
      // 
      this.colSettingDescription.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
      this.colSettingDescription.Frozen = true;
      resources.ApplyResources(this.colSettingDescription, "colSettingDescription");
      this.colSettingDescription.Name = "colSettingDescription";
      this.colSettingDescription.ReadOnly = true;
      // 
      // pnlGroups
      // 
      this.pnlGroups.Controls.Add(this.cboGroups);
      this.pnlGroups.Controls.Add(this.lblGroup);
      resources.ApplyResources(this.pnlGroups, "pnlGroups");
      this.pnlGroups.Name = "pnlGroups";
      // 
      // cboGroups
      // 
      this.cboGroups.FormattingEnabled = true;
      resources.ApplyResources(this.cboGroups, "cboGroups");
      this.cboGroups.Name = "cboGroups";
      this.cboGroups.Sorted = true;
      this.cboGroups.SelectedIndexChanged += new System.EventHandler(this.cboGroups_SelectedIndexChanged);
      // 
      // lblGroup
      // 
      resources.ApplyResources(this.lblGroup, "lblGroup");
      this.lblGroup.Name = "lblGroup";
      // 
      // gbxUsers
      // 
      resources.ApplyResources(this.gbxUsers, "gbxUsers");
      this.gbxUsers.Controls.Add(this.dgvUsers);
      this.gbxUsers.Controls.Add(this.mnuStripUserSelect);
      this.gbxUsers.Name = "gbxUsers";
      this.gbxUsers.TabStop = false;
      // 
      // dgvUsers
      // 
      this.dgvUsers.AllowUserToAddRows = false;
      this.dgvUsers.AllowUserToDeleteRows = false;
      this.dgvUsers.AllowUserToResizeColumns = false;
      this.dgvUsers.AllowUserToResizeRows = false;
      this.dgvUsers.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
      this.dgvUsers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
      this.dgvUsers.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colChecked,
            this.colUserName,
            this.colFullName,
            this.colCompany,
            this.colGroup});
      resources.ApplyResources(this.dgvUsers, "dgvUsers");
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
      this.colChecked.FalseValue = "false";
      this.colChecked.Frozen = true;
      resources.ApplyResources(this.colChecked, "colChecked");
      this.colChecked.Name = "colChecked";
      this.colChecked.ReadOnly = true;
      this.colChecked.TrueValue = "true";
      // 
      // colUserName
      // 
      this.colUserName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
      this.colUserName.Frozen = true;
      resources.ApplyResources(this.colUserName, "colUserName");
      this.colUserName.Name = "colUserName";
      this.colUserName.ReadOnly = true;
      this.colUserName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
      // 
      // colFullName
      // 
      this.colFullName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
      this.colFullName.Frozen = true;
      resources.ApplyResources(this.colFullName, "colFullName");
      this.colFullName.Name = "colFullName";
      this.colFullName.ReadOnly = true;
      this.colFullName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
      // 
      // colCompany
      // 
      this.colCompany.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
      this.colCompany.Frozen = true;
      resources.ApplyResources(this.colCompany, "colCompany");
      this.colCompany.Name = "colCompany";
      this.colCompany.ReadOnly = true;
      this.colCompany.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
      // 
      // colGroup
      // 
      this.colGroup.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
      this.colGroup.Frozen = true;
      resources.ApplyResources(this.colGroup, "colGroup");
      this.colGroup.Name = "colGroup";
      this.colGroup.ReadOnly = true;
      this.colGroup.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
      // 
      // mnuStripUserSelect
      // 
      this.mnuStripUserSelect.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuItemSelectAllUsers,
            this.mnuItemSelectNoneUsers});
      resources.ApplyResources(this.mnuStripUserSelect, "mnuStripUserSelect");
      this.mnuStripUserSelect.Name = "mnuStripUserSelect";
      // 
      // mnuItemSelectAllUsers
      // 
      this.mnuItemSelectAllUsers.Name = "mnuItemSelectAllUsers";
      resources.ApplyResources(this.mnuItemSelectAllUsers, "mnuItemSelectAllUsers");
      this.mnuItemSelectAllUsers.Click += new System.EventHandler(this.mnuItemSelectAllUsers_Click);
      // 
      // mnuItemSelectNoneUsers
      // 
      this.mnuItemSelectNoneUsers.Name = "mnuItemSelectNoneUsers";
      resources.ApplyResources(this.mnuItemSelectNoneUsers, "mnuItemSelectNoneUsers");
      this.mnuItemSelectNoneUsers.Click += new System.EventHandler(this.mnuItemSelectNoneUsers_Click);
      // 
      // pnlButtons
      // 
      this.pnlButtons.Controls.Add(this.btnCancel);
      this.pnlButtons.Controls.Add(this.btnAccept);
      this.pnlButtons.Controls.Add(this.btnSave);
      resources.ApplyResources(this.pnlButtons, "pnlButtons");
      this.pnlButtons.Name = "pnlButtons";
      // 
      // btnCancel
      // 
      resources.ApplyResources(this.btnCancel, "btnCancel");
      this.btnCancel.Name = "btnCancel";
      this.btnCancel.UseVisualStyleBackColor = true;
      this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
      // 
      // btnAccept
      // 
      resources.ApplyResources(this.btnAccept, "btnAccept");
      this.btnAccept.Name = "btnAccept";
      this.btnAccept.UseVisualStyleBackColor = true;
      this.btnAccept.Click += new System.EventHandler(this.btnOK_Click);
      // 
      // btnSave
      // 
      resources.ApplyResources(this.btnSave, "btnSave");
      this.btnSave.Name = "btnSave";
      this.btnSave.UseVisualStyleBackColor = true;
      this.btnSave.Click += new System.EventHandler(this.btnApply_Click);
      // 
      // dataGridViewTextBoxColumn1
      // 
      this.dataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
      this.dataGridViewTextBoxColumn1.Frozen = true;
      resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
      this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
      // 
      // dataGridViewTextBoxColumn2
      // 
      this.dataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
      this.dataGridViewTextBoxColumn2.Frozen = true;
      resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
      this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
      // 
      // dataGridViewTextBoxColumn3
      // 
      this.dataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
      this.dataGridViewTextBoxColumn3.Frozen = true;
      resources.ApplyResources(this.dataGridViewTextBoxColumn3, "dataGridViewTextBoxColumn3");
      this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
      this.dataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
      // 
      // dataGridViewTextBoxColumn4
      // 
      this.dataGridViewTextBoxColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
      this.dataGridViewTextBoxColumn4.Frozen = true;
      resources.ApplyResources(this.dataGridViewTextBoxColumn4, "dataGridViewTextBoxColumn4");
      this.dataGridViewTextBoxColumn4.Name = "dataGridViewTextBoxColumn4";
      this.dataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
      // 
      // dataGridViewTextBoxColumn5
      // 
      this.dataGridViewTextBoxColumn5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
      this.dataGridViewTextBoxColumn5.Frozen = true;
      resources.ApplyResources(this.dataGridViewTextBoxColumn5, "dataGridViewTextBoxColumn5");
      this.dataGridViewTextBoxColumn5.Name = "dataGridViewTextBoxColumn5";
      this.dataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
      // 
      // dataGridViewTextBoxColumn6
      // 
      this.dataGridViewTextBoxColumn6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
      this.dataGridViewTextBoxColumn6.Frozen = true;
      resources.ApplyResources(this.dataGridViewTextBoxColumn6, "dataGridViewTextBoxColumn6");
      this.dataGridViewTextBoxColumn6.Name = "dataGridViewTextBoxColumn6";
      this.dataGridViewTextBoxColumn6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
      // 
      // FormGlobalPermissionChange
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.gbxUsers);
      this.Controls.Add(this.gbxGroupsAndPermissions);
      this.Controls.Add(this.gbxActionType);
      this.Controls.Add(this.pnlButtons);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
      this.MainMenuStrip = this.mnuStripUserSelect;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "FormGlobalPermissionChange";
      this.gbxActionType.ResumeLayout(false);
      this.gbxActionType.PerformLayout();
      this.gbxGroupsAndPermissions.ResumeLayout(false);
      this.pnlPermissions.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.dgvPermissions)).EndInit();
      this.pnlGroups.ResumeLayout(false);
      this.pnlGroups.PerformLayout();
      this.gbxUsers.ResumeLayout(false);
      this.gbxUsers.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this.dgvUsers)).EndInit();
      this.mnuStripUserSelect.ResumeLayout(false);
      this.mnuStripUserSelect.PerformLayout();
      this.pnlButtons.ResumeLayout(false);
      this.ResumeLayout(false);
      this.PerformLayout();

    }

    #endregion
  }
}
