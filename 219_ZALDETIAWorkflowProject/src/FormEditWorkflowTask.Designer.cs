namespace ZALDETIA.WorkflowProject
{
    partial class FormEditWorkflowTask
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormEditWorkflowTask));
            this.panel1 = new System.Windows.Forms.Panel();
            this.btnMoreInfo = new System.Windows.Forms.Button();
            this.btnPreview = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.lblLength = new System.Windows.Forms.Label();
            this.splitPnlMain = new System.Windows.Forms.SplitContainer();
            this.splitPnlTop = new System.Windows.Forms.SplitContainer();
            this.txtLineNumber = new System.Windows.Forms.TextBox();
            this.lblLineNumber = new System.Windows.Forms.Label();
            this.txtUnavailable = new System.Windows.Forms.TextBox();
            this.lblUnavailable = new System.Windows.Forms.Label();
            this.cmbxPriority = new System.Windows.Forms.ComboBox();
            this.cmbxGroup = new System.Windows.Forms.ComboBox();
            this.cmbxStep = new System.Windows.Forms.ComboBox();
            this.nudLength = new System.Windows.Forms.NumericUpDown();
            this.dtpDeadline = new System.Windows.Forms.DateTimePicker();
            this.lblPriority = new System.Windows.Forms.Label();
            this.txtDeadline = new System.Windows.Forms.TextBox();
            this.lblStartDay = new System.Windows.Forms.Label();
            this.lblGroup = new System.Windows.Forms.Label();
            this.lblDeadline = new System.Windows.Forms.Label();
            this.txtName = new System.Windows.Forms.TextBox();
            this.lblName = new System.Windows.Forms.Label();
            this.lblType = new System.Windows.Forms.Label();
            this.txtType = new System.Windows.Forms.TextBox();
            this.lblStep = new System.Windows.Forms.Label();
            this.dtpStartDate = new System.Windows.Forms.DateTimePicker();
            this.txtStartDay = new System.Windows.Forms.TextBox();
            this.gbxNotes = new System.Windows.Forms.GroupBox();
            this.txtNotes = new System.Windows.Forms.TextBox();
            this.chbxRequired = new System.Windows.Forms.CheckBox();
            this.splitPnlConnectedTasks = new System.Windows.Forms.SplitContainer();
            this.gbxParents = new System.Windows.Forms.GroupBox();
            this.lstbxParents = new System.Windows.Forms.ListBox();
            this.gbxChildren = new System.Windows.Forms.GroupBox();
            this.lstbxChildren = new System.Windows.Forms.ListBox();
            this.panel1.SuspendLayout();
            this.splitPnlMain.Panel1.SuspendLayout();
            this.splitPnlMain.Panel2.SuspendLayout();
            this.splitPnlMain.SuspendLayout();
            this.splitPnlTop.Panel1.SuspendLayout();
            this.splitPnlTop.Panel2.SuspendLayout();
            this.splitPnlTop.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudLength)).BeginInit();
            this.gbxNotes.SuspendLayout();
            this.splitPnlConnectedTasks.Panel1.SuspendLayout();
            this.splitPnlConnectedTasks.Panel2.SuspendLayout();
            this.splitPnlConnectedTasks.SuspendLayout();
            this.gbxParents.SuspendLayout();
            this.gbxChildren.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.btnMoreInfo);
            this.panel1.Controls.Add(this.btnPreview);
            this.panel1.Controls.Add(this.btnAccept);
            this.panel1.Controls.Add(this.btnCancel);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // btnMoreInfo
            // 
            resources.ApplyResources(this.btnMoreInfo, "btnMoreInfo");
            this.btnMoreInfo.Name = "btnMoreInfo";
            this.btnMoreInfo.UseVisualStyleBackColor = true;
            this.btnMoreInfo.Click += new System.EventHandler(this.btnMoreInfo_Click);
            // 
            // btnPreview
            // 
            resources.ApplyResources(this.btnPreview, "btnPreview");
            this.btnPreview.Name = "btnPreview";
            this.btnPreview.UseVisualStyleBackColor = true;
            this.btnPreview.Click += new System.EventHandler(this.btnPreview_Click);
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
            // 
            // lblLength
            // 
            resources.ApplyResources(this.lblLength, "lblLength");
            this.lblLength.Name = "lblLength";
            // 
            // splitPnlMain
            // 
            resources.ApplyResources(this.splitPnlMain, "splitPnlMain");
            this.splitPnlMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitPnlMain.Name = "splitPnlMain";
            // 
            // splitPnlMain.Panel1
            // 
            this.splitPnlMain.Panel1.Controls.Add(this.splitPnlTop);
            // 
            // splitPnlMain.Panel2
            // 
            this.splitPnlMain.Panel2.Controls.Add(this.splitPnlConnectedTasks);
            // 
            // splitPnlTop
            // 
            resources.ApplyResources(this.splitPnlTop, "splitPnlTop");
            this.splitPnlTop.Name = "splitPnlTop";
            // 
            // splitPnlTop.Panel1
            // 
            this.splitPnlTop.Panel1.Controls.Add(this.txtLineNumber);
            this.splitPnlTop.Panel1.Controls.Add(this.lblLineNumber);
            this.splitPnlTop.Panel1.Controls.Add(this.txtUnavailable);
            this.splitPnlTop.Panel1.Controls.Add(this.lblUnavailable);
            this.splitPnlTop.Panel1.Controls.Add(this.cmbxPriority);
            this.splitPnlTop.Panel1.Controls.Add(this.cmbxGroup);
            this.splitPnlTop.Panel1.Controls.Add(this.cmbxStep);
            this.splitPnlTop.Panel1.Controls.Add(this.nudLength);
            this.splitPnlTop.Panel1.Controls.Add(this.dtpDeadline);
            this.splitPnlTop.Panel1.Controls.Add(this.lblPriority);
            this.splitPnlTop.Panel1.Controls.Add(this.lblLength);
            this.splitPnlTop.Panel1.Controls.Add(this.txtDeadline);
            this.splitPnlTop.Panel1.Controls.Add(this.lblStartDay);
            this.splitPnlTop.Panel1.Controls.Add(this.lblGroup);
            this.splitPnlTop.Panel1.Controls.Add(this.lblDeadline);
            this.splitPnlTop.Panel1.Controls.Add(this.txtName);
            this.splitPnlTop.Panel1.Controls.Add(this.lblName);
            this.splitPnlTop.Panel1.Controls.Add(this.lblType);
            this.splitPnlTop.Panel1.Controls.Add(this.txtType);
            this.splitPnlTop.Panel1.Controls.Add(this.lblStep);
            this.splitPnlTop.Panel1.Controls.Add(this.dtpStartDate);
            this.splitPnlTop.Panel1.Controls.Add(this.txtStartDay);
            // 
            // splitPnlTop.Panel2
            // 
            this.splitPnlTop.Panel2.Controls.Add(this.gbxNotes);
            this.splitPnlTop.Panel2.Controls.Add(this.chbxRequired);
            // 
            // txtLineNumber
            // 
            resources.ApplyResources(this.txtLineNumber, "txtLineNumber");
            this.txtLineNumber.Name = "txtLineNumber";
            this.txtLineNumber.ReadOnly = true;
            // 
            // lblLineNumber
            // 
            resources.ApplyResources(this.lblLineNumber, "lblLineNumber");
            this.lblLineNumber.Name = "lblLineNumber";
            // 
            // txtUnavailable
            // 
            resources.ApplyResources(this.txtUnavailable, "txtUnavailable");
            this.txtUnavailable.Name = "txtUnavailable";
            this.txtUnavailable.ReadOnly = true;
            // 
            // lblUnavailable
            // 
            resources.ApplyResources(this.lblUnavailable, "lblUnavailable");
            this.lblUnavailable.Name = "lblUnavailable";
            // 
            // cmbxPriority
            // 
            this.cmbxPriority.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbxPriority.FormattingEnabled = true;
            resources.ApplyResources(this.cmbxPriority, "cmbxPriority");
            this.cmbxPriority.Name = "cmbxPriority";
            // 
            // cmbxGroup
            // 
            this.cmbxGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbxGroup.FormattingEnabled = true;
            resources.ApplyResources(this.cmbxGroup, "cmbxGroup");
            this.cmbxGroup.Name = "cmbxGroup";
            // 
            // cmbxStep
            // 
            this.cmbxStep.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbxStep.FormattingEnabled = true;
            resources.ApplyResources(this.cmbxStep, "cmbxStep");
            this.cmbxStep.Name = "cmbxStep";
            this.cmbxStep.SelectedIndexChanged += new System.EventHandler(this.cmbxStep_SelectedIndexChanged);
            // 
            // nudLength
            // 
            resources.ApplyResources(this.nudLength, "nudLength");
            this.nudLength.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nudLength.Name = "nudLength";
            this.nudLength.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nudLength.ValueChanged += new System.EventHandler(this.ValueChanged);
            // 
            // dtpDeadline
            // 
            this.dtpDeadline.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            resources.ApplyResources(this.dtpDeadline, "dtpDeadline");
            this.dtpDeadline.Name = "dtpDeadline";
            this.dtpDeadline.ValueChanged += new System.EventHandler(this.ValueChanged);
            // 
            // lblPriority
            // 
            resources.ApplyResources(this.lblPriority, "lblPriority");
            this.lblPriority.Name = "lblPriority";
            // 
            // txtDeadline
            // 
            resources.ApplyResources(this.txtDeadline, "txtDeadline");
            this.txtDeadline.Name = "txtDeadline";
            this.txtDeadline.ReadOnly = true;
            // 
            // lblStartDay
            // 
            resources.ApplyResources(this.lblStartDay, "lblStartDay");
            this.lblStartDay.Name = "lblStartDay";
            // 
            // lblGroup
            // 
            resources.ApplyResources(this.lblGroup, "lblGroup");
            this.lblGroup.Name = "lblGroup";
            // 
            // lblDeadline
            // 
            resources.ApplyResources(this.lblDeadline, "lblDeadline");
            this.lblDeadline.Name = "lblDeadline";
            // 
            // txtName
            // 
            resources.ApplyResources(this.txtName, "txtName");
            this.txtName.Name = "txtName";
            this.txtName.ReadOnly = true;
            // 
            // lblName
            // 
            resources.ApplyResources(this.lblName, "lblName");
            this.lblName.Name = "lblName";
            // 
            // lblType
            // 
            resources.ApplyResources(this.lblType, "lblType");
            this.lblType.Name = "lblType";
            // 
            // txtType
            // 
            resources.ApplyResources(this.txtType, "txtType");
            this.txtType.Name = "txtType";
            this.txtType.ReadOnly = true;
            // 
            // lblStep
            // 
            resources.ApplyResources(this.lblStep, "lblStep");
            this.lblStep.Name = "lblStep";
            // 
            // dtpStartDate
            // 
            this.dtpStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            resources.ApplyResources(this.dtpStartDate, "dtpStartDate");
            this.dtpStartDate.Name = "dtpStartDate";
            this.dtpStartDate.ValueChanged += new System.EventHandler(this.ValueChanged);
            // 
            // txtStartDay
            // 
            resources.ApplyResources(this.txtStartDay, "txtStartDay");
            this.txtStartDay.Name = "txtStartDay";
            this.txtStartDay.ReadOnly = true;
            // 
            // gbxNotes
            // 
            this.gbxNotes.Controls.Add(this.txtNotes);
            resources.ApplyResources(this.gbxNotes, "gbxNotes");
            this.gbxNotes.Name = "gbxNotes";
            this.gbxNotes.TabStop = false;
            // 
            // txtNotes
            // 
            resources.ApplyResources(this.txtNotes, "txtNotes");
            this.txtNotes.Name = "txtNotes";
            // 
            // chbxRequired
            // 
            resources.ApplyResources(this.chbxRequired, "chbxRequired");
            this.chbxRequired.Name = "chbxRequired";
            this.chbxRequired.UseVisualStyleBackColor = true;
            // 
            // splitPnlConnectedTasks
            // 
            resources.ApplyResources(this.splitPnlConnectedTasks, "splitPnlConnectedTasks");
            this.splitPnlConnectedTasks.Name = "splitPnlConnectedTasks";
            // 
            // splitPnlConnectedTasks.Panel1
            // 
            this.splitPnlConnectedTasks.Panel1.Controls.Add(this.gbxParents);
            // 
            // splitPnlConnectedTasks.Panel2
            // 
            this.splitPnlConnectedTasks.Panel2.Controls.Add(this.gbxChildren);
            // 
            // gbxParents
            // 
            this.gbxParents.Controls.Add(this.lstbxParents);
            resources.ApplyResources(this.gbxParents, "gbxParents");
            this.gbxParents.Name = "gbxParents";
            this.gbxParents.TabStop = false;
            // 
            // lstbxParents
            // 
            resources.ApplyResources(this.lstbxParents, "lstbxParents");
            this.lstbxParents.FormattingEnabled = true;
            this.lstbxParents.Name = "lstbxParents";
            // 
            // gbxChildren
            // 
            this.gbxChildren.Controls.Add(this.lstbxChildren);
            resources.ApplyResources(this.gbxChildren, "gbxChildren");
            this.gbxChildren.Name = "gbxChildren";
            this.gbxChildren.TabStop = false;
            // 
            // lstbxChildren
            // 
            resources.ApplyResources(this.lstbxChildren, "lstbxChildren");
            this.lstbxChildren.FormattingEnabled = true;
            this.lstbxChildren.Name = "lstbxChildren";
            // 
            // FormEditWorkflowTask
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.splitPnlMain);
            this.Controls.Add(this.panel1);
            this.Name = "FormEditWorkflowTask";
            this.panel1.ResumeLayout(false);
            this.splitPnlMain.Panel1.ResumeLayout(false);
            this.splitPnlMain.Panel2.ResumeLayout(false);
            this.splitPnlMain.ResumeLayout(false);
            this.splitPnlTop.Panel1.ResumeLayout(false);
            this.splitPnlTop.Panel1.PerformLayout();
            this.splitPnlTop.Panel2.ResumeLayout(false);
            this.splitPnlTop.Panel2.PerformLayout();
            this.splitPnlTop.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.nudLength)).EndInit();
            this.gbxNotes.ResumeLayout(false);
            this.gbxNotes.PerformLayout();
            this.splitPnlConnectedTasks.Panel1.ResumeLayout(false);
            this.splitPnlConnectedTasks.Panel2.ResumeLayout(false);
            this.splitPnlConnectedTasks.ResumeLayout(false);
            this.gbxParents.ResumeLayout(false);
            this.gbxChildren.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.SplitContainer splitPnlMain;
        private System.Windows.Forms.SplitContainer splitPnlConnectedTasks;
        private System.Windows.Forms.GroupBox gbxParents;
        private System.Windows.Forms.GroupBox gbxChildren;
        private System.Windows.Forms.ListBox lstbxParents;
        private System.Windows.Forms.ListBox lstbxChildren;
        private System.Windows.Forms.SplitContainer splitPnlTop;
        private System.Windows.Forms.TextBox txtName;
        private System.Windows.Forms.TextBox txtStartDay;
        private System.Windows.Forms.Label lblName;
        private System.Windows.Forms.Label lblType;
        private System.Windows.Forms.Label lblStartDay;
        private System.Windows.Forms.TextBox txtType;
        private System.Windows.Forms.Label lblLength;
        private System.Windows.Forms.Label lblStep;
        private System.Windows.Forms.GroupBox gbxNotes;
        private System.Windows.Forms.TextBox txtNotes;
        private System.Windows.Forms.CheckBox chbxRequired;
        private System.Windows.Forms.TextBox txtDeadline;
        private System.Windows.Forms.Label lblDeadline;
        private System.Windows.Forms.Label lblPriority;
        private System.Windows.Forms.DateTimePicker dtpDeadline;
        private System.Windows.Forms.DateTimePicker dtpStartDate;
        private System.Windows.Forms.NumericUpDown nudLength;
        private System.Windows.Forms.ComboBox cmbxGroup;
        private System.Windows.Forms.ComboBox cmbxStep;
        private System.Windows.Forms.Button btnPreview;
        private System.Windows.Forms.ComboBox cmbxPriority;
        private System.Windows.Forms.Label lblGroup;
        private System.Windows.Forms.Button btnMoreInfo;
        private System.Windows.Forms.TextBox txtUnavailable;
        private System.Windows.Forms.Label lblUnavailable;
        private System.Windows.Forms.TextBox txtLineNumber;
        private System.Windows.Forms.Label lblLineNumber;
    }
}
