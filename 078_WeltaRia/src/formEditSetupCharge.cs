/*
 * Adds or edits one setup charge in a dialog. The constructor gets the SetupCharge to work on (an
 * empty Name means adding), the names already taken, the custom setup charge list and the
 * application object. It fills cboName through LoadCustomSetupCharges and enables fields according
 * to whether the charge is custom and what rights the user has. Choosing a list entry copies its
 * description, prices and tax flag into the fields. OK runs EditData and then SaveData, which
 * writes back into the same SetupCharge object, so the caller sees the changes through its own
 * reference; DealerTaxableChanged reports whether the tax type changed.
 */
#region Using
using System;
using System.Collections;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.CenterpointQuoteControlsResources;
#endregion

namespace WeltaRia
{
  public class FormEditSetupCharge : Form
  {
    private HelpProvider hpHelpProvider;
    private readonly string HELP_FILE_NAME = "CenterPoint.chm";
    private readonly string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Custom_Setup_Charges_Form.htm";

    /// <summary>
    /// The caller's object, changed in place by SaveData.
    /// </summary>
    private SetupCharge oSetupCharge;
    /// <summary>
    /// Names already taken. DuplicateName compares against these without regard to case.
    /// </summary>
    private ArrayList alNames;
    private CustomSetupChargeList m_listCustomSetupCharges;
    private clsApplicationObject m_oAppObject;

    /// <summary>
    /// Set only by SaveData and never reset after that.
    /// </summary>
    private bool m_bDealerTaxableChanged;

    /// <summary>
    /// Required designer variable
    /// </summary>
    private System.ComponentModel.Container components = null;

    private Panel pnlBottom;
    private Panel pnlMain;
    private Button btnCancel;
    private Button btnOK;
    private Label lblName;
    private Label lblDescription;
    private Label lblListPrice;
    private Label lblDealerPrice;
    private ComboBox cboName;
    private TextBox txtDescription;
    private TextBox txtListPrice;
    private TextBox txtDealerPrice;
    private CheckBox chkOverRideDealer;
    private CheckBox chkDealerTaxable;

    public FormEditSetupCharge(SetupCharge setupCharge, ArrayList Names, CustomSetupChargeList listCustomSetupCharges, clsApplicationObject oAppObject)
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

      oSetupCharge = setupCharge;
      alNames = Names;
      m_listCustomSetupCharges = listCustomSetupCharges;
      m_oAppObject = oAppObject;
      m_bDealerTaxableChanged = false;

      if (oSetupCharge.Name.Length == 0)
      {
        this.Text = Strings.AddSetupChargePrompt;
      }

      LoadCustomSetupCharges();

      // This holds only when adding, when no list entries are left and the user lacks the
      // CustomSetupCharges right, since LoadCustomSetupCharges otherwise changes the style.
      if (cboName.DropDownStyle == ComboBoxStyle.DropDownList && cboName.Items.Count == 0)
      {
        ZALDETIABox.Show(Strings.NoManualCustomSetupChargesToAdd, Strings.NothingToAdd);
        this.DialogResult = DialogResult.Cancel;
      }

      // For a non-custom charge, only the override checkbox and, when it is checked, the dealer
      // price stay editable. For a custom charge, EnableEditableFields decides which price boxes
      // are editable.
      if (!oSetupCharge.Custom)
      {
        chkDealerTaxable.Visible = false;

        cboName.Enabled = false;
        txtDescription.Enabled = false;
        txtListPrice.Enabled = false;
        // Setting Checked to true fires chkOverRideDealer_CheckedChanged, which enables the dealer
        // price. Leaving it false fires nothing, so the box is disabled explicitly below.
        chkOverRideDealer.Checked = oSetupCharge.OverrideDealerPrice;
        if (!oSetupCharge.OverrideDealerPrice)
        {
          this.txtDealerPrice.Enabled = false;
        }
      }
      else
      {
        chkDealerTaxable.Visible = true;
        chkOverRideDealer.Enabled = false;
        txtDescription.Enabled = true;
        EnableEditableFields();
      }
    }

    public bool DealerTaxableChanged
    {
      get
      {
        return m_bDealerTaxableChanged;
      }
    }

    #region Misc public Functions

    /// <summary>
    /// btnOK has no DialogResult of its own, so the form stays open when EditData fails. Setting
    /// DialogResult to OK here closes the modal form.
    /// </summary>
    private void btnOK_Click(object sender, System.EventArgs e)
    {
      if (EditData())// if no errors proceed to save the data
      {
        SaveData();

        DialogResult = System.Windows.Forms.DialogResult.OK;
      }
    }


    #endregion


    #region Misc private Functions
    private void SaveData()
    {
      // A selected entry with a real CustomSetupChargeID (int.MinValue means none) links this
      // charge to that entry. Any type other than Value is stored as Percentage.
      if (cboName.SelectedItem != null && ((SetupCharge)cboName.SelectedItem).CustomSetupChargeID != int.MinValue)
      {
        oSetupCharge.Custom = true;
        oSetupCharge.CustomSetupChargeID = ((SetupCharge)cboName.SelectedItem).CustomSetupChargeID;
        oSetupCharge.CustomSetupChargeType = ((SetupCharge)cboName.SelectedItem).CustomSetupChargeType == CustomSetupChargeType.Value ? CustomSetupChargeType.Value : CustomSetupChargeType.Percentage;

        // Once the edited flag is true it stays true. It is only recomputed while it is still
        // false.
        if (!oSetupCharge.CustomSetupChargeEdited)
        {
          oSetupCharge.CustomSetupChargeEdited = IsCustomSetupChargeEdited();
        }
      }


      // The name comes from the combo text, so a name typed in DropDown mode is saved even when it
      // is not in the list.
      oSetupCharge.Name = cboName.Text;
      oSetupCharge.Description = txtDescription.Text;
      // Parsed with the current culture, the same one that KeyPressedFloat's TryParse uses for
      // each keystroke.
      oSetupCharge.ListPrice = float.Parse(txtListPrice.Text);
      oSetupCharge.DealerPrice = float.Parse(this.txtDealerPrice.Text);
      oSetupCharge.OverrideDealerPrice = chkOverRideDealer.Checked;

      // The checkbox is cast by its number: unchecked becomes value 0 and checked becomes value 1.
      TaxCalculationTypes dealerTaxable = (TaxCalculationTypes)Convert.ToInt32(chkDealerTaxable.Checked);
      if (oSetupCharge.DealerTaxable != dealerTaxable)
      {
        m_bDealerTaxableChanged = true;
        oSetupCharge.DealerTaxable = dealerTaxable;
      }
    }

    /// <summary>
    /// Checks run in this order: name, duplicate, list price, dealer price, then the override
    /// warning. Each failure shows its own message and skips the later checks, and answering No to
    /// the warning also rejects.
    /// </summary>
    private bool EditData()// validate and edit data
    {
      bool bGood = true;

      if (cboName.Text.Trim().Length == 0) //check For Required Fields
      {
        ZALDETIABox.Show(Strings.ANameIsRequired, Strings.Error);
        bGood = false;
      }

      if (bGood && DuplicateName(cboName.Text.Trim())) //check For Duplicate Fields
      {
        ZALDETIABox.Show(Strings.ASetupChargeWithThisNameAlreadyExists, Strings.Error);
        bGood = false;
      }

      if (bGood && txtListPrice.Text.Trim().Length == 0) //check For Required Fields
      {
        ZALDETIABox.Show(Strings.AListPriceIsRequired, Strings.Error);
        bGood = false;
      }

      if (bGood && txtDealerPrice.Text.Trim().Length == 0) //check For Required Fields
      {
        ZALDETIABox.Show(Strings.ADealerPriceIsRequired, Strings.Error);
        bGood = false;
      }

      if (bGood && chkOverRideDealer.Checked)
      {
        StringBuilder sb = new StringBuilder();
        sb.Append(Strings.ThereIsInvalidDataPresentOnTheFormClickOKToFixTheDataCancelToCloseTheFormWithoutSaving);
        sb.Append(Environment.NewLine);
        sb.Append(Environment.NewLine);
        sb.Append(Strings.OverriddenPricesWillBeResetIfAnyLinesAreChangedAddedDeletedThisIncludesPKUpdatesCopiedLinesEtc);
        sb.Append(Environment.NewLine);
        sb.Append(Strings.PricesShouldOnlyBeOverriddenRightBeforeTheQuoteIsOrderedAndWithAllOfTheLinesUpToDate);
        sb.Append(Environment.NewLine);
        sb.Append(Strings.Continue);
        if (MessageBox.Show(this, sb.ToString(), Strings.Warning, MessageBoxButtons.YesNo) == DialogResult.No)
        {
          bGood = false;
        }
      }

      return bGood;

    }

    /// <summary>
    /// Returns true when a match is found, ignoring case, so "Freight" matches "FREIGHT". An empty
    /// alNames returns false.
    /// </summary>
    private bool DuplicateName(string name)
    {
      bool bGood = false;

      foreach (string sName in alNames)
      {
        if (sName.ToUpper() == name.ToUpper())
        {
          bGood = true;
          break;
        }
      }

      return bGood;
    }

    private void KeyPressedFloat(object sender, KeyPressEventArgs e)//keypress event only floats
    {
      TextBox txtTextBox = (TextBox)sender;

      if (e.KeyChar != (char)Keys.Back)
      {
        float num;
        // The key is judged where it is typed, at the caret over any selection. Backspace always
        // passes. Example: "a" typed after "12" gives "12a", which fails to parse, so the key is dropped.
        if (!float.TryParse(txtTextBox.Text.Remove(txtTextBox.SelectionStart, txtTextBox.SelectionLength).Insert(txtTextBox.SelectionStart, e.KeyChar.ToString()), out num))
        {
          // Marking the key handled keeps the character out of the text box.
          e.Handled = true;
        }
      }
    }

    private void chkOverRideDealer_CheckedChanged(object sender, System.EventArgs e)
    {
      // Unchecking locks the box and puts back OriginalDealerPrice, which drops any override that
      // was typed.
      if (chkOverRideDealer.Checked)
      {
        txtDealerPrice.Enabled = true;
      }
      else
      {
        txtDealerPrice.Enabled = false;
        txtDealerPrice.Text = oSetupCharge.OriginalDealerPrice.ToString();
      }
    }

    #endregion

    /// <summary>
    /// When editing, the combo holds only the charge itself, with Simple style and disabled. When
    /// adding, it lists every entry whose ID differs from this charge's CustomSetupChargeID, and
    /// free typing is allowed only with the CustomSetupCharges right.
    /// </summary>
    private void LoadCustomSetupCharges()
    {
      cboName.BeginUpdate();
      if (oSetupCharge.Name.Length > 0)
      {
        cboName.Items.Add(oSetupCharge);
        cboName.Text = oSetupCharge.Name;
        cboName.DropDownStyle = ComboBoxStyle.Simple;
        cboName.Enabled = false;
      }
      else
      {
        foreach (CustomSetupCharge oCSC in m_listCustomSetupCharges)
        {
          if (oSetupCharge.CustomSetupChargeID != oCSC.ID)
          {
            cboName.Items.Add(CustomSetupChargeToSetupCharge(oCSC));
          }
        }
        if (m_oAppObject.User.ValidateSecurity("CustomSetupCharges"))
        {
          cboName.DropDownStyle = ComboBoxStyle.DropDown;
        }
      }
      cboName.EndUpdate();
    }

    /// <summary>
    /// Prices are rounded to two places before display, so 19.999 shows as "20".
    /// IsCustomSetupChargeEdited and EnableEditableFields compare against this same format.
    /// </summary>
    private void cboName_SelectedIndexChanged(object sender, System.EventArgs e)
    {
      SetupCharge scSelectedCustomSetupCharge = (SetupCharge)cboName.SelectedItem;

      txtDescription.Text = scSelectedCustomSetupCharge.Description;
      txtDealerPrice.Text = Math.Round(scSelectedCustomSetupCharge.DealerPrice, 2).ToString();
      txtListPrice.Text = Math.Round(scSelectedCustomSetupCharge.ListPrice, 2).ToString();
      chkDealerTaxable.Checked = scSelectedCustomSetupCharge.DealerTaxable == ZALDETIA.CommonLibrary.TaxCalculationTypes.Manual;

      EnableEditableFields();
    }

    private void EnableEditableFields()
    {
      if (cboName.SelectedItem != null && ((SetupCharge)cboName.SelectedItem).CustomSetupChargeID != int.MinValue)
      {
        // A price box is editable when its text is exactly "0" or the user holds the named right.
        // The list price accepts either right, while the dealer price accepts only
        // EditSystemSetupCharges.
        txtListPrice.Enabled = ((txtListPrice.Text == "0") || m_oAppObject.User.ValidateSecurity("EditSetupChargeCustomerPrice") || m_oAppObject.User.ValidateSecurity("EditSystemSetupCharges"));
        txtDealerPrice.Enabled = ((txtDealerPrice.Text == "0") || m_oAppObject.User.ValidateSecurity("EditSystemSetupCharges"));
      }
    }

    private bool IsCustomSetupChargeEdited()
    {
      SetupCharge oSelectedCustomSetupCharge = (SetupCharge)cboName.SelectedItem;

      bool bIsEdited = false;

      // Uses the same rounding and formatting as cboName_SelectedIndexChanged, so untouched fields
      // compare equal. Any difference in either price, the description or the tax flag counts as
      // edited.
      if (!txtDealerPrice.Text.Equals(Math.Round(oSelectedCustomSetupCharge.DealerPrice, 2).ToString()) ||
        !txtListPrice.Text.Equals(Math.Round(oSelectedCustomSetupCharge.ListPrice, 2).ToString()) ||
        oSelectedCustomSetupCharge.Description != txtDescription.Text ||
        (int)oSelectedCustomSetupCharge.DealerTaxable != Convert.ToInt32(chkDealerTaxable.Checked))
      {
        bIsEdited = true;
      }
      return bIsEdited;
    }

    private void cboName_TextUpdate(object sender, EventArgs e)
    {
      // Typing a new name clears the fields so that values from the previous selection do not
      // carry over to it.
      txtDescription.Text = string.Empty;
      txtDealerPrice.Text = string.Empty;
      txtListPrice.Text = string.Empty;
    }

    private SetupCharge CustomSetupChargeToSetupCharge(CustomSetupCharge oCSC)
    {
      SetupCharge oSC = new SetupCharge(oCSC);
      return oSC;
    }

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

    #region Windows Form Designer generated code


    /// <summary>
    /// cboName starts as DropDownList, and LoadCustomSetupCharges may change that. btnCancel is the
    /// CancelButton and returns Cancel, while btnOK is the AcceptButton, so Enter runs btnOK_Click.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormEditSetupCharge));
      this.pnlBottom = new System.Windows.Forms.Panel();
      this.btnCancel = new System.Windows.Forms.Button();
      this.btnOK = new System.Windows.Forms.Button();
      this.pnlMain = new System.Windows.Forms.Panel();
      this.chkDealerTaxable = new System.Windows.Forms.CheckBox();
      this.cboName = new System.Windows.Forms.ComboBox();
      this.chkOverRideDealer = new System.Windows.Forms.CheckBox();
      this.txtDealerPrice = new System.Windows.Forms.TextBox();
      this.txtListPrice = new System.Windows.Forms.TextBox();
      this.txtDescription = new System.Windows.Forms.TextBox();
      this.lblDealerPrice = new System.Windows.Forms.Label();
      this.lblListPrice = new System.Windows.Forms.Label();
      this.lblDescription = new System.Windows.Forms.Label();
      this.lblName = new System.Windows.Forms.Label();
      this.pnlBottom.SuspendLayout();
      this.pnlMain.SuspendLayout();
      this.SuspendLayout();
      //
      // pnlBottom
      //
      this.pnlBottom.Controls.Add(this.btnCancel);
      this.pnlBottom.Controls.Add(this.btnOK);
      resources.ApplyResources(this.pnlBottom, "pnlBottom");
      this.pnlBottom.Name = "pnlBottom";
      //
      // btnCancel
      //
      resources.ApplyResources(this.btnCancel, "btnCancel");
      this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.btnCancel.Name = "btnCancel";
      //
      // btnOK
      //
      resources.ApplyResources(this.btnOK, "btnOK");
      this.btnOK.Name = "btnOK";
      this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
      //
      // pnlMain
      //
      this.pnlMain.Controls.Add(this.chkDealerTaxable);
      this.pnlMain.Controls.Add(this.cboName);
      this.pnlMain.Controls.Add(this.chkOverRideDealer);
      this.pnlMain.Controls.Add(this.txtDealerPrice);
      this.pnlMain.Controls.Add(this.txtListPrice);
      this.pnlMain.Controls.Add(this.txtDescription);
      this.pnlMain.Controls.Add(this.lblDealerPrice);
      this.pnlMain.Controls.Add(this.lblListPrice);
      this.pnlMain.Controls.Add(this.lblDescription);
      this.pnlMain.Controls.Add(this.lblName);
      resources.ApplyResources(this.pnlMain, "pnlMain");
      this.pnlMain.Name = "pnlMain";
      //
      // chkDealerTaxable
      //
      resources.ApplyResources(this.chkDealerTaxable, "chkDealerTaxable");
      this.chkDealerTaxable.Name = "chkDealerTaxable";
      //
      // cboName
      //
      this.cboName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
      this.cboName.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
      this.cboName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.cboName.FormattingEnabled = true;
      resources.ApplyResources(this.cboName, "cboName");
      this.cboName.Name = "cboName";
      this.cboName.SelectedIndexChanged += new System.EventHandler(this.cboName_SelectedIndexChanged);
      this.cboName.TextUpdate += new System.EventHandler(this.cboName_TextUpdate);
      //
      // chkOverRideDealer
      //
      resources.ApplyResources(this.chkOverRideDealer, "chkOverRideDealer");
      this.chkOverRideDealer.Name = "chkOverRideDealer";
      this.chkOverRideDealer.CheckedChanged += new System.EventHandler(this.chkOverRideDealer_CheckedChanged);
      //
      // txtDealerPrice
      //
      resources.ApplyResources(this.txtDealerPrice, "txtDealerPrice");
      this.txtDealerPrice.Name = "txtDealerPrice";
      this.txtDealerPrice.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KeyPressedFloat);
      //
      // txtListPrice
      //
      resources.ApplyResources(this.txtListPrice, "txtListPrice");
      this.txtListPrice.Name = "txtListPrice";
      this.txtListPrice.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KeyPressedFloat);
      //
      // txtDescription
      //
      resources.ApplyResources(this.txtDescription, "txtDescription");
      this.txtDescription.Name = "txtDescription";
      //
      // lblDealerPrice
      //
      resources.ApplyResources(this.lblDealerPrice, "lblDealerPrice");
      this.lblDealerPrice.Name = "lblDealerPrice";
      //
      // lblListPrice
      //
      resources.ApplyResources(this.lblListPrice, "lblListPrice");
      this.lblListPrice.Name = "lblListPrice";
      //
      // lblDescription
      //
      resources.ApplyResources(this.lblDescription, "lblDescription");
      this.lblDescription.Name = "lblDescription";
      //
      // lblName
      //
      resources.ApplyResources(this.lblName, "lblName");
      this.lblName.Name = "lblName";
      //
      // FormEditSetupCharge
      //
      this.AcceptButton = this.btnOK;
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.CancelButton = this.btnCancel;
      this.Controls.Add(this.pnlMain);
      this.Controls.Add(this.pnlBottom);
      this.Name = "FormEditSetupCharge";
      this.pnlBottom.ResumeLayout(false);
      this.pnlMain.ResumeLayout(false);
      this.pnlMain.PerformLayout();
      this.ResumeLayout(false);

    }
    #endregion
  }
}
