namespace WeltaRia
{
    partial class PaymentControl
    {
        public delegate void OnPaymentMethodChange();
        public delegate void OnAmountChange();
        /// <param name="AuthorizationNumber">the new authorization number</param>
        public delegate void OnAuthorizationNumberChange(string AuthorizationNumber);
        /// <param name="AccountNumber">the new account number</param>
        public delegate void OnAccountNumberChange(string AccountNumber);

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
                maskEditControlAuthNumber.NumberTextChanged -= maskEditControlAuthNumber_NumberTextChanged;
                maskEditControlAccountNumber.NumberTextChanged -= maskEditControlAccountNumber_NumberTextChanged;
                maskEditControlCreditCard.NumberEdit -= this.EditCreditCardInfo;

            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PaymentControl));
            this.pnlPaymentDate = new System.Windows.Forms.Panel();
            this.dtpPaymentDate = new System.Windows.Forms.DateTimePicker();
            this.lblPaymentDate = new System.Windows.Forms.Label();
            this.pnlPaymentMethod = new System.Windows.Forms.Panel();
            this.cboPaymentMethod = new System.Windows.Forms.ComboBox();
            this.lblPaymentMethod = new System.Windows.Forms.Label();
            this.pnlPaymentAmount = new System.Windows.Forms.Panel();
            this.txtAmount = new System.Windows.Forms.TextBox();
            this.lblPaymentAmount = new System.Windows.Forms.Label();
            this.pnlDiscountPercent = new System.Windows.Forms.Panel();
            this.txtDiscountPercent = new System.Windows.Forms.TextBox();
            this.lblDiscountPercent = new System.Windows.Forms.Label();
            this.pnlCheckInformation = new System.Windows.Forms.Panel();
            this.txtCheckNumber = new System.Windows.Forms.TextBox();
            this.lblCheckNumber = new System.Windows.Forms.Label();
            this.pnlCreditCardInfo = new System.Windows.Forms.Panel();
            this.txtSubscriptionId = new System.Windows.Forms.TextBox();
            this.lblSubscriptionID = new System.Windows.Forms.Label();
            this.maskEditControlCreditCard = new ZALDETIA.CenterpointUI.MaskEditControl();
            this.cboCreditCardType = new System.Windows.Forms.ComboBox();
            this.lblCreditCardType = new System.Windows.Forms.Label();
            this.txtExpirationDisplay = new System.Windows.Forms.TextBox();
            this.lblExpirationDate = new System.Windows.Forms.Label();
            this.lblCreditCardNumber = new System.Windows.Forms.Label();
            this.pnlTaxExemptNumber = new System.Windows.Forms.Panel();
            this.txtTaxExemptNumber = new System.Windows.Forms.TextBox();
            this.lblTaxExemptNumber = new System.Windows.Forms.Label();
            this.pnlFinanceInfo = new System.Windows.Forms.Panel();
            this.maskEditControlAccountNumber = new ZALDETIA.CenterpointUI.MaskEditControl();
            this.maskEditControlAuthNumber = new ZALDETIA.CenterpointUI.MaskEditControl();
            this.lblAccountNumber = new System.Windows.Forms.Label();
            this.lblAuthorizationNumber = new System.Windows.Forms.Label();
            this.pnlNotes = new System.Windows.Forms.Panel();
            this.txtNotes = new System.Windows.Forms.TextBox();
            this.lblNotes = new System.Windows.Forms.Label();
            this.lblSizingLabel = new System.Windows.Forms.Label();
            this.pnlPaymentDate.SuspendLayout();
            this.pnlPaymentMethod.SuspendLayout();
            this.pnlPaymentAmount.SuspendLayout();
            this.pnlDiscountPercent.SuspendLayout();
            this.pnlCheckInformation.SuspendLayout();
            this.pnlCreditCardInfo.SuspendLayout();
            this.pnlTaxExemptNumber.SuspendLayout();
            this.pnlFinanceInfo.SuspendLayout();
            this.pnlNotes.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlPaymentDate
            // 
            resources.ApplyResources(this.pnlPaymentDate, "pnlPaymentDate");
            this.pnlPaymentDate.Controls.Add(this.dtpPaymentDate);
            this.pnlPaymentDate.Controls.Add(this.lblPaymentDate);
            this.pnlPaymentDate.Name = "pnlPaymentDate";
            // 
            // dtpPaymentDate
            // 
            this.dtpPaymentDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            resources.ApplyResources(this.dtpPaymentDate, "dtpPaymentDate");
            this.dtpPaymentDate.Name = "dtpPaymentDate";
            this.dtpPaymentDate.Value = new System.DateTime(2006, 4, 21, 0, 0, 0, 0);
            // 
            // lblPaymentDate
            // 
            resources.ApplyResources(this.lblPaymentDate, "lblPaymentDate");
            this.lblPaymentDate.Name = "lblPaymentDate";
            // 
            // pnlPaymentMethod
            // 
            resources.ApplyResources(this.pnlPaymentMethod, "pnlPaymentMethod");
            this.pnlPaymentMethod.Controls.Add(this.cboPaymentMethod);
            this.pnlPaymentMethod.Controls.Add(this.lblPaymentMethod);
            this.pnlPaymentMethod.Name = "pnlPaymentMethod";
            // 
            // cboPaymentMethod
            // 
            this.cboPaymentMethod.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
            this.cboPaymentMethod.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cboPaymentMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cboPaymentMethod, "cboPaymentMethod");
            this.cboPaymentMethod.FormattingEnabled = true;
            this.cboPaymentMethod.Name = "cboPaymentMethod";
            this.cboPaymentMethod.SelectedIndexChanged += new System.EventHandler(this.CboPaymentMethodSelectedIndexChanged);
            // 
            // lblPaymentMethod
            // 
            resources.ApplyResources(this.lblPaymentMethod, "lblPaymentMethod");
            this.lblPaymentMethod.Name = "lblPaymentMethod";
            // 
            // pnlPaymentAmount
            // 
            resources.ApplyResources(this.pnlPaymentAmount, "pnlPaymentAmount");
            this.pnlPaymentAmount.Controls.Add(this.txtAmount);
            this.pnlPaymentAmount.Controls.Add(this.lblPaymentAmount);
            this.pnlPaymentAmount.Name = "pnlPaymentAmount";
            // 
            // txtAmount
            // 
            resources.ApplyResources(this.txtAmount, "txtAmount");
            this.txtAmount.Name = "txtAmount";
            this.txtAmount.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtAmount_KeyPress);
            this.txtAmount.Leave += new System.EventHandler(this.ValidateFloatControl);
            // 
            // lblPaymentAmount
            // 
            resources.ApplyResources(this.lblPaymentAmount, "lblPaymentAmount");
            this.lblPaymentAmount.Name = "lblPaymentAmount";
            // 
            // pnlDiscountPercent
            // 
            resources.ApplyResources(this.pnlDiscountPercent, "pnlDiscountPercent");
            this.pnlDiscountPercent.Controls.Add(this.txtDiscountPercent);
            this.pnlDiscountPercent.Controls.Add(this.lblDiscountPercent);
            this.pnlDiscountPercent.Name = "pnlDiscountPercent";
            // 
            // txtDiscountPercent
            // 
            resources.ApplyResources(this.txtDiscountPercent, "txtDiscountPercent");
            this.txtDiscountPercent.Name = "txtDiscountPercent";
            this.txtDiscountPercent.Leave += new System.EventHandler(this.txtDiscountPercent_Leave);
            // 
            // lblDiscountPercent
            // 
            resources.ApplyResources(this.lblDiscountPercent, "lblDiscountPercent");
            this.lblDiscountPercent.Name = "lblDiscountPercent";
            // 
            // pnlCheckInformation
            // 
            resources.ApplyResources(this.pnlCheckInformation, "pnlCheckInformation");
            this.pnlCheckInformation.Controls.Add(this.txtCheckNumber);
            this.pnlCheckInformation.Controls.Add(this.lblCheckNumber);
            this.pnlCheckInformation.Name = "pnlCheckInformation";
            // 
            // txtCheckNumber
            // 
            resources.ApplyResources(this.txtCheckNumber, "txtCheckNumber");
            this.txtCheckNumber.Name = "txtCheckNumber";
            this.txtCheckNumber.Leave += new System.EventHandler(this.txtCheckNumber_Leave);
            // 
            // lblCheckNumber
            // 
            resources.ApplyResources(this.lblCheckNumber, "lblCheckNumber");
            this.lblCheckNumber.Name = "lblCheckNumber";
            // 
            // pnlCreditCardInfo
            // 
            resources.ApplyResources(this.pnlCreditCardInfo, "pnlCreditCardInfo");
            this.pnlCreditCardInfo.Controls.Add(this.txtSubscriptionId);
            this.pnlCreditCardInfo.Controls.Add(this.lblSubscriptionID);
            this.pnlCreditCardInfo.Controls.Add(this.maskEditControlCreditCard);
            this.pnlCreditCardInfo.Controls.Add(this.cboCreditCardType);
            this.pnlCreditCardInfo.Controls.Add(this.lblCreditCardType);
            this.pnlCreditCardInfo.Controls.Add(this.txtExpirationDisplay);
            this.pnlCreditCardInfo.Controls.Add(this.lblExpirationDate);
            this.pnlCreditCardInfo.Controls.Add(this.lblCreditCardNumber);
            this.pnlCreditCardInfo.Name = "pnlCreditCardInfo";
            // 
            // txtSubscriptionId
            // 
            resources.ApplyResources(this.txtSubscriptionId, "txtSubscriptionId");
            this.txtSubscriptionId.Name = "txtSubscriptionId";
            // 
            // lblSubscriptionID
            // 
            resources.ApplyResources(this.lblSubscriptionID, "lblSubscriptionID");
            this.lblSubscriptionID.Name = "lblSubscriptionID";
            // 
            // maskEditControlCreditCard
            // 
            this.maskEditControlCreditCard.BackColorNumber = System.Drawing.SystemColors.Window;
            this.maskEditControlCreditCard.EditButtonEnabled = true;
            resources.ApplyResources(this.maskEditControlCreditCard, "maskEditControlCreditCard");
            this.maskEditControlCreditCard.MaskCharacter = '*';
            this.maskEditControlCreditCard.Name = "maskEditControlCreditCard";
            this.maskEditControlCreditCard.Number = null;
            this.maskEditControlCreditCard.ShowButtonEnabled = true;
            this.maskEditControlCreditCard.ShowButtonVisible = true;
            this.maskEditControlCreditCard.UnMaskLastFourCharacters = false;
            // 
            // cboCreditCardType
            // 
            this.cboCreditCardType.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
            this.cboCreditCardType.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cboCreditCardType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cboCreditCardType, "cboCreditCardType");
            this.cboCreditCardType.FormattingEnabled = true;
            this.cboCreditCardType.Name = "cboCreditCardType";
            this.cboCreditCardType.SelectedIndexChanged += new System.EventHandler(this.cboCreditCardType_SelectedIndexChanged);
            // 
            // lblCreditCardType
            // 
            resources.ApplyResources(this.lblCreditCardType, "lblCreditCardType");
            this.lblCreditCardType.Name = "lblCreditCardType";
            // 
            // txtExpirationDisplay
            // 
            resources.ApplyResources(this.txtExpirationDisplay, "txtExpirationDisplay");
            this.txtExpirationDisplay.Name = "txtExpirationDisplay";
            // 
            // lblExpirationDate
            // 
            resources.ApplyResources(this.lblExpirationDate, "lblExpirationDate");
            this.lblExpirationDate.Name = "lblExpirationDate";
            // 
            // lblCreditCardNumber
            // 
            resources.ApplyResources(this.lblCreditCardNumber, "lblCreditCardNumber");
            this.lblCreditCardNumber.Name = "lblCreditCardNumber";
            // 
            // pnlTaxExemptNumber
            // 
            resources.ApplyResources(this.pnlTaxExemptNumber, "pnlTaxExemptNumber");
            this.pnlTaxExemptNumber.Controls.Add(this.txtTaxExemptNumber);
            this.pnlTaxExemptNumber.Controls.Add(this.lblTaxExemptNumber);
            this.pnlTaxExemptNumber.Name = "pnlTaxExemptNumber";
            // 
            // txtTaxExemptNumber
            // 
            resources.ApplyResources(this.txtTaxExemptNumber, "txtTaxExemptNumber");
            this.txtTaxExemptNumber.Name = "txtTaxExemptNumber";
            // 
            // lblTaxExemptNumber
            // 
            resources.ApplyResources(this.lblTaxExemptNumber, "lblTaxExemptNumber");
            this.lblTaxExemptNumber.Name = "lblTaxExemptNumber";
            // 
            // pnlFinanceInfo
            // 
            resources.ApplyResources(this.pnlFinanceInfo, "pnlFinanceInfo");
            this.pnlFinanceInfo.Controls.Add(this.maskEditControlAccountNumber);
            this.pnlFinanceInfo.Controls.Add(this.maskEditControlAuthNumber);
            this.pnlFinanceInfo.Controls.Add(this.lblAccountNumber);
            this.pnlFinanceInfo.Controls.Add(this.lblAuthorizationNumber);
            this.pnlFinanceInfo.Name = "pnlFinanceInfo";
            // 
            // maskEditControlAccountNumber
            // 
            this.maskEditControlAccountNumber.BackColorNumber = System.Drawing.SystemColors.Window;
            this.maskEditControlAccountNumber.EditButtonEnabled = true;
            resources.ApplyResources(this.maskEditControlAccountNumber, "maskEditControlAccountNumber");
            this.maskEditControlAccountNumber.MaskCharacter = '*';
            this.maskEditControlAccountNumber.Name = "maskEditControlAccountNumber";
            this.maskEditControlAccountNumber.Number = null;
            this.maskEditControlAccountNumber.ShowButtonEnabled = true;
            this.maskEditControlAccountNumber.ShowButtonVisible = true;
            this.maskEditControlAccountNumber.UnMaskLastFourCharacters = false;
            // 
            // maskEditControlAuthNumber
            // 
            this.maskEditControlAuthNumber.BackColorNumber = System.Drawing.SystemColors.Window;
            this.maskEditControlAuthNumber.EditButtonEnabled = true;
            resources.ApplyResources(this.maskEditControlAuthNumber, "maskEditControlAuthNumber");
            this.maskEditControlAuthNumber.MaskCharacter = '*';
            this.maskEditControlAuthNumber.Name = "maskEditControlAuthNumber";
            this.maskEditControlAuthNumber.Number = null;
            this.maskEditControlAuthNumber.ShowButtonEnabled = true;
            this.maskEditControlAuthNumber.ShowButtonVisible = true;
            this.maskEditControlAuthNumber.UnMaskLastFourCharacters = false;
            // 
            // lblAccountNumber
            // 
            resources.ApplyResources(this.lblAccountNumber, "lblAccountNumber");
            this.lblAccountNumber.Name = "lblAccountNumber";
            // 
            // lblAuthorizationNumber
            // 
            resources.ApplyResources(this.lblAuthorizationNumber, "lblAuthorizationNumber");
            this.lblAuthorizationNumber.Name = "lblAuthorizationNumber";
            // 
            // pnlNotes
            // 
            resources.ApplyResources(this.pnlNotes, "pnlNotes");
            this.pnlNotes.Controls.Add(this.txtNotes);
            this.pnlNotes.Controls.Add(this.lblNotes);
            this.pnlNotes.Name = "pnlNotes";
            // 
            // txtNotes
            // 
            resources.ApplyResources(this.txtNotes, "txtNotes");
            this.txtNotes.Name = "txtNotes";
            // 
            // lblNotes
            // 
            resources.ApplyResources(this.lblNotes, "lblNotes");
            this.lblNotes.Name = "lblNotes";
            // 
            // lblSizingLabel
            // 
            resources.ApplyResources(this.lblSizingLabel, "lblSizingLabel");
            this.lblSizingLabel.Name = "lblSizingLabel";
            // 
            // PaymentControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlNotes);
            this.Controls.Add(this.pnlTaxExemptNumber);
            this.Controls.Add(this.pnlFinanceInfo);
            this.Controls.Add(this.pnlCreditCardInfo);
            this.Controls.Add(this.pnlCheckInformation);
            this.Controls.Add(this.pnlDiscountPercent);
            this.Controls.Add(this.pnlPaymentAmount);
            this.Controls.Add(this.pnlPaymentMethod);
            this.Controls.Add(this.pnlPaymentDate);
            this.Controls.Add(this.lblSizingLabel);
            this.Name = "PaymentControl";
            this.pnlPaymentDate.ResumeLayout(false);
            this.pnlPaymentDate.PerformLayout();
            this.pnlPaymentMethod.ResumeLayout(false);
            this.pnlPaymentMethod.PerformLayout();
            this.pnlPaymentAmount.ResumeLayout(false);
            this.pnlPaymentAmount.PerformLayout();
            this.pnlDiscountPercent.ResumeLayout(false);
            this.pnlDiscountPercent.PerformLayout();
            this.pnlCheckInformation.ResumeLayout(false);
            this.pnlCheckInformation.PerformLayout();
            this.pnlCreditCardInfo.ResumeLayout(false);
            this.pnlCreditCardInfo.PerformLayout();
            this.pnlTaxExemptNumber.ResumeLayout(false);
            this.pnlTaxExemptNumber.PerformLayout();
            this.pnlFinanceInfo.ResumeLayout(false);
            this.pnlFinanceInfo.PerformLayout();
            this.pnlNotes.ResumeLayout(false);
            this.pnlNotes.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Panel pnlPaymentDate;
        private System.Windows.Forms.DateTimePicker dtpPaymentDate;
        private System.Windows.Forms.Label lblPaymentDate;
        private System.Windows.Forms.Panel pnlPaymentMethod;
        private System.Windows.Forms.ComboBox cboPaymentMethod;
        private System.Windows.Forms.Label lblPaymentMethod;
        private System.Windows.Forms.Panel pnlPaymentAmount;
        private System.Windows.Forms.Label lblPaymentAmount;
        private System.Windows.Forms.TextBox txtAmount;
        private System.Windows.Forms.Panel pnlDiscountPercent;
        private System.Windows.Forms.TextBox txtDiscountPercent;
        private System.Windows.Forms.Label lblDiscountPercent;
        private System.Windows.Forms.Panel pnlCheckInformation;
        private System.Windows.Forms.TextBox txtCheckNumber;
        private System.Windows.Forms.Label lblCheckNumber;
        private System.Windows.Forms.Panel pnlCreditCardInfo;
        private System.Windows.Forms.Label lblCreditCardNumber;
        private System.Windows.Forms.Label lblExpirationDate;
        private System.Windows.Forms.Panel pnlTaxExemptNumber;
        private System.Windows.Forms.TextBox txtTaxExemptNumber;
        private System.Windows.Forms.Label lblTaxExemptNumber;
        private System.Windows.Forms.Panel pnlFinanceInfo;
        private System.Windows.Forms.Label lblAccountNumber;
        private System.Windows.Forms.Label lblAuthorizationNumber;
        private System.Windows.Forms.Panel pnlNotes;
        private System.Windows.Forms.TextBox txtNotes;
        private System.Windows.Forms.Label lblNotes;
        private System.Windows.Forms.Label lblSizingLabel;
        private System.Windows.Forms.TextBox txtExpirationDisplay;
        private System.Windows.Forms.ComboBox cboCreditCardType;
        private System.Windows.Forms.Label lblCreditCardType;
        private CenterpointUI.MaskEditControl maskEditControlCreditCard;
        private CenterpointUI.MaskEditControl maskEditControlAuthNumber;
        private CenterpointUI.MaskEditControl maskEditControlAccountNumber;
        private System.Windows.Forms.Label lblSubscriptionID;
        private System.Windows.Forms.TextBox txtSubscriptionId;
    }
}
