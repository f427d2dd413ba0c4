/*
 * Runs a modal dialog that edits one QuotePayment cash deposit: either a new one built from
 * configuration or an existing one passed in by the caller. The AppConfig and User setters cache
 * two flags: whether the credit-card controls may appear, and whether the user may view full card
 * numbers. On load the type combo is filled from the PaymentTypes enum and the controls are filled
 * from the working payment. Choosing the credit type can prefill card details from the client
 * record after a prompt, and any other type clears them. Accept validates the amount, copies the
 * fields back into the payment, and closes with OK only when validation passes; callers then read
 * CashDeposit.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using Paradigm = ZALDETIA.UserManagement;
using WeltaRia.WebCommon;
using DorroTo.ZALDETIACalendarControl;

namespace ZALDETIA.CenterpointUI 
{
	public class EditCashDeposit : System.Windows.Forms.Form
	{
		private System.Windows.Forms.HelpProvider hpHelpProvider;

        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Quote_Header/Cash_Deposits_Form.htm";

        /// <summary>
        /// The cash deposit we're editing
        /// </summary>
        public QuotePayment CashDeposit
        {
            // Returns the working object itself, so in the edit constructor it is the caller's own
            // instance and ValidData writes straight into it.
            get
            {
                return m_oWorkingCashDepositInformation;
            }
        }

        /// <summary>
        /// Setting this also caches CaptureCreditCardForCashDeposits. The details button can only
        /// be shown while that flag is set.
        /// </summary>
        private ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration AppConfig
        {
            set
            {
                m_oAppConfig = value;
                m_bShowCreditCardDetails = value.CaptureCreditCardForCashDeposits;
            }
        }

        /// <summary>
        /// Setting this also caches the ViewCreditCardNumbers security check, which is later handed
        /// to the card entry form.
        /// </summary>
        private ZALDETIA.User.clsUser User
        {
            set
            {
                m_oUser = value;
                m_bCanSeeFullCreditCardInformation = value.ValidateSecurity("ViewCreditCardNumbers");
            }
        }

        /// <summary>
        /// The payment being edited: LoadData reads from it and ValidData writes into it.
        /// </summary>
        private QuotePayment m_oWorkingCashDepositInformation;
        private bool m_bShowCreditCardDetails;
        private bool m_bCanSeeFullCreditCardInformation;
        private ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration m_oAppConfig;
        private ZALDETIA.User.clsUser m_oUser;
        /// <summary>
        /// Client whose stored card details are offered when the credit type is chosen.
        /// </summary>
        private Guid m_gClientID;
        /// <summary>
        /// Last selected type text, so the client lookup runs only when the selection actually
        /// changes.
        /// </summary>
        private string m_sSelectedCashDepositType;
        /// <summary>
        /// Card details edited in this dialog; ValidData attaches them to the payment.
        /// </summary>
        private CreditCardInfo m_oCreditCardInfo;
        
        private System.Windows.Forms.Label lblAmount;
        private System.Windows.Forms.Label lblType;
        private System.Windows.Forms.Label lblDescription;
        private System.Windows.Forms.TextBox textAmount;
        private System.Windows.Forms.ComboBox comboType;
        private System.Windows.Forms.TextBox textDescription;
        private System.Windows.Forms.Button butAccept;
        private System.Windows.Forms.Button butCancel;
        private System.Windows.Forms.Label lblDate;
        private System.Windows.Forms.DateTimePicker dateTimePicker1;
        private System.Windows.Forms.Button butCreditCardDetails;

		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

        /// <summary>
        /// False while LoadData fills the controls, so the selection changes it causes never
        /// trigger the client card prompt.
        /// </summary>
        private bool m_bManualSet = true;

        /// <summary>
        /// Construct a cash deposit edit form with no cash deposit for new entries.
        /// </summary>
        /// <param name="AppConfig"></param>
        /// <param name="clientId">the id of the client associated with the quote, to help fill in any known credit card info for the client</param>
        /// <param name="User"></param>
        public EditCashDeposit(ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration AppConfig, ZALDETIA.User.clsUser User, Guid ClientID) 
        {
            // Must run first, because the lines below and the edit constructor's locking code use
            // the controls it creates.
            InitializeComponent();

            //Help
            this.hpHelpProvider = new HelpProvider();
            HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            // A new payment gets the ProcessCashDepositsAsPayments flag from configuration.
            m_oWorkingCashDepositInformation = new QuotePayment(AppConfig.ProcessCashDepositsAsPayments);
            m_oCreditCardInfo = new CreditCardInfo();
            m_gClientID = ClientID;

            // Assigned through the properties rather than the fields so that the derived flags get
            // cached as well.
            this.AppConfig = AppConfig;
            this.User = User;

            this.Text = AppConfig.CashDepositsDisplayNameSingular;
        }

		/// <summary>
        /// Construct a cash deposit edit form for updating an existing cash deposit.
		/// </summary>
        /// <param name="CashDepositInfo"></param>
        /// <param name="clientId">the id of the client associated with the quote, to help fill in any known credit card info for the client</param>
        /// <param name="User"></param>
        public EditCashDeposit(QuotePayment CashDepositInfo, ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration AppConfig, ZALDETIA.User.clsUser User, Guid ClientID)
		{
			InitializeComponent();

            //Help
            this.hpHelpProvider = new HelpProvider();
            HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            m_oWorkingCashDepositInformation = CashDepositInfo;
            m_oCreditCardInfo = new CreditCardInfo();
            m_gClientID = ClientID;
            this.AppConfig = AppConfig;
            this.User = User;

            // A completed payment under payment processing has its amount, type and date locked;
            // the description and card details stay editable.
            if (AppConfig.ProcessCashDepositsAsPayments && CashDepositInfo.PaymentStatus == TransactionStatuses.Complete)
            {
                textAmount.ReadOnly = true;
                comboType.Enabled = false;
                dateTimePicker1.Enabled = false;
            }

            // Only refunds get a new title here; otherwise the designer title is kept.
            if (CashDepositInfo.IsRefund)
            {
                this.Text = CenterpointUIResources.Strings.AddRefund;
            }
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EditCashDeposit));
            this.lblAmount = new System.Windows.Forms.Label();
            this.lblType = new System.Windows.Forms.Label();
            this.lblDescription = new System.Windows.Forms.Label();
            this.textAmount = new System.Windows.Forms.TextBox();
            this.comboType = new System.Windows.Forms.ComboBox();
            this.textDescription = new System.Windows.Forms.TextBox();
            this.butAccept = new System.Windows.Forms.Button();
            this.butCancel = new System.Windows.Forms.Button();
            this.lblDate = new System.Windows.Forms.Label();
            this.dateTimePicker1 = new System.Windows.Forms.DateTimePicker();
            this.butCreditCardDetails = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lblAmount
            // 
            resources.ApplyResources(this.lblAmount, "lblAmount");
            this.lblAmount.Name = "lblAmount";
            // 
            // lblType
            // 
            resources.ApplyResources(this.lblType, "lblType");
            this.lblType.Name = "lblType";
            // 
            // lblDescription
            // 
            resources.ApplyResources(this.lblDescription, "lblDescription");
            this.lblDescription.Name = "lblDescription";
            // 
            // textAmount
            // 
            resources.ApplyResources(this.textAmount, "textAmount");
            this.textAmount.Name = "textAmount";
            // 
            // comboType
            // 
            this.comboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboType, "comboType");
            this.comboType.Name = "comboType";
            this.comboType.SelectedIndexChanged += new System.EventHandler(this.comboType_SelectedIndexChanged);
            // 
            // textDescription
            // 
            resources.ApplyResources(this.textDescription, "textDescription");
            this.textDescription.Name = "textDescription";
            // 
            // butAccept
            // 
            resources.ApplyResources(this.butAccept, "butAccept");
            this.butAccept.Name = "butAccept";
            this.butAccept.Click += new System.EventHandler(this.butAccept_Click);
            // 
            // butCancel
            // 
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.Name = "butCancel";
            // 
            // lblDate
            // 
            resources.ApplyResources(this.lblDate, "lblDate");
            this.lblDate.Name = "lblDate";
            // 
            // dateTimePicker1
            // 
            resources.ApplyResources(this.dateTimePicker1, "dateTimePicker1");
            this.dateTimePicker1.Name = "dateTimePicker1";
            // 
            // butCreditCardDetails
            // 
            resources.ApplyResources(this.butCreditCardDetails, "butCreditCardDetails");
            this.butCreditCardDetails.Name = "butCreditCardDetails";
            this.butCreditCardDetails.UseVisualStyleBackColor = true;
            this.butCreditCardDetails.Click += new System.EventHandler(this.butCreditCardDetails_Click);
            // 
            // EditCashDeposit
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.butCreditCardDetails);
            this.Controls.Add(this.dateTimePicker1);
            this.Controls.Add(this.lblDate);
            this.Controls.Add(this.butAccept);
            this.Controls.Add(this.butCancel);
            this.Controls.Add(this.textDescription);
            this.Controls.Add(this.comboType);
            this.Controls.Add(this.textAmount);
            this.Controls.Add(this.lblDescription);
            this.Controls.Add(this.lblType);
            this.Controls.Add(this.lblAmount);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "EditCashDeposit";
            this.Load += new System.EventHandler(this.EditCashDeposit_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        /// <summary>
        /// Assigning DialogResult closes the modal form, so a failed validation leaves the dialog
        /// open.
        /// </summary>
        private void butAccept_Click(object sender, System.EventArgs e)
        {
            if (ValidData())
            {
                DialogResult = DialogResult.OK;
            }
        }

        /// <summary>
        /// Returns false after showing one error message. The date, type, description and card info
        /// are copied into the payment even when the amount is rejected; the amount is stored only
        /// when it is accepted.
        /// </summary>
        private bool ValidData()
        {
            bool IsDataValid = true;
            string ErrorMessage = "";

            // A blank or whitespace-only entry is rejected before any parsing.
            if (textAmount.Text == null || textAmount.Text.Trim().Length == 0)
            {
                ErrorMessage = CenterpointUIResources.Strings.AnAmountIsRequired;
            }
            else
            {
                try
                {
                    // Parse errors such as "abc" or an overflowing value fall into the catch
                    // below.
                    decimal Amount = decimal.Parse(textAmount.Text);

                    // Under payment processing the amount must be positive, and a refund may not
                    // exceed AmountRemainingForRefund. For example, with 50 remaining, entering 60
                    // shows the error with 50 formatted as currency. Without payment processing
                    // any parsed value is stored, including zero or a negative.
                    if (m_oAppConfig.ProcessCashDepositsAsPayments)
                    {
                        if (Amount <= 0)
                        {
                            ErrorMessage = CenterpointUIResources.Strings.YouMustEnterAPositiveAmount;
                        }
                        else if( m_oWorkingCashDepositInformation.IsRefund && Amount > m_oWorkingCashDepositInformation.AmountRemainingForRefund )
                        {
                            ErrorMessage = string.Format( CenterpointUIResources.Strings.TheRefundAmountMayNotExceed, m_oWorkingCashDepositInformation.AmountRemainingForRefund.ToString("C"));
                        }
                        else
                        {
                            m_oWorkingCashDepositInformation.Amount = Amount;
                        }
                    }
                    else
                    {
                        m_oWorkingCashDepositInformation.Amount = Amount;
                    }
                }
                catch
                {
                    ErrorMessage = CenterpointUIResources.Strings.ANumericAmountIsRequired;
                }
            }

            if (ErrorMessage.Length > 0)
            {
                IsDataValid = false;
                ZALDETIABox.Show(ErrorMessage, CenterpointUIResources.Strings.Error);
            }
            
            m_oWorkingCashDepositInformation.Date = dateTimePicker1.Value;
            // The combo is a drop-down list bound to the enum values, so the selected item is a
            // PaymentTypes value.
            m_oWorkingCashDepositInformation.PaymentType = (PaymentTypes)comboType.SelectedItem;
            m_oWorkingCashDepositInformation.Description = textDescription.Text;
            m_oWorkingCashDepositInformation.CreditCardInfo = m_oCreditCardInfo;

            return IsDataValid;
        }

        private void EditCashDeposit_Load(object sender, System.EventArgs e)
        {
            // The data source must be bound before LoadData so that assigning SelectedItem can
            // match the payment's type.
            comboType.DataSource = Enum.GetValues(typeof(PaymentTypes));
            this.dateTimePicker1.Value = System.DateTime.Today;
            LoadData();
        }

        private void LoadData()
        {
            // Suppresses the client lookup in comboType_SelectedIndexChanged while the controls
            // are being filled.
            m_bManualSet = false;

            // F2 always shows two decimals; for example 12.5 becomes "12.50".
            textAmount.Text = m_oWorkingCashDepositInformation.Amount.ToString("F2");
            // Assigning SelectedItem can raise SelectedIndexChanged. For a non-credit type that
            // handler clears the card object that is current at that moment.
            comboType.SelectedItem = m_oWorkingCashDepositInformation.PaymentType;

            // Computed here too, because the handler may not fire when the selection does not
            // change.
            butCreditCardDetails.Visible = (m_bShowCreditCardDetails && comboType.SelectedItem != null && comboType.SelectedItem.Equals(PaymentTypes.Credit));
            textDescription.Text = m_oWorkingCashDepositInformation.Description;
            dateTimePicker1.Value = m_oWorkingCashDepositInformation.Date;
            
            // Taken after the combo assignment, so any clearing by the handler hits the
            // constructor's fresh object and not the payment's stored card data.
            m_oCreditCardInfo = m_oWorkingCashDepositInformation.CreditCardInfo;

            m_bManualSet = true;
        }

        private void comboType_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            string sSelected = comboType.SelectedItem == null ? null : comboType.SelectedItem.ToString();

            // Compares the string forms of the selected item and PaymentTypes.Credit.
            bool isCreditCard = m_bShowCreditCardDetails && sSelected != null && sSelected.Equals(PaymentTypes.Credit.ToString());
			butCreditCardDetails.Visible = isCreditCard;

            if (isCreditCard)
            {
                // Looks up the client only for a user-driven change, outside local mode, and only
                // when the type differs from the previous selection.
                if (m_bManualSet && !m_oUser.LocalMode && sSelected != m_sSelectedCashDepositType)
                {
                    // create data access
                    Paradigm.IUserManagementDataAccess oUserDataAccess = Paradigm.ClassLibrary.CreateDataAccess(m_oAppConfig, m_oUser);

                    // With no data access or no matching client, the card info is left as it was.
                    if (oUserDataAccess != null)
                    {
                    // look up client by id
                        ClientDataList oClientDataList = oUserDataAccess.GetClientInfo(m_gClientID);

                        if (oClientDataList != null && oClientDataList.Count > 0)
                        {
                            // get card info 
                            ClientData oClient = oClientDataList[0];
                            // The client record holds the card type as a number, which is cast to
                            // CreditCardTypes.
                            CreditCardTypes eCardType = (CreditCardTypes)oClient.CreditCardType;
                           
                            // The prompt appears only when the client has a card type other than
                            // None. Short-circuit evaluation skips the MessageBox otherwise.
                            if (eCardType != CreditCardTypes.None && MessageBox.Show(
                                string.Format(CenterpointUIResources.Strings.DoYouWantToUseTheCreditCardForTheClient, this.m_oAppConfig.SystemNameClientSingular)
                                , CenterpointUIResources.Strings.UseExistingCreditCard, MessageBoxButtons.YesNo) == DialogResult.Yes)
                            {
                               // prefill card information from client record
                               m_oCreditCardInfo.CardType = eCardType;
                               m_oCreditCardInfo.CardNumber = oClient.CreditCardNumber;
                               m_oCreditCardInfo.ExpirationDate = oClient.CreditCardExpirationDate;
                               m_oCreditCardInfo.NameOnCard = oClient.CreditCardNameOnCard;
                               m_oCreditCardInfo.StreetAddress = oClient.CreditCardStreetAddress;
                               m_oCreditCardInfo.ZipCode = oClient.CreditCardZipCode;
                            }
                        }
                    }
                }
            }
            else
            {
               // Switching away from credit clears the number, expiry, type and verification
               // number; the name, street address and zip code are kept.
               m_oCreditCardInfo.CardNumber = "";
               m_oCreditCardInfo.ExpirationDate = "";
               m_oCreditCardInfo.CardType = CreditCardTypes.None;
               m_oCreditCardInfo.VerificationNumber = "";
            }
            // Remembered after both branches, so choosing credit again later triggers a fresh
            // lookup.
            m_sSelectedCashDepositType = sSelected;
        }

		private void butCreditCardDetails_Click(object sender, System.EventArgs e)
		{
			bool CanSeeFullCCInfo = m_bCanSeeFullCreditCardInformation;
			// The result of CanComplete is passed to the entry form as its finalized flag.
			bool bIsFinalized = m_oWorkingCashDepositInformation.CanComplete();
			// Positional flags: the configuration settings control which card fields the entry
			// form uses, and the cached permission controls whether full numbers are shown.
			GeneralUI.formCreditCardEntry oCreditCardEntryForm = new GeneralUI.formCreditCardEntry(true, m_oAppConfig.UseCreditCardVerificationNumber, false, bIsFinalized, CanSeeFullCCInfo,
            m_oAppConfig.UseCreditCardNameOnCard, m_oAppConfig.CreditCardScannerEnabled, m_oAppConfig.UseCreditCardAddressInfo);

			oCreditCardEntryForm.CardInfo = m_oCreditCardInfo;
			oCreditCardEntryForm.StartPosition = FormStartPosition.CenterParent;

			// Only OK adopts the form's CardInfo; on cancel the existing reference is kept.
			if ( oCreditCardEntryForm.ShowDialog() == DialogResult.OK )
			{
				this.m_oCreditCardInfo = oCreditCardEntryForm.CardInfo;
			}
		}
    }
}
