namespace ResourceScheduling
{
    partial class SchedulableUserInfoForm
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SchedulableUserInfoForm));
            this.grpContact = new System.Windows.Forms.GroupBox();
            this.rbNone = new System.Windows.Forms.RadioButton();
            this.rbSendEmail = new System.Windows.Forms.RadioButton();
            this.rbSendAppt = new System.Windows.Forms.RadioButton();
            this.grpAvailability = new System.Windows.Forms.GroupBox();
            this.btnSetMultiple = new System.Windows.Forms.Button();
            this.btnAvailability = new System.Windows.Forms.Button();
            this.mfMonth = new MindFusion.Scheduling.WinForms.Calendar();
            this.ttToolTip = new System.Windows.Forms.ToolTip(this.components);
            this.customPanel = new System.Windows.Forms.Panel();
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.panel1 = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.panel3 = new System.Windows.Forms.Panel();
            this.grpContact.SuspendLayout();
            this.grpAvailability.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.mfMonth)).BeginInit();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel3.SuspendLayout();
            this.SuspendLayout();
            // 
            // grpContact
            // 
            this.grpContact.Controls.Add(this.rbNone);
            this.grpContact.Controls.Add(this.rbSendEmail);
            this.grpContact.Controls.Add(this.rbSendAppt);
            resources.ApplyResources(this.grpContact, "grpContact");
            this.grpContact.Name = "grpContact";
            this.grpContact.TabStop = false;
            // 
            // rbNone
            // 
            resources.ApplyResources(this.rbNone, "rbNone");
            this.rbNone.Name = "rbNone";
            this.rbNone.TabStop = true;
            this.ttToolTip.SetToolTip(this.rbNone, resources.GetString("rbNone.ToolTip"));
            this.rbNone.UseVisualStyleBackColor = true;
            this.rbNone.CheckedChanged += new System.EventHandler(this.rbNone_CheckedChanged);
            // 
            // rbSendEmail
            // 
            resources.ApplyResources(this.rbSendEmail, "rbSendEmail");
            this.rbSendEmail.Name = "rbSendEmail";
            this.rbSendEmail.TabStop = true;
            this.ttToolTip.SetToolTip(this.rbSendEmail, resources.GetString("rbSendEmail.ToolTip"));
            this.rbSendEmail.UseVisualStyleBackColor = true;
            this.rbSendEmail.CheckedChanged += new System.EventHandler(this.rbSendEmail_CheckedChanged);
            // 
            // rbSendAppt
            // 
            resources.ApplyResources(this.rbSendAppt, "rbSendAppt");
            this.rbSendAppt.Name = "rbSendAppt";
            this.rbSendAppt.TabStop = true;
            this.ttToolTip.SetToolTip(this.rbSendAppt, resources.GetString("rbSendAppt.ToolTip"));
            this.rbSendAppt.UseVisualStyleBackColor = true;
            this.rbSendAppt.CheckedChanged += new System.EventHandler(this.rbSendAppt_CheckedChanged);
            // 
            // grpAvailability
            // 
            this.grpAvailability.Controls.Add(this.btnSetMultiple);
            this.grpAvailability.Controls.Add(this.btnAvailability);
            this.grpAvailability.Controls.Add(this.mfMonth);
            resources.ApplyResources(this.grpAvailability, "grpAvailability");
            this.grpAvailability.Name = "grpAvailability";
            this.grpAvailability.TabStop = false;
            // 
            // btnSetMultiple
            // 
            resources.ApplyResources(this.btnSetMultiple, "btnSetMultiple");
            this.btnSetMultiple.Name = "btnSetMultiple";
            this.btnSetMultiple.UseVisualStyleBackColor = true;
            this.btnSetMultiple.Click += new System.EventHandler(this.btnSetMultiple_Click);
            // 
            // btnAvailability
            // 
            resources.ApplyResources(this.btnAvailability, "btnAvailability");
            this.btnAvailability.Name = "btnAvailability";
            this.btnAvailability.UseVisualStyleBackColor = true;
            this.btnAvailability.Click += new System.EventHandler(this.btnAvailability_Click);
            // 
            // mfMonth
            // 
            resources.ApplyResources(this.mfMonth, "mfMonth");
            this.mfMonth.CurrentTime = new System.DateTime(2008, 11, 11, 0, 0, 0, 0);
            this.mfMonth.Date = new System.DateTime(2008, 11, 11, 0, 0, 0, 0);
            this.mfMonth.DateTimeFormat = ((System.Globalization.DateTimeFormatInfo)(resources.GetObject("mfMonth.DateTimeFormat")));
            this.mfMonth.EndDate = new System.DateTime(2008, 8, 27, 0, 0, 0, 0);
            this.mfMonth.MonthRangeSettings.MonthsPerRow = 1;
            this.mfMonth.MonthRangeSettings.NumberOfMonths = 2;
            this.mfMonth.MonthRangeSettings.ScrollInterval = 1;
            this.mfMonth.MonthRangeSettings.VisibleRows = 2;
            this.mfMonth.Name = "mfMonth";
            this.mfMonth.Selection.AllowMultiple = (MindFusion.Scheduling.WinForms.State)1;
            this.mfMonth.ShowToolTips = true;
            this.mfMonth.Theme = (MindFusion.Scheduling.WinForms.ThemeType)1;
            this.mfMonth.TooltipDisplaying += new MindFusion.Scheduling.WinForms.TooltipEventHandler(this.mfMonth_TooltipDisplaying);
            // 
            // customPanel
            // 
            resources.ApplyResources(this.customPanel, "customPanel");
            this.customPanel.Name = "customPanel";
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
            // panel1
            // 
            this.panel1.Controls.Add(this.grpContact);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.grpAvailability);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.btnCancel);
            this.panel3.Controls.Add(this.btnAccept);
            resources.ApplyResources(this.panel3, "panel3");
            this.panel3.Name = "panel3";
            // 
            // SchedulableUserInfoForm
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.panel3);
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.customPanel);
            this.Name = "SchedulableUserInfoForm";
            this.grpContact.ResumeLayout(false);
            this.grpContact.PerformLayout();
            this.grpAvailability.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.mfMonth)).EndInit();
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.GroupBox grpContact;
        private System.Windows.Forms.RadioButton rbSendAppt;
        private System.Windows.Forms.RadioButton rbSendEmail;
        private MindFusion.Scheduling.WinForms.Calendar mfMonth;
        private System.Windows.Forms.Button btnAvailability;
        private System.Windows.Forms.Button btnSetMultiple;
        private System.Windows.Forms.GroupBox grpAvailability;
        private System.Windows.Forms.RadioButton rbNone;
        private System.Windows.Forms.ToolTip ttToolTip;
        private System.Windows.Forms.Panel customPanel;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Panel panel3;
    }
}
