/*
 * Edits one PaymentInformation object through a WinForms user control. Initialize stores that
 * object or creates a new one, reads the user's permissions and the configuration, copies values
 * into the controls through LoadData, fills the method and card-type lists, and then calls
 * EnableDisableFields to show the panel for the chosen payment method. Leave and text-change
 * handlers mark bad fields by painting them yellow, and IsValid later reads those colors, so the
 * back color also serves as validation state shared between handlers. GatherData copies the
 * controls back into the object once IsValid passes. Call Initialize before the PaymentType,
 * AuthorizationNumber or AccountNumber setters, because they run EnableDisableFields, which
 * unboxes the selected method.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CenterpointUI;
using ZALDETIA.CommonLibrary;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    /// <summary>
    /// This control shows all the information available for a payment
    /// </summary>
    public partial class PaymentControl : UserControl
    {
        /// <summary>
        /// The payment being edited. Initialize sets it to the caller's object or to a new one, and
        /// the dialogs and GatherData write into it directly.
        /// </summary>
        private PaymentInformation m_oPaymentInformation;
        /// <summary>
        /// Supplies the configuration flags and the current user, whose security checks fill the
        /// three permission flags below.
        /// </summary>
        private clsApplicationObject m_oAppObject;        
        /// <summary>
        /// Result of the "ViewCreditCardNumbers" security check. It decides whether the card
        /// control's show button is enabled once a card type is chosen.
        /// </summary>
        private bool m_IsUserAbleToSeeCreditCardNumber;
        private bool m_IsUserAbleToSeeAuthNumber;
        private bool m_IsUserAbleToSeeAccountNumber;
        /// <summary>
        /// When true, EnableDisableFields disables the subscription id box.
        /// </summary>
        private bool m_IsBooked;
        /// <summary>
        /// Prefix for the four captions, set to "Payment" by Initialize. The number-changed events
        /// are raised only while it still equals "Payment".
        /// </summary>
        private string m_sPaymentType;
        /// <summary>
        /// When false, an invalid field keeps the focus, and an empty card number or expiration
        /// date makes the card dialog prompt again.
        /// </summary>
        private bool m_AllowUserToLeaveInvalidFields;        
        /// <summary>
        /// Card number that GatherData stores. LoadData and the card dialog set it, never null, and
        /// typing into the mask control does not change it.
        /// </summary>
        private string m_sCreditCardNumber;
        /// <summary>
        /// Holds the reason for the last failure. IsValid sets it only when the date check fails.
        /// </summary>
        private string m_sErrorMessage;                
        /// <summary>
        /// Lower bound for the payment date. DateTime.MinValue, the default from the shorter
        /// overloads, lets any date pass.
        /// </summary>
        private DateTime m_dtEarliestPaymentDate;
        /// <summary>
        /// Optional hook that EnableDisableFields calls last, so it can override whether the
        /// discount field is enabled.
        /// </summary>
        private AProgrammingPoints m_oProgrammingPoints;
        private clsQuotation m_oQuote;

        #region Events
        /// <summary>
        /// Raised after each change of the selected payment method, once the fields have been
        /// refreshed.
        /// </summary>
        public event OnPaymentMethodChange PaymentMethodChanged;
        /// <summary>
        /// Raised each time the amount or discount box loses focus, even when its text does not
        /// parse.
        /// </summary>
        public event OnAmountChange AmountChanged;
        public event OnAuthorizationNumberChange AuthorizationNumberChanged;
        public event OnAccountNumberChange AccountNumberChanged;        
        #endregion

        /// <summary>
        /// public constructor for the PaymentControl
        /// </summary>
        public PaymentControl()
        {
            // Starts empty so the ErrorMessage getter never returns null before any validation.
            m_sErrorMessage = "";
            InitializeComponent();

            // The handlers are attached only after InitializeComponent has created the mask edit
            // controls.
            maskEditControlAuthNumber.NumberTextChanged += new CenterpointUI.MaskEditControl.OnNumberTextChangedHandler(maskEditControlAuthNumber_NumberTextChanged);
            maskEditControlAccountNumber.NumberTextChanged += new CenterpointUI.MaskEditControl.OnNumberTextChangedHandler(maskEditControlAccountNumber_NumberTextChanged);
            maskEditControlCreditCard.NumberEdit += this.EditCreditCardInfo;
            maskEditControlAccountNumber.NumberEdit += maskEditControlAccountNumber_NumberEdit;
            maskEditControlAuthNumber.NumberEdit += maskEditControlAuthNumber_NumberEdit;
            // Overrides the false set in InitializeComponent for the card number only. The account
            // and authorization controls keep false.
            maskEditControlCreditCard.UnMaskLastFourCharacters = true;

            // Both stay null until the full Initialize overload supplies them, so
            // EnableDisableFields skips the programming point until then.
            m_oProgrammingPoints = null;
            m_oQuote = null;
        }

        /// <summary>
        /// Loads the data from oPaymentInformation.
        /// </summary>
        private void LoadData()
        {            
            // Copies every stored value into its control. The payment-method list is filled only
            // after this runs, so Initialize applies the method selection again.
            maskEditControlAccountNumber.Number = m_oPaymentInformation.AccountNumber;
            // ToString uses the current culture, which matches the float.Parse calls in the Leave
            // handler and GatherData.
            txtAmount.Text = m_oPaymentInformation.Amount.ToString();
            maskEditControlAuthNumber.Number = m_oPaymentInformation.AuthorizationNumber;
            txtCheckNumber.Text = m_oPaymentInformation.CheckNumber;

            // A null or empty stored card number becomes "" in both the control and
            // m_sCreditCardNumber. Later code reads Number.Length, so it must not be null.
            if (m_oPaymentInformation.CreditCardNumber != null && m_oPaymentInformation.CreditCardNumber.Length > 0)
            {                
                maskEditControlCreditCard.Number = m_oPaymentInformation.CreditCardNumber;
            }                       
            else
            {                
                maskEditControlCreditCard.Number = "";
            }
            if (m_oPaymentInformation.CreditCardNumber == null)
                m_sCreditCardNumber = "";
            else
                m_sCreditCardNumber = m_oPaymentInformation.CreditCardNumber;
            txtDiscountPercent.Text = m_oPaymentInformation.DiscountPercentage.ToString();
            if (m_oPaymentInformation.ExpirationDate != null)                                
            {
                txtExpirationDisplay.Text = m_oPaymentInformation.ExpirationDate;
            }
            else
                txtExpirationDisplay.Text = "";
            cboCreditCardType.SelectedItem = m_oPaymentInformation.CreditCardType;
            // DateTime.MinValue means no date was stored, so the picker falls back to today.
            if (m_oPaymentInformation.PaymentDate != DateTime.MinValue)
                dtpPaymentDate.Text = m_oPaymentInformation.PaymentDate.ToShortDateString();
            else
                dtpPaymentDate.Text = DateTime.Today.ToShortDateString();
            cboPaymentMethod.SelectedItem = m_oPaymentInformation.PaymentMethod;
            txtNotes.Text = m_oPaymentInformation.PaymentNotes;
            txtTaxExemptNumber.Text = m_oPaymentInformation.TaxExemptNumber;
            txtSubscriptionId.Text = m_oPaymentInformation.SubscriptionId;

            // Applies the configured tax-exempt state. A value outside these three cases leaves
            // the box and its label as they were. EnableDisableFields repeats this switch for any
            // method other than None.
            switch (m_oAppObject.AppConfig.ShowTaxExemptNumberOnPaymentsControl)
            {
                case ControlStateEnum.Visible_Editable:
                    txtTaxExemptNumber.Visible = true;
                    txtTaxExemptNumber.Enabled = true;
                    lblTaxExemptNumber.Visible = true;
                    lblTaxExemptNumber.Enabled = true;
                    break;
                case ControlStateEnum.Hidden:
                    txtTaxExemptNumber.Visible = false;
                    lblTaxExemptNumber.Visible = false;
                    break;
                case ControlStateEnum.Visible_Readonly:
                    txtTaxExemptNumber.Visible = true;
                    txtTaxExemptNumber.Enabled = false;
                    lblTaxExemptNumber.Visible = true;
                    lblTaxExemptNumber.Enabled = false;
                    break;
            }            
        }

        /// <summary>
        /// enables or disables fields based on what type of payment method has been selected.
        /// </summary>
        private void EnableDisableFields()
        {
            // Captions come from the payment type. For example, "Balance" gives "Balance date:".
            // The cast below needs a selected method, because unboxing a null SelectedItem throws.
            lblPaymentDate.Text = m_sPaymentType + " date:";
            lblPaymentMethod.Text = m_sPaymentType + " method:";
            lblPaymentAmount.Text = m_sPaymentType + " amount:";
            lblNotes.Text = m_sPaymentType + " notes:";

            // With no method chosen, the amount box turns grey. Its Control back color also makes
            // txtAmount_KeyPress discard keystrokes. Disabling a panel disables the controls
            // inside it.
            if ((PaymentMethodEnum)cboPaymentMethod.SelectedItem == PaymentMethodEnum.None)
            {                
                txtAmount.ForeColor = SystemColors.GrayText;
                lblPaymentAmount.Enabled = false;
                txtAmount.BackColor = SystemColors.Control;                
                pnlDiscountPercent.Enabled = false;
                txtDiscountPercent.BackColor = SystemColors.Control;
                pnlTaxExemptNumber.Enabled = false;
                
                pnlNotes.Enabled = false;
            }
            else
            {
                txtAmount.ForeColor = SystemColors.ControlText;
                lblPaymentAmount.Enabled = true;
                txtAmount.BackColor = SystemColors.Window;
                
                pnlDiscountPercent.Enabled = true;
                txtDiscountPercent.BackColor = SystemColors.Window;

                pnlTaxExemptNumber.Enabled = true;
                
                switch (m_oAppObject.AppConfig.ShowTaxExemptNumberOnPaymentsControl)
                {
                    case ControlStateEnum.Visible_Editable:
                        txtTaxExemptNumber.Visible = true;
                        txtTaxExemptNumber.Enabled = true;
                        lblTaxExemptNumber.Visible = true;
                        lblTaxExemptNumber.Enabled = true;
                        break;
                    case ControlStateEnum.Hidden:
                        txtTaxExemptNumber.Visible = false;
                        lblTaxExemptNumber.Visible = false;
                        break;
                    case ControlStateEnum.Visible_Readonly:
                        txtTaxExemptNumber.Visible = true;
                        txtTaxExemptNumber.Enabled = false;
                        lblTaxExemptNumber.Visible = true;
                        lblTaxExemptNumber.Enabled = false;
                        break;
                }
                
                pnlNotes.Enabled = true;
            }
            // Exactly one of the card, check and finance panels is shown, the one matching the
            // method. All three are hidden for None and Cash.
            pnlCreditCardInfo.Visible = (PaymentMethodEnum)cboPaymentMethod.SelectedItem == PaymentMethodEnum.CreditCard;
            if ((PaymentMethodEnum)cboPaymentMethod.SelectedItem == PaymentMethodEnum.CreditCard)
            {
                maskEditControlCreditCard.BackColorNumber = SystemColors.Control;
                txtExpirationDisplay.BackColor = SystemColors.Control;                
                // Without a card type, neither the edit button nor the show button works. With a
                // type, editing is allowed and showing depends on the user's permission.
                // cboCreditCardType_SelectedIndexChanged applies the same rule.
                if (cboCreditCardType.SelectedItem == null || (CreditCardTypes)cboCreditCardType.SelectedItem == CreditCardTypes.None)
                {                    
                    maskEditControlCreditCard.EditButtonEnabled = false;
                    maskEditControlCreditCard.ShowButtonEnabled = false;
                }
                else
                {
                    maskEditControlCreditCard.EditButtonEnabled = true;
                    maskEditControlCreditCard.ShowButtonEnabled = m_IsUserAbleToSeeCreditCardNumber;
                }               
            }
            // Only disables here. The box is not re-enabled when the flag is false.
            if (m_IsBooked)
                txtSubscriptionId.Enabled = false;
            pnlCheckInformation.Visible = (PaymentMethodEnum)cboPaymentMethod.SelectedItem == PaymentMethodEnum.Check;
            if (pnlCheckInformation.Visible)
            {
                txtCheckNumber.BackColor = SystemColors.Window;                
            }
            pnlFinanceInfo.Visible = (PaymentMethodEnum)cboPaymentMethod.SelectedItem == PaymentMethodEnum.Finance;
            if (pnlFinanceInfo.Visible)
            {
                // Applies the configured authorization-number state. Whether the show button is
                // visible depends on the user's permission in both visible modes. The account
                // switch below follows the same pattern.
                switch (m_oAppObject.AppConfig.ShowAuthorizationNumberOnPaymentsControl)
                {
                    case ControlStateEnum.Visible_Editable:
                        maskEditControlAuthNumber.Visible = true;
                        maskEditControlAuthNumber.Enabled = true;
                        maskEditControlAuthNumber.BackColorNumber = SystemColors.Control;
                        lblAuthorizationNumber.Visible = true;
                        lblAuthorizationNumber.Enabled = true;                        
                        maskEditControlAuthNumber.ShowButtonVisible = m_IsUserAbleToSeeAuthNumber;                        
                        break;
                    case ControlStateEnum.Hidden:
                        maskEditControlAuthNumber.Visible = false;
                        lblAuthorizationNumber.Visible = false;
                        break;
                    case ControlStateEnum.Visible_Readonly:
                        maskEditControlAuthNumber.Visible = true;
                        maskEditControlAuthNumber.Enabled = false;
                        lblAuthorizationNumber.Visible = true;
                        lblAuthorizationNumber.Enabled = false;
                        maskEditControlAuthNumber.ShowButtonVisible = m_IsUserAbleToSeeAuthNumber;                        
                        break;
                }
                switch (m_oAppObject.AppConfig.ShowAccountNumberOnPaymentsControl)
                {
                    case ControlStateEnum.Visible_Editable:
                        maskEditControlAccountNumber.Visible = true;
                        maskEditControlAccountNumber.Enabled = true;
                        maskEditControlAccountNumber.BackColorNumber = SystemColors.Control;
                        lblAccountNumber.Visible = true;
                        lblAccountNumber.Enabled = true;
                        maskEditControlAccountNumber.ShowButtonVisible = m_IsUserAbleToSeeAccountNumber;                        
                        break;
                    case ControlStateEnum.Hidden:
                        maskEditControlAccountNumber.Visible = false;
                        lblAccountNumber.Visible = false;                        
                        break;
                    case ControlStateEnum.Visible_Readonly:
                        maskEditControlAccountNumber.Visible = true;
                        maskEditControlAccountNumber.Enabled = false;
                        lblAccountNumber.Visible = true;
                        lblAccountNumber.Enabled = false;
                        maskEditControlAccountNumber.ShowButtonVisible = m_IsUserAbleToSeeAccountNumber;                        
                        break;
                }                
            }
            
            // programming point: EnablePaymentControlItems
            if (m_oProgrammingPoints != null)
            {
                // The parameters carry the quote, the configuration and the discount panel's
                // current state. After the hook runs, its DiscountPercentEnabled value replaces
                // that state.
                EnablePaymentControlItemsParameters parms = new EnablePaymentControlItemsParameters(m_oQuote, m_oAppObject.AppConfig, pnlDiscountPercent.Enabled);
                m_oProgrammingPoints.EnablePaymentControlItems(parms);
                pnlDiscountPercent.Enabled = parms.DiscountPercentEnabled;
            }
        }

        /// <summary>
        /// An event raised when the authorization number is directly edited via a button click/etc.
        /// </summary>
        private void maskEditControlAuthNumber_NumberEdit()
        {
            // Reads ParentForm.Icon, so the control must sit on a form. The new number goes only
            // into the payment object and the control when the dialog returns OK.
            CenterpointUI.FormNumberEntry entry = new CenterpointUI.FormNumberEntry(this.ParentForm.Icon, "Enter an authorization number", 50, "");
            if (entry.ShowDialog(this) == DialogResult.OK)
            {
                m_oPaymentInformation.AuthorizationNumber = entry.Number;
                maskEditControlAuthNumber.Number = entry.Number;
            }
        }

        /// <summary>
        /// An event raised when the account number is directly edited via a button click/etc.
        /// </summary>
        private void maskEditControlAccountNumber_NumberEdit()
        {
            // Works like the authorization dialog above, but for the account number.
            CenterpointUI.FormNumberEntry entry = new CenterpointUI.FormNumberEntry(this.ParentForm.Icon, "Enter an account number", 50, "");
            if (entry.ShowDialog(this) == DialogResult.OK)
            {
                m_oPaymentInformation.AccountNumber = entry.Number;
                maskEditControlAccountNumber.Number = entry.Number;
            }
        }

        /// <summary>
        /// An event raised when a credit card button has been clicked
        /// </summary>
        private void EditCreditCardInfo()
        {            
            // The dialog's options come partly from fixed arguments and partly from the
            // verification-number, name-on-card and scanner settings in the configuration.
            GeneralUI.formCreditCardEntry entry = new GeneralUI.formCreditCardEntry(false,
                m_oAppObject.AppConfig.UseCreditCardVerificationNumber, true, true, false, m_oAppObject.AppConfig.UseCreditCardNameOnCard,
                m_oAppObject.AppConfig.CreditCardScannerEnabled);

            entry.CreditCardNumber = m_oPaymentInformation.CreditCardNumber;
            entry.ExpirationDate = m_oPaymentInformation.ExpirationDate;
            // The card type passed in is None whatever type is stored, and a type is not read back
            // from the dialog.
            entry.CreditCardType = CreditCardTypes.None;

            entry.ShowDialog();
            
            // On OK, the number and date go into the payment object, the mask control,
            // m_sCreditCardNumber and the expiration box, so that GatherData and IsValid see the
            // same values.
            if (entry.DialogResult == DialogResult.OK)
            {
                m_oPaymentInformation.CreditCardNumber = entry.CreditCardNumber;                
                m_oPaymentInformation.ExpirationDate = entry.ExpirationDate;
                maskEditControlCreditCard.Number = m_oPaymentInformation.CreditCardNumber;
                m_sCreditCardNumber = m_oPaymentInformation.CreditCardNumber;
                txtExpirationDisplay.Text = m_oPaymentInformation.ExpirationDate;
            }

            // This check runs whether or not the dialog was accepted. Cancelling with no stored
            // card data still triggers it in strict mode.
            if (!m_AllowUserToLeaveInvalidFields)
            {
                if (txtExpirationDisplay.Text.Length == 0 || maskEditControlCreditCard.Number.Length == 0)
                {                    
                    if (MessageBox.Show(CenterpointQuoteControlsResources.Strings.CreditCardNumberAndExpirationDateCannotBeEmptyClickOKToReEnterCreditCardInformationClickCancelToRevertPaymentMethodToNotEntered,
                        CenterpointQuoteControlsResources.Strings.CreditCardValidation, MessageBoxButtons.OKCancel,
                        MessageBoxIcon.Error) == DialogResult.OK)
                    {
                        // Choosing OK reopens the dialog recursively, and the prompt keeps
                        // returning until both values are present or the user cancels.
                        EditCreditCardInfo();
                        return;                                               
                    }
                    else
                    {
                        // On cancel, index 0 is the None entry that Initialize inserts first.
                        // Setting it fires the method-changed handler as well.
                        cboPaymentMethod.SelectedIndex = 0;
                        EnableDisableFields();
                    }
                }
            }
        }

        /// <summary>
        /// Initializes the user control.
        /// </summary>
        /// <param name="oAppObject">the application object</param>
        /// <param name="AllowUserToLeaveInvalidFields">allows the user to leave the control when the fields are invalid</param>
        public void Initialize(clsApplicationObject oAppObject, bool AllowUserToLeaveInvalidFields)
        {
            // Shorter overloads pass null for a new payment, no earliest date, not booked, and no
            // quote or programming points.
            Initialize(null, oAppObject, AllowUserToLeaveInvalidFields);
        }
        /// <summary>
        /// Initializes the user control.
        /// </summary>
        /// <param name="oPaymentInfo">the payment to show, or null for a new one</param>
        /// <param name="oAppObject">the application object</param>
        /// <param name="AllowUserToLeaveInvalidFields">allows the user to leave the control when the fields are invalid</param>
        public void Initialize(PaymentInformation oPaymentInfo, clsApplicationObject oAppObject, bool AllowUserToLeaveInvalidFields)
        {
            Initialize(oPaymentInfo, oAppObject, AllowUserToLeaveInvalidFields, DateTime.MinValue, false, null, null);
        }

        /// <summary>
        /// Initializes the user control.
        /// </summary>        
        public void Initialize(PaymentInformation oPaymentInfo, clsApplicationObject oAppObject, bool AllowUserToLeaveInvalidFields, DateTime EarliestPaymentDate, bool IsBooked, clsQuotation quote, AProgrammingPoints programmingPoints)
        {
            // With no payment given, a new one is built from the rounding settings in the
            // configuration.
            if (oPaymentInfo != null)
                m_oPaymentInformation = oPaymentInfo;
            else
                m_oPaymentInformation = new PaymentInformation(oAppObject.AppConfig.RoundPricesBeforeStoring, oAppObject.AppConfig.PercentRoundingPrecision);
            m_oAppObject = oAppObject;
            
            // The three permission flags are read once here and are not refreshed later.
            m_IsUserAbleToSeeCreditCardNumber = m_oAppObject.User.ValidateSecurity("ViewCreditCardNumbers");
            
            m_AllowUserToLeaveInvalidFields = AllowUserToLeaveInvalidFields;
            m_dtEarliestPaymentDate = EarliestPaymentDate;
            m_sPaymentType = "Payment";
            m_IsUserAbleToSeeAuthNumber = m_oAppObject.User.ValidateSecurity("ViewAuthorizationNumbers");
            m_IsUserAbleToSeeAccountNumber = m_oAppObject.User.ValidateSecurity("ViewAccountNumbers");
            m_IsBooked = IsBooked;
            
            LoadData();
            #region Populate Payment Methods
            cboPaymentMethod.Items.Clear();
            // None is always inserted at index 0. Other methods are kept only if every bit of
            // their value is set in AvailablePaymentTypes. For example, a method worth 2 is kept
            // with mask 6 (2 & 6 = 2) and dropped with mask 5 (2 & 5 = 0).
            foreach (PaymentMethodEnum method in Enum.GetValues(typeof(PaymentMethodEnum)))
            {
                if (method == PaymentMethodEnum.None)
                    cboPaymentMethod.Items.Insert(0, method);
                else if (((int)method & m_oAppObject.AppConfig.AvailablePaymentTypes) == (int)method)
                {
                    cboPaymentMethod.Items.Add(method);
                }
            }
            // Changing the selection fires CboPaymentMethodSelectedIndexChanged, which already
            // runs EnableDisableFields, before the programming points are stored below.
            if (m_oPaymentInformation.PaymentMethod != PaymentMethodEnum.None)
                cboPaymentMethod.SelectedItem = m_oPaymentInformation.PaymentMethod;
            else
                cboPaymentMethod.SelectedIndex = 0;
            #endregion
            // Binding the enum values replaces the items and selects the first one before the
            // stored type is applied.
            cboCreditCardType.DataSource = Enum.GetValues(typeof(CreditCardTypes));
            if (m_oPaymentInformation.CreditCardType != CreditCardTypes.None)
                cboCreditCardType.SelectedItem = m_oPaymentInformation.CreditCardType;
            else
                cboCreditCardType.SelectedIndex = 0;

            // These are stored after the list changes above, so the closing EnableDisableFields
            // call is the first in this Initialize to run the programming point.
            m_oProgrammingPoints = programmingPoints;
            m_oQuote = quote;

            EnableDisableFields();
        }

        /// <summary>
        /// Validates the payment information entered.
        /// </summary>
        /// <returns>true if the entered information is valid</returns>
        public bool IsValid()
        {
            // An empty picker text or a date before the earliest allowed date fails here. This is
            // the only branch that writes m_sErrorMessage.
            if (dtpPaymentDate.Text.Length == 0 || dtpPaymentDate.Value < m_dtEarliestPaymentDate)
            {
                m_sErrorMessage = m_sPaymentType + " date must be on or after " + m_dtEarliestPaymentDate.ToShortDateString() + ".";
                dtpPaymentDate.Focus();
                return false;
            }
            // Yellow is the mark left by the Leave handlers. A field the user never left keeps its
            // normal color and passes this check.
            if (txtAmount.BackColor == System.Drawing.Color.Yellow)
            {
                txtAmount.Focus();
                return false;
            }
            if (txtDiscountPercent.BackColor == System.Drawing.Color.Yellow)
            {
                txtDiscountPercent.Focus();
                return false;
            }            
            switch ((PaymentMethodEnum)cboPaymentMethod.SelectedItem)
            {
                // For cards, the colors are reset and the emptiness is checked directly, not
                // through earlier marks. The focus moves to the edit button, since the number is
                // entered through the dialog.
                case PaymentMethodEnum.CreditCard:
                    maskEditControlCreditCard.BackColorNumber = SystemColors.Control;
                    txtExpirationDisplay.BackColor = SystemColors.Control;
                    if (maskEditControlCreditCard.Number.Length == 0)
                    {
                        maskEditControlCreditCard.BackColorNumber = System.Drawing.Color.Yellow;
                        maskEditControlCreditCard.SetFocusToEditButton();
                        return false;
                    }
                    if (txtExpirationDisplay.Text.Length == 0)
                    {
                        txtExpirationDisplay.BackColor = System.Drawing.Color.Yellow;
                        maskEditControlCreditCard.SetFocusToEditButton();
                        return false;
                    }
                    break;
                // Check and finance rely only on the marks set by their handlers. Cash and None
                // have no extra checks.
                case PaymentMethodEnum.Check:
                    if (txtCheckNumber.BackColor == System.Drawing.Color.Yellow)
                    {
                        txtCheckNumber.Focus();
                        return false;
                    }
                    break;
                case PaymentMethodEnum.Finance:
                    if (maskEditControlAuthNumber.BackColorNumber == System.Drawing.Color.Yellow)
                    {
                        maskEditControlAuthNumber.SetFocusToNumber();
                        return false;
                    }
                    if (maskEditControlAccountNumber.BackColorNumber == System.Drawing.Color.Yellow)
                    {
                        maskEditControlAccountNumber.SetFocusToNumber();
                        return false;
                    }
                    break;
            }
            return true;

        }

        /// <summary>
        /// Gathers the data from the controls into an internal object.
        /// </summary>
        /// <returns>true if the entered information was valid and has been gathered</returns>
        public bool GatherData()
        {
            if (IsValid())
            {
                // Clear runs first, and then only the fields for the chosen method are written.
                // With None, only the method and the notes are set.
                m_oPaymentInformation.Clear();
                m_oPaymentInformation.PaymentMethod = (PaymentMethodEnum)cboPaymentMethod.SelectedItem;
                switch ((PaymentMethodEnum)cboPaymentMethod.SelectedItem)
                {
                    case PaymentMethodEnum.None:
                        break;
                    case PaymentMethodEnum.Cash:
                        {
                            m_oPaymentInformation.PaymentDate = dtpPaymentDate.Value;
                            try
                            {
                                // Text that does not parse, such as "", is stored as 0. The same
                                // applies to the discount and to the other methods below.
                                m_oPaymentInformation.Amount = float.Parse(txtAmount.Text);
                            }
                            catch
                            {
                                m_oPaymentInformation.Amount = 0;
                            }
                            try
                            {
                                m_oPaymentInformation.DiscountPercentage = float.Parse(txtDiscountPercent.Text);
                            }
                            catch
                            {
                                m_oPaymentInformation.DiscountPercentage = 0;
                            }                                                        
                        }
                        break;
                    case PaymentMethodEnum.CreditCard:
                        {
                            m_oPaymentInformation.PaymentDate = dtpPaymentDate.Value;
                            try
                            {
                                m_oPaymentInformation.Amount = float.Parse(txtAmount.Text);
                            }
                            catch
                            {
                                m_oPaymentInformation.Amount = 0;
                            }
                            try
                            {
                                m_oPaymentInformation.DiscountPercentage = float.Parse(txtDiscountPercent.Text);
                            }
                            catch
                            {
                                m_oPaymentInformation.DiscountPercentage = 0;
                            }
                            // The number comes from m_sCreditCardNumber, not from the mask
                            // control, and the date comes from the expiration box.
                            m_oPaymentInformation.CreditCardNumber = m_sCreditCardNumber;
                            m_oPaymentInformation.ExpirationDate = txtExpirationDisplay.Text;
                            m_oPaymentInformation.CreditCardType = (CreditCardTypes)cboCreditCardType.SelectedItem;
                            
                            m_oPaymentInformation.SubscriptionId = txtSubscriptionId.Text;
                        }
                        break;
                    case PaymentMethodEnum.Check:
                        {
                            m_oPaymentInformation.PaymentDate = dtpPaymentDate.Value;
                            try
                            {
                                m_oPaymentInformation.Amount = float.Parse(txtAmount.Text);
                            }
                            catch
                            {
                                m_oPaymentInformation.Amount = 0;
                            }
                            try
                            {
                                m_oPaymentInformation.DiscountPercentage = float.Parse(txtDiscountPercent.Text);
                            }
                            catch
                            {
                                m_oPaymentInformation.DiscountPercentage = 0;
                            }
                            m_oPaymentInformation.CheckNumber = txtCheckNumber.Text; 
                        }
                        break;
                    case PaymentMethodEnum.Finance:
                        {
                            m_oPaymentInformation.PaymentDate = dtpPaymentDate.Value;
                            try
                            {
                                m_oPaymentInformation.Amount = float.Parse(txtAmount.Text);
                            }
                            catch
                            {
                                m_oPaymentInformation.Amount = 0;
                            }
                            try
                            {
                                m_oPaymentInformation.DiscountPercentage = float.Parse(txtDiscountPercent.Text);
                            }
                            catch
                            {
                                m_oPaymentInformation.DiscountPercentage = 0;
                            }
                            // Finance numbers are read from the mask controls. Their NumberEdit
                            // dialogs keep those controls in step with the payment object.
                            m_oPaymentInformation.AuthorizationNumber = maskEditControlAuthNumber.Number;
                            m_oPaymentInformation.AccountNumber = maskEditControlAccountNumber.Number;                           
                        }
                        break;
                }
                m_oPaymentInformation.PaymentNotes = txtNotes.Text;
                return true;
            }
            return false;
        }

        /// <summary>
        /// Gets the payment information that has been entered into the control.
        /// </summary>
        public PaymentInformation PaymentInfo
        {
            get
            {
                // The result of GatherData is ignored, so when validation fails the object is
                // returned as it was, not refreshed from the controls.
                GatherData();
                return m_oPaymentInformation;
            }
        }
        /// <summary>
        /// A string used to rename the payment labels, so they could be used for a down payment or balance
        /// </summary>
        public string PaymentType
        {
            set
            {
                // Changing the type relabels the captions at once, and while it differs from
                // "Payment" the number-changed events stop being raised.
                m_sPaymentType = value;
                EnableDisableFields();
            }
        }
        /// <summary>
        /// Sets the authorization number to be displayed in the control.
        /// </summary>
        public string AuthorizationNumber
        {
            set
            {
                maskEditControlAuthNumber.Number = value;
                // Either non-empty number selects Finance, and both empty select None. The
                // selection change fires the method-changed handler before the explicit refresh.
                if (maskEditControlAuthNumber.Number.Length > 0 || maskEditControlAccountNumber.Number.Length > 0)
                    cboPaymentMethod.SelectedItem = PaymentMethodEnum.Finance;
                else
                    cboPaymentMethod.SelectedItem = PaymentMethodEnum.None;
                EnableDisableFields();
            }
        }
        /// <summary>
        /// Sets the account number to be displayed in the control.
        /// </summary>
        public string AccountNumber
        {
            set
            {
                maskEditControlAccountNumber.Number = value;
                if (maskEditControlAuthNumber.Number.Length > 0 || maskEditControlAccountNumber.Number.Length > 0)
                    cboPaymentMethod.SelectedItem = PaymentMethodEnum.Finance;
                else
                    cboPaymentMethod.SelectedItem = PaymentMethodEnum.None;
                EnableDisableFields();
            }
        }
        /// <summary>
        /// If the user cannot leave the control, put the reason why in here.
        /// </summary>
        public string ErrorMessage
        {
            get
            {
                return m_sErrorMessage;
            }
            set
            {
                // A null value is stored as "", so the getter never returns null.
                if (value != null)
                {
                    m_sErrorMessage = value;
                }
                else
                    m_sErrorMessage = "";
            }
        }

        private void CboPaymentMethodSelectedIndexChanged(object sender, EventArgs e)
        {
            // Fields are refreshed before subscribers are notified, so a handler of
            // PaymentMethodChanged sees the updated panels.
            EnableDisableFields();
            if (PaymentMethodChanged != null)
            {
                PaymentMethodChanged();
            }
        }

        /// <summary>
        /// Opens the same card dialog that the card control's NumberEdit event opens.
        /// </summary>
        private void btnEdit_Click(object sender, EventArgs e)
        {
            EditCreditCardInfo();
        }

        private void txtDiscountPercent_Leave(object sender, EventArgs e)
        {
            // The color is reset first, so a value that becomes valid loses its earlier yellow
            // mark.
            txtDiscountPercent.BackColor = SystemColors.Window;
            double val = 0;
            try
            {
                val = double.Parse(txtDiscountPercent.Text);
                // A precision of -1 leaves the text as typed. Otherwise the value is rounded to
                // two fewer digits. For example, a precision of 4 turns 12.3456 into 12.35. A
                // precision below 2 gives a negative digit count, which Math.Round rejects, and
                // the catch below then marks the field yellow.
                if (m_oAppObject.AppConfig.PercentRoundingPrecision != -1)
                {
                    val = Math.Round(val, (m_oAppObject.AppConfig.PercentRoundingPrecision - 2), MidpointRounding.AwayFromZero);
                    txtDiscountPercent.Text = val.ToString();
                }
            }
            catch
            {
                txtDiscountPercent.BackColor = System.Drawing.Color.Yellow;
                if (m_AllowUserToLeaveInvalidFields == false)
                {
                    txtDiscountPercent.Focus();
                }
            }
            // Subscribers are told of the change even when the text did not parse.
            if (AmountChanged != null)
            {
                AmountChanged();
            }
        }

        private void ValidateFloatControl(object sender, EventArgs e)
        {
            // Serves the amount box through its Leave event. The sender must be a TextBox, and
            // only whether the text parses as a float is tested.
            TextBox control = (TextBox)sender;
            control.BackColor = SystemColors.Window;
            try
            {
                float val = float.Parse(control.Text);
            }
            catch
            {
                control.BackColor = System.Drawing.Color.Yellow;
                if (m_AllowUserToLeaveInvalidFields == false)
                {
                    control.Focus();
                }
            }
            if (AmountChanged != null)
            {
                AmountChanged();
            }
        }

        private void txtCheckNumber_Leave(object sender, EventArgs e)
        {
            txtCheckNumber.BackColor = SystemColors.Window;                        
            // An empty check number is marked only while Check is the selected method. Any other
            // method clears the mark.
            if ((PaymentMethodEnum)cboPaymentMethod.SelectedItem == PaymentMethodEnum.Check && txtCheckNumber.Text.Length == 0)
            {
                txtCheckNumber.BackColor = System.Drawing.Color.Yellow;                
                if (m_AllowUserToLeaveInvalidFields == false)
                {
                    txtCheckNumber.Focus();
                }
            }
        }

        private void maskEditControlAuthNumber_NumberTextChanged()
        {
            // Validation runs only while the control can be edited, so hidden or read-only numbers
            // are never marked yellow.
            if (maskEditControlAuthNumber.Visible && maskEditControlAuthNumber.Enabled)
            {
                maskEditControlAuthNumber.BackColorNumber = SystemColors.Control;
                if ((PaymentMethodEnum)cboPaymentMethod.SelectedItem == PaymentMethodEnum.Finance && maskEditControlAuthNumber.Number.Length == 0)
                {
                    maskEditControlAuthNumber.BackColorNumber = System.Drawing.Color.Yellow;                    
                    if (m_AllowUserToLeaveInvalidFields == false)
                    {
                        maskEditControlAuthNumber.SetFocusToNumber();
                    }
                }
                else
                {
                    // A non-empty number, or any number under another method, is reported. This
                    // happens only while the payment type is still "Payment".
                    if (m_sPaymentType == "Payment" && AuthorizationNumberChanged != null)
                        AuthorizationNumberChanged(maskEditControlAuthNumber.Number);
                }
            }
        }

        private void maskEditControlAccountNumber_NumberTextChanged()
        {
            // Follows the same rules as the authorization handler above, for the account number.
            if (maskEditControlAccountNumber.Visible && maskEditControlAccountNumber.Enabled)
            {
                maskEditControlAccountNumber.BackColorNumber = SystemColors.Control;
                if ((PaymentMethodEnum)cboPaymentMethod.SelectedItem == PaymentMethodEnum.Finance && maskEditControlAccountNumber.Number.Length == 0)
                {
                    maskEditControlAccountNumber.BackColorNumber = System.Drawing.Color.Yellow;                    
                    if (m_AllowUserToLeaveInvalidFields == false)
                    {
                        maskEditControlAccountNumber.SetFocusToNumber();
                    }
                }
                else
                {
                    if (m_sPaymentType == "Payment" && AccountNumberChanged != null)
                        AccountNumberChanged(maskEditControlAccountNumber.Number);
                }
            }
        }

        private void txtAmount_KeyPress(object sender, KeyPressEventArgs e)
        {
            // SystemColors.Control is the back color EnableDisableFields gives the amount box when
            // no method is chosen, so typing is discarded in that state.
            if (txtAmount.BackColor == SystemColors.Control)
            {
                e.Handled = true;
            }
        }

        private void cboCreditCardType_SelectedIndexChanged(object sender, EventArgs e)
        {
            // A null or None card type disables both buttons. Otherwise editing is enabled and
            // showing needs the card-view permission.
            if (cboCreditCardType.SelectedItem == null || (CreditCardTypes)cboCreditCardType.SelectedItem == CreditCardTypes.None)
            {
                maskEditControlCreditCard.EditButtonEnabled = false;
                maskEditControlCreditCard.ShowButtonEnabled = false;
            }
            else
            {
                maskEditControlCreditCard.EditButtonEnabled = true;
                maskEditControlCreditCard.ShowButtonEnabled = m_IsUserAbleToSeeCreditCardNumber;
            } 
        }
    }    
}
