/*
 * Collects a deposit through an embedded PaymentControl shown in a fixed dialog. Callers construct
 * the form and must call Initialize before showing it, because Initialize hands the payment
 * information, application object, quote and programming points to the control through
 * SetupControl. Accept first checks IsValid, then GatherData, and may ask the user to confirm a
 * credit card reminder. Only then does it take the control's PaymentInfo, set DialogResult to OK
 * and close, and callers read the result through PaymentInfo. Whenever the control reports a
 * payment method change, the form resizes its height to end at the button panel.
 */
#region Using
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using ZALDETIA.CommonLibrary;
using WeltaRia.CenterpointQuoteControlsResources;
using WeltaRia.ProgrammingPoints;
#endregion

namespace WeltaRia
{
  public class formDepositForm : System.Windows.Forms.Form
  {
    /// <summary>
    /// Holds the caller's object, or a new one when none is given. It is replaced by the control's
    /// PaymentInfo only when Accept succeeds.
    /// </summary>
    private ZALDETIA.CommonLibrary.PaymentInformation m_oPaymentInformation;
    private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
    private HelpProvider hpHelpProvider;
    private readonly string HELP_FILE_NAME = "CenterPoint.chm";
    private readonly string HELP_FILE_TOPIC = "CenterPoint/The_Quote_Header/Cash_Deposits_Form.htm";
    private System.ComponentModel.IContainer components = null;
    private Panel pnlPaymentControl;
    private PaymentControl paymentControl1;
    private Panel pnlButtons;
    private Button btnCancel;
    private Button btnAccept;
    private Label lblSizingLabel;
    private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote;
    private AProgrammingPoints m_oProgrammingPoints;

    public formDepositForm()
    {
      InitializeComponent();

      //
      // Setup the help provider
      //
      hpHelpProvider = new HelpProvider();
      this.HelpButton = true;
      hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
      hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
      hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
      hpHelpProvider.SetShowHelp(this, true);

      //Register for method change cause some Cash\CC stuff is not on the form in CenterPoint
      paymentControl1.PaymentMethodChanged += new PaymentControl.OnPaymentMethodChange(OnPaymentMethodChanged);
    }

    /// <summary>
    /// When oPaymentInformation is null, a new PaymentInformation is built from the application
    /// config's rounding settings, so oAppObject must then be non-null. oQuote must be non-null
    /// because SetupControl reads its dates.
    /// </summary>
    public void Initialize(ZALDETIA.CommonLibrary.PaymentInformation oPaymentInformation, ZALDETIA.ApplicationObject.clsApplicationObject oAppObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote, AProgrammingPoints programmingPoints)
    {

      if (oPaymentInformation != null)
      {
        m_oPaymentInformation = oPaymentInformation;
      }
      else
      {
        m_oPaymentInformation = new ZALDETIA.CommonLibrary.PaymentInformation(oAppObject.AppConfig.RoundPricesBeforeStoring, oAppObject.AppConfig.PercentRoundingPrecision);
      }
      m_oAppObject = oAppObject;
      m_oQuote = oQuote;
      m_oProgrammingPoints = programmingPoints;
      SetupControl();
    }

    public ZALDETIA.CommonLibrary.PaymentInformation PaymentInfo
    {
      get
      {
        return m_oPaymentInformation;
      }
    }

    private void SetupControl()
    {
      // The fifth argument is true only when the quote has a BookDate, with DateTime.MinValue
      // standing for no date. PaymentType is set after Initialize.
      paymentControl1.Initialize(m_oPaymentInformation, m_oAppObject, true, m_oQuote.ContractDate, m_oQuote.BookDate != DateTime.MinValue, m_oQuote, m_oProgrammingPoints);
      paymentControl1.PaymentType = "Deposit";
    }

    private void btnAccept_Click(object sender, System.EventArgs e)
    {
      if (paymentControl1.IsValid())
      {
        //Pull the data off the control and into the Payment Information
        if (paymentControl1.GatherData())
        {
          bool bPaymentNoteAdded = (!String.IsNullOrEmpty(paymentControl1.PaymentInfo.PaymentNotes));
          // The configured message stores line breaks as the literal characters backslash-r
          // backslash-n, so "A\\r\\nB" is shown as two lines, A and B.
          string sCreditCardSecurityReminderMessage = m_oAppObject.AppConfig.CreditCardSecurityReminderMessage.Replace("\\r\\n", Environment.NewLine);

          // Because of short-circuit evaluation, the reminder appears only when a payment note
          // exists and the message is non-empty. Any answer other than OK leaves the form open
          // with nothing stored.
          if (bPaymentNoteAdded && sCreditCardSecurityReminderMessage.Length > 0 && MessageBox.Show(sCreditCardSecurityReminderMessage, Strings.CreditCardSecurityReminder, MessageBoxButtons.OKCancel) != DialogResult.OK)
          {
            //Do nothing on user cancel
          }
          else
          {
            m_oPaymentInformation = paymentControl1.PaymentInfo;
            this.DialogResult = DialogResult.OK;
            this.Close();

          }

        }
        else // GatherData == false
        {
          // The control's own message is shown when it has one, then cleared so it cannot reappear
          // on the next attempt. Otherwise a generic message is shown.
          if (paymentControl1.ErrorMessage.Length > 0)
          {
            MessageBox.Show(paymentControl1.ErrorMessage, Strings.DataValidation, MessageBoxButtons.OK, MessageBoxIcon.Error);
            paymentControl1.ErrorMessage = "";
          }
          else
          {
            MessageBox.Show(Strings.ThereWereErrorsCollectingTheDataFromTheFormPleaseFixAnyInvalidDataAndTryAgain, Strings.DataValidation, MessageBoxButtons.OK, MessageBoxIcon.Error);
          }
        }
      }
      else // IsValid == false
      {
        // Same message handling as the GatherData failure, but for a failed IsValid check.
        if (paymentControl1.ErrorMessage.Length > 0)
        {
          MessageBox.Show(paymentControl1.ErrorMessage, Strings.DataValidation, MessageBoxButtons.OK, MessageBoxIcon.Error);
          paymentControl1.ErrorMessage = "";
        }
        else
        {
          MessageBox.Show(Strings.ThereIsInvalidDataOnTheFormPleaseCorrectItBeforeAcceptingTheForm, Strings.DataValidation, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
      }
    }

    private void btnCancel_Click(object sender, System.EventArgs e)
    {
      this.DialogResult = DialogResult.Cancel;
      this.Close();
    }

    private void OnPaymentMethodChanged()
    {
      // Keeps the width and sets the client height to the bottom of the button panel. For example,
      // Top 300 and Height 40 give a client height of 340.
      this.ClientSize = new Size(this.ClientSize.Width, pnlButtons.Top + pnlButtons.Height);
    }

    #region Windows Form Designer generated code
    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        if (components != null)
        {
          components.Dispose();
        }
      }
      base.Dispose(disposing);
    }



    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formDepositForm));
      pnlPaymentControl = new System.Windows.Forms.Panel();
      paymentControl1 = new PaymentControl();
      pnlButtons = new System.Windows.Forms.Panel();
      btnCancel = new System.Windows.Forms.Button();
      btnAccept = new System.Windows.Forms.Button();
      lblSizingLabel = new System.Windows.Forms.Label();
      pnlPaymentControl.SuspendLayout();
      pnlButtons.SuspendLayout();
      SuspendLayout();
      // 
      // pnlPaymentControl
      // 
      resources.ApplyResources(pnlPaymentControl, "pnlPaymentControl");
      pnlPaymentControl.BackColor = System.Drawing.SystemColors.Control;
      pnlPaymentControl.Controls.Add(paymentControl1);
      pnlPaymentControl.Name = "pnlPaymentControl";
      // 
      // paymentControl1
      // 
      resources.ApplyResources(paymentControl1, "paymentControl1");
      paymentControl1.BackColor = System.Drawing.SystemColors.Control;
      paymentControl1.ErrorMessage = "";
      paymentControl1.Name = "paymentControl1";
      // 
      // pnlButtons
      // 
      resources.ApplyResources(pnlButtons, "pnlButtons");
      pnlButtons.BackColor = System.Drawing.SystemColors.Control;
      pnlButtons.Controls.Add(btnCancel);
      pnlButtons.Controls.Add(btnAccept);
      pnlButtons.Name = "pnlButtons";
      // 
      // btnCancel
      // 
      resources.ApplyResources(btnCancel, "btnCancel");
      btnCancel.Name = "btnCancel";
      btnCancel.UseVisualStyleBackColor = true;
      btnCancel.Click += new System.EventHandler(btnCancel_Click);
      // 
      // btnAccept
      // 
      resources.ApplyResources(btnAccept, "btnAccept");
      btnAccept.Name = "btnAccept";
      btnAccept.UseVisualStyleBackColor = true;
      btnAccept.Click += new System.EventHandler(btnAccept_Click);
      // 
      // lblSizingLabel
      // 
      lblSizingLabel.BackColor = System.Drawing.SystemColors.Control;
      resources.ApplyResources(lblSizingLabel, "lblSizingLabel");
      lblSizingLabel.Name = "lblSizingLabel";
      // 
      // formDepositForm
      // 
      resources.ApplyResources(this, "$this");
      AutoScaleMode = AutoScaleMode.Font;
      BackColor = System.Drawing.SystemColors.Control;
      Controls.Add(pnlButtons);
      Controls.Add(pnlPaymentControl);
      Controls.Add(lblSizingLabel);
      FormBorderStyle = FormBorderStyle.FixedDialog;
      MaximizeBox = false;
      MinimizeBox = false;
      Name = "formDepositForm";
      ShowInTaskbar = false;
      pnlPaymentControl.ResumeLayout(false);
      pnlPaymentControl.PerformLayout();
      pnlButtons.ResumeLayout(false);
      ResumeLayout(false);
      PerformLayout();

    }
    #endregion
  }
}
