namespace ZALDETIA.AdministrativeUI
{
    partial class FormCentralizedProductFilterRuleEdit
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormCentralizedProductFilterRuleEdit));
            this.gbVisibilityOptions = new System.Windows.Forms.GroupBox();
            this.rdbHide = new System.Windows.Forms.RadioButton();
            this.rdbShow = new System.Windows.Forms.RadioButton();
            this.cboQuestionGroup = new System.Windows.Forms.ComboBox();
            this.cboQuestion = new System.Windows.Forms.ComboBox();
            this.cboAnswer = new System.Windows.Forms.ComboBox();
            this.lblAnswer = new System.Windows.Forms.Label();
            this.lblQuestion = new System.Windows.Forms.Label();
            this.lblQuestionGroup = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.panel2 = new System.Windows.Forms.FlowLayoutPanel();
            this.cboTarget = new System.Windows.Forms.ComboBox();
            this.pnlSeries = new System.Windows.Forms.FlowLayoutPanel();
            this.lblSeries = new System.Windows.Forms.Label();
            this.cboSeries = new System.Windows.Forms.ComboBox();
            this.pnlWindowSets = new System.Windows.Forms.FlowLayoutPanel();
            this.lblWindowSet = new System.Windows.Forms.Label();
            this.cboWindowSet = new System.Windows.Forms.ComboBox();
            this.pnlQuestionGroup = new System.Windows.Forms.FlowLayoutPanel();
            this.pnlQuestion = new System.Windows.Forms.FlowLayoutPanel();
            this.pnlDimension = new System.Windows.Forms.FlowLayoutPanel();
            this.lblDimension = new System.Windows.Forms.Label();
            this.cboDimension = new System.Windows.Forms.ComboBox();
            this.pnlAnswer = new System.Windows.Forms.FlowLayoutPanel();
            this.btnSave = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.pnlIGridControl = new System.Windows.Forms.Panel();
            this.ctrlCGHierarchy = new CtrlClientGroupingHierarchy();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.gbDate = new System.Windows.Forms.GroupBox();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.dtpEndDate = new System.Windows.Forms.DateTimePicker();
            this.dtpStartDate = new System.Windows.Forms.DateTimePicker();
            this.gbVisibilityOptions.SuspendLayout();
            this.panel2.SuspendLayout();
            this.pnlSeries.SuspendLayout();
            this.pnlWindowSets.SuspendLayout();
            this.pnlQuestionGroup.SuspendLayout();
            this.pnlQuestion.SuspendLayout();
            this.pnlDimension.SuspendLayout();
            this.pnlAnswer.SuspendLayout();
            this.pnlIGridControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.gbDate.SuspendLayout();
            this.SuspendLayout();
            // 
            // gbVisibilityOptions
            // 
            this.gbVisibilityOptions.Controls.Add(this.rdbHide);
            this.gbVisibilityOptions.Controls.Add(this.rdbShow);
            resources.ApplyResources(this.gbVisibilityOptions, "gbVisibilityOptions");
            this.gbVisibilityOptions.Name = "gbVisibilityOptions";
            this.gbVisibilityOptions.TabStop = false;
            // 
            // rdbHide
            // 
            resources.ApplyResources(this.rdbHide, "rdbHide");
            this.rdbHide.Checked = true;
            this.rdbHide.Name = "rdbHide";
            this.rdbHide.TabStop = true;
            this.rdbHide.UseVisualStyleBackColor = true;
            // 
            // rdbShow
            // 
            resources.ApplyResources(this.rdbShow, "rdbShow");
            this.rdbShow.Name = "rdbShow";
            this.rdbShow.TabStop = true;
            this.rdbShow.UseVisualStyleBackColor = true;
            // 
            // cboQuestionGroup
            // 
            this.cboQuestionGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboQuestionGroup.FormattingEnabled = true;
            resources.ApplyResources(this.cboQuestionGroup, "cboQuestionGroup");
            this.cboQuestionGroup.Name = "cboQuestionGroup";
            this.cboQuestionGroup.SelectedIndexChanged += new System.EventHandler(this.cboQuestionGroup_SelectedIndexChanged);
            // 
            // cboQuestion
            // 
            this.cboQuestion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboQuestion.FormattingEnabled = true;
            resources.ApplyResources(this.cboQuestion, "cboQuestion");
            this.cboQuestion.Name = "cboQuestion";
            this.cboQuestion.SelectedIndexChanged += new System.EventHandler(this.cboQuestion_SelectedIndexChanged);
            // 
            // cboAnswer
            // 
            this.cboAnswer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboAnswer.FormattingEnabled = true;
            resources.ApplyResources(this.cboAnswer, "cboAnswer");
            this.cboAnswer.Name = "cboAnswer";
            // 
            // lblAnswer
            // 
            resources.ApplyResources(this.lblAnswer, "lblAnswer");
            this.lblAnswer.Name = "lblAnswer";
            // 
            // lblQuestion
            // 
            resources.ApplyResources(this.lblQuestion, "lblQuestion");
            this.lblQuestion.Name = "lblQuestion";
            // 
            // lblQuestionGroup
            // 
            resources.ApplyResources(this.lblQuestionGroup, "lblQuestionGroup");
            this.lblQuestionGroup.Name = "lblQuestionGroup";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // panel2
            // 
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Controls.Add(this.label1);
            this.panel2.Controls.Add(this.cboTarget);
            this.panel2.Controls.Add(this.pnlSeries);
            this.panel2.Controls.Add(this.pnlWindowSets);
            this.panel2.Controls.Add(this.pnlQuestionGroup);
            this.panel2.Controls.Add(this.pnlQuestion);
            this.panel2.Controls.Add(this.pnlDimension);
            this.panel2.Controls.Add(this.pnlAnswer);
            this.panel2.Name = "panel2";
            // 
            // cboTarget
            // 
            this.cboTarget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboTarget.FormattingEnabled = true;
            this.cboTarget.Items.AddRange(new object[] {
            resources.GetString("cboTarget.Items"),
            resources.GetString("cboTarget.Items1"),
            resources.GetString("cboTarget.Items2"),
            resources.GetString("cboTarget.Items3"),
            resources.GetString("cboTarget.Items4"),
            resources.GetString("cboTarget.Items5"),
            resources.GetString("cboTarget.Items6"),
            resources.GetString("cboTarget.Items7"),
            resources.GetString("cboTarget.Items8"),
            resources.GetString("cboTarget.Items9"),
            resources.GetString("cboTarget.Items10")});
            resources.ApplyResources(this.cboTarget, "cboTarget");
            this.cboTarget.Name = "cboTarget";
            this.cboTarget.SelectedIndexChanged += new System.EventHandler(this.cboTarget_SelectedIndexChanged);
            // 
            // pnlSeries
            // 
            this.pnlSeries.Controls.Add(this.lblSeries);
            this.pnlSeries.Controls.Add(this.cboSeries);
            resources.ApplyResources(this.pnlSeries, "pnlSeries");
            this.pnlSeries.Name = "pnlSeries";
            // 
            // lblSeries
            // 
            resources.ApplyResources(this.lblSeries, "lblSeries");
            this.lblSeries.Name = "lblSeries";
            // 
            // cboSeries
            // 
            this.cboSeries.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.cboSeries.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cboSeries.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboSeries.FormattingEnabled = true;
            resources.ApplyResources(this.cboSeries, "cboSeries");
            this.cboSeries.Name = "cboSeries";
            this.cboSeries.SelectedIndexChanged += new System.EventHandler(this.cboSeries_SelectedIndexChanged);
            // 
            // pnlWindowSets
            // 
            this.pnlWindowSets.Controls.Add(this.lblWindowSet);
            this.pnlWindowSets.Controls.Add(this.cboWindowSet);
            resources.ApplyResources(this.pnlWindowSets, "pnlWindowSets");
            this.pnlWindowSets.Name = "pnlWindowSets";
            // 
            // lblWindowSet
            // 
            resources.ApplyResources(this.lblWindowSet, "lblWindowSet");
            this.lblWindowSet.Name = "lblWindowSet";
            // 
            // cboWindowSet
            // 
            this.cboWindowSet.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.cboWindowSet.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            resources.ApplyResources(this.cboWindowSet, "cboWindowSet");
            this.cboWindowSet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboWindowSet.FormattingEnabled = true;
            this.cboWindowSet.Name = "cboWindowSet";
            // 
            // pnlQuestionGroup
            // 
            this.pnlQuestionGroup.Controls.Add(this.lblQuestionGroup);
            this.pnlQuestionGroup.Controls.Add(this.cboQuestionGroup);
            resources.ApplyResources(this.pnlQuestionGroup, "pnlQuestionGroup");
            this.pnlQuestionGroup.Name = "pnlQuestionGroup";
            // 
            // pnlQuestion
            // 
            this.pnlQuestion.Controls.Add(this.lblQuestion);
            this.pnlQuestion.Controls.Add(this.cboQuestion);
            resources.ApplyResources(this.pnlQuestion, "pnlQuestion");
            this.pnlQuestion.Name = "pnlQuestion";
            // 
            // pnlDimension
            // 
            this.pnlDimension.Controls.Add(this.lblDimension);
            this.pnlDimension.Controls.Add(this.cboDimension);
            resources.ApplyResources(this.pnlDimension, "pnlDimension");
            this.pnlDimension.Name = "pnlDimension";
            // 
            // lblDimension
            // 
            resources.ApplyResources(this.lblDimension, "lblDimension");
            this.lblDimension.Name = "lblDimension";
            // 
            // cboDimension
            // 
            this.cboDimension.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboDimension.FormattingEnabled = true;
            resources.ApplyResources(this.cboDimension, "cboDimension");
            this.cboDimension.Name = "cboDimension";
            this.cboDimension.SelectedIndexChanged += new System.EventHandler(this.cboDimension_SelectedIndexChanged);
            // 
            // pnlAnswer
            // 
            this.pnlAnswer.Controls.Add(this.lblAnswer);
            this.pnlAnswer.Controls.Add(this.cboAnswer);
            resources.ApplyResources(this.pnlAnswer, "pnlAnswer");
            this.pnlAnswer.Name = "pnlAnswer";
            // 
            // btnSave
            // 
            resources.ApplyResources(this.btnSave, "btnSave");
            this.btnSave.Name = "btnSave";
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // pnlIGridControl
            // 
            this.pnlIGridControl.Controls.Add(this.btnSave);
            this.pnlIGridControl.Controls.Add(this.btnCancel);
            this.pnlIGridControl.Controls.Add(this.ctrlCGHierarchy);
            this.pnlIGridControl.Controls.Add(this.splitContainer1);
            resources.ApplyResources(this.pnlIGridControl, "pnlIGridControl");
            this.pnlIGridControl.Name = "pnlIGridControl";
            // 
            // ctrlCGHierarchy
            // 
            this.ctrlCGHierarchy.ClientFilter = ZALDETIA.CommonLibrary.ClientFilter.ShowAll;
            resources.ApplyResources(this.ctrlCGHierarchy, "ctrlCGHierarchy");
            this.ctrlCGHierarchy.Name = "ctrlCGHierarchy";
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.gbVisibilityOptions);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.gbDate);
            // 
            // gbDate
            // 
            this.gbDate.Controls.Add(this.label2);
            this.gbDate.Controls.Add(this.label3);
            this.gbDate.Controls.Add(this.dtpEndDate);
            this.gbDate.Controls.Add(this.dtpStartDate);
            resources.ApplyResources(this.gbDate, "gbDate");
            this.gbDate.Name = "gbDate";
            this.gbDate.TabStop = false;
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // dtpEndDate
            // 
            this.dtpEndDate.Checked = false;
            resources.ApplyResources(this.dtpEndDate, "dtpEndDate");
            this.dtpEndDate.Name = "dtpEndDate";
            this.dtpEndDate.ShowCheckBox = true;
            // 
            // dtpStartDate
            // 
            resources.ApplyResources(this.dtpStartDate, "dtpStartDate");
            this.dtpStartDate.Name = "dtpStartDate";
            // 
            // FormCentralizedProductFilterRuleEdit
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlIGridControl);
            this.Controls.Add(this.panel2);
            this.Name = "FormCentralizedProductFilterRuleEdit";
            this.ShowInTaskbar = false;
            this.gbVisibilityOptions.ResumeLayout(false);
            this.gbVisibilityOptions.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.pnlSeries.ResumeLayout(false);
            this.pnlWindowSets.ResumeLayout(false);
            this.pnlQuestionGroup.ResumeLayout(false);
            this.pnlQuestion.ResumeLayout(false);
            this.pnlDimension.ResumeLayout(false);
            this.pnlAnswer.ResumeLayout(false);
            this.pnlIGridControl.ResumeLayout(false);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.gbDate.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.GroupBox gbVisibilityOptions;
        private System.Windows.Forms.Label lblAnswer;
        private System.Windows.Forms.Label lblQuestion;
        private System.Windows.Forms.Label lblQuestionGroup;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ComboBox cboQuestionGroup;
        private System.Windows.Forms.ComboBox cboQuestion;
        private System.Windows.Forms.ComboBox cboAnswer;
        private System.Windows.Forms.RadioButton rdbHide;
        private System.Windows.Forms.RadioButton rdbShow;
        private System.Windows.Forms.FlowLayoutPanel panel2;
        private System.Windows.Forms.ComboBox cboTarget;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Panel pnlIGridControl;
        private CtrlClientGroupingHierarchy ctrlCGHierarchy;
        private System.Windows.Forms.Label lblDimension;
        private System.Windows.Forms.FlowLayoutPanel pnlQuestionGroup;
        private System.Windows.Forms.ComboBox cboDimension;
        private System.Windows.Forms.FlowLayoutPanel pnlQuestion;
        private System.Windows.Forms.FlowLayoutPanel pnlDimension;
        private System.Windows.Forms.FlowLayoutPanel pnlAnswer;
        private System.Windows.Forms.FlowLayoutPanel pnlWindowSets;
        private System.Windows.Forms.Label lblWindowSet;
        private System.Windows.Forms.ComboBox cboWindowSet;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.DateTimePicker dtpEndDate;
        private System.Windows.Forms.DateTimePicker dtpStartDate;
        private System.Windows.Forms.GroupBox gbDate;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.FlowLayoutPanel pnlSeries;
        private System.Windows.Forms.Label lblSeries;
        private System.Windows.Forms.ComboBox cboSeries;
    }
}
