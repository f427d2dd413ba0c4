/*
 * A dialog that shows or edits a quote's flag colour and its message. The caller constructs it,
 * calls Initiailize to fill the combo box with every QuoteFlags name and preload the values, shows
 * it, and then reads QuoteFlagStruct and IsDirty. OK copies the combo box index and the text into
 * the flag object; Cancel leaves the object as Initiailize set it. The combo box index and the
 * enum value are converted into each other directly, so this relies on the enum values matching
 * their order in the list.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
  public class FormQuoteFlagMessage : System.Windows.Forms.Form
  {
    private HelpProvider hpHelpProvider;

    private const string HELP_FILE_NAME = @"CenterPoint.chm";
    private const string HELP_FILE_TOPIC = @"CenterPoint/The_Home_Screen/Form_Flag_Message_Form.htm";

    /// <summary>
    /// Turned on by any change to the combo box or the text box after Initiailize has finished.
    /// </summary>
    private bool m_bIsDirty;
    private bool m_bReadOnly;
    private clsQuoteFlag m_oQuoteFlag;

    private System.Windows.Forms.Label label1;
    private System.Windows.Forms.Label label2;
    private System.Windows.Forms.Button btnOK;
    private System.Windows.Forms.Button btnCancel;
    private System.Windows.Forms.TextBox txtFlagMessage;
    private System.Windows.Forms.ComboBox cbxFlag;

    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.Container components = null;

    public FormQuoteFlagMessage()
    {
      //
      // Required for Windows Form Designer support
      //
      InitializeComponent();
      this.hpHelpProvider = new HelpProvider();

      this.HelpButton = true;

      this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

      this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
      this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
      this.hpHelpProvider.SetShowHelp(this, true);

      m_bIsDirty = false;
    }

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

    /// <summary>
    /// Adds one combo box item per enum value in GetValues order, so index n corresponds to the
    /// enum value n only when the values run 0, 1, 2 and so on.
    /// </summary>
    public void Initiailize(bool readOnly, string flagMessage, QuoteFlags flag)
    {
      m_bReadOnly = readOnly;
      m_oQuoteFlag = new clsQuoteFlag();

      foreach (ZALDETIA.CommonLibrary.Quotation.QuoteFlags oQF in System.Enum.GetValues(typeof(ZALDETIA.CommonLibrary.Quotation.QuoteFlags)))
      {
        this.cbxFlag.Items.Add(oQF.ToString());
      }

      // A flag of None opens with Red stored in the flag object and combo box position 1 selected,
      // so the dialog never starts on None.
      if (flag == ZALDETIA.CommonLibrary.Quotation.QuoteFlags.None)
      {
        m_oQuoteFlag.QuoteFlag = ZALDETIA.CommonLibrary.Quotation.QuoteFlags.Red;
        this.cbxFlag.SelectedIndex = 1;
      }
      else
      {
        m_oQuoteFlag.QuoteFlag = flag;
        this.cbxFlag.SelectedIndex = (int)flag;
      }

      m_oQuoteFlag.QuoteFlagMessage = flagMessage;
      this.txtFlagMessage.Text = flagMessage;

      // Setting SelectedIndex and Text above fires the change handlers, which mark the form dirty,
      // so the flag is cleared again here to mean "unchanged since loading".
      m_bIsDirty = false;

      // Read-only mode only locks the two input controls; OK still copies their unchanged values
      // into the flag object.
      if (m_bReadOnly)
      {
        this.cbxFlag.Enabled = false;
        this.txtFlagMessage.ReadOnly = true;
      }
      else
      {
        this.cbxFlag.Enabled = true;
        this.txtFlagMessage.ReadOnly = false;
      }
    }

    public clsQuoteFlag QuoteFlagStruct
    {
      get
      {
        return m_oQuoteFlag;
      }
    }

    public bool IsDirty
    {
      get
      {
        return m_bIsDirty;
      }
    }

    #region Windows Form Designer generated code
    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WeltaRia.FormQuoteFlagMessage));
      this.label1 = new System.Windows.Forms.Label();
      this.cbxFlag = new System.Windows.Forms.ComboBox();
      this.label2 = new System.Windows.Forms.Label();
      this.txtFlagMessage = new System.Windows.Forms.TextBox();
      this.btnOK = new System.Windows.Forms.Button();
      this.btnCancel = new System.Windows.Forms.Button();
      this.SuspendLayout();
      // 
      // label1
      // 
      resources.ApplyResources(this.label1, "label1");
      this.label1.Name = "label1";
      // 
      // cbxFlag
      // 
      this.cbxFlag.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      resources.ApplyResources(this.cbxFlag, "cbxFlag");
      this.cbxFlag.Name = "cbxFlag";
      this.cbxFlag.SelectedIndexChanged += new System.EventHandler(this.cbxFlag_SelectedIndexChanged);
      // 
      // label2
      // 
      resources.ApplyResources(this.label2, "label2");
      this.label2.Name = "label2";
      // 
      // txtFlagMessage
      // 
      resources.ApplyResources(this.txtFlagMessage, "txtFlagMessage");
      this.txtFlagMessage.Name = "txtFlagMessage";
      this.txtFlagMessage.TextChanged += new System.EventHandler(this.txtFlagMessage_TextChanged);
      // 
      // btnOK
      // 
      resources.ApplyResources(this.btnOK, "btnOK");
      this.btnOK.Name = "btnOK";
      this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
      // 
      // btnCancel
      // 
      this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      resources.ApplyResources(this.btnCancel, "btnCancel");
      this.btnCancel.Name = "btnCancel";
      this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
      // 
      // FormQuoteFlagMessage
      // 
      this.AcceptButton = this.btnOK;
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.CancelButton = this.btnCancel;
      this.Controls.Add(this.btnCancel);
      this.Controls.Add(this.btnOK);
      this.Controls.Add(this.txtFlagMessage);
      this.Controls.Add(this.label2);
      this.Controls.Add(this.cbxFlag);
      this.Controls.Add(this.label1);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "FormQuoteFlagMessage";
      this.ResumeLayout(false);
      this.PerformLayout();

    }
    #endregion

    /// <summary>
    /// The dialog closes only after this handler returns, so the copy below still runs after
    /// DialogResult is set.
    /// </summary>
    private void btnOK_Click(object sender, System.EventArgs e)
    {
      this.DialogResult = DialogResult.OK;

      // Casts the selected index back to QuoteFlags, the reverse of the cast in Initiailize.
      m_oQuoteFlag.QuoteFlag = (ZALDETIA.CommonLibrary.Quotation.QuoteFlags)this.cbxFlag.SelectedIndex;
      m_oQuoteFlag.QuoteFlagMessage = this.txtFlagMessage.Text.ToString();
    }

    private void btnCancel_Click(object sender, System.EventArgs e)
    {
      this.DialogResult = DialogResult.Cancel;
    }

    /// <summary>
    /// Any selection change counts as an edit, even choosing the same flag again.
    /// </summary>
    private void cbxFlag_SelectedIndexChanged(object sender, System.EventArgs e)
    {
      m_bIsDirty = true;
    }

    private void txtFlagMessage_TextChanged(object sender, System.EventArgs e)
    {
      m_bIsDirty = true;
    }
  }
}
