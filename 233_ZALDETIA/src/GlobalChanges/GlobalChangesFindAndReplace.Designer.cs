namespace ZALDETIA.GlobalChanges
{
    partial class GlobalChangesFindAndReplace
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GlobalChangesFindAndReplace));
            this.grpChooseQuestion = new System.Windows.Forms.GroupBox();
            this.pnlQuestion = new System.Windows.Forms.Panel();
            this.cboQuestion = new System.Windows.Forms.ComboBox();
            this.lblQuestion = new System.Windows.Forms.Label();
            this.pnlHeader = new System.Windows.Forms.Panel();
            this.cboHeader = new System.Windows.Forms.ComboBox();
            this.lblHeader = new System.Windows.Forms.Label();
            this.pnlGroup = new System.Windows.Forms.Panel();
            this.cboGroup = new System.Windows.Forms.ComboBox();
            this.lblGroup = new System.Windows.Forms.Label();
            this.grpFindAnswer = new System.Windows.Forms.GroupBox();
            this.chkUnanswered = new System.Windows.Forms.CheckBox();
            this.chkAnyAnswer = new System.Windows.Forms.CheckBox();
            this.cboFind = new System.Windows.Forms.ComboBox();
            this.txtFind = new System.Windows.Forms.TextBox();
            this.lblFind = new System.Windows.Forms.Label();
            this.txtReplace = new System.Windows.Forms.TextBox();
            this.cboReplace = new System.Windows.Forms.ComboBox();
            this.lblReplace = new System.Windows.Forms.Label();
            this.butFindOnly = new System.Windows.Forms.Button();
            this.butFindAndReplace = new System.Windows.Forms.Button();
            this.butClose = new System.Windows.Forms.Button();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.grpReplacementValue = new System.Windows.Forms.GroupBox();
            this.grpChooseQuestion.SuspendLayout();
            this.pnlQuestion.SuspendLayout();
            this.pnlHeader.SuspendLayout();
            this.pnlGroup.SuspendLayout();
            this.grpFindAnswer.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.grpReplacementValue.SuspendLayout();
            this.SuspendLayout();
            // 
            // grpChooseQuestion
            // 
            resources.ApplyResources(this.grpChooseQuestion, "grpChooseQuestion");
            this.grpChooseQuestion.Controls.Add(this.pnlQuestion);
            this.grpChooseQuestion.Controls.Add(this.pnlHeader);
            this.grpChooseQuestion.Controls.Add(this.pnlGroup);
            this.grpChooseQuestion.Name = "grpChooseQuestion";
            this.grpChooseQuestion.TabStop = false;
            // 
            // pnlQuestion
            // 
            this.pnlQuestion.Controls.Add(this.cboQuestion);
            this.pnlQuestion.Controls.Add(this.lblQuestion);
            resources.ApplyResources(this.pnlQuestion, "pnlQuestion");
            this.pnlQuestion.Name = "pnlQuestion";
            // 
            // cboQuestion
            // 
            resources.ApplyResources(this.cboQuestion, "cboQuestion");
            this.cboQuestion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboQuestion.FormattingEnabled = true;
            this.cboQuestion.Name = "cboQuestion";
            this.cboQuestion.SelectedIndexChanged += new System.EventHandler(this.cboQuestion_SelectedIndexChanged);
            // 
            // lblQuestion
            // 
            resources.ApplyResources(this.lblQuestion, "lblQuestion");
            this.lblQuestion.Name = "lblQuestion";
            // 
            // pnlHeader
            // 
            this.pnlHeader.Controls.Add(this.cboHeader);
            this.pnlHeader.Controls.Add(this.lblHeader);
            resources.ApplyResources(this.pnlHeader, "pnlHeader");
            this.pnlHeader.Name = "pnlHeader";
            // 
            // cboHeader
            // 
            resources.ApplyResources(this.cboHeader, "cboHeader");
            this.cboHeader.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboHeader.FormattingEnabled = true;
            this.cboHeader.Name = "cboHeader";
            this.cboHeader.SelectedIndexChanged += new System.EventHandler(this.cboHeader_SelectedIndexChanged);
            // 
            // lblHeader
            // 
            resources.ApplyResources(this.lblHeader, "lblHeader");
            this.lblHeader.Name = "lblHeader";
            // 
            // pnlGroup
            // 
            this.pnlGroup.Controls.Add(this.cboGroup);
            this.pnlGroup.Controls.Add(this.lblGroup);
            resources.ApplyResources(this.pnlGroup, "pnlGroup");
            this.pnlGroup.Name = "pnlGroup";
            // 
            // cboGroup
            // 
            resources.ApplyResources(this.cboGroup, "cboGroup");
            this.cboGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboGroup.FormattingEnabled = true;
            this.cboGroup.Name = "cboGroup";
            this.cboGroup.SelectedIndexChanged += new System.EventHandler(this.cboGroup_SelectedIndexChanged);
            // 
            // lblGroup
            // 
            resources.ApplyResources(this.lblGroup, "lblGroup");
            this.lblGroup.Name = "lblGroup";
            // 
            // grpFindAnswer
            // 
            resources.ApplyResources(this.grpFindAnswer, "grpFindAnswer");
            this.grpFindAnswer.Controls.Add(this.chkUnanswered);
            this.grpFindAnswer.Controls.Add(this.chkAnyAnswer);
            this.grpFindAnswer.Controls.Add(this.cboFind);
            this.grpFindAnswer.Controls.Add(this.txtFind);
            this.grpFindAnswer.Controls.Add(this.lblFind);
            this.grpFindAnswer.Name = "grpFindAnswer";
            this.grpFindAnswer.TabStop = false;
            // 
            // chkUnanswered
            // 
            resources.ApplyResources(this.chkUnanswered, "chkUnanswered");
            this.chkUnanswered.Name = "chkUnanswered";
            this.chkUnanswered.UseVisualStyleBackColor = true;
            this.chkUnanswered.CheckedChanged += new System.EventHandler(this.chkUnanswered_CheckedChanged);
            // 
            // chkAnyAnswer
            // 
            resources.ApplyResources(this.chkAnyAnswer, "chkAnyAnswer");
            this.chkAnyAnswer.Name = "chkAnyAnswer";
            this.chkAnyAnswer.UseVisualStyleBackColor = true;
            this.chkAnyAnswer.CheckedChanged += new System.EventHandler(this.chkAnyAnswer_CheckedChanged);
            // 
            // cboFind
            // 
            resources.ApplyResources(this.cboFind, "cboFind");
            this.cboFind.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboFind.FormattingEnabled = true;
            this.cboFind.Name = "cboFind";
            this.cboFind.SelectedIndexChanged += new System.EventHandler(this.cboFind_SelectedIndexChanged);
            // 
            // txtFind
            // 
            resources.ApplyResources(this.txtFind, "txtFind");
            this.txtFind.Name = "txtFind";
            this.txtFind.Validating += new System.ComponentModel.CancelEventHandler(this.txtFind_Validating);
            // 
            // lblFind
            // 
            resources.ApplyResources(this.lblFind, "lblFind");
            this.lblFind.Name = "lblFind";
            // 
            // txtReplace
            // 
            resources.ApplyResources(this.txtReplace, "txtReplace");
            this.txtReplace.Name = "txtReplace";
            this.txtReplace.Validating += new System.ComponentModel.CancelEventHandler(this.txtReplace_Validating);
            // 
            // cboReplace
            // 
            resources.ApplyResources(this.cboReplace, "cboReplace");
            this.cboReplace.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboReplace.FormattingEnabled = true;
            this.cboReplace.Name = "cboReplace";
            this.cboReplace.SelectedIndexChanged += new System.EventHandler(this.cboReplace_SelectedIndexChanged);
            // 
            // lblReplace
            // 
            resources.ApplyResources(this.lblReplace, "lblReplace");
            this.lblReplace.Name = "lblReplace";
            // 
            // butFindOnly
            // 
            resources.ApplyResources(this.butFindOnly, "butFindOnly");
            this.butFindOnly.Name = "butFindOnly";
            this.butFindOnly.UseVisualStyleBackColor = true;
            this.butFindOnly.Click += new System.EventHandler(this.butFindOnly_Click);
            // 
            // butFindAndReplace
            // 
            resources.ApplyResources(this.butFindAndReplace, "butFindAndReplace");
            this.butFindAndReplace.Name = "butFindAndReplace";
            this.butFindAndReplace.UseVisualStyleBackColor = true;
            this.butFindAndReplace.Click += new System.EventHandler(this.butFindAndReplace_Click);
            // 
            // butClose
            // 
            resources.ApplyResources(this.butClose, "butClose");
            this.butClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.butClose.Name = "butClose";
            this.butClose.UseVisualStyleBackColor = true;
            // 
            // errorProvider1
            // 
            this.errorProvider1.ContainerControl = this;
            // 
            // grpReplacementValue
            // 
            resources.ApplyResources(this.grpReplacementValue, "grpReplacementValue");
            this.grpReplacementValue.Controls.Add(this.lblReplace);
            this.grpReplacementValue.Controls.Add(this.cboReplace);
            this.grpReplacementValue.Controls.Add(this.txtReplace);
            this.grpReplacementValue.Name = "grpReplacementValue";
            this.grpReplacementValue.TabStop = false;
            // 
            // GlobalChangesFindAndReplace
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.grpReplacementValue);
            this.Controls.Add(this.butClose);
            this.Controls.Add(this.butFindAndReplace);
            this.Controls.Add(this.butFindOnly);
            this.Controls.Add(this.grpFindAnswer);
            this.Controls.Add(this.grpChooseQuestion);
            this.MinimizeBox = false;
            this.Name = "GlobalChangesFindAndReplace";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.GlobalChangesFindAndReplace_Load);
            this.grpChooseQuestion.ResumeLayout(false);
            this.pnlQuestion.ResumeLayout(false);
            this.pnlQuestion.PerformLayout();
            this.pnlHeader.ResumeLayout(false);
            this.pnlHeader.PerformLayout();
            this.pnlGroup.ResumeLayout(false);
            this.pnlGroup.PerformLayout();
            this.grpFindAnswer.ResumeLayout(false);
            this.grpFindAnswer.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.grpReplacementValue.ResumeLayout(false);
            this.grpReplacementValue.PerformLayout();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.GroupBox grpChooseQuestion;
        private System.Windows.Forms.Panel pnlQuestion;
        private System.Windows.Forms.ComboBox cboQuestion;
        private System.Windows.Forms.Label lblQuestion;
        private System.Windows.Forms.Panel pnlHeader;
        private System.Windows.Forms.ComboBox cboHeader;
        private System.Windows.Forms.Label lblHeader;
        private System.Windows.Forms.Panel pnlGroup;
        private System.Windows.Forms.ComboBox cboGroup;
        private System.Windows.Forms.Label lblGroup;
        private System.Windows.Forms.GroupBox grpFindAnswer;
        private System.Windows.Forms.ComboBox cboReplace;
        private System.Windows.Forms.Label lblReplace;
        private System.Windows.Forms.ComboBox cboFind;
        private System.Windows.Forms.Label lblFind;
        private System.Windows.Forms.Button butFindOnly;
        private System.Windows.Forms.Button butFindAndReplace;
        private System.Windows.Forms.Button butClose;
        private System.Windows.Forms.TextBox txtFind;
        private System.Windows.Forms.TextBox txtReplace;
        private System.Windows.Forms.ErrorProvider errorProvider1;
        private System.Windows.Forms.CheckBox chkUnanswered;
        private System.Windows.Forms.CheckBox chkAnyAnswer;
        private System.Windows.Forms.GroupBox grpReplacementValue;
    }
}
