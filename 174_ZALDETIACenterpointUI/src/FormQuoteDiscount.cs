using System;
using Strings = CenterpointUIResources.Strings;
using System.Data.SqlTypes;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;


namespace ZALDETIA.CenterpointUI
{
    /// <summary>
    /// Form to edit a quote discount.
    /// </summary>
    public partial class FormQuoteDiscount : Form
    {
        /// <summary>
        /// Name of help file
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";

        /// <summary>
        /// Topic in help file
        /// </summary>
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Quote_Header/Add_a_Discount_to_a_Quote.htm";

        /// <summary>
        /// Help provider
        /// </summary>
        private readonly HelpProvider hpHelpProvider;

        private QuoteDiscount m_oQuoteDiscount;
        private clsApplicationObject m_oAppObject;
        private bool m_bSetSize;
        private int m_iInitialButtonPanelBottom;
        private clsQuotation m_oQuote;
        private bool m_bLoading;
        private bool m_bSetupChargesVisible;

        #region Constructors

        /// <summary>
        /// Instantiate a new FormQuoteDiscount
        /// </summary>
        /// <param name="icon">Form icon</param>
        /// <param name="appObject">Current application object</param>
        /// <param name="quoteDiscount">Quote discount (null to create new one)</param>
        /// <param name="quote">Quote associated with discount (this is never modified)</param>
        /// <param name="dealerPriceVisible">true if dealer price level visible</param>
        /// <param name="customerPriceVisible">true if customer price level visible</param>
        public FormQuoteDiscount(Icon icon, clsApplicationObject appObject, QuoteDiscount quoteDiscount, clsQuotation quote,
            bool dealerPriceVisible, bool customerPriceVisible)
        {
            InitializeComponent();

            hpHelpProvider = new HelpProvider();

            HelpButton = true;

            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            Icon = icon;
            // CalculateTotals clears and refills QuoteDiscounts on this copy, so the caller's
            // quote keeps its own discount list.
            m_oQuote = quote.SmartClone();     // must clone this because we CalculateTotals
            m_oAppObject = appObject;

            m_oQuoteDiscount = quoteDiscount;

            // Taken before any panel is hidden, so SetSize can shrink the form by how far the
            // button panel moved, e.g. bottom 300 before and 260 after gives a form 40 shorter.
            m_iInitialButtonPanelBottom = GetButtonPanelBottom();

            textBoxAmount.LostFocus += textBoxAmount_LostFocus;
            textBoxPercentage.LostFocus += textBoxPercentage_LostFocus;

            decimal dTotal = 0;
            labelChargeTotal.Text = dTotal.ToString("c");
            labelTotalValue.Text = dTotal.ToString("c");

            // The level choice is shown only when both levels are visible; otherwise
            // LoadComboBoxes has already picked the one visible level.
            if (!dealerPriceVisible || !customerPriceVisible)
            {
                panelLevel.Visible = false;
            }

            // Setup charges are shown only when the configuration shows them and the user does not
            // validate for HideSetupChargesTab.
            m_bSetupChargesVisible = m_oAppObject.AppConfig.ShowSetupChargesTab &&
                                     !m_oAppObject.User.ValidateSecurity("HideSetupChargesTab");
            if(!m_bSetupChargesVisible)
            {
                panelSetupCharges.Visible = false;
                // Set here as well as in comboBoxSetupCharges_SelectedIndexChanged, so the label
                // is right before any selection event fires.
                labelLineTotal.Text = Strings.Lineitemtotal;
            }

            // Setting SelectedItem below raises SelectedIndexChanged, which calls CalculateTotals;
            // the flag makes those calls do nothing until the controls are filled.
            m_bLoading = true;
            LoadComboBoxes(dealerPriceVisible, customerPriceVisible);

            if (m_oQuoteDiscount != null)
            {
                LoadQuoteDiscount();
                // Cleared before CalculateTotals, which returns at once while the flag is set.
                m_bLoading = false;
                CalculateTotals();
            }
            else
            {
                // No totals are calculated for a new discount, since empty name and value fail
                // ValidData anyway.
                m_oQuoteDiscount = new QuoteDiscount();
                m_bLoading = false;
            }
        }

        #endregion Constructors


        #region Properties

        /// <summary>
        /// After OK this holds the saved values; after Cancel it is the discount passed in,
        /// unchanged, or an empty new one.
        /// </summary>
        public QuoteDiscount Discount
        {
            get { return m_oQuoteDiscount; }
            private set { m_oQuoteDiscount = value; }
        }

        #endregion Properties

        #region Private Methods

        /// <summary>
        /// Initialize controls with quote discount.
        /// </summary>
        private void LoadQuoteDiscount()
        {
            textBoxName.Text = m_oQuoteDiscount.Name;

            switch (m_oQuoteDiscount.ValueType)
            {
                case QuoteDiscountValueType.Percent:
                    // Trailing zeros are dropped, so 12.50 shows as "12.5"; a value of 0 formats
                    // as an empty string.
                    textBoxPercentage.Text = m_oQuoteDiscount.Value.ToString("#.################################");
                    break;
                case QuoteDiscountValueType.Amount:
                    textBoxAmount.Text = m_oQuoteDiscount.Value.ToString("#.################################");
                    break;
            }

            // Items are boxed enum and bool values, so selection matches by value. The setters
            // raise SelectedIndexChanged, held off by m_bLoading.
            comboBoxLevel.SelectedItem = m_oQuoteDiscount.PriceLevel;
            comboBoxDealerCharges.SelectedItem = m_oQuoteDiscount.IncludeCharges;
            comboBoxSetupCharges.SelectedItem = m_oQuoteDiscount.IncludeSetupCharges;
        }

        /// <summary>
        /// Load combo boxes.
        /// </summary>
        private void LoadComboBoxes(bool dealerPriceVisible, bool bCustomerPriceVisible)
        {
            comboBoxLevel.BeginUpdate();
            foreach (QuoteDiscountPriceLevel level in Enum.GetValues(typeof(QuoteDiscountPriceLevel)))
            {
                comboBoxLevel.Items.Add(level);
            }
            if (dealerPriceVisible)
            {
                comboBoxLevel.SelectedItem = QuoteDiscountPriceLevel.Dealer;
            }
            // prefer to make this dealer price visible if possible.  Otherwise set to customer price visible
            else if (bCustomerPriceVisible)
            {
                comboBoxLevel.SelectedItem = QuoteDiscountPriceLevel.Customer;
            }
            comboBoxLevel.EndUpdate();

            comboBoxDealerCharges.BeginUpdate();
            // Boxed bools, so SaveData can cast SelectedItem straight to bool.
            comboBoxDealerCharges.Items.Add(true);
            comboBoxDealerCharges.Items.Add(false);
            comboBoxDealerCharges.SelectedItem = true;
            comboBoxDealerCharges.EndUpdate();

            comboBoxSetupCharges.BeginUpdate();
            comboBoxSetupCharges.Items.Add(true);
            comboBoxSetupCharges.Items.Add(false);
            comboBoxSetupCharges.SelectedItem = true;
            comboBoxSetupCharges.EndUpdate();
        }

        /// <summary>
        /// Check if the data in the controls is valid.
        /// </summary>
        /// <returns>true if data valid</returns>
        private bool ValidData(bool showMessageBox)
        {
            bool valid = true;
            var errorMsg = new StringBuilder();

            if (textBoxName.Text.Trim().Length == 0)
            {
                errorMsg.AppendLine(Strings.Anameisrequired);
            }

            if (textBoxAmount.Text.Trim().Length == 0 && textBoxPercentage.Text.Trim().Length == 0)
            {
                errorMsg.AppendLine(Strings.Apercentageoramountisrequired);
            }

            decimal dAmount;
            if (textBoxAmount.Text.Trim().Length > 0 && (!decimal.TryParse(textBoxAmount.Text.Trim(), out dAmount) || dAmount == 0))
            {
                errorMsg.AppendLine(Strings.Anamountgreaterthanzeroisrequired);
            }

            decimal dPercentage;
            bool bPercentageParsed = decimal.TryParse(textBoxPercentage.Text.Trim(), out dPercentage);

            // A zero percentage gets the same message as a missing one.
            if (textBoxPercentage.Text.Trim().Length > 0 && (!bPercentageParsed || dPercentage == 0))
            {
                errorMsg.AppendLine(Strings.Apercentageoramountisrequired);
            }

            // Only the percentage has an upper bound of 100; the amount has none.
            if (textBoxPercentage.Text.Trim().Length > 0 && bPercentageParsed && dPercentage > 100)
            {
                errorMsg.AppendLine(Strings.Thepercentagemaynotbegreaterthanonehundred);
            }

            // CalculateTotals passes false so live recalculation stays silent; OK passes true.
            if (showMessageBox && errorMsg.Length > 0)
            {
                MessageBox.Show(this, errorMsg.ToString(), Strings.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                valid = false;
            }
            else if (errorMsg.Length > 0)
            {
                valid = false;
            }

            return valid;
        }

        /// <summary>
        /// Set size of form taking into account the position of the button panel.
        /// </summary>
        private void SetSize()
        {
            int iButtonPanelDifference = m_iInitialButtonPanelBottom - GetButtonPanelBottom();
            Height = Height - iButtonPanelDifference;
        }

        /// <summary>
        /// Get the bottom of the button panel which contains OK and Cancel buttons.
        /// </summary>
        /// <returns></returns>
        private int GetButtonPanelBottom()
        {
            return panelButtons.Location.Y + panelButtons.Height;
        }

        /// <summary>
        /// Save the data in the form to the passed quote discount.
        /// </summary>
        /// <param name="quoteDiscount"></param>
        private void SaveData(ref QuoteDiscount quoteDiscount)
        {
            if (quoteDiscount == null)
            {
                quoteDiscount = new QuoteDiscount();
            }

            quoteDiscount.Name = textBoxName.Text.Trim();
            quoteDiscount.IncludeCharges = (bool)comboBoxDealerCharges.SelectedItem;
            quoteDiscount.IncludeSetupCharges = (bool)comboBoxSetupCharges.SelectedItem;
            quoteDiscount.PriceLevel = (QuoteDiscountPriceLevel)comboBoxLevel.SelectedItem;

            // The percentage wins when both boxes hold text, though the TextChanged handlers
            // normally leave only one filled.
            if (textBoxPercentage.Text.Trim().Length > 0)
            {
                quoteDiscount.Value = decimal.Parse(textBoxPercentage.Text.Trim());
                quoteDiscount.ValueType = QuoteDiscountValueType.Percent;
            }
            else
            {
                quoteDiscount.Value = decimal.Parse(textBoxAmount.Text.Trim());
                quoteDiscount.ValueType = QuoteDiscountValueType.Amount;
            }
        }

        /// <summary>
        /// Calculate the line item totals associated with the quote discount and populate the appropriate controls
        /// </summary>
        private void CalculateTotals()
        {
            // Do not attempt to calculate while the form is loading (using m_bLoading flag)
            if (!m_bLoading && ValidData(false))
            {
                // this is necessary to put the quote discount on the quote
                m_oQuote.QuoteDiscounts.Clear();
                // A fresh discount is used so the form's own discount is written only on OK.
                var quoteDiscount = new QuoteDiscount();
                SaveData(ref quoteDiscount);
                // The copy carries only this one discount, so the calculated totals reflect it
                // alone.
                m_oQuote.QuoteDiscounts.Add(quoteDiscount);

                var qpp = m_oAppObject.GetQuotePricingParams(m_oQuote);

                Pricing.GetQuoteTotals(m_oQuote, qpp);

                labelTotalValue.Text = quoteDiscount.CalculatedDiscountTotal.ToString("c");
                // The charge share is the difference of the two totals, e.g. 150.00 with charges
                // minus 120.00 without shows 30.00.
                labelChargeTotal.Text =
                    (quoteDiscount.CalculatedDiscountTotalWithCharges - quoteDiscount.CalculatedDiscountTotal).ToString("c");
            }
        }

        /// <summary>
        /// Get the decimal information (precision, scale, and trailingzeroes from the specified decimal.
        /// </summary>
        /// <param name="dec">decimal to examine</param>
        /// <returns>decimal info contain components of decimal</returns>
        private DecimalInfo GetDecimalInfo(decimal dec)
        {
            // SqlDecimal keeps the decimal's own scale, so "1.50" has scale 2 and trailing zeros
            // count toward the limit. TrailingZeros is always 0 here.
            var dex = new SqlDecimal(dec);
            return new DecimalInfo(dex.Precision, dex.Scale, 0);
        }

        #endregion Private Methods

        #region Private Delegates

        /// <summary>
        /// Set flag to disable the edit box if it contains text and enable if empty.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void textBoxPercentage_TextChanged(object sender, EventArgs e)
        {
            // Disabling the other box keeps percentage and amount mutually exclusive; clearing
            // this box enables the other again.
            if (textBoxPercentage.Text.Trim().Length > 0)
            {
                textBoxAmount.Enabled = false;
            }
            else
            {
                textBoxAmount.Enabled = true;
            }
        }

        /// <summary>
        /// Set flag to disable the edit box if it contains text and enable if empty.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void textBoxAmount_TextChanged(object sender, EventArgs e)
        {
            if (textBoxAmount.Text.Trim().Length > 0)
            {
                textBoxPercentage.Enabled = false;
            }
            else
            {
                textBoxPercentage.Enabled = true;
            }
        }

        /// <summary>
        /// Recalculate totals when focus moves out of text box to keep totals up to date.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void textBoxPercentage_LostFocus(object sender, EventArgs e)
        {
            CalculateTotals();
        }

        /// <summary>
        /// Recalculate totals when focus moves out of text box to keep totals up to date.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void textBoxAmount_LostFocus(object sender, EventArgs e)
        {
            CalculateTotals();
        }

        /// <summary>
        /// Ensure that the scale does not exceeded 4 and that only numbers can be entered.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void KeyPressedFloat(object sender, KeyPressEventArgs e)
        {
            var textBox = (TextBox)sender;

            // Backspace always passes so the user can delete.
            if (e.KeyChar != 8)
            {
                string s;

                // Builds the text the box would hold after this key: the key is inserted at the
                // caret and replaces any selected text.
                s = textBox.Text.Remove(textBox.SelectionStart, textBox.SelectionLength).Insert(textBox.SelectionStart, e.KeyChar.ToString());

                decimal dTemp;
                // Keys that leave text that does not parse as a decimal, such as letters, are
                // rejected.
                if (Decimal.TryParse(s, out dTemp))
                {
                    var dDecimalInfo = GetDecimalInfo(dTemp);
                    // Four places are allowed, so "12.3456" is kept and "12.34567" is rejected.
                    if (dDecimalInfo.Scale > 4)
                    {
                        e.Handled = true;
                    }
                }
                else
                {
                    e.Handled = true;
                }
            }
        }

        /// <summary>
        /// Save data and close form.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void butOK_Click(object sender, EventArgs e)
        {
            // DialogResult is set only when the data is valid, so the form stays open on bad
            // input.
            if (ValidData(true))
            {
                // Writes into the discount the form was given, or the new one made in the
                // constructor; Discount returns it.
                SaveData(ref m_oQuoteDiscount);
                DialogResult = DialogResult.OK;
            }
        }

        /// <summary>
        /// Check Level selected and change label text for charges and totals.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void comboBoxLevel_SelectedIndexChanged(object sender, EventArgs e)
        {
            if ((QuoteDiscountPriceLevel)comboBoxLevel.SelectedItem == QuoteDiscountPriceLevel.Customer)
            {
                labelDealerCharges.Text = Strings.Includescustomercharges;
                labelSetupCharges.Text = Strings.Includescustomersetupcharges;
                labelTotalCharges.Text = Strings.Lineitemcustomerchargestotal;
            }
            else
            {
                labelDealerCharges.Text = Strings.Includesdealercharges;
                labelSetupCharges.Text = Strings.Includesdealersetupcharges;
                labelTotalCharges.Text = Strings.Lineitemdealerchargestotal;
            }

            CalculateTotals();
        }

        /// <summary>
        /// resize the form.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void FormQuoteDiscount_Activated(object sender, EventArgs e)
        {
            // Activated fires each time the form regains focus; the flag limits resizing to the
            // first time, after layout and hidden panels have settled.
            if (!m_bSetSize)
            {
                m_bSetSize = true;
                SetSize();
            }
        }

        /// <summary>
        /// Recalculate totals when dealer charges option change to keep totals up to date.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void comboBoxDealerCharges_SelectedIndexChanged(object sender, EventArgs e)
        {
            CalculateTotals();
        }

        /// <summary>
        /// Recalculate totals when setup charges option change to keep totals up to date.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void comboBoxSetupCharges_SelectedIndexChanged(object sender, EventArgs e)
        {
            // With setup charges hidden the label never mentions them, whatever the combo box
            // holds.
            if(!m_bSetupChargesVisible)
            {
                labelLineTotal.Text = Strings.Lineitemtotal;
            }
            else if((bool)comboBoxSetupCharges.SelectedItem)
            {
                labelLineTotal.Text = Strings.Lineitemandsetupchargetotal;
            }
            else
            {
                labelLineTotal.Text = Strings.Lineitemtotal;
            }

            CalculateTotals();
        }

        #endregion Private Delegates

        #region Class DecimalInfo

        /// <summary>
        /// Simple type to contain decimal info
        /// </summary>
        private class DecimalInfo
        {
            public DecimalInfo(int precision, int scale, int trailingZeros)
            {
                Precision = precision;
                Scale = scale;
                TrailingZeros = trailingZeros;
            }

            public int Precision { get; private set; }
            public int Scale { get; private set; }
            public int TrailingZeros { get; private set; }
        }

        #endregion Class DecimalInfo
    }
}
