/*
 * Lets the user edit an insurance charge on a quote. The constructor keeps the charge, the quote
 * and the application object. On Load, InitializeData copies the charge into the controls and
 * lists every quote line item in the grid, with the line's ID stored in the row Tag. When Accept
 * is clicked, SaveData checks the rate and writes the controls back into the same charge object.
 * m_bLoading stops the TextChanged and CheckedChanged handlers from treating the code's own writes
 * as user edits. m_iExcludedLineCount keeps the "include all lines" box in step with the grid's
 * check boxes.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CenterpointUI
{
    public partial class EditInsuranceCharge : Form
    {
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Quote_Header/Edit_Insurance_Line_Form.htm";

        /// <summary>
        /// True while the code itself is setting control values, so the change handlers below skip
        /// their user-edit logic.
        /// </summary>
        private bool m_bLoading;
        /// <summary>
        /// Number of grid rows whose included box is unchecked; when it reaches 0,
        /// chkIncludeAllLines becomes checked.
        /// </summary>
        private int m_iExcludedLineCount;

        private InsuranceCharge m_oCharge;
        private clsQuotation m_oQuote;
        private clsApplicationObject m_oAppObject;


        public EditInsuranceCharge(InsuranceCharge ChargeToEdit, clsQuotation Quote, clsApplicationObject AppObject)
        {
            InitializeComponent();

            // Makes F1 and the title-bar help button open the form's topic in the compiled help
            // file.
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            m_oCharge = ChargeToEdit;

            m_oQuote = Quote;

            m_oAppObject = AppObject;

            m_iExcludedLineCount = 0;
        }

        private void EditInsuranceCharge_Load(object sender, EventArgs e)
        {
            // The flag must wrap InitializeData, or writing the rate text boxes would flip the
            // radio buttons through their TextChanged handlers.
            m_bLoading = true;
            InitializeData();
            m_bLoading = false;
        }

        /// <summary>
        /// This method initializes the data in the controls based on the InsuranceCharge object passed in.
        /// </summary>
        private void InitializeData()
        {
            // A hidden box keeps its Checked value, and SaveData still writes it into the pricing
            // options.
            chkIncludeSetup.Visible = m_oAppObject.AppConfig.SetupCharges;
            chkIncludeValueAdd.Visible = !m_oAppObject.AppConfig.HideValueAddedLineIcon;

            // The combo holds boxed enum values, so SaveData can cast SelectedItem straight back
            // to InsuranceChargeType.
            cboRateType.DataSource = Enum.GetValues(typeof(InsuranceChargeType));

            if (m_oCharge != null)
            {
                //put in name and rate type
                txtName.Text = m_oCharge.ChargeName ?? string.Empty;
                cboRateType.SelectedItem = m_oCharge.InsuranceType;
                rtxtDescription.Text = m_oCharge.Description;

                //put in rate percentage or rate flat
                if (m_oCharge.PriceType == ChargePriceType.Price)
                {
                    rbtnFlat.Checked = true;
                    txtRateFlat.Text = m_oCharge.ListPrice.ToString();
                }
                else
                {
                    rbtnPct.Checked = true;
                    // A percentage is stored as a fraction, so a ListPrice of 0.05 shows as "5";
                    // SaveData divides by 100 again.
                    txtRatePercentage.Text = (m_oCharge.ListPrice * 100).ToString();
                }

                //process pricing options.
                bool includingChargesToInclude = false;

                // Without exclusions, every box keeps the checked default set by the designer.
                if (m_oCharge.PricingOptions.HasExclusions())
                {
                    chkIncludeFreight.Checked = !m_oCharge.PricingOptions.ExcludeCustomerFreight;
                    chkIncludeLabor.Checked = !m_oCharge.PricingOptions.ExcludeCustomerLabor;
                    chkIncludeTaxes.Checked = !m_oCharge.PricingOptions.ExcludeCustomerTaxes;
                    chkIncludeInstall.Checked = !m_oCharge.PricingOptions.ExcludeInstallationCharges;
                    chkIncludeSetup.Checked = !m_oCharge.PricingOptions.ExcludeSetupCharges;
                    chkIncludeValueAdd.Checked = !m_oCharge.PricingOptions.ExcludeValueAdd;

                    // Only a non-empty excluded-line list unchecks "include all lines" and makes
                    // the loop below look up each line's ID.
                    includingChargesToInclude = m_oCharge.PricingOptions.ExcludedLineItemMasters.Count > 0;
                }

                chkIncludeAllLines.Checked = !includingChargesToInclude;


                //add the lines to the line items grid
                foreach (clsLineItemMaster oLineItemMaster in m_oQuote.LineItemMasters)
                {
                    // Rows are only added when a charge was passed in; for a new charge the grid
                    // stays empty.
                    int iIndex = dgvIncludedLines.Rows.Add();
                    dgvIncludedLines[colLineNumber.Index, iIndex].Value = oLineItemMaster.NumberForDisplay;
                    dgvIncludedLines[colDescription.Index, iIndex].Value = oLineItemMaster.Description;

                    //check the values appropriately
                    if (includingChargesToInclude == true && m_oCharge.PricingOptions.ExcludedLineItemMasters.Contains(oLineItemMaster.LineItemMasterID) == true)
                    {
                        // Only excluded IDs that match a line on this quote are counted; IDs with
                        // no matching line are not.
                        ++m_iExcludedLineCount;
                        dgvIncludedLines[colIncluded.Index, iIndex].Value = false;
                    }
                    else
                        dgvIncludedLines[colIncluded.Index, iIndex].Value = true;


                    //tag is used to store the master line id for the row.
                    dgvIncludedLines.Rows[iIndex].Tag = oLineItemMaster.LineItemMasterID;
                }
            }
            else
            {
                // A new charge defaults to Freight, and the designer leaves the percentage button
                // checked.
                cboRateType.SelectedItem = InsuranceChargeType.Freight;
            }
        }

        /// <summary>Saves the data.</summary>
        /// <returns>True/False depending on if the data is successfully saved.</returns>
        private bool SaveData()
        {
            double dblRateValue = 0;

            //empty out the previous error
            errInsurance.Clear();

            //put in the rate.
            if (rbtnFlat.Checked)
            {
                // A failed parse sets an error icon on the box and returns false, so
                // btnAccept_Click keeps the dialog open.
                if (!double.TryParse(txtRateFlat.Text, out dblRateValue))
                {
                    errInsurance.SetError(txtRateFlat, "The rate entered is not a valid number.");
                    return false;
                }

                m_oCharge.ListPrice = Convert.ToDouble(txtRateFlat.Text);
                m_oCharge.PriceType = ChargePriceType.Price;
            }
            else
            {
                if (!double.TryParse(txtRatePercentage.Text, out dblRateValue))
                {
                    errInsurance.SetError(txtRatePercentage, "The rate entered is not a valid number.");
                    return false;
                }

                // 100 is accepted and saved as 1.0; anything above it puts the error on the
                // percent label.
                if (dblRateValue > 100)
                {
                    errInsurance.SetError(lblPercent, "The rate can not be greater than 100%.");
                    return false;
                }

                // Example: "7.5" is saved as 0.075.
                m_oCharge.ListPrice = Convert.ToDouble(txtRatePercentage.Text) / 100;
                m_oCharge.PriceType = ChargePriceType.Percent;
            }

            //charge name
            m_oCharge.ChargeName = txtName.Text;

            m_oCharge.Description = rtxtDescription.Text;
            m_oCharge.InsuranceType = (InsuranceChargeType)cboRateType.SelectedItem;


            // The options are saved even when a flat rate is chosen; the controls are only
            // disabled in that case.
            m_oCharge.PricingOptions.ExcludeCustomerFreight = !chkIncludeFreight.Checked;
            m_oCharge.PricingOptions.ExcludeCustomerLabor = !chkIncludeLabor.Checked;
            m_oCharge.PricingOptions.ExcludeCustomerTaxes = !chkIncludeTaxes.Checked;
            m_oCharge.PricingOptions.ExcludeInstallationCharges = !chkIncludeInstall.Checked;
            m_oCharge.PricingOptions.ExcludeSetupCharges = !chkIncludeSetup.Checked;
            m_oCharge.PricingOptions.ExcludeValueAdd = !chkIncludeValueAdd.Checked;

            // The list is rebuilt on every save; when "include all lines" is checked it stays
            // empty.
            m_oCharge.PricingOptions.ExcludedLineItemMasters.Clear();

            if (!chkIncludeAllLines.Checked)
            {
                foreach (DataGridViewRow oRow in dgvIncludedLines.Rows)
                {
                    // Convert.ToBoolean turns a null cell value into false. The Tag holds the Guid
                    // set in InitializeData.
                    if (Convert.ToBoolean(oRow.Cells[colIncluded.Index].Value) == false && oRow.Tag != null)
                        m_oCharge.PricingOptions.ExcludedLineItemMasters.Add((Guid)oRow.Tag);
                }
            }

            return true;
        }

        private void btnAccept_Click(object sender, EventArgs e)
        {
            // The Accept button's DialogResult of OK would close the form; resetting it to None
            // keeps the form open with the error shown.
            if (SaveData() == false)
                DialogResult = DialogResult.None;
        }

        private void txtRate_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Shared by both rate boxes; a null sender is treated as empty text.
            string strText = (sender == null ? string.Empty : ((Control)sender).Text);

            switch (e.KeyChar)
            {
                // Backspace and '-' are always let through without parsing. '.' is let through
                // without a check only into an empty box, because "." alone would not parse. In
                // other cases '.' is checked, and "12." parses.
                case (char)Keys.Back:
                case '-':   //Allow for negative sign
                    return;
                case '.':   //Allow for a decimal even if the text doesn't currently have one
                    if (string.IsNullOrEmpty(strText))
                        return;
                    break;
            }

            double dblDecimal;
            // The key is kept only if the text with it typed at the caret still parses; "12" followed
            // by "a" fails, so the key is dropped.
            var textBox = sender as TextBox;
            // For a TextBox, the test text is built by replacing the selection with the key.
            // Example: in "125" with "2" selected, typing '9' tests "195".
            if (!double.TryParse(textBox == null ? strText + e.KeyChar : strText.Remove(textBox.SelectionStart, textBox.SelectionLength).Insert(textBox.SelectionStart, e.KeyChar.ToString()), out dblDecimal))
                e.Handled = true; //Ignore the key press since the current number isn't a proper number
        }

        /// <summary>
        /// Fires when either button is chosen, since checking rbtnFlat unchecks rbtnPct. The
        /// included charges and lines only apply to a percentage rate, so they are disabled and
        /// greyed out for a flat rate.
        /// </summary>
        private void rbtnPct_CheckedChanged(object sender, EventArgs e)
        {
            lblIncludedCharges.Enabled = rbtnPct.Checked;
            pnlIncludedCharges.Enabled = rbtnPct.Checked;
            chkIncludeAllLines.Enabled = rbtnPct.Checked;
            lblIncludedLines.Enabled = rbtnPct.Checked;
            dgvIncludedLines.Enabled = rbtnPct.Checked;
            if (rbtnPct.Checked == true)
            {
                dgvIncludedLines.ForeColor = SystemColors.ControlText;
                dgvIncludedLines.ColumnHeadersDefaultCellStyle.ForeColor = SystemColors.ControlText;
                dgvIncludedLines.EnableHeadersVisualStyles = true;
            }
            else
            {
                dgvIncludedLines.ForeColor = Color.Gray;
                // Header visual styles are turned off so the grey header ForeColor is actually
                // drawn.
                dgvIncludedLines.EnableHeadersVisualStyles = false;
                dgvIncludedLines.ColumnHeadersDefaultCellStyle.ForeColor = Color.Gray;
            }
        }

        private void chkIncludeAllLines_CheckedChanged(object sender, EventArgs e)
        {
            if (m_bLoading == false)
            {
                //when the check box is changed for include all lines, go through the
                //grid and check/uncheck all the checkboxes in the grid.
                foreach (DataGridViewRow oRow in dgvIncludedLines.Rows)
                    oRow.Cells[colIncluded.Index].Value = chkIncludeAllLines.Checked;

                // Checking the box sets the count to 0; unchecking it marks every row as excluded,
                // so the count equals the row count.
                m_iExcludedLineCount = (chkIncludeAllLines.Checked ? 0 : dgvIncludedLines.Rows.Count);
            }
        }

        private void dgvIncludedLines_CellContentClickOrDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            // Ignores clicks on the header row (RowIndex -1), clicks on other columns, and cells
            // with no value.
            if (m_bLoading == false && e.RowIndex >= 0 &&
                e.ColumnIndex == colIncluded.Index && dgvIncludedLines[e.ColumnIndex, e.RowIndex].Value != null)
            {
                //commit the DirtyState
                dgvIncludedLines.EndEdit();

                //see if all the rows are now checked and should set the Include All Lines checkbox
                if (Convert.ToBoolean(dgvIncludedLines[e.ColumnIndex, e.RowIndex].Value) == true)
                    m_iExcludedLineCount--;
                else
                    m_iExcludedLineCount++;

                // Stops chkIncludeAllLines_CheckedChanged from rewriting every row when the box
                // flips.
                m_bLoading = true;
                chkIncludeAllLines.Checked = (m_iExcludedLineCount == 0);
                m_bLoading = false;
            }
        }

        private void txtRateFlat_TextChanged(object sender, EventArgs e)
        {
            // Typing in a rate box selects its radio button, which decides which box SaveData
            // reads.
            if (m_bLoading == false)
                rbtnFlat.Checked = true;
        }

        private void txtRatePercentage_TextChanged(object sender, EventArgs e)
        {
            if (m_bLoading == false)
                rbtnPct.Checked = true;
        }

    }
}
