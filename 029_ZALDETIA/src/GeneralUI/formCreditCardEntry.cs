/*
 * Collects, shows and edits one payment card's number, expiration date, verification number, card
 * type, name and billing address in a modal dialog. The caller sets the constructor flags and the
 * data properties (or CardInfo) before showing the form, because formCreditCardEntry_Load reads
 * those values to choose between a view-only state and an edit state and to mask any stored
 * number. The Edit, Show, Clear and Scan buttons and the type combo then change which fields are
 * enabled and what they hold. btnAccept_Click checks the fields and copies control text back into
 * the backing fields only when the result is OK, so the caller reads the properties after
 * ShowDialog returns OK.
 */
#region using
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.GeneralUI.GeneralUIResources;
#endregion
namespace ZALDETIA.GeneralUI
{
    public class formCreditCardEntry : System.Windows.Forms.Form
    {
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Client_Management/Credit_Card.htm";

        private string m_sCreditCardNumber;
        private string m_sExpirationDate;
        private string m_sVerificationNumber;
        private CreditCardTypes m_eCreditCardType;
        /// <summary>
        /// Decides whether Accept checks and saves the fields. Load sets it from the edit state or
        /// the combo's edit state, and butEdit_Click forces it true. While it is false, Accept
        /// closes with Cancel and stores nothing.
        /// </summary>
        private bool m_InEditMode = false;
        private bool m_bPromptForNewCreditCardInformation;
        private bool m_bDisplayCreditCardType;
        private bool m_bDisplayCreditCardVerificationNumber;
        private bool m_bCanShowFullCreditCardInformation;
        private bool m_bCanEdit;
        private bool m_bScannerEnabled;
        private bool m_bShowNameOnCard;
        private string m_sNameOnCard;
        /// <summary>
        /// Set when a '%' keystroke reaches the form, and cleared after the warning in
        /// formCreditCardEntry_KeyPress. While it is set, every keystroke is swallowed.
        /// </summary>
        private bool m_bCardScanInProgress = false;
        /// <summary>
        /// Counts '?' keystrokes seen since the '%' that started a scan sequence.
        /// </summary>
        private int m_iQuestionCount = 0;
        /// <summary>
        /// Starts true, so the constructor always reserves height for the instructions panel. Load
        /// later replaces it with m_bCanEdit.
        /// </summary>
        private bool m_bDisplayInstructions = true;
        private string MESSAGEBOX_VALIDATION_CAPTION = Strings.CC_MESSAGEBOX_VALIDATION_CAPTION;
        private string INSTRUCTIONS_VIEW_ONLY_EDITABLE = Strings.CC_INSTRUCTIONS_VIEW_ONLY_EDITABLE;
        private string INSTRUCTIONS_EDIT_MODE = Strings.CC_INSTRUCTIONS_EDIT_MODE;
        /// <summary>
        /// Sixteen digit-only positions. It is applied when the full number is shown or re-entered.
        /// Load clears it instead, so that asterisks can be displayed.
        /// </summary>
        private const string MASK_CREDIT_CARD_NUMBER = "0000000000000000";
        private string INSTRUCTIONS_ADDRESS_INFO = Strings.CC_INSTRUCTIONS_ADDRESS_INFO;
        private bool m_bShowAddressInfo;

        private System.ComponentModel.IContainer components;
                
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Label lblCardNumber;
        private System.Windows.Forms.Label lblExpirationDate;
        private System.Windows.Forms.MaskedTextBox mskTxtCCNumber;
        private System.Windows.Forms.MaskedTextBox mskTxtExpirationDate;
        private System.Windows.Forms.Label lblInstructions;
        private System.Windows.Forms.Panel pnlCreditCardNumber;
        private System.Windows.Forms.Panel pnlDataEntry;
        private System.Windows.Forms.Panel pnlInstructions;
        private System.Windows.Forms.Label lblVerificationNumber;
        private System.Windows.Forms.TextBox txtVerificationNumber;
        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.Panel pnlCreditCardType;
        private System.Windows.Forms.Label lblCreditCardType;
        private System.Windows.Forms.ComboBox comboCreditCardType;
        private System.Windows.Forms.Button butEdit;
        private System.Windows.Forms.Panel pnlNameOnCard;
        private System.Windows.Forms.Button butShow;
        private System.Windows.Forms.Button butClear;
        private System.Windows.Forms.Button btnScan;
        private System.Windows.Forms.Panel pnlVerificationNumber;
        private Label lblNameOnCard;
        private TextBox txtNameOnCard;
        private Panel pnlShow;
        private Panel pnlScan;
        private Panel pnlEditClear;
        private Panel pnlAddressInfo;
        private Label label1;
        private Label lblStreetAddress;
        private TextBox txtZipCode;
        private TextBox txtStreetAddress;

        /// <summary>
        /// Same as the eight-argument constructor, with the address panel hidden.
        /// </summary>
        public formCreditCardEntry(bool ShowCreditCardType, bool ShowVerificationNumber, bool PromptForNewCreditCardInformation, bool CanEdit, bool CanShow, bool ShowNameOnCard, bool ScannerEnabled)
            : this(ShowCreditCardType, ShowVerificationNumber, PromptForNewCreditCardInformation, CanEdit, CanShow, ShowNameOnCard, ScannerEnabled, false)
        {
        }

        public formCreditCardEntry(bool ShowCreditCardType, bool ShowVerificationNumber, bool PromptForNewCreditCardInformation, bool CanEdit, bool CanShow, bool ShowNameOnCard, bool ScannerEnabled, bool ShowAddressInfo)
        {
            /// <summary>
            /// Constructor : formCreditCardEntry
            /// </summary>
            
            InitializeComponent();

            //Help File
            hpHelpProvider = new HelpProvider();
            // Turns on the title-bar help button and links the form to one topic in the compiled
            // help file, so pressing help opens that topic.
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // These flags are only stored here and read later. Load needs them, and they must not
            // change after the form is shown.
            m_bPromptForNewCreditCardInformation = PromptForNewCreditCardInformation;
            m_bDisplayCreditCardType = ShowCreditCardType;
            m_bDisplayCreditCardVerificationNumber = ShowVerificationNumber;
            m_bCanShowFullCreditCardInformation = CanShow;

            pnlVerificationNumber.Visible = ShowVerificationNumber;
            pnlCreditCardType.Visible = ShowCreditCardType;
            m_bCanEdit = CanEdit;

            m_bShowNameOnCard = ShowNameOnCard;
            pnlNameOnCard.Visible = ShowNameOnCard;

            m_bScannerEnabled = ScannerEnabled;

            m_bShowAddressInfo = ShowAddressInfo;
            pnlAddressInfo.Visible = ShowAddressInfo;
            
            // Fills the combo with one display string per enum value, in declaration order. The
            // index of each item therefore matches the enum order.
            if (ShowCreditCardType)
            {
                //  Bind combo to card types
                foreach (CreditCardTypes t in Enum.GetValues(typeof(CreditCardTypes)))
                {
                    string ccName = t.ToString();
                    if (t == CreditCardTypes.AmericanExpress)
                    {
                        // Only AmericanExpress gets a display name that differs from its enum
                        // name. Load and btnAccept_Click map this same literal back, so all three
                        // places must change together.
                        ccName = "American Express";
                    }

                    comboCreditCardType.Items.Add(ccName);
                }

                // Selecting index 0 raises comboCreditCardType_SelectedIndexChanged. That handler
                // enables or clears the data fields depending on whether the first item is the
                // None name. Load later overrides those Enabled states.
                comboCreditCardType.SelectedIndex = 0;
            }

            // Height starts from the caption, the number panel, the button panel and 20 pixels of
            // padding, and grows by each optional panel that is shown. For example, with only the
            // type panel enabled, Height = caption + number + buttons + 20 + instructions + type.
            int formHeight = SystemInformation.CaptionHeight + pnlCreditCardNumber.Height + pnlButtons.Height + 20;

            if (m_bDisplayInstructions)
            {
                formHeight += pnlInstructions.Height;
            }

            if (m_bDisplayCreditCardType)
            {
                formHeight += pnlCreditCardType.Height;
            }

            if (m_bDisplayCreditCardVerificationNumber)
            {
                formHeight += pnlVerificationNumber.Height;
            }

            if (m_bShowNameOnCard)
            {
                formHeight += pnlNameOnCard.Height;
            }

            if (m_bShowAddressInfo)
            {
                formHeight += pnlAddressInfo.Height;
            }

            this.Height = formHeight;

        }

        /// <summary>
        /// Runs once when the form loads, after the caller has set the data properties. It picks
        /// prompt mode or view mode, fills and masks the controls from stored values, and sets
        /// which controls are enabled.
        /// </summary>
        public void formCreditCardEntry_Load(object sender, System.EventArgs e)
        {
            /// <summary>
            /// Set UI depending on whether this is in prompt mode or view only mode..<summary>
            bool bFormInEditMode = false;
            // bSetComboBoxToEdit controls only the type combo. bFormInEditMode controls every data
            // field and the Scan button.
            bool bSetComboBoxToEdit = false; //not supported outside edit mode.

            if (m_bPromptForNewCreditCardInformation)
            {
                lblInstructions.Text = this.INSTRUCTIONS_EDIT_MODE;
                if (this.m_bShowAddressInfo)
                {
                    lblInstructions.Text += this.INSTRUCTIONS_ADDRESS_INFO;
                }

                // In prompt mode with the type shown, the data fields stay disabled and only the
                // combo is enabled. The fields become editable when
                // comboCreditCardType_SelectedIndexChanged sees a type other than None.
                bSetComboBoxToEdit = m_bDisplayCreditCardType;
                //	Only if we are not displaying the credit card type...
                //	we will prompt for new credit card info...
                if (!m_bDisplayCreditCardType)
                {
                    bFormInEditMode = true;
                }
            }
            else
            {
                bool bHasBeenFilledOut = false;

                //  Check for existing information.  This will determine whether
                //  the UI will be initialize as "View" or "Edit".
                //  NOTE:  Once instructions are given to the user, you will be able 
                //  to tell whether the UI is in edit or view only..
                if (CreditCardType != CreditCardTypes.None)
                {
                    // The card counts as filled out when it has a stored number. If the
                    // verification field is shown, a stored verification number alone is also
                    // enough.
                    bHasBeenFilledOut = (CreditCardNumber != null) && (CreditCardNumber.Length > 0);

                    //  If we fail our above check, we check further in the case when
                    //  we are displaying the verification number (this field used to not allow updates...)
                    if (!bHasBeenFilledOut && m_bDisplayCreditCardVerificationNumber)
                    {
                        bHasBeenFilledOut = (VerificationNumber != null) && (VerificationNumber.Length > 0);
                    }

                    //  Mask out existing credit card number if present...
                    if (CreditCardNumber != null && CreditCardNumber.Length > 0)
                    {
                        mskTxtCCNumber.Mask = string.Empty;
                        // Only the last four characters stay readable. For a 16-digit number this
                        // gives twelve '*' followed by the final four digits. The mask is cleared
                        // on the line above so that the asterisks are not rejected by a digit-only
                        // mask.
                        mskTxtCCNumber.Text = new string('*', CreditCardNumber.Length - 4) + CreditCardNumber.Substring(CreditCardNumber.Length - 4);
                    }

                    mskTxtExpirationDate.Text = ExpirationDate;

                    if (VerificationNumber != null && VerificationNumber.Length > 0)
                    {
                        // The verification number is fully hidden. Its length is kept, so three
                        // digits display as "***".
                        txtVerificationNumber.Text = new string('*', VerificationNumber.Length);
                    }

                    //  Based on whether or not this credit card has been filled out
                    //  we will set the UI as being in edit mode.
                    bFormInEditMode = m_bCanEdit && !bHasBeenFilledOut;

                    txtNameOnCard.Text = this.NameOnCard;

                    // Selection goes by display string, so AmericanExpress must use the same
                    // spaced literal that the constructor added. Setting SelectedItem can raise
                    // the combo's change handler.
                    if (m_eCreditCardType == CreditCardTypes.AmericanExpress)
                    {
                        comboCreditCardType.SelectedItem = "American Express";
                    }
                    else
                    {
                        comboCreditCardType.SelectedItem = m_eCreditCardType.ToString();
                    }

                    this.txtStreetAddress.Text = this.StreetAddress;
                    this.txtZipCode.Text = this.ZipCode;
                }

                //	We will set the combo box to "Edit" if we are displaying the
                //	credit card type field and either the UI is in "Edit" mode or
                //	there is no credit card type selected.
                bSetComboBoxToEdit =
                    m_bDisplayCreditCardType &&
                    (bFormInEditMode ||
                     (m_bCanEdit && CreditCardType == CreditCardTypes.None));

                // if we can show the credit card, show it, if we can edit edit, show those things.
                pnlShow.Visible = this.m_bCanShowFullCreditCardInformation && bHasBeenFilledOut;
                // The instructions panel appears only for users who can edit. It then shows either
                // the view note or the entry prompt.
                pnlInstructions.Visible = m_bCanEdit;
                this.m_bDisplayInstructions = m_bCanEdit;

                // if we can edit, show the note, if we can edit and the data has been
                // entered, show the clear button.
                if (m_bCanEdit)
                {
                    // When stored data exists, the Edit/Clear panel appears and the user must
                    // press Edit before changing anything. With no data, the fields are already
                    // enabled and the entry prompt is shown.
                    if (bHasBeenFilledOut)
                    {
                        this.lblInstructions.Text = this.INSTRUCTIONS_VIEW_ONLY_EDITABLE;
                        this.pnlEditClear.Visible = true;
                    }
                    else
                    {
                        lblInstructions.Text = this.INSTRUCTIONS_EDIT_MODE;
                        if (this.m_bShowAddressInfo)
                        {
                            this.lblInstructions.Text += this.INSTRUCTIONS_ADDRESS_INFO;
                        }
                    }
                }
                else
                {
                    this.pnlEditClear.Visible = false;
                }

            }

            //Set UI based on view only or edit (prompt) for new credit card information...
            comboCreditCardType.Enabled = bSetComboBoxToEdit;
            // These assignments run after any SelectedIndexChanged raised earlier in Load, so the
            // values set here win over the combo handler's.
            mskTxtCCNumber.Enabled = bFormInEditMode;
            mskTxtExpirationDate.Enabled = bFormInEditMode;
            txtVerificationNumber.Enabled = bFormInEditMode;
            txtNameOnCard.Enabled = bFormInEditMode;
            // Accept treats the form as editable if either the fields or only the combo were
            // enabled.
            m_InEditMode = bFormInEditMode || bSetComboBoxToEdit;
            this.txtStreetAddress.Enabled = bFormInEditMode;
            this.txtZipCode.Enabled = bFormInEditMode;
            // The Scan button is shown only when scanning is enabled and the user can edit. It
            // stays disabled until the fields themselves are editable.
            this.pnlScan.Visible = this.m_bScannerEnabled && this.m_bCanEdit;
            this.btnScan.Enabled = bFormInEditMode;
        }

        #region Event Handlers

        /// <summary>
        /// Closes with Cancel, so none of the control text is copied back into the properties.
        /// </summary>
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            /// <summary>
            /// Event method: btnCancel_Click
            /// </summary>
            /// 
            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.Close();
        }

        /// <summary>
        /// Handles Accept. It checks the fields when editing, asks before leaving the number empty
        /// in prompt mode, then copies control text into the backing fields only for an OK result.
        /// </summary>
        private void btnAccept_Click(object sender, System.EventArgs e)
        {
            /// <summary>
            /// Event method: btnAccept_Click
            /// </summary>
            /// 
            bool bClose = false;

            // Outside edit mode, nothing could have been changed, so the form closes as Cancel,
            // which the else branch below handles.
            if (m_InEditMode)
            {
                //  First, let's check to see if they are entering or updating a credit card number...
                if (mskTxtCCNumber.Text.Length > 0)
                {
                    //  Check to see that everything was entered correctly per field level...
                    if (!ValidCardNumber())
                    {
                        // Checks run in order: number length, expiration, name, then address. Only
                        // the first failure is reported, and the dialog stays open.
                        MessageBox.Show(
                            Strings.PleaseEnterAValidCreditCardNumber,
                            MESSAGEBOX_VALIDATION_CAPTION,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error);
                    }
                    else if (!ValidExpirationDate())
                    {
                        MessageBox.Show(
                            Strings.PleaseEnterAValidExpirationDate,
                            MESSAGEBOX_VALIDATION_CAPTION,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error);
                    }
                    else if (m_bShowNameOnCard && string.IsNullOrEmpty(txtNameOnCard.Text))
                    {
                        MessageBox.Show(
                            Strings.PleaseEnterTheNameOnTheCreditCard,
                            MESSAGEBOX_VALIDATION_CAPTION,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error);
                    }
                    else if (m_bShowAddressInfo && (string.IsNullOrEmpty(this.txtStreetAddress.Text) || string.IsNullOrEmpty(this.txtZipCode.Text)))
                    {
                        MessageBox.Show(Strings.PleaseEnterCreditCardAddressInfo, MESSAGEBOX_VALIDATION_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                    else
                    {
                        this.DialogResult = DialogResult.OK;
                        bClose = true;
                    }
                }
                else
                {
                    //	If we were prompting for new credit card information...
                    if (m_bPromptForNewCreditCardInformation)
                    {
                        //	First, they are allowed to clear out credit card info and leave it empty...
                        if (!string.IsNullOrEmpty(m_sCreditCardNumber))
                        {
                            // An empty number with a stored number present asks whether to erase
                            // it. Yes accepts the empty fields as OK, No closes with Cancel, and
                            // Cancel keeps the dialog open.
                            DialogResult dr = MessageBox.Show(
                                Strings.DoYouWishToEraseTheExistingCreditCardNumber,
                                MESSAGEBOX_VALIDATION_CAPTION,
                                MessageBoxButtons.YesNoCancel,
                                MessageBoxIcon.Warning);

                            // For the Cancel answer, bClose stays false, so the form remains open
                            // for more editing.
                            switch (dr)
                            {
                                case DialogResult.Cancel:
                                    break;
                                case DialogResult.Yes:
                                    this.DialogResult = DialogResult.OK;
                                    bClose = true;
                                    break;
                                case DialogResult.No:
                                    this.DialogResult = DialogResult.Cancel;
                                    bClose = true;
                                    break;

                            }
                        }
                        else
                        {
                            // With nothing stored and nothing entered, Yes closes with Cancel and
                            // No keeps the dialog open.
                            if (MessageBox.Show(
                                    Strings.AreYouSureYouWouldLikeToExitWithoutEnteringACreditCardNumber,
                                    MESSAGEBOX_VALIDATION_CAPTION,
                                    MessageBoxButtons.YesNo,
                                    MessageBoxIcon.Error) == DialogResult.Yes)
                            {
                                this.DialogResult = DialogResult.Cancel;
                                bClose = true;
                            }
                        }
                    }
                    else
                    {

                        //	"Accept" no matter what once they've accepted this form when this is not in prompt mode...
                        this.DialogResult = DialogResult.OK;
                        // Outside prompt mode, an empty number is accepted as OK. The empty field
                        // texts then replace the stored values.
                        bClose = true;
                    }
                }
            }
            else
            {
                // View-only state: Accept behaves like Cancel.
                this.DialogResult = DialogResult.Cancel;
                bClose = true;

            }

            //	Only if everything was cancelled or accepted OK, will we
            //	update state variables...
            if (bClose)
            {
                // Only an OK result writes the control text back into the backing fields that the
                // public properties expose.
                if (this.DialogResult == DialogResult.OK)
                {
                    //	They may not display financial information...
                    if (m_bDisplayCreditCardType)
                    {
                        // Maps the display string back to the enum. The spaced literal is handled
                        // separately because it is not an enum name.
                        string ct = comboCreditCardType.SelectedItem.ToString();
                        if (ct == "American Express")
                        {
                            m_eCreditCardType = CreditCardTypes.AmericanExpress;
                        }
                        else
                        {
                            // Enum.Parse throws if a display string is not an exact enum name, so
                            // any new display alias needs its own mapping like the one above.
                            m_eCreditCardType = (CreditCardTypes)Enum.Parse(typeof(CreditCardTypes), ct);
                        }
                    }

                    // When the verification field is hidden, the previously stored verification
                    // number is kept.
                    if (m_bDisplayCreditCardVerificationNumber)
                    {
                        m_sVerificationNumber = txtVerificationNumber.Text;
                    }

                    m_sExpirationDate = mskTxtExpirationDate.Text;
                    // This is whatever the number box holds. That is the full number once Edit,
                    // Show or new entry has replaced the masked asterisk text.
                    m_sCreditCardNumber = mskTxtCCNumber.Text;
                    m_sNameOnCard = txtNameOnCard.Text;
                    this.StreetAddress = this.txtStreetAddress.Text;
                    this.ZipCode = this.txtZipCode.Text;
                }

                this.Close();
            }
        }

        /// <summary>
        /// Strips spaces left by the mask when focus leaves the box, so "1234 5678" becomes
        /// "12345678". ValidCardNumber then counts digits only.
        /// </summary>
        private void mskTxtCCNumber_Leave(object sender, System.EventArgs e)
        {
            mskTxtCCNumber.Text = mskTxtCCNumber.Text.Replace(" ", "");
        }

        private void mskTxtExpirationDate_Leave(object sender, System.EventArgs e)
        {
            // Strips spaces left by the mask from the expiration box when focus leaves it.
            mskTxtExpirationDate.Text = mskTxtExpirationDate.Text.Replace(" ", "");
        }

        /// <summary>
        /// Switches a filled-out card into edit mode. It either restores the full stored values or
        /// blanks every field, then enables all inputs and sets m_InEditMode so Accept will check
        /// the entries.
        /// </summary>
        private void butEdit_Click(object sender, System.EventArgs e)
        {
            m_InEditMode = true;

            //  If we are able to show the full number, we need to swap out the mask
            //  before we allow the user to edit in case they want to remove the 
            //  current show.
            if (this.m_bCanShowFullCreditCardInformation)
            {
                // With permission to see the full number, the real number and verification number
                // replace the masked text, so the user edits existing data instead of asterisks.
                this.ShowFullCreditCardInformation();
            }
            else
            {
                // Without that permission, the digit mask is restored and every field is emptied,
                // so the user must re-enter the whole card.
                mskTxtCCNumber.Mask = MASK_CREDIT_CARD_NUMBER;
                mskTxtCCNumber.Text = string.Empty;
                mskTxtExpirationDate.Text = string.Empty;
                txtVerificationNumber.Text = string.Empty;
                txtNameOnCard.Text = string.Empty;
                this.txtStreetAddress.Text = string.Empty;
                this.txtZipCode.Text = string.Empty;
            }

            // Once editing starts, Edit is hidden and Show is disabled, because the fields now
            // hold full or blank values.
            butEdit.Visible = false;
            butShow.Enabled = false;
            mskTxtCCNumber.Enabled = true;
            mskTxtExpirationDate.Enabled = true;
            txtVerificationNumber.Enabled = true;
            comboCreditCardType.Enabled = true;
            txtNameOnCard.Enabled = true;
            lblInstructions.Text = this.INSTRUCTIONS_EDIT_MODE;
            if (this.m_bShowAddressInfo)
            {
                this.lblInstructions.Text += this.INSTRUCTIONS_ADDRESS_INFO;
            }
            butClear.Visible = true;
            this.btnScan.Enabled = true;
            this.txtStreetAddress.Enabled = true;
            this.txtZipCode.Enabled = true;

            this.mskTxtCCNumber.Focus();
        }

        /// <summary>
        /// Reveals the stored number and verification number. Show is then disabled because it has
        /// nothing more to do.
        /// </summary>
        private void butShow_Click(object sender, System.EventArgs e)
        {
            ShowFullCreditCardInformation();
            butShow.Enabled = false;
        }

        /// <summary>
        /// Empties the data fields. If the type combo is shown, resetting it to index 0 raises its
        /// change handler, which also disables the fields when that first item is the None name.
        /// </summary>
        private void butClear_Click(object sender, System.EventArgs e)
        {
            if (m_bDisplayCreditCardType)
            {
                this.comboCreditCardType.SelectedIndex = 0;
            }
            mskTxtCCNumber.Text = string.Empty;
            mskTxtExpirationDate.Text = string.Empty;
            txtVerificationNumber.Text = string.Empty;
            txtNameOnCard.Text = string.Empty;
            this.txtStreetAddress.Text = string.Empty;
            this.txtZipCode.Text = string.Empty;
        }

        /// <summary>
        /// Keeps the data fields in step with the chosen type. Choosing the None name disables and
        /// blanks every field, and any other type enables them all.
        /// </summary>
        private void comboCreditCardType_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // SelectedItem holds a display string, so it is compared with the None name as a
            // string.
            bool enable = !comboCreditCardType.SelectedItem.Equals(CreditCardTypes.None.ToString());
            this.txtVerificationNumber.Enabled = enable;
            this.mskTxtCCNumber.Enabled = enable;
            this.mskTxtExpirationDate.Enabled = enable;
            this.txtNameOnCard.Enabled = enable;
            this.btnScan.Enabled = enable;
            this.txtStreetAddress.Enabled = enable;
            this.txtZipCode.Enabled = enable;

            if (!enable)
            {
                this.txtVerificationNumber.Text = string.Empty;
                this.mskTxtCCNumber.Text = string.Empty;
                this.mskTxtExpirationDate.Text = string.Empty;
                this.txtNameOnCard.Text = string.Empty;
                this.txtStreetAddress.Text = string.Empty;
                this.txtZipCode.Text = string.Empty;
            }
        }

        /// <summary>
        /// Opens the scan dialog repeatedly until a swipe parses or the user leaves the dialog
        /// without OK. A parsed swipe fills the number, expiration and name boxes.
        /// </summary>
        private void btnScan_Click(object sender, System.EventArgs e)
        {
            FormScanCreditCard sfm = new FormScanCreditCard();
            bool done = false;
            string cardNumber;
            string expDate;
            string fname;
            string lname;
            string track2Data;

            while (!done)
            {
                // Any result other than OK ends the loop and leaves the fields unchanged.
                if (sfm.ShowDialog() == DialogResult.OK)
                {
                    string info = sfm.CreditCardInfo;
                    if (this.ParseDataFromScanner(sfm.CreditCardInfo, out cardNumber, out expDate, out fname, out lname, out track2Data))
                    {
                        this.mskTxtCCNumber.Text = cardNumber;
                        this.mskTxtExpirationDate.Text = expDate;
                        // The name box gets the first and last names joined by a single space,
                        // reversing the LAST/FIRST order of the swipe.
                        this.txtNameOnCard.Text = fname + " " + lname;
                        done = true;
                    }
                    else
                    {
                        // A swipe that does not parse shows an error, and the loop reopens the
                        // scan dialog.
                        ZALDETIABox.Show(Strings.ScanningErrorPleaseTryAgain, Strings.CreditCardInfo);
                    }
                }
                else
                {
                    done = true;
                }
            }
        }

        #endregion

        #region Private and Public Properties (Data)
        ///<summary>Vefification Number</summary>
        public string VerificationNumber
        {
            get { return m_sVerificationNumber; }
            set { m_sVerificationNumber = value; }
        }

        ///<summary>CreditCardType</summary>
        public CreditCardTypes CreditCardType
        {
            // Load treats None as "no stored card", which selects the edit path for editable
            // users.
            get { return m_eCreditCardType; }
            set { m_eCreditCardType = value; }
        }

        ///<summary>ExpirationDate</summary>
        public string ExpirationDate
        {
            get { return m_sExpirationDate; }
            set { m_sExpirationDate = value; }
        }

        ///<summary>CreditCardNumber</summary>
        public string CreditCardNumber
        {
            get { return m_sCreditCardNumber; }
            set { m_sCreditCardNumber = value; }
        }

        public string NameOnCard
        {
            get { return this.m_sNameOnCard; }
            set { this.m_sNameOnCard = value; }
        }

        /// <summary>
        /// Address values filled through CardInfo or Accept and shown in the address panel.
        /// </summary>
        private string StreetAddress { get; set; }

        private string ZipCode { get; set; }

        /// <summary>
        /// The getter builds a new CreditCardInfo from the current backing fields on every read.
        /// The setter copies each field in. Set it before the form loads and read it after an OK
        /// result.
        /// </summary>
        public CreditCardInfo CardInfo
        {
            get
            {
                return new CreditCardInfo()
                {
                    CardType = this.CreditCardType,
                    CardNumber = this.CreditCardNumber,
                    NameOnCard = this.NameOnCard,
                    ExpirationDate = this.ExpirationDate,
                    VerificationNumber = this.VerificationNumber,
                    StreetAddress = this.StreetAddress,
                    ZipCode = this.ZipCode
                };
            }

            set
            {
                this.CreditCardType = value.CardType;
                this.CreditCardNumber = value.CardNumber;
                this.NameOnCard = value.NameOnCard;
                this.ExpirationDate = value.ExpirationDate;
                this.VerificationNumber = value.VerificationNumber;
                this.StreetAddress = value.StreetAddress;
                this.ZipCode = value.ZipCode;
            }
        }
        #endregion
        #region Private Methods

        /// <summary>
        /// Only the length is checked: 13 to 16 characters inclusive pass. For example, 12
        /// characters fail and 16 pass.
        /// </summary>
        private bool ValidCardNumber()
        {
            /// <summary>
            /// determines whether the entered credit card number is valid...
            /// </summary>
            bool bReturn = mskTxtCCNumber.Text.Length >= 13 && !(mskTxtCCNumber.Text.Length > 16);

            return bReturn;
        }

        /// <summary>
        /// Expects the "MM/YYYY" form, seven characters, as produced by ParseDataFromScanner. It
        /// passes when the year is later than this year, or when the year is this year and the
        /// month is not before the current month.
        /// </summary>
        private bool ValidExpirationDate()
        {
            bool isValid = false;
            int month = 0;
            int year = 0;
            string exp = this.mskTxtExpirationDate.Text;
            // Any other length fails at once. For example, "MM/YY" is five characters and is
            // invalid.
            if (exp.Length == 7)
            {
                try
                {
                    month = Convert.ToInt32(exp.Substring(0, 2));
                    // Reads the year from index 3 onward, skipping the separator at index 2.
                    year = Convert.ToInt32(exp.Substring(3));

                    if (month > 0 && year > 0 && month < 13)
                    {
                        // A card expiring in the current month still passes. A month before the
                        // current one in the current year fails.
                        isValid = DateTime.Now.Year < year || (DateTime.Now.Year == year && !(DateTime.Now.Month > month));
                    }
                }
                catch
                {
                }
            }

            return isValid;
        }

        /// <summary>
        /// Puts the full stored number and verification number into the boxes, restoring the digit
        /// mask that Load removed for the asterisk display.
        /// </summary>
        private void ShowFullCreditCardInformation()
        {
            txtVerificationNumber.Text = this.m_sVerificationNumber;

            //	Change masked edit text to show all numbers...
            mskTxtCCNumber.Mask = MASK_CREDIT_CARD_NUMBER;
            mskTxtCCNumber.Text = this.m_sCreditCardNumber;
        }

        /// <summary>
        /// Splits a magnetic-stripe string laid out like
        /// "...B&lt;number&gt;^&lt;LAST&gt;/&lt;FIRST&gt;^YYMM...?&lt;rest&gt;". It returns false,
        /// with every out value null, when the input is empty or any marker is missing or out of
        /// order.
        /// </summary>
        private bool ParseDataFromScanner(string sCardInfo, out string sCardNumber, out string sExpirationDate, out string sFirstName, out string sLastName, out string sTrack2Data)
        {
            int firstCaret;
            int secondCaret;
            int lastCaret;
            int slashLocation;
            int semiColonLocation;

            sCardNumber = null;
            sLastName = null;
            sFirstName = null;
            sExpirationDate = null;
            sTrack2Data = null;

            if (string.IsNullOrEmpty(sCardInfo))
            {
                return false;
            }

            //find and check codes...
            firstCaret = sCardInfo.IndexOf('B');
            secondCaret = sCardInfo.IndexOf('^');
            slashLocation = sCardInfo.IndexOf('/');
            lastCaret = sCardInfo.LastIndexOf('^');
            // The variable named semiColonLocation holds the position of the first '?'. Everything
            // after it is returned as sTrack2Data.
            semiColonLocation = sCardInfo.IndexOf('?');

            // Each marker must exist and appear in the order 'B', '^', '/', last '^', '?' for the
            // substrings below to have non-negative lengths.
            if (firstCaret < 0 || secondCaret < 0 || slashLocation < 0 || lastCaret < 0 || semiColonLocation < 0
                || secondCaret < firstCaret || slashLocation < secondCaret || lastCaret < slashLocation || semiColonLocation < lastCaret)
            {
                return false;
            }

            //assign strings...
            sCardNumber = sCardInfo.Substring(firstCaret + 1, secondCaret - firstCaret - 1);
            sLastName = sCardInfo.Substring(secondCaret + 1, slashLocation - secondCaret - 1);
            sFirstName = sCardInfo.Substring(slashLocation + 1, lastCaret - slashLocation - 1);
            // Takes four characters after the last '^', in year-then-month order.
            sExpirationDate = sCardInfo.Substring(lastCaret + 1, 4);
            sTrack2Data = sCardInfo.Substring(semiColonLocation + 1);
            // Reorders "YYMM" into "MM/20YY". The result has seven characters in the form
            // ValidExpirationDate expects.
            sExpirationDate = sExpirationDate.Substring(2) + "/20" + sExpirationDate.Substring(0, 2);

            return true;
        }

        /// <summary>
        /// With KeyPreview on, this sees every keystroke first. It swallows input from a card
        /// swiped into a focused field and tells the user to use Scan instead.
        /// </summary>
        private void formCreditCardEntry_KeyPress(object sender, KeyPressEventArgs e)
        {
            //check for beginning...
            if (!m_bCardScanInProgress && e.KeyChar == '%')
            {
                // A '%' starts the swallowed sequence and resets the '?' counter.
                e.Handled = true;
                m_bCardScanInProgress = true;
                m_iQuestionCount = 0;
            }
            else if (m_bCardScanInProgress)
            {
                e.Handled = true;
                // The count is checked before the current key, so the warning appears on the
                // keystroke after the second '?', then capture stops. For example, "%...?...?x"
                // swallows every character and warns on "x".
                if (m_iQuestionCount == 2)
                {
                    ZALDETIABox.Show(Strings.PleaseClickScanToEnterCreditCardInfoWithACardScanner, Strings.ScanCreditCard);
                    m_bCardScanInProgress = false;
                }
                else if (e.KeyChar == '?')
                {
                    m_iQuestionCount++;
                }
            }
        }

        #endregion
        #region Designer Generated Methods

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Only managed disposal releases the designer's component container. The base call
            // runs in both cases.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }

            // The Form base class releases its own resources and handle here.
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formCreditCardEntry));
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.lblCardNumber = new System.Windows.Forms.Label();
            this.lblExpirationDate = new System.Windows.Forms.Label();
            this.mskTxtCCNumber = new System.Windows.Forms.MaskedTextBox();
            this.mskTxtExpirationDate = new System.Windows.Forms.MaskedTextBox();
            this.lblInstructions = new System.Windows.Forms.Label();
            this.pnlCreditCardNumber = new System.Windows.Forms.Panel();
            this.pnlDataEntry = new System.Windows.Forms.Panel();
            this.pnlVerificationNumber = new System.Windows.Forms.Panel();
            this.lblVerificationNumber = new System.Windows.Forms.Label();
            this.txtVerificationNumber = new System.Windows.Forms.TextBox();
            this.pnlAddressInfo = new System.Windows.Forms.Panel();
            this.txtZipCode = new System.Windows.Forms.TextBox();
            this.txtStreetAddress = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.lblStreetAddress = new System.Windows.Forms.Label();
            this.pnlNameOnCard = new System.Windows.Forms.Panel();
            this.lblNameOnCard = new System.Windows.Forms.Label();
            this.txtNameOnCard = new System.Windows.Forms.TextBox();
            this.pnlCreditCardType = new System.Windows.Forms.Panel();
            this.lblCreditCardType = new System.Windows.Forms.Label();
            this.comboCreditCardType = new System.Windows.Forms.ComboBox();
            this.pnlInstructions = new System.Windows.Forms.Panel();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.pnlScan = new System.Windows.Forms.Panel();
            this.btnScan = new System.Windows.Forms.Button();
            this.pnlEditClear = new System.Windows.Forms.Panel();
            this.butEdit = new System.Windows.Forms.Button();
            this.butClear = new System.Windows.Forms.Button();
            this.pnlShow = new System.Windows.Forms.Panel();
            this.butShow = new System.Windows.Forms.Button();
            this.pnlCreditCardNumber.SuspendLayout();
            this.pnlDataEntry.SuspendLayout();
            this.pnlVerificationNumber.SuspendLayout();
            this.pnlAddressInfo.SuspendLayout();
            this.pnlNameOnCard.SuspendLayout();
            this.pnlCreditCardType.SuspendLayout();
            this.pnlInstructions.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            this.pnlScan.SuspendLayout();
            this.pnlEditClear.SuspendLayout();
            this.pnlShow.SuspendLayout();
            this.SuspendLayout();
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
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // lblCardNumber
            // 
            resources.ApplyResources(this.lblCardNumber, "lblCardNumber");
            this.lblCardNumber.Name = "lblCardNumber";
            // 
            // lblExpirationDate
            // 
            resources.ApplyResources(this.lblExpirationDate, "lblExpirationDate");
            this.lblExpirationDate.Name = "lblExpirationDate";
            // 
            // mskTxtCCNumber
            // 
            this.mskTxtCCNumber.InsertKeyMode = System.Windows.Forms.InsertKeyMode.Overwrite;
            resources.ApplyResources(this.mskTxtCCNumber, "mskTxtCCNumber");
            this.mskTxtCCNumber.Name = "mskTxtCCNumber";
            this.mskTxtCCNumber.Leave += new System.EventHandler(this.mskTxtCCNumber_Leave);
            // 
            // mskTxtExpirationDate
            // 
            this.mskTxtExpirationDate.InsertKeyMode = System.Windows.Forms.InsertKeyMode.Overwrite;
            resources.ApplyResources(this.mskTxtExpirationDate, "mskTxtExpirationDate");
            this.mskTxtExpirationDate.Name = "mskTxtExpirationDate";
            this.mskTxtExpirationDate.Leave += new System.EventHandler(this.mskTxtExpirationDate_Leave);
            // 
            // lblInstructions
            // 
            resources.ApplyResources(this.lblInstructions, "lblInstructions");
            this.lblInstructions.Name = "lblInstructions";
            // 
            // pnlCreditCardNumber
            // 
            this.pnlCreditCardNumber.Controls.Add(this.lblExpirationDate);
            this.pnlCreditCardNumber.Controls.Add(this.mskTxtExpirationDate);
            this.pnlCreditCardNumber.Controls.Add(this.mskTxtCCNumber);
            this.pnlCreditCardNumber.Controls.Add(this.lblCardNumber);
            resources.ApplyResources(this.pnlCreditCardNumber, "pnlCreditCardNumber");
            this.pnlCreditCardNumber.Name = "pnlCreditCardNumber";
            // 
            // pnlDataEntry
            // 
            this.pnlDataEntry.Controls.Add(this.pnlVerificationNumber);
            this.pnlDataEntry.Controls.Add(this.pnlCreditCardNumber);
            this.pnlDataEntry.Controls.Add(this.pnlAddressInfo);
            this.pnlDataEntry.Controls.Add(this.pnlNameOnCard);
            this.pnlDataEntry.Controls.Add(this.pnlCreditCardType);
            this.pnlDataEntry.Controls.Add(this.pnlInstructions);
            resources.ApplyResources(this.pnlDataEntry, "pnlDataEntry");
            this.pnlDataEntry.Name = "pnlDataEntry";
            // 
            // pnlVerificationNumber
            // 
            this.pnlVerificationNumber.Controls.Add(this.lblVerificationNumber);
            this.pnlVerificationNumber.Controls.Add(this.txtVerificationNumber);
            resources.ApplyResources(this.pnlVerificationNumber, "pnlVerificationNumber");
            this.pnlVerificationNumber.Name = "pnlVerificationNumber";
            // 
            // lblVerificationNumber
            // 
            resources.ApplyResources(this.lblVerificationNumber, "lblVerificationNumber");
            this.lblVerificationNumber.Name = "lblVerificationNumber";
            // 
            // txtVerificationNumber
            // 
            resources.ApplyResources(this.txtVerificationNumber, "txtVerificationNumber");
            this.txtVerificationNumber.Name = "txtVerificationNumber";
            // 
            // pnlAddressInfo
            // 
            this.pnlAddressInfo.Controls.Add(this.txtZipCode);
            this.pnlAddressInfo.Controls.Add(this.txtStreetAddress);
            this.pnlAddressInfo.Controls.Add(this.label1);
            this.pnlAddressInfo.Controls.Add(this.lblStreetAddress);
            resources.ApplyResources(this.pnlAddressInfo, "pnlAddressInfo");
            this.pnlAddressInfo.Name = "pnlAddressInfo";
            // 
            // txtZipCode
            // 
            resources.ApplyResources(this.txtZipCode, "txtZipCode");
            this.txtZipCode.Name = "txtZipCode";
            // 
            // txtStreetAddress
            // 
            resources.ApplyResources(this.txtStreetAddress, "txtStreetAddress");
            this.txtStreetAddress.Name = "txtStreetAddress";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // lblStreetAddress
            // 
            resources.ApplyResources(this.lblStreetAddress, "lblStreetAddress");
            this.lblStreetAddress.Name = "lblStreetAddress";
            // 
            // pnlNameOnCard
            // 
            this.pnlNameOnCard.Controls.Add(this.lblNameOnCard);
            this.pnlNameOnCard.Controls.Add(this.txtNameOnCard);
            resources.ApplyResources(this.pnlNameOnCard, "pnlNameOnCard");
            this.pnlNameOnCard.Name = "pnlNameOnCard";
            // 
            // lblNameOnCard
            // 
            resources.ApplyResources(this.lblNameOnCard, "lblNameOnCard");
            this.lblNameOnCard.Name = "lblNameOnCard";
            // 
            // txtNameOnCard
            // 
            resources.ApplyResources(this.txtNameOnCard, "txtNameOnCard");
            this.txtNameOnCard.Name = "txtNameOnCard";
            // 
            // pnlCreditCardType
            // 
            this.pnlCreditCardType.Controls.Add(this.lblCreditCardType);
            this.pnlCreditCardType.Controls.Add(this.comboCreditCardType);
            resources.ApplyResources(this.pnlCreditCardType, "pnlCreditCardType");
            this.pnlCreditCardType.Name = "pnlCreditCardType";
            // 
            // lblCreditCardType
            // 
            resources.ApplyResources(this.lblCreditCardType, "lblCreditCardType");
            this.lblCreditCardType.Name = "lblCreditCardType";
            // 
            // comboCreditCardType
            // 
            this.comboCreditCardType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboCreditCardType.FormattingEnabled = true;
            resources.ApplyResources(this.comboCreditCardType, "comboCreditCardType");
            this.comboCreditCardType.Name = "comboCreditCardType";
            this.comboCreditCardType.SelectedIndexChanged += new System.EventHandler(this.comboCreditCardType_SelectedIndexChanged);
            // 
            // pnlInstructions
            // 
            this.pnlInstructions.Controls.Add(this.lblInstructions);
            resources.ApplyResources(this.pnlInstructions, "pnlInstructions");
            this.pnlInstructions.Name = "pnlInstructions";
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.pnlScan);
            this.pnlButtons.Controls.Add(this.pnlEditClear);
            this.pnlButtons.Controls.Add(this.pnlShow);
            this.pnlButtons.Controls.Add(this.btnCancel);
            this.pnlButtons.Controls.Add(this.btnAccept);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // pnlScan
            // 
            this.pnlScan.Controls.Add(this.btnScan);
            resources.ApplyResources(this.pnlScan, "pnlScan");
            this.pnlScan.Name = "pnlScan";
            // 
            // btnScan
            // 
            resources.ApplyResources(this.btnScan, "btnScan");
            this.btnScan.Name = "btnScan";
            this.btnScan.UseVisualStyleBackColor = true;
            this.btnScan.Click += new System.EventHandler(this.btnScan_Click);
            // 
            // pnlEditClear
            // 
            this.pnlEditClear.Controls.Add(this.butEdit);
            this.pnlEditClear.Controls.Add(this.butClear);
            resources.ApplyResources(this.pnlEditClear, "pnlEditClear");
            this.pnlEditClear.Name = "pnlEditClear";
            // 
            // butEdit
            // 
            resources.ApplyResources(this.butEdit, "butEdit");
            this.butEdit.Name = "butEdit";
            this.butEdit.UseVisualStyleBackColor = true;
            this.butEdit.Click += new System.EventHandler(this.butEdit_Click);
            // 
            // butClear
            // 
            resources.ApplyResources(this.butClear, "butClear");
            this.butClear.Name = "butClear";
            this.butClear.UseVisualStyleBackColor = true;
            this.butClear.Click += new System.EventHandler(this.butClear_Click);
            // 
            // pnlShow
            // 
            this.pnlShow.Controls.Add(this.butShow);
            resources.ApplyResources(this.pnlShow, "pnlShow");
            this.pnlShow.Name = "pnlShow";
            // 
            // butShow
            // 
            resources.ApplyResources(this.butShow, "butShow");
            this.butShow.Name = "butShow";
            this.butShow.UseVisualStyleBackColor = true;
            this.butShow.Click += new System.EventHandler(this.butShow_Click);
            // 
            // formCreditCardEntry
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlDataEntry);
            this.Controls.Add(this.pnlButtons);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.KeyPreview = true;
            this.Name = "formCreditCardEntry";
            this.Load += new System.EventHandler(this.formCreditCardEntry_Load);
            this.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.formCreditCardEntry_KeyPress);
            this.pnlCreditCardNumber.ResumeLayout(false);
            this.pnlCreditCardNumber.PerformLayout();
            this.pnlDataEntry.ResumeLayout(false);
            this.pnlVerificationNumber.ResumeLayout(false);
            this.pnlVerificationNumber.PerformLayout();
            this.pnlAddressInfo.ResumeLayout(false);
            this.pnlAddressInfo.PerformLayout();
            this.pnlNameOnCard.ResumeLayout(false);
            this.pnlNameOnCard.PerformLayout();
            this.pnlCreditCardType.ResumeLayout(false);
            this.pnlInstructions.ResumeLayout(false);
            this.pnlButtons.ResumeLayout(false);
            this.pnlScan.ResumeLayout(false);
            this.pnlEditClear.ResumeLayout(false);
            this.pnlShow.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
