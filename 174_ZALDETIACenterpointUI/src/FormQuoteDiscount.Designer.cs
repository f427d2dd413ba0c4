namespace ZALDETIA.CenterpointUI
{
    partial class FormQuoteDiscount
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
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormQuoteDiscount));
            this.panelSetupCharges = new System.Windows.Forms.Panel();
            this.comboBoxSetupCharges = new System.Windows.Forms.ComboBox();
            this.labelSetupCharges = new System.Windows.Forms.Label();
            this.panelDealerCharges = new System.Windows.Forms.Panel();
            this.comboBoxDealerCharges = new System.Windows.Forms.ComboBox();
            this.labelDealerCharges = new System.Windows.Forms.Label();
            this.panel2 = new System.Windows.Forms.Panel();
            this.textBoxAmount = new System.Windows.Forms.TextBox();
            this.labelFixedAmount = new System.Windows.Forms.Label();
            this.panelPercentage = new System.Windows.Forms.Panel();
            this.textBoxPercentage = new System.Windows.Forms.TextBox();
            this.labelPercentage = new System.Windows.Forms.Label();
            this.panelLevel = new System.Windows.Forms.Panel();
            this.comboBoxLevel = new System.Windows.Forms.ComboBox();
            this.labelLevel = new System.Windows.Forms.Label();
            this.panelName = new System.Windows.Forms.Panel();
            this.textBoxName = new System.Windows.Forms.TextBox();
            this.labelName = new System.Windows.Forms.Label();
            this.panelCharges = new System.Windows.Forms.Panel();
            this.labelChargeTotal = new System.Windows.Forms.Label();
            this.labelTotalCharges = new System.Windows.Forms.Label();
            this.labelTotalValue = new System.Windows.Forms.Label();
            this.labelLineTotal = new System.Windows.Forms.Label();
            this.buttonOK = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.panelButtons = new System.Windows.Forms.Panel();
            this.panelSetupCharges.SuspendLayout();
            this.panelDealerCharges.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panelPercentage.SuspendLayout();
            this.panelLevel.SuspendLayout();
            this.panelName.SuspendLayout();
            this.panelCharges.SuspendLayout();
            this.panelButtons.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelSetupCharges
            // 
            this.panelSetupCharges.Controls.Add(this.comboBoxSetupCharges);
            this.panelSetupCharges.Controls.Add(this.labelSetupCharges);
            resources.ApplyResources(this.panelSetupCharges, "panelSetupCharges");
            this.panelSetupCharges.Name = "panelSetupCharges";
            // 
            // comboBoxSetupCharges
            // 
            resources.ApplyResources(this.comboBoxSetupCharges, "comboBoxSetupCharges");
            this.comboBoxSetupCharges.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxSetupCharges.FormattingEnabled = true;
            this.comboBoxSetupCharges.Name = "comboBoxSetupCharges";
            this.comboBoxSetupCharges.SelectedIndexChanged += new System.EventHandler(this.comboBoxSetupCharges_SelectedIndexChanged);
            // 
            // labelSetupCharges
            // 
            resources.ApplyResources(this.labelSetupCharges, "labelSetupCharges");
            this.labelSetupCharges.Name = "labelSetupCharges";
            // 
            // panelDealerCharges
            // 
            this.panelDealerCharges.Controls.Add(this.comboBoxDealerCharges);
            this.panelDealerCharges.Controls.Add(this.labelDealerCharges);
            resources.ApplyResources(this.panelDealerCharges, "panelDealerCharges");
            this.panelDealerCharges.Name = "panelDealerCharges";
            // 
            // comboBoxDealerCharges
            // 
            resources.ApplyResources(this.comboBoxDealerCharges, "comboBoxDealerCharges");
            this.comboBoxDealerCharges.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxDealerCharges.FormattingEnabled = true;
            this.comboBoxDealerCharges.Name = "comboBoxDealerCharges";
            this.comboBoxDealerCharges.SelectedIndexChanged += new System.EventHandler(this.comboBoxDealerCharges_SelectedIndexChanged);
            // 
            // labelDealerCharges
            // 
            resources.ApplyResources(this.labelDealerCharges, "labelDealerCharges");
            this.labelDealerCharges.Name = "labelDealerCharges";
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.textBoxAmount);
            this.panel2.Controls.Add(this.labelFixedAmount);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // textBoxAmount
            // 
            resources.ApplyResources(this.textBoxAmount, "textBoxAmount");
            this.textBoxAmount.Name = "textBoxAmount";
            this.textBoxAmount.TextChanged += new System.EventHandler(this.textBoxAmount_TextChanged);
            this.textBoxAmount.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KeyPressedFloat);
            // 
            // labelFixedAmount
            // 
            resources.ApplyResources(this.labelFixedAmount, "labelFixedAmount");
            this.labelFixedAmount.Name = "labelFixedAmount";
            // 
            // panelPercentage
            // 
            this.panelPercentage.Controls.Add(this.textBoxPercentage);
            this.panelPercentage.Controls.Add(this.labelPercentage);
            resources.ApplyResources(this.panelPercentage, "panelPercentage");
            this.panelPercentage.Name = "panelPercentage";
            // 
            // textBoxPercentage
            // 
            resources.ApplyResources(this.textBoxPercentage, "textBoxPercentage");
            this.textBoxPercentage.Name = "textBoxPercentage";
            this.textBoxPercentage.TextChanged += new System.EventHandler(this.textBoxPercentage_TextChanged);
            this.textBoxPercentage.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KeyPressedFloat);
            // 
            // labelPercentage
            // 
            resources.ApplyResources(this.labelPercentage, "labelPercentage");
            this.labelPercentage.Name = "labelPercentage";
            // 
            // panelLevel
            // 
            this.panelLevel.Controls.Add(this.comboBoxLevel);
            this.panelLevel.Controls.Add(this.labelLevel);
            resources.ApplyResources(this.panelLevel, "panelLevel");
            this.panelLevel.Name = "panelLevel";
            // 
            // comboBoxLevel
            // 
            resources.ApplyResources(this.comboBoxLevel, "comboBoxLevel");
            this.comboBoxLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxLevel.FormattingEnabled = true;
            this.comboBoxLevel.Name = "comboBoxLevel";
            this.comboBoxLevel.SelectedIndexChanged += new System.EventHandler(this.comboBoxLevel_SelectedIndexChanged);
            // 
            // labelLevel
            // 
            resources.ApplyResources(this.labelLevel, "labelLevel");
            this.labelLevel.Name = "labelLevel";
            // 
            // panelName
            // 
            this.panelName.Controls.Add(this.textBoxName);
            this.panelName.Controls.Add(this.labelName);
            resources.ApplyResources(this.panelName, "panelName");
            this.panelName.Name = "panelName";
            // 
            // textBoxName
            // 
            resources.ApplyResources(this.textBoxName, "textBoxName");
            this.textBoxName.Name = "textBoxName";
            // 
            // labelName
            // 
            resources.ApplyResources(this.labelName, "labelName");
            this.labelName.Name = "labelName";
            // 
            // panelCharges
            // 
            this.panelCharges.Controls.Add(this.labelChargeTotal);
            this.panelCharges.Controls.Add(this.labelTotalCharges);
            this.panelCharges.Controls.Add(this.labelTotalValue);
            this.panelCharges.Controls.Add(this.labelLineTotal);
            resources.ApplyResources(this.panelCharges, "panelCharges");
            this.panelCharges.Name = "panelCharges";
            // 
            // labelChargeTotal
            // 
            resources.ApplyResources(this.labelChargeTotal, "labelChargeTotal");
            this.labelChargeTotal.Name = "labelChargeTotal";
            // 
            // labelTotalCharges
            // 
            resources.ApplyResources(this.labelTotalCharges, "labelTotalCharges");
            this.labelTotalCharges.Name = "labelTotalCharges";
            // 
            // labelTotalValue
            // 
            resources.ApplyResources(this.labelTotalValue, "labelTotalValue");
            this.labelTotalValue.Name = "labelTotalValue";
            // 
            // labelLineTotal
            // 
            resources.ApplyResources(this.labelLineTotal, "labelLineTotal");
            this.labelLineTotal.Name = "labelLineTotal";
            // 
            // buttonOK
            // 
            resources.ApplyResources(this.buttonOK, "buttonOK");
            this.buttonOK.Name = "buttonOK";
            this.buttonOK.UseVisualStyleBackColor = true;
            this.buttonOK.Click += new System.EventHandler(this.butOK_Click);
            // 
            // buttonCancel
            // 
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.UseVisualStyleBackColor = true;
            // 
            // panelButtons
            // 
            this.panelButtons.Controls.Add(this.buttonCancel);
            this.panelButtons.Controls.Add(this.buttonOK);
            resources.ApplyResources(this.panelButtons, "panelButtons");
            this.panelButtons.Name = "panelButtons";
            // 
            // FormQuoteDiscount
            // 
            this.AcceptButton = this.buttonOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.buttonCancel;
            this.Controls.Add(this.panelButtons);
            this.Controls.Add(this.panelCharges);
            this.Controls.Add(this.panelSetupCharges);
            this.Controls.Add(this.panelDealerCharges);
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panelPercentage);
            this.Controls.Add(this.panelLevel);
            this.Controls.Add(this.panelName);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "FormQuoteDiscount";
            this.Activated += new System.EventHandler(this.FormQuoteDiscount_Activated);
            this.panelSetupCharges.ResumeLayout(false);
            this.panelDealerCharges.ResumeLayout(false);
            this.panelDealerCharges.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.panelPercentage.ResumeLayout(false);
            this.panelPercentage.PerformLayout();
            this.panelLevel.ResumeLayout(false);
            this.panelLevel.PerformLayout();
            this.panelName.ResumeLayout(false);
            this.panelName.PerformLayout();
            this.panelCharges.ResumeLayout(false);
            this.panelCharges.PerformLayout();
            this.panelButtons.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.Panel panelName;
        private System.Windows.Forms.Panel panelLevel;
        private System.Windows.Forms.Label labelLevel;
        private System.Windows.Forms.ComboBox comboBoxLevel;
        private System.Windows.Forms.Panel panelSetupCharges;
        private System.Windows.Forms.ComboBox comboBoxSetupCharges;
        private System.Windows.Forms.Label labelSetupCharges;
        private System.Windows.Forms.Panel panelDealerCharges;
        private System.Windows.Forms.ComboBox comboBoxDealerCharges;
        private System.Windows.Forms.Label labelDealerCharges;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.TextBox textBoxAmount;
        private System.Windows.Forms.Label labelFixedAmount;
        private System.Windows.Forms.Panel panelPercentage;
        private System.Windows.Forms.TextBox textBoxPercentage;
        private System.Windows.Forms.Label labelPercentage;
        private System.Windows.Forms.Panel panelCharges;
        private System.Windows.Forms.Label labelTotalValue;
        private System.Windows.Forms.Label labelLineTotal;
        private System.Windows.Forms.Button buttonOK;
        private System.Windows.Forms.Button buttonCancel;
        private System.Windows.Forms.TextBox textBoxName;
        private System.Windows.Forms.Label labelName;
        private System.Windows.Forms.Label labelChargeTotal;
        private System.Windows.Forms.Label labelTotalCharges;
        private System.Windows.Forms.Panel panelButtons;
    }
}
