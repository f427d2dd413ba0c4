namespace ResourceScheduling
{
    partial class ResourceGroupsForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ResourceGroupsForm));
            this.lblGroupName = new System.Windows.Forms.Label();
            this.txtGroupName = new System.Windows.Forms.TextBox();
            this.dtpHoursOperationStart = new System.Windows.Forms.DateTimePicker();
            this.lblHoursOfOperation = new System.Windows.Forms.Label();
            this.lblHoursTo = new System.Windows.Forms.Label();
            this.dtpHoursOperationEnd = new System.Windows.Forms.DateTimePicker();
            this.lblMaxApptDuration = new System.Windows.Forms.Label();
            this.lblMinApptDuration = new System.Windows.Forms.Label();
            this.nudMinApptDuration = new System.Windows.Forms.NumericUpDown();
            this.nudMaxApptDuration = new System.Windows.Forms.NumericUpDown();
            this.dgvContacts = new System.Windows.Forms.DataGridView();
            this.chCheck = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.chUser = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.tabUses = new System.Windows.Forms.TabControl();
            this.tpUsersInGroup = new System.Windows.Forms.TabPage();
            this.tpUsersCanSee = new System.Windows.Forms.TabPage();
            this.dgvUserSecurity = new System.Windows.Forms.DataGridView();
            this.chSecurityCheck = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.chSecurityUser = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tpAvailability = new System.Windows.Forms.TabPage();
            this.pnlCalendar = new System.Windows.Forms.Panel();
            this.mfAvailability = new MindFusion.Scheduling.WinForms.Calendar();
            this.pnlAvailabilityButtons = new System.Windows.Forms.Panel();
            this.btnAvailability = new System.Windows.Forms.Button();
            this.btnSetMultiple = new System.Windows.Forms.Button();
            this.nudTimeSlotSize = new System.Windows.Forms.NumericUpDown();
            this.lblTimeSlotSize = new System.Windows.Forms.Label();
            this.nudSkillLevel = new System.Windows.Forms.NumericUpDown();
            this.lblSkillLevel = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.nudMinApptDuration)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudMaxApptDuration)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dgvContacts)).BeginInit();
            this.tabUses.SuspendLayout();
            this.tpUsersInGroup.SuspendLayout();
            this.tpUsersCanSee.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvUserSecurity)).BeginInit();
            this.tpAvailability.SuspendLayout();
            this.pnlCalendar.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.mfAvailability)).BeginInit();
            this.pnlAvailabilityButtons.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudTimeSlotSize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudSkillLevel)).BeginInit();
            this.SuspendLayout();
            // 
            // lblGroupName
            // 
            resources.ApplyResources(this.lblGroupName, "lblGroupName");
            this.lblGroupName.Name = "lblGroupName";
            // 
            // txtGroupName
            // 
            this.txtGroupName.AcceptsReturn = true;
            resources.ApplyResources(this.txtGroupName, "txtGroupName");
            this.txtGroupName.Name = "txtGroupName";
            // 
            // dtpHoursOperationStart
            // 
            this.dtpHoursOperationStart.Format = System.Windows.Forms.DateTimePickerFormat.Time;
            resources.ApplyResources(this.dtpHoursOperationStart, "dtpHoursOperationStart");
            this.dtpHoursOperationStart.Name = "dtpHoursOperationStart";
            this.dtpHoursOperationStart.ShowUpDown = true;
            this.dtpHoursOperationStart.Value = new System.DateTime(2008, 5, 29, 9, 0, 0, 0);
            // 
            // lblHoursOfOperation
            // 
            resources.ApplyResources(this.lblHoursOfOperation, "lblHoursOfOperation");
            this.lblHoursOfOperation.Name = "lblHoursOfOperation";
            // 
            // lblHoursTo
            // 
            resources.ApplyResources(this.lblHoursTo, "lblHoursTo");
            this.lblHoursTo.Name = "lblHoursTo";
            // 
            // dtpHoursOperationEnd
            // 
            resources.ApplyResources(this.dtpHoursOperationEnd, "dtpHoursOperationEnd");
            this.dtpHoursOperationEnd.Format = System.Windows.Forms.DateTimePickerFormat.Time;
            this.dtpHoursOperationEnd.Name = "dtpHoursOperationEnd";
            this.dtpHoursOperationEnd.ShowUpDown = true;
            this.dtpHoursOperationEnd.Value = new System.DateTime(2008, 5, 29, 17, 0, 0, 0);
            // 
            // lblMaxApptDuration
            // 
            resources.ApplyResources(this.lblMaxApptDuration, "lblMaxApptDuration");
            this.lblMaxApptDuration.Name = "lblMaxApptDuration";
            // 
            // lblMinApptDuration
            // 
            resources.ApplyResources(this.lblMinApptDuration, "lblMinApptDuration");
            this.lblMinApptDuration.Name = "lblMinApptDuration";
            // 
            // nudMinApptDuration
            // 
            resources.ApplyResources(this.nudMinApptDuration, "nudMinApptDuration");
            this.nudMinApptDuration.Increment = new decimal(new int[] {
            15,
            0,
            0,
            0});
            this.nudMinApptDuration.Maximum = new decimal(new int[] {
            1440,
            0,
            0,
            0});
            this.nudMinApptDuration.Minimum = new decimal(new int[] {
            15,
            0,
            0,
            0});
            this.nudMinApptDuration.Name = "nudMinApptDuration";
            this.nudMinApptDuration.Value = new decimal(new int[] {
            15,
            0,
            0,
            0});
            // 
            // nudMaxApptDuration
            // 
            resources.ApplyResources(this.nudMaxApptDuration, "nudMaxApptDuration");
            this.nudMaxApptDuration.Increment = new decimal(new int[] {
            15,
            0,
            0,
            0});
            this.nudMaxApptDuration.Maximum = new decimal(new int[] {
            1440,
            0,
            0,
            0});
            this.nudMaxApptDuration.Minimum = new decimal(new int[] {
            15,
            0,
            0,
            0});
            this.nudMaxApptDuration.Name = "nudMaxApptDuration";
            this.nudMaxApptDuration.Value = new decimal(new int[] {
            15,
            0,
            0,
            0});
            // 
            // dgvContacts
            // 
            this.dgvContacts.AllowUserToAddRows = false;
            this.dgvContacts.AllowUserToDeleteRows = false;
            this.dgvContacts.AllowUserToResizeRows = false;
            this.dgvContacts.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvContacts.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvContacts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvContacts.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.chCheck,
            this.chUser});
            resources.ApplyResources(this.dgvContacts, "dgvContacts");
            this.dgvContacts.MultiSelect = false;
            this.dgvContacts.Name = "dgvContacts";
            this.dgvContacts.RowHeadersVisible = false;
            this.dgvContacts.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
            this.dgvContacts.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvContacts_CellValueChanged);
            // 
            // chCheck
            // 
            this.chCheck.FillWeight = 15F;
            resources.ApplyResources(this.chCheck, "chCheck");
            this.chCheck.Name = "chCheck";
            // 
            // chUser
            // 
            this.chUser.FillWeight = 85F;
            resources.ApplyResources(this.chUser, "chUser");
            this.chUser.Name = "chUser";
            this.chUser.ReadOnly = true;
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // tabUses
            // 
            resources.ApplyResources(this.tabUses, "tabUses");
            this.tabUses.Controls.Add(this.tpUsersInGroup);
            this.tabUses.Controls.Add(this.tpUsersCanSee);
            this.tabUses.Controls.Add(this.tpAvailability);
            this.tabUses.Name = "tabUses";
            this.tabUses.SelectedIndex = 0;
            // 
            // tpUsersInGroup
            // 
            this.tpUsersInGroup.Controls.Add(this.dgvContacts);
            resources.ApplyResources(this.tpUsersInGroup, "tpUsersInGroup");
            this.tpUsersInGroup.Name = "tpUsersInGroup";
            this.tpUsersInGroup.UseVisualStyleBackColor = true;
            // 
            // tpUsersCanSee
            // 
            this.tpUsersCanSee.Controls.Add(this.dgvUserSecurity);
            resources.ApplyResources(this.tpUsersCanSee, "tpUsersCanSee");
            this.tpUsersCanSee.Name = "tpUsersCanSee";
            this.tpUsersCanSee.UseVisualStyleBackColor = true;
            // 
            // dgvUserSecurity
            // 
            this.dgvUserSecurity.AllowUserToAddRows = false;
            this.dgvUserSecurity.AllowUserToDeleteRows = false;
            this.dgvUserSecurity.AllowUserToResizeRows = false;
            this.dgvUserSecurity.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvUserSecurity.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvUserSecurity.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvUserSecurity.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.chSecurityCheck,
            this.chSecurityUser});
            resources.ApplyResources(this.dgvUserSecurity, "dgvUserSecurity");
            this.dgvUserSecurity.MultiSelect = false;
            this.dgvUserSecurity.Name = "dgvUserSecurity";
            this.dgvUserSecurity.RowHeadersVisible = false;
            this.dgvUserSecurity.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
            // 
            // chSecurityCheck
            // 
            this.chSecurityCheck.FillWeight = 15F;
            resources.ApplyResources(this.chSecurityCheck, "chSecurityCheck");
            this.chSecurityCheck.Name = "chSecurityCheck";
            // 
            // chSecurityUser
            // 
            this.chSecurityUser.FillWeight = 85F;
            resources.ApplyResources(this.chSecurityUser, "chSecurityUser");
            this.chSecurityUser.Name = "chSecurityUser";
            this.chSecurityUser.ReadOnly = true;
            // 
            // tpAvailability
            // 
            this.tpAvailability.Controls.Add(this.pnlCalendar);
            this.tpAvailability.Controls.Add(this.pnlAvailabilityButtons);
            resources.ApplyResources(this.tpAvailability, "tpAvailability");
            this.tpAvailability.Name = "tpAvailability";
            this.tpAvailability.UseVisualStyleBackColor = true;
            // 
            // pnlCalendar
            // 
            this.pnlCalendar.Controls.Add(this.mfAvailability);
            resources.ApplyResources(this.pnlCalendar, "pnlCalendar");
            this.pnlCalendar.Name = "pnlCalendar";
            // 
            // mfAvailability
            // 
            this.mfAvailability.CurrentTime = new System.DateTime(2008, 11, 18, 0, 0, 0, 0);
            this.mfAvailability.Date = new System.DateTime(2008, 11, 18, 0, 0, 0, 0);
            this.mfAvailability.DateTimeFormat = ((System.Globalization.DateTimeFormatInfo)(resources.GetObject("mfAvailability.DateTimeFormat")));
            resources.ApplyResources(this.mfAvailability, "mfAvailability");
            this.mfAvailability.EndDate = new System.DateTime(2008, 8, 27, 0, 0, 0, 0);
            this.mfAvailability.MonthRangeSettings.MonthsPerRow = 1;
            this.mfAvailability.MonthRangeSettings.NumberOfMonths = 2;
            this.mfAvailability.MonthRangeSettings.ScrollInterval = 1;
            this.mfAvailability.MonthRangeSettings.VisibleRows = 2;
            this.mfAvailability.Name = "mfAvailability";
            this.mfAvailability.ShowToolTips = true;
            this.mfAvailability.Theme = MindFusion.Scheduling.WinForms.ThemeType.Vista;
            this.mfAvailability.TooltipDisplaying += new MindFusion.Scheduling.WinForms.TooltipEventHandler(this.mfAvailability_TooltipDisplaying);
            // 
            // pnlAvailabilityButtons
            // 
            this.pnlAvailabilityButtons.Controls.Add(this.btnAvailability);
            this.pnlAvailabilityButtons.Controls.Add(this.btnSetMultiple);
            resources.ApplyResources(this.pnlAvailabilityButtons, "pnlAvailabilityButtons");
            this.pnlAvailabilityButtons.Name = "pnlAvailabilityButtons";
            // 
            // btnAvailability
            // 
            resources.ApplyResources(this.btnAvailability, "btnAvailability");
            this.btnAvailability.Name = "btnAvailability";
            this.btnAvailability.UseVisualStyleBackColor = true;
            this.btnAvailability.Click += new System.EventHandler(this.btnAvailability_Click);
            // 
            // btnSetMultiple
            // 
            resources.ApplyResources(this.btnSetMultiple, "btnSetMultiple");
            this.btnSetMultiple.Name = "btnSetMultiple";
            this.btnSetMultiple.UseVisualStyleBackColor = true;
            this.btnSetMultiple.Click += new System.EventHandler(this.btnSetMultiple_Click);
            // 
            // nudTimeSlotSize
            // 
            resources.ApplyResources(this.nudTimeSlotSize, "nudTimeSlotSize");
            this.nudTimeSlotSize.Increment = new decimal(new int[] {
            15,
            0,
            0,
            0});
            this.nudTimeSlotSize.Maximum = new decimal(new int[] {
            1440,
            0,
            0,
            0});
            this.nudTimeSlotSize.Minimum = new decimal(new int[] {
            15,
            0,
            0,
            0});
            this.nudTimeSlotSize.Name = "nudTimeSlotSize";
            this.nudTimeSlotSize.Value = new decimal(new int[] {
            15,
            0,
            0,
            0});
            // 
            // lblTimeSlotSize
            // 
            resources.ApplyResources(this.lblTimeSlotSize, "lblTimeSlotSize");
            this.lblTimeSlotSize.Name = "lblTimeSlotSize";
            // 
            // nudSkillLevel
            // 
            resources.ApplyResources(this.nudSkillLevel, "nudSkillLevel");
            this.nudSkillLevel.Maximum = new decimal(new int[] {
            10,
            0,
            0,
            0});
            this.nudSkillLevel.Name = "nudSkillLevel";
            this.nudSkillLevel.Value = new decimal(new int[] {
            10,
            0,
            0,
            0});
            // 
            // lblSkillLevel
            // 
            resources.ApplyResources(this.lblSkillLevel, "lblSkillLevel");
            this.lblSkillLevel.Name = "lblSkillLevel";
            // 
            // ResourceGroupsForm
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.nudSkillLevel);
            this.Controls.Add(this.lblSkillLevel);
            this.Controls.Add(this.nudTimeSlotSize);
            this.Controls.Add(this.lblTimeSlotSize);
            this.Controls.Add(this.tabUses);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnAccept);
            this.Controls.Add(this.nudMaxApptDuration);
            this.Controls.Add(this.nudMinApptDuration);
            this.Controls.Add(this.lblMinApptDuration);
            this.Controls.Add(this.lblMaxApptDuration);
            this.Controls.Add(this.dtpHoursOperationEnd);
            this.Controls.Add(this.lblHoursTo);
            this.Controls.Add(this.lblHoursOfOperation);
            this.Controls.Add(this.dtpHoursOperationStart);
            this.Controls.Add(this.txtGroupName);
            this.Controls.Add(this.lblGroupName);
            this.MinimizeBox = false;
            this.Name = "ResourceGroupsForm";
            ((System.ComponentModel.ISupportInitialize)(this.nudMinApptDuration)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudMaxApptDuration)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dgvContacts)).EndInit();
            this.tabUses.ResumeLayout(false);
            this.tpUsersInGroup.ResumeLayout(false);
            this.tpUsersCanSee.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvUserSecurity)).EndInit();
            this.tpAvailability.ResumeLayout(false);
            this.pnlCalendar.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.mfAvailability)).EndInit();
            this.pnlAvailabilityButtons.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.nudTimeSlotSize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudSkillLevel)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label lblGroupName;
        private System.Windows.Forms.TextBox txtGroupName;
        private System.Windows.Forms.DateTimePicker dtpHoursOperationStart;
        private System.Windows.Forms.Label lblHoursOfOperation;
        private System.Windows.Forms.Label lblHoursTo;
        private System.Windows.Forms.DateTimePicker dtpHoursOperationEnd;
        private System.Windows.Forms.Label lblMaxApptDuration;
        private System.Windows.Forms.Label lblMinApptDuration;
        private System.Windows.Forms.NumericUpDown nudMinApptDuration;
        private System.Windows.Forms.NumericUpDown nudMaxApptDuration;
        private System.Windows.Forms.DataGridView dgvContacts;
        private System.Windows.Forms.DataGridViewCheckBoxColumn chCheck;
        private System.Windows.Forms.DataGridViewTextBoxColumn chUser;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.TabControl tabUses;
        private System.Windows.Forms.TabPage tpUsersInGroup;
        private System.Windows.Forms.TabPage tpUsersCanSee;
        private System.Windows.Forms.DataGridView dgvUserSecurity;
        private System.Windows.Forms.DataGridViewCheckBoxColumn chSecurityCheck;
        private System.Windows.Forms.DataGridViewTextBoxColumn chSecurityUser;
        private System.Windows.Forms.NumericUpDown nudTimeSlotSize;
        private System.Windows.Forms.Label lblTimeSlotSize;
        private System.Windows.Forms.NumericUpDown nudSkillLevel;
        private System.Windows.Forms.Label lblSkillLevel;
        private System.Windows.Forms.TabPage tpAvailability;
        private System.Windows.Forms.Panel pnlAvailabilityButtons;
        private MindFusion.Scheduling.WinForms.Calendar mfAvailability;
        private System.Windows.Forms.Button btnAvailability;
        private System.Windows.Forms.Button btnSetMultiple;
        private System.Windows.Forms.Panel pnlCalendar;
    }
}
