#pragma warning disable 1591

namespace ZALDETIA.UserManagement
{
    partial class FormManageGroupSecurity
    {
        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormManageGroupSecurity));
            this.label1 = new System.Windows.Forms.Label();
            this.Label4 = new System.Windows.Forms.Label();
            this.GroupBox2 = new System.Windows.Forms.GroupBox();
            this.lblLongDescription = new System.Windows.Forms.Label();
            this.GroupBox1 = new System.Windows.Forms.GroupBox();
            this.Label3 = new System.Windows.Forms.Label();
            this.cmdEditGroup = new System.Windows.Forms.Button();
            this.cmdCreate = new System.Windows.Forms.Button();
            this.cbochooseGroup = new System.Windows.Forms.ComboBox();
            this.lvSecurity = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
            this.contextMenu1 = new System.Windows.Forms.ContextMenu();
            this.miChangeSettings = new System.Windows.Forms.MenuItem();
            this.miCheckAll = new System.Windows.Forms.MenuItem();
            this.miUncheckAll = new System.Windows.Forms.MenuItem();
            this.miSelectAll = new System.Windows.Forms.MenuItem();
            this.miUnselectAll = new System.Windows.Forms.MenuItem();
            this.miEditSecurity = new System.Windows.Forms.MenuItem();
            this.cmdCancel = new System.Windows.Forms.Button();
            this.cmdAddSettings = new System.Windows.Forms.Button();
            this.cmdSaveSettings = new System.Windows.Forms.Button();
            this.lblAppAccess = new System.Windows.Forms.Label();
            this.chkCenterPoint = new System.Windows.Forms.CheckBox();
            this.chkCalnoVio = new System.Windows.Forms.CheckBox();
            this.chkPKTools = new System.Windows.Forms.CheckBox();
            this.cmdDeleteGroup = new System.Windows.Forms.Button();
            this.cmdDeleteSettings = new System.Windows.Forms.Button();
            this.btnCleanUpSettings = new System.Windows.Forms.Button();
            this.chkCreateNewPK = new System.Windows.Forms.CheckBox();
            this.chkEMU = new System.Windows.Forms.CheckBox();
            this.chkCacheManager = new System.Windows.Forms.CheckBox();
            this.btnShowUsersInGroup = new System.Windows.Forms.Button();
            this.GroupBox2.SuspendLayout();
            this.GroupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // Label4
            // 
            resources.ApplyResources(this.Label4, "Label4");
            this.Label4.Name = "Label4";
            // 
            // GroupBox2
            // 
            this.GroupBox2.Controls.Add(this.lblLongDescription);
            resources.ApplyResources(this.GroupBox2, "GroupBox2");
            this.GroupBox2.Name = "GroupBox2";
            this.GroupBox2.TabStop = false;
            // 
            // lblLongDescription
            // 
            this.lblLongDescription.ForeColor = System.Drawing.SystemColors.HotTrack;
            resources.ApplyResources(this.lblLongDescription, "lblLongDescription");
            this.lblLongDescription.Name = "lblLongDescription";
            // 
            // GroupBox1
            // 
            resources.ApplyResources(this.GroupBox1, "GroupBox1");
            this.GroupBox1.Controls.Add(this.Label3);
            this.GroupBox1.Name = "GroupBox1";
            this.GroupBox1.TabStop = false;
            // 
            // Label3
            // 
            resources.ApplyResources(this.Label3, "Label3");
            this.Label3.Name = "Label3";
            // 
            // cmdEditGroup
            // 
            resources.ApplyResources(this.cmdEditGroup, "cmdEditGroup");
            this.cmdEditGroup.Name = "cmdEditGroup";
            this.cmdEditGroup.Click += new System.EventHandler(this.cmdEdit_Click);
            // 
            // cmdCreate
            // 
            resources.ApplyResources(this.cmdCreate, "cmdCreate");
            this.cmdCreate.Name = "cmdCreate";
            this.cmdCreate.Click += new System.EventHandler(this.cmdCreate_Click);
            // 
            // cbochooseGroup
            // 
            this.cbochooseGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cbochooseGroup, "cbochooseGroup");
            this.cbochooseGroup.Name = "cbochooseGroup";
            this.cbochooseGroup.SelectedIndexChanged += new System.EventHandler(this.cbochooseGroup_SelectedIndexChanged);
            // 
            // lvSecurity
            // 
            this.lvSecurity.CheckBoxes = true;
            this.lvSecurity.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader4});
            this.lvSecurity.ContextMenu = this.contextMenu1;
            this.lvSecurity.FullRowSelect = true;
            this.lvSecurity.HideSelection = false;
            resources.ApplyResources(this.lvSecurity, "lvSecurity");
            this.lvSecurity.Name = "lvSecurity";
            this.lvSecurity.UseCompatibleStateImageBehavior = false;
            this.lvSecurity.View = System.Windows.Forms.View.Details;
            this.lvSecurity.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.lvSecurity_ColumnClick);
            this.lvSecurity.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.lvSecurity_ItemCheck);
            this.lvSecurity.SelectedIndexChanged += new System.EventHandler(this.lvSecurity_SelectedIndexChanged);
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
            // 
            // columnHeader2
            // 
            resources.ApplyResources(this.columnHeader2, "columnHeader2");
            // 
            // columnHeader3
            // 
            resources.ApplyResources(this.columnHeader3, "columnHeader3");
            // 
            // columnHeader4
            // 
            resources.ApplyResources(this.columnHeader4, "columnHeader4");
            // 
            // contextMenu1
            // 
            this.contextMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.miChangeSettings,
            this.miCheckAll,
            this.miUncheckAll,
            this.miSelectAll,
            this.miUnselectAll,
            this.miEditSecurity});
            this.contextMenu1.Popup += new System.EventHandler(this.contextMenu1_Popup);
            // 
            // miChangeSettings
            // 
            this.miChangeSettings.Index = 0;
            resources.ApplyResources(this.miChangeSettings, "miChangeSettings");
            this.miChangeSettings.Click += new System.EventHandler(this.miChangeSettings_Click);
            // 
            // miCheckAll
            // 
            this.miCheckAll.Index = 1;
            resources.ApplyResources(this.miCheckAll, "miCheckAll");
            this.miCheckAll.Click += new System.EventHandler(this.miCheckAll_Click);
            // 
            // miUncheckAll
            // 
            this.miUncheckAll.Index = 2;
            resources.ApplyResources(this.miUncheckAll, "miUncheckAll");
            this.miUncheckAll.Click += new System.EventHandler(this.miUncheckAll_Click);
            // 
            // miSelectAll
            // 
            this.miSelectAll.Index = 3;
            resources.ApplyResources(this.miSelectAll, "miSelectAll");
            this.miSelectAll.Click += new System.EventHandler(this.miSelectAll_Click);
            // 
            // miUnselectAll
            // 
            this.miUnselectAll.Index = 4;
            resources.ApplyResources(this.miUnselectAll, "miUnselectAll");
            this.miUnselectAll.Click += new System.EventHandler(this.miUnselectAll_Click);
            // 
            // miEditSecurity
            // 
            this.miEditSecurity.Index = 5;
            resources.ApplyResources(this.miEditSecurity, "miEditSecurity");
            this.miEditSecurity.Click += new System.EventHandler(this.miEditSecurity_Click);
            // 
            // cmdCancel
            // 
            this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.cmdCancel, "cmdCancel");
            this.cmdCancel.Name = "cmdCancel";
            // 
            // cmdAddSettings
            // 
            resources.ApplyResources(this.cmdAddSettings, "cmdAddSettings");
            this.cmdAddSettings.Name = "cmdAddSettings";
            this.cmdAddSettings.Click += new System.EventHandler(this.cmdAddSecuritySettings_Click);
            // 
            // cmdSaveSettings
            // 
            resources.ApplyResources(this.cmdSaveSettings, "cmdSaveSettings");
            this.cmdSaveSettings.Name = "cmdSaveSettings";
            this.cmdSaveSettings.Click += new System.EventHandler(this.cmdSave_Click);
            // 
            // lblAppAccess
            // 
            resources.ApplyResources(this.lblAppAccess, "lblAppAccess");
            this.lblAppAccess.Name = "lblAppAccess";
            // 
            // chkCenterPoint
            // 
            resources.ApplyResources(this.chkCenterPoint, "chkCenterPoint");
            this.chkCenterPoint.BackColor = System.Drawing.Color.Transparent;
            this.chkCenterPoint.Name = "chkCenterPoint";
            this.chkCenterPoint.UseVisualStyleBackColor = true;
            this.chkCenterPoint.CheckedChanged += new System.EventHandler(this.ApplicationAccess_CheckedChanged);
            // 
            // chkCalnoVio
            // 
            resources.ApplyResources(this.chkCalnoVio, "chkCalnoVio");
            this.chkCalnoVio.BackColor = System.Drawing.Color.Transparent;
            this.chkCalnoVio.Name = "chkCalnoVio";
            this.chkCalnoVio.UseVisualStyleBackColor = true;
            this.chkCalnoVio.CheckedChanged += new System.EventHandler(this.ApplicationAccess_CheckedChanged);
            // 
            // chkPKTools
            // 
            resources.ApplyResources(this.chkPKTools, "chkPKTools");
            this.chkPKTools.BackColor = System.Drawing.Color.Transparent;
            this.chkPKTools.Name = "chkPKTools";
            this.chkPKTools.UseVisualStyleBackColor = true;
            this.chkPKTools.CheckedChanged += new System.EventHandler(this.ApplicationAccess_CheckedChanged);
            // 
            // cmdDeleteGroup
            // 
            resources.ApplyResources(this.cmdDeleteGroup, "cmdDeleteGroup");
            this.cmdDeleteGroup.Name = "cmdDeleteGroup";
            this.cmdDeleteGroup.Click += new System.EventHandler(this.cmdDeleteGroup_Click);
            // 
            // cmdDeleteSettings
            // 
            resources.ApplyResources(this.cmdDeleteSettings, "cmdDeleteSettings");
            this.cmdDeleteSettings.Name = "cmdDeleteSettings";
            this.cmdDeleteSettings.Click += new System.EventHandler(this.cmdDeleteSettings_Click);
            // 
            // btnCleanUpSettings
            // 
            resources.ApplyResources(this.btnCleanUpSettings, "btnCleanUpSettings");
            this.btnCleanUpSettings.Name = "btnCleanUpSettings";
            this.btnCleanUpSettings.Click += new System.EventHandler(this.btnCleanUpSettings_Click);
            // 
            // chkCreateNewPK
            // 
            resources.ApplyResources(this.chkCreateNewPK, "chkCreateNewPK");
            this.chkCreateNewPK.Name = "chkCreateNewPK";
            this.chkCreateNewPK.UseVisualStyleBackColor = true;
            this.chkCreateNewPK.CheckedChanged += new System.EventHandler(this.ApplicationAccess_CheckedChanged);
            // 
            // chkEMU
            // 
            resources.ApplyResources(this.chkEMU, "chkEMU");
            this.chkEMU.BackColor = System.Drawing.Color.Transparent;
            this.chkEMU.Name = "chkEMU";
            this.chkEMU.UseVisualStyleBackColor = true;
            this.chkEMU.CheckedChanged += new System.EventHandler(this.ApplicationAccess_CheckedChanged);
            // 
            // chkCacheManager
            // 
            resources.ApplyResources(this.chkCacheManager, "chkCacheManager");
            this.chkCacheManager.Name = "chkCacheManager";
            this.chkCacheManager.UseVisualStyleBackColor = true;
            // 
            // btnShowUsersInGroup
            // 
            resources.ApplyResources(this.btnShowUsersInGroup, "btnShowUsersInGroup");
            this.btnShowUsersInGroup.Name = "btnShowUsersInGroup";
            this.btnShowUsersInGroup.UseVisualStyleBackColor = true;
            this.btnShowUsersInGroup.Click += new System.EventHandler(this.btnShowUsersInGroup_Click);
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.btnShowUsersInGroup);
            this.Controls.Add(this.chkCacheManager);
            this.Controls.Add(this.chkEMU);
            this.Controls.Add(this.chkCreateNewPK);
            this.Controls.Add(this.btnCleanUpSettings);
            this.Controls.Add(this.cmdDeleteSettings);
            this.Controls.Add(this.cmdDeleteGroup);
            this.Controls.Add(this.chkPKTools);
            this.Controls.Add(this.chkCalnoVio);
            this.Controls.Add(this.chkCenterPoint);
            this.Controls.Add(this.lblAppAccess);
            this.Controls.Add(this.cmdCancel);
            this.Controls.Add(this.cmdAddSettings);
            this.Controls.Add(this.cmdSaveSettings);
            this.Controls.Add(this.lvSecurity);
            this.Controls.Add(this.GroupBox2);
            this.Controls.Add(this.GroupBox1);
            this.Controls.Add(this.cmdEditGroup);
            this.Controls.Add(this.cmdCreate);
            this.Controls.Add(this.cbochooseGroup);
            this.Controls.Add(this.Label4);
            this.Controls.Add(this.label1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "FormManageGroupSecurity";
            this.Closing += new System.ComponentModel.CancelEventHandler(this.FormManageGroupSecurity_Closing);
            this.GroupBox2.ResumeLayout(false);
            this.GroupBox1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }


        #endregion
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label Label4;
        private System.Windows.Forms.GroupBox GroupBox2;
        private System.Windows.Forms.GroupBox GroupBox1;
        private System.Windows.Forms.Label Label3;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.ContextMenu contextMenu1;
        private System.Windows.Forms.ComboBox cbochooseGroup;
        private System.Windows.Forms.Button cmdEditGroup;
        private System.Windows.Forms.Button cmdCreate;
        private System.Windows.Forms.Button cmdAddSettings;
        private System.Windows.Forms.Button cmdSaveSettings;
        private System.Windows.Forms.Button cmdCancel;
        private System.Windows.Forms.MenuItem miChangeSettings;
        private System.Windows.Forms.MenuItem miCheckAll;
        private System.Windows.Forms.MenuItem miUncheckAll;
        private System.Windows.Forms.MenuItem miSelectAll;
        private System.Windows.Forms.MenuItem miUnselectAll;
        private System.Windows.Forms.ListView lvSecurity;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.Label lblAppAccess;
        private System.Windows.Forms.CheckBox chkCenterPoint;
        private System.Windows.Forms.CheckBox chkCalnoVio;
        private System.Windows.Forms.CheckBox chkPKTools;
        private System.Windows.Forms.Button cmdDeleteGroup;
        private System.Windows.Forms.Button cmdDeleteSettings;
        private System.Windows.Forms.ColumnHeader columnHeader4;
        private System.Windows.Forms.MenuItem miEditSecurity;
        private System.Windows.Forms.Button btnCleanUpSettings;
        private System.Windows.Forms.CheckBox chkCreateNewPK;
        private System.Windows.Forms.CheckBox chkEMU;
        private System.Windows.Forms.CheckBox chkCacheManager;
        private System.Windows.Forms.Button btnShowUsersInGroup;
        private System.Windows.Forms.Label lblLongDescription;
    }
}

// Disabled Warning 1591 - XML Comments
#pragma warning restore
