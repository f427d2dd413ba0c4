namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetControls
{
    public partial class QnATargetControl
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.pnlQuestionGroups = new System.Windows.Forms.Panel();
            this.cbxQuestionGroups = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.pnlQuestions = new System.Windows.Forms.Panel();
            this.cbxQuestions = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.pnlAnswers = new System.Windows.Forms.Panel();
            this.cbxAnswers = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.pnlQuestionGroups.SuspendLayout();
            this.pnlQuestions.SuspendLayout();
            this.pnlAnswers.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlQuestionGroups
            // 
            this.pnlQuestionGroups.AutoSize = true;
            this.pnlQuestionGroups.Controls.Add(this.cbxQuestionGroups);
            this.pnlQuestionGroups.Controls.Add(this.label1);
            this.pnlQuestionGroups.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlQuestionGroups.Location = new System.Drawing.Point(0, 0);
            this.pnlQuestionGroups.Name = "pnlQuestionGroups";
            this.pnlQuestionGroups.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.pnlQuestionGroups.Size = new System.Drawing.Size(636, 25);
            this.pnlQuestionGroups.TabIndex = 0;
            // 
            // cbxQuestionGroups
            // 
            this.cbxQuestionGroups.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxQuestionGroups.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxQuestionGroups.FormattingEnabled = true;
            this.cbxQuestionGroups.Location = new System.Drawing.Point(92, 2);
            this.cbxQuestionGroups.Name = "cbxQuestionGroups";
            this.cbxQuestionGroups.Size = new System.Drawing.Size(544, 21);
            this.cbxQuestionGroups.TabIndex = 0;
            this.cbxQuestionGroups.SelectedIndexChanged += new System.EventHandler(this.cbxQuestionGroups_SelectedIndexChanged);
            // 
            // label1
            // 
            this.label1.Dock = System.Windows.Forms.DockStyle.Left;
            this.label1.Location = new System.Drawing.Point(0, 2);
            this.label1.Name = "label1";
            this.label1.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label1.Size = new System.Drawing.Size(92, 21);
            this.label1.TabIndex = 0;
            this.label1.Text = "Question Group:";
            // 
            // pnlQuestions
            // 
            this.pnlQuestions.AutoSize = true;
            this.pnlQuestions.Controls.Add(this.cbxQuestions);
            this.pnlQuestions.Controls.Add(this.label2);
            this.pnlQuestions.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlQuestions.Location = new System.Drawing.Point(0, 25);
            this.pnlQuestions.Name = "pnlQuestions";
            this.pnlQuestions.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.pnlQuestions.Size = new System.Drawing.Size(636, 25);
            this.pnlQuestions.TabIndex = 1;
            // 
            // cbxQuestions
            // 
            this.cbxQuestions.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxQuestions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxQuestions.FormattingEnabled = true;
            this.cbxQuestions.Location = new System.Drawing.Point(92, 2);
            this.cbxQuestions.Name = "cbxQuestions";
            this.cbxQuestions.Size = new System.Drawing.Size(544, 21);
            this.cbxQuestions.TabIndex = 0;
            this.cbxQuestions.SelectedIndexChanged += new System.EventHandler(this.cbxQuestions_SelectedIndexChanged);
            // 
            // label2
            // 
            this.label2.Dock = System.Windows.Forms.DockStyle.Left;
            this.label2.Location = new System.Drawing.Point(0, 2);
            this.label2.Name = "label2";
            this.label2.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label2.Size = new System.Drawing.Size(92, 21);
            this.label2.TabIndex = 0;
            this.label2.Text = "Question:";
            // 
            // pnlAnswers
            // 
            this.pnlAnswers.AutoSize = true;
            this.pnlAnswers.Controls.Add(this.cbxAnswers);
            this.pnlAnswers.Controls.Add(this.label3);
            this.pnlAnswers.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlAnswers.Location = new System.Drawing.Point(0, 50);
            this.pnlAnswers.Name = "pnlAnswers";
            this.pnlAnswers.Padding = new System.Windows.Forms.Padding(0, 2, 0, 2);
            this.pnlAnswers.Size = new System.Drawing.Size(636, 25);
            this.pnlAnswers.TabIndex = 2;
            // 
            // cbxAnswers
            // 
            this.cbxAnswers.Dock = System.Windows.Forms.DockStyle.Top;
            this.cbxAnswers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxAnswers.FormattingEnabled = true;
            this.cbxAnswers.Location = new System.Drawing.Point(92, 2);
            this.cbxAnswers.Name = "cbxAnswers";
            this.cbxAnswers.Size = new System.Drawing.Size(544, 21);
            this.cbxAnswers.TabIndex = 0;
            this.cbxAnswers.SelectedIndexChanged += new System.EventHandler(this.cbxAnswers_SelectedIndexChanged);
            // 
            // label3
            // 
            this.label3.Dock = System.Windows.Forms.DockStyle.Left;
            this.label3.Location = new System.Drawing.Point(0, 2);
            this.label3.Name = "label3";
            this.label3.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label3.Size = new System.Drawing.Size(92, 21);
            this.label3.TabIndex = 0;
            this.label3.Text = "Answer:";
            // 
            // QnATargetControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Controls.Add(this.pnlAnswers);
            this.Controls.Add(this.pnlQuestions);
            this.Controls.Add(this.pnlQuestionGroups);
            this.Name = "QnATargetControl";
            this.Size = new System.Drawing.Size(636, 81);
            this.pnlQuestionGroups.ResumeLayout(false);
            this.pnlQuestions.ResumeLayout(false);
            this.pnlAnswers.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion


        private System.Windows.Forms.Panel pnlQuestionGroups;
        private System.Windows.Forms.ComboBox cbxQuestionGroups;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Panel pnlQuestions;
        private System.Windows.Forms.ComboBox cbxQuestions;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Panel pnlAnswers;
        private System.Windows.Forms.ComboBox cbxAnswers;
        private System.Windows.Forms.Label label3;

    }
}
