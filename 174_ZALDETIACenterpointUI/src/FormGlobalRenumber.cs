/*
 * Renumbers every master line item of a quotation from a start number and an increment. The
 * caller's defaults are shown in two text boxes and revalidated on every change by
 * validate_Number, which updates m_iStart, m_iSeed and one validity flag per field. UpdateDisplay
 * then colours the boxes, sets the warning label and enables or disables Renumber.
 * IsMaxNumberExceeded computes the last number a renumbering would produce and compares it with
 * the caller's limit. Renumber changes the quote in place and closes the dialog with OK.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CenterpointUI
{
    public class FormGlobalRenumber : Form
    {
        HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        private const string WARNING_NON_INTEGER = "*Please enter a whole number greater than zero";
        private const string WARNING_MAX_ALLOWED = "*Entered values will result in a line number greater than the maximum allowed of ";
        private const string WARNING_BAD_DEFAULT = "*Default values are invalid.  Please contact your administrator";

        private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote;
        /// <summary>
        /// -1 marks an unset value; the constructor overwrites all three with the caller's values.
        /// </summary>
        private int m_iSeed = -1;
        private int m_iStart = -1;
        private int m_iMaxVal = -1;
        /// <summary>
        /// Each field keeps its own flag, so a bad field stays red while the other field is being
        /// edited.
        /// </summary>
        private bool m_bValidSeed = true;
        private bool m_bValidStart = true;

        public FormGlobalRenumber(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, int defaultStart, int defaultSeed, int maxNum, System.Drawing.Icon icon)
        {
            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            m_oQuote = quote;
            m_iStart = defaultStart;
            m_iSeed = defaultSeed;
            m_iMaxVal = maxNum;
            Icon = icon;
            
            // Setting Text fires validate_Number, because TextChanged was wired in
            // InitializeComponent. These lines therefore already update the fields and the
            // display, and the ValidateDefaults result applied next decides what the form first
            // shows.
            txtIncrementNum.Text = m_iSeed.ToString();
            txtStartNum.Text = m_iStart.ToString();
            UpdateDisplay(ValidateDefaults());

        }

        private enum ValueValidity { BadDefaults, NotAnInt, MaxViolation, Valid }

        private void UpdateDisplay(ValueValidity validity)
        {
            switch (validity)
            {
                case ValueValidity.NotAnInt:
                    // Only fields whose flag is false turn red, so a field that has been corrected
                    // returns to the normal window colour.
                    if (!m_bValidSeed)
                        txtIncrementNum.BackColor = System.Drawing.Color.Red;
                    else
                        txtIncrementNum.BackColor = System.Drawing.SystemColors.Window;
                    if (!m_bValidStart)
                        txtStartNum.BackColor = System.Drawing.Color.Red;
                    else
                        txtStartNum.BackColor = System.Drawing.SystemColors.Window;
                    lblWarning.Text = WARNING_NON_INTEGER;
                    lblWarning.Visible = true;
                    btnRenumber.Enabled = false;
                    break;
                case ValueValidity.MaxViolation:
                    // Both boxes turn red because the last line number depends on the start and
                    // the increment together.
                    txtIncrementNum.BackColor = System.Drawing.Color.Red;
                    txtStartNum.BackColor = System.Drawing.Color.Red;
                    btnRenumber.Enabled = false;
                    lblWarning.Text = WARNING_MAX_ALLOWED + m_iMaxVal.ToString();
                    lblWarning.Visible = true;
                    break;
                case ValueValidity.BadDefaults:
                    // Both boxes are disabled, so no TextChanged can follow from typing and
                    // nothing in this class enables them again; the user can only cancel.
                    txtIncrementNum.Enabled = false;
                    txtStartNum.Enabled = false;
                    btnRenumber.Enabled = false;
                    lblWarning.Text = WARNING_BAD_DEFAULT;
                    lblWarning.Visible = true;
                    break;
                case ValueValidity.Valid:
                default:
                    txtIncrementNum.BackColor = System.Drawing.SystemColors.Window;
                    txtStartNum.BackColor = System.Drawing.SystemColors.Window;
                    btnRenumber.Enabled = true;
                    lblWarning.Visible = false;
                    break;
            }
        }

        private ValueValidity ValidateDefaults()
        {
            ValueValidity returnval = ValueValidity.Valid;

            // A null quote counts as bad defaults, so the maximum check is reached only when a
            // quote is present.
            if (m_iStart <= 0 || m_iSeed <= 0 || m_oQuote == null)
                returnval = ValueValidity.BadDefaults;
            else if (IsMaxNumberExceeded())
                returnval = ValueValidity.MaxViolation;

            return returnval;
        }

        private bool IsMaxNumberExceeded()
        {
            bool retVal = false;
            if (m_oQuote == null)
                return retVal;
            // The last item gets start plus increment times (count - 1). For example, start 10,
            // increment 5 and 4 items give 10 + 3*5 = 25, which exceeds a maxNum of 20.
            int maxNumber = m_iStart + (m_oQuote.LineItemMasterCount() - 1) * m_iSeed;
            // A limit of zero or less means no limit is enforced.
            if (m_iMaxVal > 0 && maxNumber > m_iMaxVal)
                retVal = true;
            return retVal;
        }

        private void validate_Number(object sender, EventArgs e)
        {
            ValueValidity validity = ValueValidity.Valid;
            TextBox callingTxtBox = (TextBox)sender;
            // Both text boxes share this handler, and the sender's Name tells which field changed.
            bool isSeedField = callingTxtBox.Name == txtIncrementNum.Name;

            int tempCheck = 0;
            // TryParse leaves tempCheck at 0 on failure, so input such as "", "abc" or "1.5" takes
            // the same branch as zero and negative numbers.
            Int32.TryParse(callingTxtBox.Text, out tempCheck);

            // On invalid input the stored start or increment keeps its last good value; only the
            // field's flag is cleared.
            if (tempCheck <= 0)
            {
                validity = ValueValidity.NotAnInt;
                if (isSeedField)
                    m_bValidSeed = false;
                else
                    m_bValidStart = false;
            }
            else
            {
                if (isSeedField)
                {
                    m_iSeed = tempCheck;
                    m_bValidSeed = true;
                }
                else
                {
                    m_iStart = tempCheck;
                    m_bValidStart = true;
                }
            }

            if (validity == ValueValidity.Valid)
            {
                // The other field may still be invalid from an earlier edit, so the form stays in
                // NotAnInt until both fields are valid.
                if (!m_bValidStart || !m_bValidSeed)
                    validity = ValueValidity.NotAnInt;
            }

            // The maximum is checked only when both fields are valid, using the stored values of
            // both.
            if (validity == ValueValidity.Valid && IsMaxNumberExceeded())
                validity = ValueValidity.MaxViolation;

            UpdateDisplay(validity);
        }

        private void btnRenumber_Click(object sender, EventArgs e)
        {
            // The conditions are checked again at click time before the quote is renumbered in
            // place. The dialog result is set to OK either way, which closes the modal form.
            if (m_oQuote != null && m_iSeed > 0 && m_iStart > 0 && !IsMaxNumberExceeded())
                m_oQuote.ResetLineItemMasterNumber(m_iStart, m_iSeed, true);
            this.DialogResult = DialogResult.OK;
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
        }

        #region InitializeComponent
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormGlobalRenumber));
            this.richTextBox1 = new System.Windows.Forms.RichTextBox();
            this.btnRenumber = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.lblStartNum = new System.Windows.Forms.Label();
            this.txtStartNum = new System.Windows.Forms.TextBox();
            this.lblIncrementNum = new System.Windows.Forms.Label();
            this.txtIncrementNum = new System.Windows.Forms.TextBox();
            this.lblWarning = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // richTextBox1
            // 
            resources.ApplyResources(this.richTextBox1, "richTextBox1");
            this.richTextBox1.BackColor = System.Drawing.SystemColors.Control;
            this.richTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.richTextBox1.Name = "richTextBox1";
            this.richTextBox1.ReadOnly = true;
            this.richTextBox1.TabStop = false;
            // 
            // btnRenumber
            // 
            resources.ApplyResources(this.btnRenumber, "btnRenumber");
            this.btnRenumber.Name = "btnRenumber";
            this.btnRenumber.UseVisualStyleBackColor = true;
            this.btnRenumber.Click += new System.EventHandler(this.btnRenumber_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // lblStartNum
            // 
            resources.ApplyResources(this.lblStartNum, "lblStartNum");
            this.lblStartNum.Name = "lblStartNum";
            // 
            // txtStartNum
            // 
            resources.ApplyResources(this.txtStartNum, "txtStartNum");
            this.txtStartNum.Name = "txtStartNum";
            this.txtStartNum.TextChanged += new System.EventHandler(this.validate_Number);
            // 
            // lblIncrementNum
            // 
            resources.ApplyResources(this.lblIncrementNum, "lblIncrementNum");
            this.lblIncrementNum.Name = "lblIncrementNum";
            // 
            // txtIncrementNum
            // 
            resources.ApplyResources(this.txtIncrementNum, "txtIncrementNum");
            this.txtIncrementNum.Name = "txtIncrementNum";
            this.txtIncrementNum.TextChanged += new System.EventHandler(this.validate_Number);
            // 
            // lblWarning
            // 
            resources.ApplyResources(this.lblWarning, "lblWarning");
            this.lblWarning.MaximumSize = new System.Drawing.Size(295, 0);
            this.lblWarning.Name = "lblWarning";
            // 
            // FormGlobalRenumber
            // 
            this.AcceptButton = this.btnRenumber;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.txtIncrementNum);
            this.Controls.Add(this.txtStartNum);
            this.Controls.Add(this.lblIncrementNum);
            this.Controls.Add(this.lblStartNum);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnRenumber);
            this.Controls.Add(this.richTextBox1);
            this.Controls.Add(this.lblWarning);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormGlobalRenumber";
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion InitializeComponent

        #region Properties

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.RichTextBox richTextBox1;
        private System.Windows.Forms.Button btnRenumber;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Label lblStartNum;
        private System.Windows.Forms.TextBox txtStartNum;
        private System.Windows.Forms.Label lblIncrementNum;
        private System.Windows.Forms.TextBox txtIncrementNum;
        private System.Windows.Forms.Label lblWarning;  
        #endregion
    }
}
