/*
 * Shows one two-step company record in a modal dialog and writes the user's edits back into the
 * same company object when Submit passes validation. The constructor fills the
 * order-acknowledgement list and runs LoadSettings, which loads the company's discounts and hides
 * or moves groups. It then applies the programming-point hooks and loads the custom region. Load
 * copies the company fields into the controls, converting stored pricing fractions into displayed
 * percentages. Submit runs EditData, whose pricing checks turn the entered percentages back into
 * fractions, and then copies the text fields and the tracked discount list onto the company.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CustomUIFramework;
using ZALDETIA.CustomUIFramework.Regions;
using WeltaRia.WebCommon;
using ZALDETIA.UserManagement.CustomUI;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.UserManagement
{
  /// <summary>
  /// Class created to support display and edit company info
  /// </summary>
  public class CompanyInfo : Form
  {
    private HelpProvider hpHelpProvider;
    /// <summary>
    /// Help file and topic that the constructor registers with the help provider for this form.
    /// </summary>
    private const string HELP_FILE_NAME = "CenterPoint.chm";
    private const string HELP_FILE_TOPIC = "CenterPoint/Client_Management/Create_Two-step_Companies_and_Users_using_the_Company_Method.htm";
    /// <summary>
    /// Extension hooks used for the form title, text-box length overrides, the custom region,
    /// after-load adjustments and company validation. The constructor, Load and EditData call it
    /// without a null check, so callers must supply one.
    /// </summary>
    private AProgrammingPoints m_oProgrammingPoints;
    /// <summary>
    /// Set by textCompanyName_Validating and read by textCompanyName_Validated to decide whether to
    /// clear the name error marker.
    /// </summary>
    private bool m_bValidCompany = true;
    /// <summary>
    /// The caller's company object. Submit and the two pricing checks write into it directly, so
    /// the caller sees the results through the same reference.
    /// </summary>
    private TwoStepCompanyData oCompany;
    private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;

    /// <summary>
    /// List of all discounts that are available.
    /// </summary>
    private DiscountInfoList m_lAllClientDiscounts = new DiscountInfoList();

    /// <summary>
    /// List of all discounts that are currently used by this company.
    /// </summary>
    private DiscountInfoList m_lUsedClientDiscounts = new DiscountInfoList();

    /// <summary>
    /// List of all discounts that are used by this company accroding to this form.
    /// </summary>
    private TwoStepCompanyDiscountList _companyDiscounts;

    /// <summary>
    /// List of all the existing companies.
    /// </summary>
    private TwoStepCompanyDataList m_oCompanyList;
    /// <summary>
    /// Set by textIntegrationID2_Validating. It ends true only when the latest check reported a
    /// duplicate, and textIntegrationID2_Validated clears the marker only while it is false.
    /// </summary>
    private bool m_bValidIntegrationID2;
    /// <summary>
    /// Set by CompanyFormModify when any text box on the form reports Modified and never reset.
    /// EditData uses it to decide whether to reject a name that occurs more than once in the
    /// company list.
    /// </summary>
    private bool m_bIsDirty;
    /// <summary>
    /// Region returned by the custom UI framework. Once it is non-null, LoadCustomRegion does not
    /// load again.
    /// </summary>
    private IRegionWrapper m_oCustomRegion;

    private Panel pnlBottom;
    private Panel pnlMain;
    private Button btn_Cancel;
    private Button btn_Submit;
    private ComboBox cboOrderAck;
    private GroupBox grpPricing;
    private Panel pnlMarkupPriceType;
    private RadioButton rbFromList;
    private RadioButton rbFromDealer;
    private Panel pnlMarkupType;
    private RadioButton rbDiscount;
    private RadioButton rbMarkup;
    private TextBox txtMaxMarkupAmount;
    private Label lblMaxMarkupAmount;
    private TextBox txtMinMarkupAmount;
    private Label lblMinMarkupAmount;
    private TextBox txtMaxMarkupPercentage;
    private Label lblMaxMarkupPercentage;
    private TextBox txtMinMarkupPercentage;
    private Label lblMinMarkupPercentage;
    private TextBox txtPresetMarkupAmount;
    private Label lblPresetMarkupAmount;
    private TextBox txtPresetMarkupPercentage;
    private Label lblPresetMarkupPercentage;
    private RadioButton rbNone;
    private GroupBox grpClientDiscounts;
    private ListView lvClientDiscounts;
    private ColumnHeader columnHeader1;
    private ColumnHeader columnHeader2;
    private Button btnDeleteClientDiscount;
    private Button btnEditClientDiscount;
    private Button btnAddClientDiscount;
    private RadioButton rbFromTwoStep;
    private Label label13;
    private ErrorProvider epCompanyInfo;
    private Panel pnlTop;
    private Label lblIntegrationID2;
    private Label lblName;
    private Label lblState;
    private Label lblAddress1;
    private Label lblZip;
    private Label lblAddress2;
    private TextBox textCompanyAddr1;
    private Label lblAddress3;
    private TextBox textCompanyCity;
    private Label lblCity;
    private TextBox textCompanyState;
    private TextBox textIntegrationID2;
    private TextBox textCompanyZip;
    private TextBox textIntegrationID;
    private TextBox textCompanyAddr2;
    private Label label18;
    private TextBox txtCompanyCountry;
    private TextBox textCompanyEmail;
    private Label lblCountry;
    private Label label17;
    private Label label1;
    private TextBox textCompanyFax;
    private TextBox textCompanyAddr3;
    private Label label16;
    private TextBox textCompanyName;
    private TextBox textCompanyPhone;
    /// <summary>
    /// Holds the order-acknowledgement panel and the custom region panel. LoadSettings sets its
    /// flow direction, and that direction is passed to the custom region.
    /// </summary>
    private FlowLayoutPanel flowLayoutPanelCustom;
    private Panel pnlCustomRegion;
    private System.ComponentModel.IContainer components;
    private Panel pnlOrderack;
    private GroupBox grpTwoStep;
    private TextBox txtTwoStepMarkupPct;
    private Label lblTwoStepMarkupPct;
    private TextBox txtTwoStepMarkupAmt;
    private Label lblTwoStepMarkupAmt;

    /// <summary>
    /// Initializes an instance of the <see cref="CompanyInfo"></see> class.
    /// </summary>
    public CompanyInfo(Icon icon, ref TwoStepCompanyData company, ZALDETIA.ApplicationObject.clsApplicationObject appObject,
      DiscountInfoList clientDiscounts, TwoStepCompanyDataList companyList, AProgrammingPoints programmingPoints)
    {
      // Must run first, because every step below touches designer-created controls.
      InitializeComponent();
      // The designer turns off the minimize and maximize boxes, so HelpButton shows a title-bar
      // help button that opens the registered topic through this provider.
      hpHelpProvider = new HelpProvider();
      HelpButton = true;
      hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
      hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
      hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
      hpHelpProvider.SetShowHelp(this, true);
      m_oAppObject = appObject;
      m_lAllClientDiscounts = clientDiscounts;
      _companyDiscounts = new TwoStepCompanyDiscountList();
      m_oProgrammingPoints = programmingPoints;

      // Runs after m_oAppObject is assigned because both setters read the user's security rights
      // from it.
      SetReadonlyPropertyForIntegrationIdTextBox();
      SetReadonlyPropertyForIntegrationId2TextBox();

      Icon = icon;
      oCompany = company;
      // A null list becomes an empty one, so the name-uniqueness checks and the validation hook
      // always get a list.
      m_oCompanyList = (companyList != null) ? companyList : new TwoStepCompanyDataList();

      // Adds every value of the enum in declaration order, so index 0 is the first declared
      // member.
      foreach (ZALDETIA.CommonLibrary.Quotation.OrderAcknowledgementTypes orderAckType in Enum.GetValues(typeof(ZALDETIA.CommonLibrary.Quotation.OrderAcknowledgementTypes)))
      {
        cboOrderAck.Items.Add(orderAckType);
      }

      // The stored int is cast to the enum and looked up among the added values. A value that
      // matches no member falls back to the first entry, so the combo always has a selection and
      // Submit can cast SelectedItem back to int.
      if (cboOrderAck.Items.Contains((ZALDETIA.CommonLibrary.Quotation.OrderAcknowledgementTypes)oCompany.OrderAckType))
      {
        cboOrderAck.SelectedItem = (ZALDETIA.CommonLibrary.Quotation.OrderAcknowledgementTypes)oCompany.OrderAckType;
      }
      else
      {
        cboOrderAck.SelectedIndex = 0;
      }

      // Must run before LoadCustomRegion, because it sets the flow direction that the custom
      // region receives and hides the groups whose positions the region later shifts.
      LoadSettings();

      string formText = m_oProgrammingPoints.GetCompanyFormText();

      // A null or empty title from the hook keeps the designer's form text.
      if (!string.IsNullOrEmpty(formText))
      {
        Text = formText;
      }

      var parameters = new GetCompanyInfoModificationsParameters
      {
        AppObject = appObject,
        DiscountInfoList = clientDiscounts,
        Icon = icon,
        TwoStepCompanyData = company
      };

      var results = m_oProgrammingPoints.GetCompanyInfoModifications(parameters);

      // MaxLengthOverrides maps a control Name to a length. Every nested TextBox is collected, and
      // for each key the first box with that exact Name gets the new MaxLength. For example,
      // {"textCompanyZip": 10} limits the zip box to 10 characters, and a key matching no box is
      // ignored.
      if (results.MaxLengthOverrides.Count > 0)
      {
        var textBoxList = new List<Control>();
        GetTextBox(textBoxList, this);
        foreach (string name in results.MaxLengthOverrides.Keys)
        {
          foreach (Control textBox in textBoxList)
          {
            if (textBox.Name == name)
            {
              ((TextBox)textBox).MaxLength = results.MaxLengthOverrides[name];
              break;
            }
          }
        }
      }

      // Runs last so the group boxes are shifted from their final positions after the earlier
      // hiding and moving.
      LoadCustomRegion();
    }

    /// <summary>
    /// Depth-first walk that appends every TextBox at any nesting depth under the given control to
    /// the list, in the order the Controls collections return them.
    /// </summary>
    private void GetTextBox(List<Control> TextList, Control control)
    {

      if (control.HasChildren)
      {
        foreach (var ctrl in control.Controls)
        {
          if (ctrl is TextBox)
          {
            TextList.Add((Control)ctrl);
          }

          if (((Control)ctrl).HasChildren)
          {
            GetTextBox(TextList, (Control)ctrl);
          }
        }
      }
    }
    /// <summary>
    /// Allows a custom dll to load a custom area of the CompanyInfo screen, in case there's any extra functionality the client would like to see included with the Company Info
    /// </summary>
    private void LoadCustomRegion()
    {
      // Loads at most once, and only when hooks exist. A null framework leaves the designer layout
      // unchanged.
      if (m_oCustomRegion == null && m_oProgrammingPoints != null)
      {
        ABootstrapper customUiFramework = m_oProgrammingPoints.GetCustomUIFrameworkInstance();
        if (customUiFramework != null)
        {
          pnlCustomRegion.Controls.Clear();

          CustomUI.CompanyInfoCustomRegionInitParameters initParameters = new CustomUI.CompanyInfoCustomRegionInitParameters()
          {
            AppObject = m_oAppObject
            , ClientID = oCompany.ClientID
            , CompanyID = oCompany.CompanyID
            , FlowDirection = flowLayoutPanelCustom.FlowDirection

          };

          m_oCustomRegion = customUiFramework.LoadCustomRegion(pnlCustomRegion, "CompanyInfoCustomRegion", initParameters);

          // Each group moves by flowLayoutPanelCustom.Height minus pnlCustomRegion.Height, both
          // measured after the region is loaded. For example, heights of 120 and 80 move every
          // group down 40 pixels, and a negative difference moves them up.
          grpClientDiscounts.Location = new Point(grpClientDiscounts.Location.X, grpClientDiscounts.Location.Y + flowLayoutPanelCustom.Height - pnlCustomRegion.Height);
          grpPricing.Location = new Point(grpPricing.Location.X, grpPricing.Location.Y + flowLayoutPanelCustom.Height - pnlCustomRegion.Height);
          grpTwoStep.Location = new Point(grpTwoStep.Location.X, grpTwoStep.Location.Y + flowLayoutPanelCustom.Height - pnlCustomRegion.Height);
        }
      }
    }

    /// <summary>
    /// Defaults to read-only and unlocks only when an app object and user exist and the user holds
    /// the named right.
    /// </summary>
    private void SetReadonlyPropertyForIntegrationIdTextBox()
    {
      textIntegrationID.ReadOnly = true;

      // To unlock the integrationId text box to be Editable by User.
      if (m_oAppObject != null && m_oAppObject.User != null && m_oAppObject.User.ValidateSecurity("CanEditCompanyIntegrationID1"))
      {
        textIntegrationID.ReadOnly = false;
      }
    }

    /// <summary>
    /// Same rule as the first ID box, using its own right name. AfterLoadCompanyForm in Load can
    /// still override this read-only state.
    /// </summary>
    private void SetReadonlyPropertyForIntegrationId2TextBox()
    {
      textIntegrationID2.ReadOnly = true;

      // To unlock the integrationId text box to be Editable by User.
      if (m_oAppObject != null && m_oAppObject.User != null && m_oAppObject.User.ValidateSecurity("CanEditCompanyIntegrationID2"))
      {
        textIntegrationID2.ReadOnly = false;
      }
    }

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    /// <param name="disposing"></param>
    protected override void Dispose(bool disposing)
    {
      // Disposing the container also disposes the error provider, which the designer registered
      // with it.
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
    /// Required for Windows Form Designer support. Do not change contents
    /// </summary>
    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CompanyInfo));
      this.pnlBottom = new System.Windows.Forms.Panel();
      this.btn_Cancel = new System.Windows.Forms.Button();
      this.btn_Submit = new System.Windows.Forms.Button();
      this.pnlMain = new System.Windows.Forms.Panel();
      this.grpTwoStep = new System.Windows.Forms.GroupBox();
      this.txtTwoStepMarkupPct = new System.Windows.Forms.TextBox();
      this.lblTwoStepMarkupPct = new System.Windows.Forms.Label();
      this.txtTwoStepMarkupAmt = new System.Windows.Forms.TextBox();
      this.lblTwoStepMarkupAmt = new System.Windows.Forms.Label();
      this.flowLayoutPanelCustom = new System.Windows.Forms.FlowLayoutPanel();
      this.pnlOrderack = new System.Windows.Forms.Panel();
      this.cboOrderAck = new System.Windows.Forms.ComboBox();
      this.label13 = new System.Windows.Forms.Label();
      this.pnlCustomRegion = new System.Windows.Forms.Panel();
      this.pnlTop = new System.Windows.Forms.Panel();
      this.lblIntegrationID2 = new System.Windows.Forms.Label();
      this.lblName = new System.Windows.Forms.Label();
      this.lblState = new System.Windows.Forms.Label();
      this.lblAddress1 = new System.Windows.Forms.Label();
      this.lblZip = new System.Windows.Forms.Label();
      this.lblAddress2 = new System.Windows.Forms.Label();
      this.textCompanyAddr1 = new System.Windows.Forms.TextBox();
      this.lblAddress3 = new System.Windows.Forms.Label();
      this.textCompanyCity = new System.Windows.Forms.TextBox();
      this.lblCity = new System.Windows.Forms.Label();
      this.textCompanyState = new System.Windows.Forms.TextBox();
      this.textIntegrationID2 = new System.Windows.Forms.TextBox();
      this.textCompanyZip = new System.Windows.Forms.TextBox();
      this.textIntegrationID = new System.Windows.Forms.TextBox();
      this.textCompanyAddr2 = new System.Windows.Forms.TextBox();
      this.label18 = new System.Windows.Forms.Label();
      this.txtCompanyCountry = new System.Windows.Forms.TextBox();
      this.textCompanyEmail = new System.Windows.Forms.TextBox();
      this.lblCountry = new System.Windows.Forms.Label();
      this.label17 = new System.Windows.Forms.Label();
      this.label1 = new System.Windows.Forms.Label();
      this.textCompanyFax = new System.Windows.Forms.TextBox();
      this.textCompanyAddr3 = new System.Windows.Forms.TextBox();
      this.label16 = new System.Windows.Forms.Label();
      this.textCompanyName = new System.Windows.Forms.TextBox();
      this.textCompanyPhone = new System.Windows.Forms.TextBox();
      this.grpClientDiscounts = new System.Windows.Forms.GroupBox();
      this.lvClientDiscounts = new System.Windows.Forms.ListView();
      this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
      this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
      this.btnDeleteClientDiscount = new System.Windows.Forms.Button();
      this.btnEditClientDiscount = new System.Windows.Forms.Button();
      this.btnAddClientDiscount = new System.Windows.Forms.Button();
      this.grpPricing = new System.Windows.Forms.GroupBox();
      this.txtMaxMarkupAmount = new System.Windows.Forms.TextBox();
      this.lblMaxMarkupAmount = new System.Windows.Forms.Label();
      this.txtMinMarkupAmount = new System.Windows.Forms.TextBox();
      this.lblMinMarkupAmount = new System.Windows.Forms.Label();
      this.txtMaxMarkupPercentage = new System.Windows.Forms.TextBox();
      this.lblMaxMarkupPercentage = new System.Windows.Forms.Label();
      this.txtMinMarkupPercentage = new System.Windows.Forms.TextBox();
      this.lblMinMarkupPercentage = new System.Windows.Forms.Label();
      this.txtPresetMarkupAmount = new System.Windows.Forms.TextBox();
      this.lblPresetMarkupAmount = new System.Windows.Forms.Label();
      this.txtPresetMarkupPercentage = new System.Windows.Forms.TextBox();
      this.lblPresetMarkupPercentage = new System.Windows.Forms.Label();
      this.pnlMarkupPriceType = new System.Windows.Forms.Panel();
      this.rbFromTwoStep = new System.Windows.Forms.RadioButton();
      this.rbFromList = new System.Windows.Forms.RadioButton();
      this.rbFromDealer = new System.Windows.Forms.RadioButton();
      this.pnlMarkupType = new System.Windows.Forms.Panel();
      this.rbNone = new System.Windows.Forms.RadioButton();
      this.rbDiscount = new System.Windows.Forms.RadioButton();
      this.rbMarkup = new System.Windows.Forms.RadioButton();
      this.epCompanyInfo = new System.Windows.Forms.ErrorProvider(this.components);
      this.pnlBottom.SuspendLayout();
      this.pnlMain.SuspendLayout();
      this.grpTwoStep.SuspendLayout();
      this.flowLayoutPanelCustom.SuspendLayout();
      this.pnlOrderack.SuspendLayout();
      this.pnlTop.SuspendLayout();
      this.grpClientDiscounts.SuspendLayout();
      this.grpPricing.SuspendLayout();
      this.pnlMarkupPriceType.SuspendLayout();
      this.pnlMarkupType.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.epCompanyInfo)).BeginInit();
      this.SuspendLayout();
      // 
      // pnlBottom
      // 
      resources.ApplyResources(this.pnlBottom, "pnlBottom");
      this.pnlBottom.Controls.Add(this.btn_Cancel);
      this.pnlBottom.Controls.Add(this.btn_Submit);
      this.pnlBottom.Name = "pnlBottom";
      // 
      // btn_Cancel
      // 
      resources.ApplyResources(this.btn_Cancel, "btn_Cancel");
      this.btn_Cancel.CausesValidation = false;
      this.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.btn_Cancel.Name = "btn_Cancel";
      this.btn_Cancel.Click += new System.EventHandler(this.btnCancel_Click);
      // 
      // btn_Submit
      // 
      resources.ApplyResources(this.btn_Submit, "btn_Submit");
      this.btn_Submit.Name = "btn_Submit";
      this.btn_Submit.Click += new System.EventHandler(this.btn_Submit_Click);
      // 
      // pnlMain
      // 
      resources.ApplyResources(this.pnlMain, "pnlMain");
      this.pnlMain.Controls.Add(this.grpTwoStep);
      this.pnlMain.Controls.Add(this.flowLayoutPanelCustom);
      this.pnlMain.Controls.Add(this.pnlTop);
      this.pnlMain.Controls.Add(this.grpClientDiscounts);
      this.pnlMain.Controls.Add(this.grpPricing);
      this.pnlMain.Name = "pnlMain";
      // 
      // grpTwoStep
      // 
      this.grpTwoStep.Controls.Add(this.txtTwoStepMarkupPct);
      this.grpTwoStep.Controls.Add(this.lblTwoStepMarkupPct);
      this.grpTwoStep.Controls.Add(this.txtTwoStepMarkupAmt);
      this.grpTwoStep.Controls.Add(this.lblTwoStepMarkupAmt);
      resources.ApplyResources(this.grpTwoStep, "grpTwoStep");
      this.grpTwoStep.Name = "grpTwoStep";
      this.grpTwoStep.TabStop = false;
      // 
      // txtTwoStepMarkupPct
      // 
      resources.ApplyResources(this.txtTwoStepMarkupPct, "txtTwoStepMarkupPct");
      this.txtTwoStepMarkupPct.Name = "txtTwoStepMarkupPct";
      // 
      // lblTwoStepMarkupPct
      // 
      resources.ApplyResources(this.lblTwoStepMarkupPct, "lblTwoStepMarkupPct");
      this.lblTwoStepMarkupPct.Name = "lblTwoStepMarkupPct";
      // 
      // txtTwoStepMarkupAmt
      // 
      resources.ApplyResources(this.txtTwoStepMarkupAmt, "txtTwoStepMarkupAmt");
      this.txtTwoStepMarkupAmt.Name = "txtTwoStepMarkupAmt";
      // 
      // lblTwoStepMarkupAmt
      // 
      resources.ApplyResources(this.lblTwoStepMarkupAmt, "lblTwoStepMarkupAmt");
      this.lblTwoStepMarkupAmt.Name = "lblTwoStepMarkupAmt";
      // 
      // flowLayoutPanelCustom
      // 
      resources.ApplyResources(this.flowLayoutPanelCustom, "flowLayoutPanelCustom");
      this.flowLayoutPanelCustom.Controls.Add(this.pnlOrderack);
      this.flowLayoutPanelCustom.Controls.Add(this.pnlCustomRegion);
      this.flowLayoutPanelCustom.Name = "flowLayoutPanelCustom";
      // 
      // pnlOrderack
      // 
      this.pnlOrderack.Controls.Add(this.cboOrderAck);
      this.pnlOrderack.Controls.Add(this.label13);
      resources.ApplyResources(this.pnlOrderack, "pnlOrderack");
      this.pnlOrderack.Name = "pnlOrderack";
      // 
      // cboOrderAck
      // 
      this.cboOrderAck.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      resources.ApplyResources(this.cboOrderAck, "cboOrderAck");
      this.cboOrderAck.Name = "cboOrderAck";
      // 
      // label13
      // 
      resources.ApplyResources(this.label13, "label13");
      this.label13.Name = "label13";
      // 
      // pnlCustomRegion
      // 
      resources.ApplyResources(this.pnlCustomRegion, "pnlCustomRegion");
      this.pnlCustomRegion.Name = "pnlCustomRegion";
      // 
      // pnlTop
      // 
      resources.ApplyResources(this.pnlTop, "pnlTop");
      this.pnlTop.Controls.Add(this.lblIntegrationID2);
      this.pnlTop.Controls.Add(this.lblName);
      this.pnlTop.Controls.Add(this.lblState);
      this.pnlTop.Controls.Add(this.lblAddress1);
      this.pnlTop.Controls.Add(this.lblZip);
      this.pnlTop.Controls.Add(this.lblAddress2);
      this.pnlTop.Controls.Add(this.textCompanyAddr1);
      this.pnlTop.Controls.Add(this.lblAddress3);
      this.pnlTop.Controls.Add(this.textCompanyCity);
      this.pnlTop.Controls.Add(this.lblCity);
      this.pnlTop.Controls.Add(this.textCompanyState);
      this.pnlTop.Controls.Add(this.textIntegrationID2);
      this.pnlTop.Controls.Add(this.textCompanyZip);
      this.pnlTop.Controls.Add(this.textIntegrationID);
      this.pnlTop.Controls.Add(this.textCompanyAddr2);
      this.pnlTop.Controls.Add(this.label18);
      this.pnlTop.Controls.Add(this.txtCompanyCountry);
      this.pnlTop.Controls.Add(this.textCompanyEmail);
      this.pnlTop.Controls.Add(this.lblCountry);
      this.pnlTop.Controls.Add(this.label17);
      this.pnlTop.Controls.Add(this.label1);
      this.pnlTop.Controls.Add(this.textCompanyFax);
      this.pnlTop.Controls.Add(this.textCompanyAddr3);
      this.pnlTop.Controls.Add(this.label16);
      this.pnlTop.Controls.Add(this.textCompanyName);
      this.pnlTop.Controls.Add(this.textCompanyPhone);
      this.pnlTop.Name = "pnlTop";
      // 
      // lblIntegrationID2
      // 
      resources.ApplyResources(this.lblIntegrationID2, "lblIntegrationID2");
      this.lblIntegrationID2.Name = "lblIntegrationID2";
      // 
      // lblName
      // 
      resources.ApplyResources(this.lblName, "lblName");
      this.lblName.Name = "lblName";
      // 
      // lblState
      // 
      resources.ApplyResources(this.lblState, "lblState");
      this.lblState.Name = "lblState";
      // 
      // lblAddress1
      // 
      resources.ApplyResources(this.lblAddress1, "lblAddress1");
      this.lblAddress1.Name = "lblAddress1";
      // 
      // lblZip
      // 
      resources.ApplyResources(this.lblZip, "lblZip");
      this.lblZip.Name = "lblZip";
      // 
      // lblAddress2
      // 
      resources.ApplyResources(this.lblAddress2, "lblAddress2");
      this.lblAddress2.Name = "lblAddress2";
      // 
      // textCompanyAddr1
      // 
      resources.ApplyResources(this.textCompanyAddr1, "textCompanyAddr1");
      this.textCompanyAddr1.Name = "textCompanyAddr1";
      // 
      // lblAddress3
      // 
      resources.ApplyResources(this.lblAddress3, "lblAddress3");
      this.lblAddress3.Name = "lblAddress3";
      // 
      // textCompanyCity
      // 
      resources.ApplyResources(this.textCompanyCity, "textCompanyCity");
      this.textCompanyCity.Name = "textCompanyCity";
      // 
      // lblCity
      // 
      resources.ApplyResources(this.lblCity, "lblCity");
      this.lblCity.Name = "lblCity";
      // 
      // textCompanyState
      // 
      resources.ApplyResources(this.textCompanyState, "textCompanyState");
      this.textCompanyState.Name = "textCompanyState";
      // 
      // textIntegrationID2
      // 
      resources.ApplyResources(this.textIntegrationID2, "textIntegrationID2");
      this.textIntegrationID2.Name = "textIntegrationID2";
      this.textIntegrationID2.Validating += new System.ComponentModel.CancelEventHandler(this.textIntegrationID2_Validating);
      this.textIntegrationID2.Validated += new System.EventHandler(this.textIntegrationID2_Validated);
      // 
      // textCompanyZip
      // 
      resources.ApplyResources(this.textCompanyZip, "textCompanyZip");
      this.textCompanyZip.Name = "textCompanyZip";
      // 
      // textIntegrationID
      // 
      resources.ApplyResources(this.textIntegrationID, "textIntegrationID");
      this.textIntegrationID.Name = "textIntegrationID";
      // 
      // textCompanyAddr2
      // 
      resources.ApplyResources(this.textCompanyAddr2, "textCompanyAddr2");
      this.textCompanyAddr2.Name = "textCompanyAddr2";
      // 
      // label18
      // 
      resources.ApplyResources(this.label18, "label18");
      this.label18.Name = "label18";
      // 
      // txtCompanyCountry
      // 
      resources.ApplyResources(this.txtCompanyCountry, "txtCompanyCountry");
      this.txtCompanyCountry.Name = "txtCompanyCountry";
      // 
      // textCompanyEmail
      // 
      resources.ApplyResources(this.textCompanyEmail, "textCompanyEmail");
      this.textCompanyEmail.Name = "textCompanyEmail";
      // 
      // lblCountry
      // 
      resources.ApplyResources(this.lblCountry, "lblCountry");
      this.lblCountry.Name = "lblCountry";
      // 
      // label17
      // 
      resources.ApplyResources(this.label17, "label17");
      this.label17.Name = "label17";
      // 
      // label1
      // 
      resources.ApplyResources(this.label1, "label1");
      this.label1.Name = "label1";
      // 
      // textCompanyFax
      // 
      resources.ApplyResources(this.textCompanyFax, "textCompanyFax");
      this.textCompanyFax.Name = "textCompanyFax";
      // 
      // textCompanyAddr3
      // 
      resources.ApplyResources(this.textCompanyAddr3, "textCompanyAddr3");
      this.textCompanyAddr3.Name = "textCompanyAddr3";
      // 
      // label16
      // 
      resources.ApplyResources(this.label16, "label16");
      this.label16.Name = "label16";
      // 
      // textCompanyName
      // 
      resources.ApplyResources(this.textCompanyName, "textCompanyName");
      this.textCompanyName.Name = "textCompanyName";
      this.textCompanyName.Validating += new System.ComponentModel.CancelEventHandler(this.textCompanyName_Validating);
      this.textCompanyName.Validated += new System.EventHandler(this.textCompanyName_Validated);
      // 
      // textCompanyPhone
      // 
      resources.ApplyResources(this.textCompanyPhone, "textCompanyPhone");
      this.textCompanyPhone.Name = "textCompanyPhone";
      // 
      // grpClientDiscounts
      // 
      resources.ApplyResources(this.grpClientDiscounts, "grpClientDiscounts");
      this.grpClientDiscounts.Controls.Add(this.lvClientDiscounts);
      this.grpClientDiscounts.Controls.Add(this.btnDeleteClientDiscount);
      this.grpClientDiscounts.Controls.Add(this.btnEditClientDiscount);
      this.grpClientDiscounts.Controls.Add(this.btnAddClientDiscount);
      this.grpClientDiscounts.Name = "grpClientDiscounts";
      this.grpClientDiscounts.TabStop = false;
      // 
      // lvClientDiscounts
      // 
      this.lvClientDiscounts.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2});
      this.lvClientDiscounts.FullRowSelect = true;
      this.lvClientDiscounts.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
      resources.ApplyResources(this.lvClientDiscounts, "lvClientDiscounts");
      this.lvClientDiscounts.MultiSelect = false;
      this.lvClientDiscounts.Name = "lvClientDiscounts";
      this.lvClientDiscounts.Sorting = System.Windows.Forms.SortOrder.Ascending;
      this.lvClientDiscounts.UseCompatibleStateImageBehavior = false;
      this.lvClientDiscounts.View = System.Windows.Forms.View.Details;
      this.lvClientDiscounts.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.lvClientDiscounts_MouseDoubleClick);
      // 
      // columnHeader1
      // 
      resources.ApplyResources(this.columnHeader1, "columnHeader1");
      // 
      // columnHeader2
      // 
      resources.ApplyResources(this.columnHeader2, "columnHeader2");
      // 
      // btnDeleteClientDiscount
      // 
      resources.ApplyResources(this.btnDeleteClientDiscount, "btnDeleteClientDiscount");
      this.btnDeleteClientDiscount.Name = "btnDeleteClientDiscount";
      this.btnDeleteClientDiscount.Click += new System.EventHandler(this.btnDeleteClientDiscount_Click);
      // 
      // btnEditClientDiscount
      // 
      resources.ApplyResources(this.btnEditClientDiscount, "btnEditClientDiscount");
      this.btnEditClientDiscount.Name = "btnEditClientDiscount";
      this.btnEditClientDiscount.Click += new System.EventHandler(this.btnEditClientDiscount_Click);
      // 
      // btnAddClientDiscount
      // 
      resources.ApplyResources(this.btnAddClientDiscount, "btnAddClientDiscount");
      this.btnAddClientDiscount.Name = "btnAddClientDiscount";
      this.btnAddClientDiscount.Click += new System.EventHandler(this.btnAddClientDiscount_Click);
      // 
      // grpPricing
      // 
      resources.ApplyResources(this.grpPricing, "grpPricing");
      this.grpPricing.Controls.Add(this.txtMaxMarkupAmount);
      this.grpPricing.Controls.Add(this.lblMaxMarkupAmount);
      this.grpPricing.Controls.Add(this.txtMinMarkupAmount);
      this.grpPricing.Controls.Add(this.lblMinMarkupAmount);
      this.grpPricing.Controls.Add(this.txtMaxMarkupPercentage);
      this.grpPricing.Controls.Add(this.lblMaxMarkupPercentage);
      this.grpPricing.Controls.Add(this.txtMinMarkupPercentage);
      this.grpPricing.Controls.Add(this.lblMinMarkupPercentage);
      this.grpPricing.Controls.Add(this.txtPresetMarkupAmount);
      this.grpPricing.Controls.Add(this.lblPresetMarkupAmount);
      this.grpPricing.Controls.Add(this.txtPresetMarkupPercentage);
      this.grpPricing.Controls.Add(this.lblPresetMarkupPercentage);
      this.grpPricing.Controls.Add(this.pnlMarkupPriceType);
      this.grpPricing.Controls.Add(this.pnlMarkupType);
      this.grpPricing.Name = "grpPricing";
      this.grpPricing.TabStop = false;
      // 
      // txtMaxMarkupAmount
      // 
      resources.ApplyResources(this.txtMaxMarkupAmount, "txtMaxMarkupAmount");
      this.txtMaxMarkupAmount.Name = "txtMaxMarkupAmount";
      // 
      // lblMaxMarkupAmount
      // 
      resources.ApplyResources(this.lblMaxMarkupAmount, "lblMaxMarkupAmount");
      this.lblMaxMarkupAmount.Name = "lblMaxMarkupAmount";
      // 
      // txtMinMarkupAmount
      // 
      resources.ApplyResources(this.txtMinMarkupAmount, "txtMinMarkupAmount");
      this.txtMinMarkupAmount.Name = "txtMinMarkupAmount";
      // 
      // lblMinMarkupAmount
      // 
      resources.ApplyResources(this.lblMinMarkupAmount, "lblMinMarkupAmount");
      this.lblMinMarkupAmount.Name = "lblMinMarkupAmount";
      // 
      // txtMaxMarkupPercentage
      // 
      resources.ApplyResources(this.txtMaxMarkupPercentage, "txtMaxMarkupPercentage");
      this.txtMaxMarkupPercentage.Name = "txtMaxMarkupPercentage";
      // 
      // lblMaxMarkupPercentage
      // 
      resources.ApplyResources(this.lblMaxMarkupPercentage, "lblMaxMarkupPercentage");
      this.lblMaxMarkupPercentage.Name = "lblMaxMarkupPercentage";
      // 
      // txtMinMarkupPercentage
      // 
      resources.ApplyResources(this.txtMinMarkupPercentage, "txtMinMarkupPercentage");
      this.txtMinMarkupPercentage.Name = "txtMinMarkupPercentage";
      // 
      // lblMinMarkupPercentage
      // 
      resources.ApplyResources(this.lblMinMarkupPercentage, "lblMinMarkupPercentage");
      this.lblMinMarkupPercentage.Name = "lblMinMarkupPercentage";
      // 
      // txtPresetMarkupAmount
      // 
      resources.ApplyResources(this.txtPresetMarkupAmount, "txtPresetMarkupAmount");
      this.txtPresetMarkupAmount.Name = "txtPresetMarkupAmount";
      // 
      // lblPresetMarkupAmount
      // 
      resources.ApplyResources(this.lblPresetMarkupAmount, "lblPresetMarkupAmount");
      this.lblPresetMarkupAmount.Name = "lblPresetMarkupAmount";
      // 
      // txtPresetMarkupPercentage
      // 
      resources.ApplyResources(this.txtPresetMarkupPercentage, "txtPresetMarkupPercentage");
      this.txtPresetMarkupPercentage.Name = "txtPresetMarkupPercentage";
      // 
      // lblPresetMarkupPercentage
      // 
      resources.ApplyResources(this.lblPresetMarkupPercentage, "lblPresetMarkupPercentage");
      this.lblPresetMarkupPercentage.Name = "lblPresetMarkupPercentage";
      // 
      // pnlMarkupPriceType
      // 
      this.pnlMarkupPriceType.Controls.Add(this.rbFromTwoStep);
      this.pnlMarkupPriceType.Controls.Add(this.rbFromList);
      this.pnlMarkupPriceType.Controls.Add(this.rbFromDealer);
      resources.ApplyResources(this.pnlMarkupPriceType, "pnlMarkupPriceType");
      this.pnlMarkupPriceType.Name = "pnlMarkupPriceType";
      // 
      // rbFromTwoStep
      // 
      resources.ApplyResources(this.rbFromTwoStep, "rbFromTwoStep");
      this.rbFromTwoStep.Name = "rbFromTwoStep";
      this.rbFromTwoStep.TabStop = true;
      this.rbFromTwoStep.UseVisualStyleBackColor = true;
      // 
      // rbFromList
      // 
      resources.ApplyResources(this.rbFromList, "rbFromList");
      this.rbFromList.Name = "rbFromList";
      this.rbFromList.TabStop = true;
      this.rbFromList.UseVisualStyleBackColor = true;
      // 
      // rbFromDealer
      // 
      resources.ApplyResources(this.rbFromDealer, "rbFromDealer");
      this.rbFromDealer.Name = "rbFromDealer";
      this.rbFromDealer.TabStop = true;
      this.rbFromDealer.UseVisualStyleBackColor = true;
      // 
      // pnlMarkupType
      // 
      this.pnlMarkupType.Controls.Add(this.rbNone);
      this.pnlMarkupType.Controls.Add(this.rbDiscount);
      this.pnlMarkupType.Controls.Add(this.rbMarkup);
      resources.ApplyResources(this.pnlMarkupType, "pnlMarkupType");
      this.pnlMarkupType.Name = "pnlMarkupType";
      // 
      // rbNone
      // 
      resources.ApplyResources(this.rbNone, "rbNone");
      this.rbNone.Name = "rbNone";
      this.rbNone.TabStop = true;
      this.rbNone.UseVisualStyleBackColor = true;
      // 
      // rbDiscount
      // 
      resources.ApplyResources(this.rbDiscount, "rbDiscount");
      this.rbDiscount.Name = "rbDiscount";
      this.rbDiscount.TabStop = true;
      this.rbDiscount.UseVisualStyleBackColor = true;
      this.rbDiscount.CheckedChanged += new System.EventHandler(this.rbDiscount_CheckedChanged);
      // 
      // rbMarkup
      // 
      resources.ApplyResources(this.rbMarkup, "rbMarkup");
      this.rbMarkup.Name = "rbMarkup";
      this.rbMarkup.TabStop = true;
      this.rbMarkup.UseVisualStyleBackColor = true;
      this.rbMarkup.CheckedChanged += new System.EventHandler(this.rbMarkup_CheckedChanged);
      // 
      // epCompanyInfo
      // 
      this.epCompanyInfo.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
      this.epCompanyInfo.ContainerControl = this;
      // 
      // CompanyInfo
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.pnlMain);
      this.Controls.Add(this.pnlBottom);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "CompanyInfo";
      this.Load += new System.EventHandler(this.CompanyInfo_Load);
      this.pnlBottom.ResumeLayout(false);
      this.pnlMain.ResumeLayout(false);
      this.pnlMain.PerformLayout();
      this.grpTwoStep.ResumeLayout(false);
      this.grpTwoStep.PerformLayout();
      this.flowLayoutPanelCustom.ResumeLayout(false);
      this.flowLayoutPanelCustom.PerformLayout();
      this.pnlOrderack.ResumeLayout(false);
      this.pnlOrderack.PerformLayout();
      this.pnlTop.ResumeLayout(false);
      this.pnlTop.PerformLayout();
      this.grpClientDiscounts.ResumeLayout(false);
      this.grpPricing.ResumeLayout(false);
      this.grpPricing.PerformLayout();
      this.pnlMarkupPriceType.ResumeLayout(false);
      this.pnlMarkupPriceType.PerformLayout();
      this.pnlMarkupType.ResumeLayout(false);
      this.pnlMarkupType.PerformLayout();
      ((System.ComponentModel.ISupportInitialize)(this.epCompanyInfo)).EndInit();
      this.ResumeLayout(false);
      this.PerformLayout();

    }
    #endregion

    /// <summary>
    /// Event handler for load event. Sets control variables when
    /// form is first loaded
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void CompanyInfo_Load(object sender, EventArgs e)
    {
      // Runs when the form first loads, after the constructor, and copies the company's stored
      // fields into the controls. The combo selection is set again here from the stored value.
      textCompanyAddr1.Text = oCompany.CompanyAddress1;
      textCompanyAddr2.Text = oCompany.CompanyAddress2;
      textCompanyAddr3.Text = oCompany.CompanyAddress3;
      textCompanyCity.Text = oCompany.CompanyCity;
      textCompanyEmail.Text = oCompany.CompanyEmail;
      textCompanyFax.Text = oCompany.CompanyFax;
      textCompanyName.Text = oCompany.CompanyName;
      textCompanyPhone.Text = oCompany.CompanyPhone;
      textCompanyState.Text = oCompany.CompanyState;
      textCompanyZip.Text = oCompany.CompanyZip;
      txtCompanyCountry.Text = oCompany.CompanyCountry;
      textIntegrationID.Text = oCompany.CompanyIntegrationID;
      cboOrderAck.SelectedItem = (ZALDETIA.CommonLibrary.Quotation.OrderAcknowledgementTypes)oCompany.OrderAckType;
      textIntegrationID2.Text = oCompany.CompanyIntegrationID2;
      // "N2" gives two decimals with culture-specific grouping; for example, 1234.5 shows as
      // "1,234.50" under an en-US culture.
      txtPresetMarkupAmount.Text = oCompany.PresetMarkupAmount.ToString("N2");
      txtMinMarkupAmount.Text = oCompany.MinMarkupAmount.ToString("N2");
      txtMaxMarkupAmount.Text = oCompany.MaxMarkupAmount.ToString("N2");
      // A null two-step amount displays as 0.00.
      txtTwoStepMarkupAmt.Text = oCompany.TwoStepMarkupAmt == null ? 0.ToString("N2") : ((Decimal)oCompany.TwoStepMarkupAmt).ToString("N2");

      // Configured system names replace the two integration ID captions with a colon appended.
      // Blank or whitespace names keep the designer captions.
      if (!string.IsNullOrWhiteSpace(m_oAppObject.AppConfig.SystemNameCustomerIntegrationID))
      {
        label1.Text = m_oAppObject.AppConfig.SystemNameCustomerIntegrationID + ":";
      }

      if (!string.IsNullOrWhiteSpace(m_oAppObject.AppConfig.SystemNameCustomerIntegrationID2))
      {
        lblIntegrationID2.Text = m_oAppObject.AppConfig.SystemNameCustomerIntegrationID2 + ":";
      }

      // Stored percentages are fractions. In Multiplier mode they are shown times 100, so 0.15
      // shows "15.00". Otherwise each is shown as 100 minus stored×100, so 0.85 shows "15.00".
      // That is the inverse of the parse in PricingDataIsValid, where entering 15 gives 1 − 0.15 =
      // 0.85.
      if (m_oAppObject.User.MarkupDisplayType == ZALDETIA.User.MarkupDisplayTypes.Multiplier)
      {
        txtPresetMarkupPercentage.Text = (oCompany.PresetMarkupPercentage * 100).ToString("N2");
        txtMinMarkupPercentage.Text = (oCompany.MinMarkupPercentage * 100).ToString("N2");
        txtMaxMarkupPercentage.Text = (oCompany.MaxMarkupPercentage * 100).ToString("N2");
        txtTwoStepMarkupPct.Text = oCompany.TwoStepMarkupPct.HasValue ? ((Decimal)oCompany.TwoStepMarkupPct * 100).ToString("N2") : 0.ToString("N2");
      }
      else
      {
        var presetPercent = oCompany.PresetMarkupPercentage * 100;

        // In Percent mode, a stored value of zero or below leaves these three boxes with their
        // designer text. The two-step box below shows 0.00 instead.
        if (presetPercent > 0)
        {
          txtPresetMarkupPercentage.Text = (100 - (presetPercent)).ToString("N2");
        }

        presetPercent = oCompany.MinMarkupPercentage * 100;

        if (presetPercent > 0)
        {
          txtMinMarkupPercentage.Text = (100 - (presetPercent)).ToString("N2");
        }

        presetPercent = oCompany.MaxMarkupPercentage * 100;

        if (presetPercent > 0)
        {
          txtMaxMarkupPercentage.Text = (100 - (presetPercent)).ToString("N2");
        }

        if (oCompany.TwoStepMarkupPct.HasValue && (decimal)oCompany.TwoStepMarkupPct > 0)
        {
          presetPercent = (decimal)oCompany.TwoStepMarkupPct * 100;
          txtTwoStepMarkupPct.Text = (100 - (presetPercent)).ToString("N2");
        }
        else
        {
          txtTwoStepMarkupPct.Text = 0.ToString("N2");
        }
      }

      // Any value other than Discount or Markup selects None. Checking Discount or Markup fires
      // its CheckedChanged handler, which rewrites the pricing labels.
      if (oCompany.MarkupType == TwoStepCompanyMarkupTypes.Discount)
      {
        rbDiscount.Checked = true;
      }
      else if (oCompany.MarkupType == TwoStepCompanyMarkupTypes.Markup)
      {
        rbMarkup.Checked = true;
      }
      else
      {
        rbNone.Checked = true;
      }

      // Any value other than DealerPrice or ListPrice selects the two-step price option.
      if (oCompany.MarkupPriceType == TwoStepCompanyMarkupPriceTypes.DealerPrice)
      {
        rbFromDealer.Checked = true;
      }
      else if (oCompany.MarkupPriceType == TwoStepCompanyMarkupPriceTypes.ListPrice)
      {
        rbFromList.Checked = true;
      }
      else
      {
        rbFromTwoStep.Checked = true;
      }

      // The hook sees the ID2 text and read-only state after the constructor's security check. It
      // can override read-only (null keeps it) and ask to hide the two-step group.
      var afterLoadArgs = new AfterLoadCompanyFormInfo(m_oAppObject)
      {
        IntegrationID2 = textIntegrationID2.Text,
        IntegrationID2ReadOnly = textIntegrationID2.ReadOnly
      };

      var loadResults = m_oProgrammingPoints.AfterLoadCompanyForm(afterLoadArgs);

      if (loadResults.IntegrationID2IsReadOnly != null)
      {
        textIntegrationID2.ReadOnly = loadResults.IntegrationID2IsReadOnly.Value;
      }

      // Hiding the two-step group shrinks the form by the group's height and moves the pricing
      // group into the freed position.
      if (loadResults.HideTwoStepMarkupGroupBox)
      {
        grpTwoStep.Visible = false;
        Height -= grpTwoStep.Height;

        grpPricing.Location = grpTwoStep.Location;
      }
    }

    /// <summary>
    /// Recursively sets m_bIsDirty when any TextBox in the collection or its descendants has
    /// Modified set. It never clears the flag.
    /// </summary>
    private void CompanyFormModify(Control.ControlCollection collection)
    {
      foreach (var ctrl in collection)
      {
        if (ctrl is TextBox && (ctrl as TextBox).Modified)
        {
          m_bIsDirty = true;
        }

        if (((Control)ctrl).HasChildren)
        {
          CompanyFormModify(((Control)ctrl).Controls);
        }
      }
    }

    /// <summary>
    /// event for user clicking the submit button
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void btn_Submit_Click(object sender, EventArgs e)
    {
      // The dirty flag must be computed before EditData, which uses it for the duplicate-name
      // count check.
      CompanyFormModify(Controls);

      // The company object is only updated when every check passes. Otherwise the dialog stays
      // open with the error markers shown.
      if (EditData()) //returns true if data is edited properly, false otherwise
      {
        oCompany.CompanyAddress1 = textCompanyAddr1.Text;
        oCompany.CompanyAddress2 = textCompanyAddr2.Text;
        oCompany.CompanyAddress3 = textCompanyAddr3.Text;
        oCompany.CompanyCity = textCompanyCity.Text;
        oCompany.CompanyEmail = textCompanyEmail.Text;
        oCompany.CompanyFax = textCompanyFax.Text;
        oCompany.CompanyName = textCompanyName.Text;
        oCompany.CompanyPhone = textCompanyPhone.Text;
        oCompany.CompanyState = textCompanyState.Text;
        oCompany.CompanyZip = textCompanyZip.Text;
        oCompany.CompanyCountry = txtCompanyCountry.Text;
        oCompany.CompanyIntegrationID = textIntegrationID.Text;
        // Reads the box after EditData, so a replacement ID2 supplied by the validation hook is
        // what gets saved.
        oCompany.CompanyIntegrationID2 = textIntegrationID2.Text;
        oCompany.OrderAckType = (int)cboOrderAck.SelectedItem;

        // When pricing fields are disabled, the company keeps its loaded markup type and price
        // type even though the radio buttons were set on load.
        if ((m_oAppObject.AppConfig.EnableTwoStepCompanyPricingFields))
        {
          if (rbDiscount.Checked)
          {
            oCompany.MarkupType = TwoStepCompanyMarkupTypes.Discount;
          }
          else if (rbMarkup.Checked)
          {
            oCompany.MarkupType = TwoStepCompanyMarkupTypes.Markup;
          }
          else
          {
            oCompany.MarkupType = TwoStepCompanyMarkupTypes.None;
          }

          if (rbFromDealer.Checked)
          {
            oCompany.MarkupPriceType = TwoStepCompanyMarkupPriceTypes.DealerPrice;
          }
          else if (rbFromList.Checked)
          {
            oCompany.MarkupPriceType = TwoStepCompanyMarkupPriceTypes.ListPrice;
          }
          else
          {
            oCompany.MarkupPriceType = TwoStepCompanyMarkupPriceTypes.TwoStepPrice;
          }
        }

        // Replaces the discounts tracked by this form; discounts already flagged deleted before
        // load are kept. Deleted discounts remain in the list with WasDeleted set.
        oCompany.Discounts.RemoveAll(d => !d.WasDeleted || _companyDiscounts.Contains(d));
        // Worked example: the company has A (active) and B (deleted before load). The user deletes
        // A and adds C. RemoveAll drops A because it is tracked and keeps B because it was never
        // loaded. AddRange then appends A with WasDeleted set, followed by C.
        oCompany.Discounts.AddRange(_companyDiscounts);

        // Setting DialogResult closes the modal dialog and returns OK to the caller.
        DialogResult = DialogResult.OK;
      }  // end if EditData()
    } // end btnSubmit_Click
    /// <summary>
    /// Parses the six pricing boxes in order and stops at the first unparsable one with a message.
    /// A blank box is rewritten to "0" and counts as 0. Percentages are divided by 100 and, in
    /// Percent display mode, turned into 1 minus that value. A non-zero preset must then lie within
    /// its non-zero min and max bounds. All six values are written to the company only when every
    /// check passes.
    /// </summary>
    private bool PricingDataIsValid()
    {
      decimal presetMarkupAmount = 0;
      decimal presetMarkupPercent = 0;
      decimal maxMarkupAmount = 0;
      decimal maxMarkupPercent = 0;
      decimal minMarkupAmount = 0;
      decimal minMarkupPercent = 0;

      if (txtPresetMarkupAmount.Text.Trim().Length > 0)
      {
        if (Decimal.TryParse(txtPresetMarkupAmount.Text.Trim(), out presetMarkupAmount) == false)
        {
          MessageBox.Show(string.Format(UserManagementResources.Strings.TheFieldMustBeAValidDecimal, UserManagementResources.Strings.PresetMarkupAmount), this.Text, MessageBoxButtons.OK);
          return false;
        }
      }
      else
      {
        txtPresetMarkupAmount.Text = "0";
      }

      if (txtPresetMarkupPercentage.Text.Trim().Length > 0)
      {
        if (Decimal.TryParse(txtPresetMarkupPercentage.Text.Trim(), out presetMarkupPercent) == false)
        {
          MessageBox.Show(string.Format(UserManagementResources.Strings.TheFieldMustBeAValidDecimal, UserManagementResources.Strings.PresetMarkupPercent), this.Text, MessageBoxButtons.OK);
          return false;
        }
        // Example: entering 15 gives 0.15, which is stored as is in Multiplier mode and as 1 −
        // 0.15 = 0.85 in Percent mode.
        presetMarkupPercent = presetMarkupPercent / 100;

        if (m_oAppObject.User.MarkupDisplayType == ZALDETIA.User.MarkupDisplayTypes.Percent)
        {
          presetMarkupPercent = 1 - presetMarkupPercent;
        }
      }
      else
      {
        txtPresetMarkupPercentage.Text = "0";
      }

      if (txtMinMarkupAmount.Text.Trim().Length > 0)
      {
        if (Decimal.TryParse(txtMinMarkupAmount.Text.Trim(), out minMarkupAmount) == false)
        {
          MessageBox.Show(string.Format(UserManagementResources.Strings.TheFieldMustBeAValidDecimal, UserManagementResources.Strings.MinMarkupAmount), this.Text, MessageBoxButtons.OK);
          return false;
        }
      }
      else
      {
        txtMinMarkupAmount.Text = "0";
      }

      if (txtMinMarkupPercentage.Text.Trim().Length > 0)
      {
        if (Decimal.TryParse(txtMinMarkupPercentage.Text.Trim(), out minMarkupPercent) == false)
        {
          MessageBox.Show(string.Format(UserManagementResources.Strings.TheFieldMustBeAValidDecimal, UserManagementResources.Strings.MinMarkupPercent), this.Text, MessageBoxButtons.OK);
          return false;
        }

        minMarkupPercent = minMarkupPercent / 100;

        if (m_oAppObject.User.MarkupDisplayType == ZALDETIA.User.MarkupDisplayTypes.Percent)
        {
          minMarkupPercent = 1 - minMarkupPercent;
        }
      }
      else
      {
        txtMinMarkupPercentage.Text = "0";
      }

      if (txtMaxMarkupAmount.Text.Trim().Length > 0)
      {
        if (Decimal.TryParse(txtMaxMarkupAmount.Text.Trim(), out maxMarkupAmount) == false)
        {
          MessageBox.Show(string.Format(UserManagementResources.Strings.TheFieldMustBeAValidDecimal, UserManagementResources.Strings.MaxMarkupAmount), this.Text, MessageBoxButtons.OK);
          return false;
        }
      }
      else
      {
        txtMaxMarkupAmount.Text = "0";
      }

      if (txtMaxMarkupPercentage.Text.Trim().Length > 0)
      {
        if (Decimal.TryParse(txtMaxMarkupPercentage.Text.Trim(), out maxMarkupPercent) == false)
        {
          MessageBox.Show(string.Format(UserManagementResources.Strings.TheFieldMustBeAValidDecimal, UserManagementResources.Strings.MaxMarkupPercent), this.Text, MessageBoxButtons.OK);
          return false;
        }

        maxMarkupPercent = maxMarkupPercent / 100;

        if (m_oAppObject.User.MarkupDisplayType == ZALDETIA.User.MarkupDisplayTypes.Percent)
        {
          maxMarkupPercent = 1 - maxMarkupPercent;
        }
      }
      else
      {
        txtMaxMarkupPercentage.Text = "0";
      }

      // The range checks compare the converted fractions, so in Percent mode the 1 − x step
      // reverses the order of the numbers as typed. A zero preset or a zero bound skips that
      // comparison.
      if (presetMarkupPercent != 0)
      {
        bool success = false;
        string instruction = string.Empty;

        // The flag becomes true when a bound is broken. If both bounds fail, the max clause is
        // appended to the min message so one message names both.
        if (minMarkupPercent != 0 && presetMarkupPercent < minMarkupPercent)
        {
          success = true;
          instruction = string.Format(UserManagementResources.Strings.ValueMustBeGreaterOrEqualToAnotherValue, UserManagementResources.Strings.PresetMarkupPercent, UserManagementResources.Strings.MinMarkupPercent);
        }

        if (maxMarkupPercent != 0 && presetMarkupPercent > maxMarkupPercent)
        {
          success = true;
          if (instruction != string.Empty)
          {
            instruction += string.Format(" " + UserManagementResources.Strings.AndLessThanOrEqualToAnotherValue, UserManagementResources.Strings.MaxMarkupPercent);
          }
          else
          {
            instruction = string.Format(UserManagementResources.Strings.ValueMustBeLessThanOrEqualToAnotherValue, UserManagementResources.Strings.PresetMarkupPercent, UserManagementResources.Strings.MaxMarkupPercent);
          }
        }

        if (success)
        {
          MessageBox.Show(instruction + UserManagementResources.Strings.Period, this.Text, MessageBoxButtons.OK);

          return false;
        }
      }

      // Amounts use the same bound rules as percentages but without any conversion. For example,
      // preset 50 with min 60 is rejected, while preset 50 with min 0 skips the min check.
      if (presetMarkupAmount != 0)
      {
        bool success = false;
        string instruction = string.Empty;

        if (minMarkupAmount != 0 && presetMarkupAmount < minMarkupAmount)
        {
          success = true;
          instruction = string.Format(UserManagementResources.Strings.ValueMustBeGreaterOrEqualToAnotherValue, UserManagementResources.Strings.PresetMarkupAmount, UserManagementResources.Strings.MinMarkupAmount);
        }

        if (maxMarkupAmount != 0 && presetMarkupAmount > maxMarkupAmount)
        {
          success = true;
          if (instruction != string.Empty)
          {
            instruction += string.Format(" " + UserManagementResources.Strings.AndLessThanOrEqualToAnotherValue, UserManagementResources.Strings.MaxMarkupAmount);
          }
          else
          {
            instruction = string.Format(UserManagementResources.Strings.ValueMustBeLessThanOrEqualToAnotherValue, UserManagementResources.Strings.PresetMarkupAmount, UserManagementResources.Strings.MaxMarkupAmount);
          }
        }

        if (success)
        {
          MessageBox.Show(instruction + UserManagementResources.Strings.Period, this.Text, MessageBoxButtons.OK);

          return false;
        }
      }

      // Reached only when all parses and range checks succeed.
      oCompany.PresetMarkupAmount = presetMarkupAmount;
      oCompany.PresetMarkupPercentage = presetMarkupPercent;
      oCompany.MaxMarkupAmount = maxMarkupAmount;
      oCompany.MaxMarkupPercentage = maxMarkupPercent;
      oCompany.MinMarkupAmount = minMarkupAmount;
      oCompany.MinMarkupPercentage = minMarkupPercent;

      return true;
    }

    /// <summary>
    /// Parses the two-step amount and percentage with the same blank, error and conversion rules as
    /// the other pricing fields. The company's nullable fields are cleared first and set only for
    /// non-zero results, so zero is stored as null, which Load shows as 0.00. For example, entering
    /// 100 in Percent mode gives 1 − 1 = 0, which is stored as null. It returns false only on a
    /// parse failure.
    /// </summary>
    private bool TwoStepPricingDataIsValid()
    {
      decimal twoStepMarkupAmt = 0;
      decimal twoStepMarkupPct = 0;

      if (txtTwoStepMarkupAmt.Text.Trim().Length > 0)
      {
        if (Decimal.TryParse(txtTwoStepMarkupAmt.Text.Trim(), out twoStepMarkupAmt) == false)
        {
          MessageBox.Show(string.Format(UserManagementResources.Strings.TheFieldMustBeAValidDecimal, UserManagementResources.Strings.TwoStepMarkupAmt), this.Text, MessageBoxButtons.OK);
          return false;
        }
      }
      else
      {
        txtTwoStepMarkupAmt.Text = "0";
      }

      if (txtTwoStepMarkupPct.Text.Trim().Length > 0)
      {
        if (Decimal.TryParse(txtTwoStepMarkupPct.Text.Trim(), out twoStepMarkupPct) == false)
        {
          MessageBox.Show(string.Format(UserManagementResources.Strings.TheFieldMustBeAValidDecimal, UserManagementResources.Strings.TwoStepMarkupPct), this.Text, MessageBoxButtons.OK);
          return false;
        }
        twoStepMarkupPct = twoStepMarkupPct / 100;

        if (m_oAppObject.User.MarkupDisplayType == ZALDETIA.User.MarkupDisplayTypes.Percent)
        {
          twoStepMarkupPct = 1 - twoStepMarkupPct;
        }
      }
      else
      {
        txtTwoStepMarkupPct.Text = "0";
      }

      oCompany.TwoStepMarkupAmt = null;
      oCompany.TwoStepMarkupPct = null;

      if (twoStepMarkupAmt != 0)
      {
        oCompany.TwoStepMarkupAmt = twoStepMarkupAmt;
      }
      if (twoStepMarkupPct != 0)
      {
        oCompany.TwoStepMarkupPct = twoStepMarkupPct;
      }

      return true;
    }

    /// <summary>
    /// edits data on a form validating if company name is blank
    /// </summary>
    /// <returns></returns>
    private bool EditData()
    {
      // Checks run in order: name present, changed name unused, no repeated name when anything was
      // edited, pricing (only when enabled), two-step pricing, then the validation hook. The hook
      // runs even when the pricing checks returned false, and all results are combined into the
      // return value.
      if (string.IsNullOrWhiteSpace(textCompanyName.Text))
      {
        MessageBox.Show(this, UserManagementResources.Strings.ANameIsRequired);
        return false;
      }

      // Holds only the fields the user edited to a value different from the stored one, plus a
      // blank ID2, as built by GetCompanyInfoChanges.
      CompanyInfoChanges companyInfoChanges = GetCompanyInfoChanges();

      // Only an edited, changed name is checked against the company list, so keeping the stored
      // name never fails here.
      if (!string.IsNullOrEmpty(companyInfoChanges.CompanyName) && !ValidateCompanyName(textCompanyName.Text))
      {
        InvalidCompanyName();
        return false;
      }

      // The count includes this company if it is in the list. For example, a list holding this
      // company and another company, both named "North", gives 2, which is rejected when any text
      // box was edited.
      int listCount = GetCompanyNameCount(m_oCompanyList, textCompanyName.Text);

      if (m_bIsDirty && listCount > 1)
      {
        InvalidCompanyName();

        return false;
      }

      bool success = true;
      if (m_oAppObject.AppConfig.EnableTwoStepCompanyPricingFields)
      {
        success = PricingDataIsValid();
      }

      if (success)
      {
        success = TwoStepPricingDataIsValid();
      }

      var validateCompanyParams = new ValidateCompanyInfoParams(m_oAppObject) { CompanyFieldChanges = companyInfoChanges, TwoStepCompanyDataList = m_oCompanyList };
      var validateCompanyResults = m_oProgrammingPoints.ValidateCompany(validateCompanyParams);

      // A blank ID2 is tested before a duplicate one. Either marks the ID2 box in red, disables
      // Submit and ends validation with false.
      if ((validateCompanyResults.InvalidReason).HasFlag(CompanyInfoInvalidReasons.BlankIntegrationId2))
      {
        BlankIntegrationID2();

        return false;
      }

      if ((validateCompanyResults.InvalidReason).HasFlag(CompanyInfoInvalidReasons.DuplicateIntegrationID2))
      {
        InvalidIntegrationID2();

        return false;
      }

      // The hook may return a replacement ID2, which is written into the box so that Submit saves
      // it.
      if (!string.IsNullOrEmpty(validateCompanyResults.CompanyChangesResult.IntegrationID2))
      {
        textIntegrationID2.Text = validateCompanyResults.CompanyChangesResult.IntegrationID2;
      }

      // A custom message is only displayed. Failure comes from the hook's Success value combined
      // below.
      if (!string.IsNullOrEmpty(validateCompanyResults.CustomErrorMessage))
      {
        MessageBox.Show(validateCompanyResults.CustomErrorMessage, this.Text, MessageBoxButtons.OK);
      }

      success &= validateCompanyResults.Success;

      return success;
    }

    /// <summary>
    /// Returns a CompanyInfoChanges class containing all changed company variables
    /// </summary>
    /// <returns></returns>
    private CompanyInfoChanges GetCompanyInfoChanges()
    {
      // Name and first ID are recorded only when the box was edited and differs from the stored
      // value. ID2 is recorded under the same rule, and also as "" whenever its box is empty even
      // if unedited, so the hook always sees a blank ID2.
      var companyInfoChange = new CompanyInfoChanges();

      if (textCompanyName.Modified && oCompany.CompanyName != textCompanyName.Text)
      {
        companyInfoChange.CompanyName = textCompanyName.Text;
      }

      if (textIntegrationID.Modified && oCompany.CompanyIntegrationID != textIntegrationID.Text)
      {
        companyInfoChange.IntegrationID = textIntegrationID.Text;
      }

      if (textIntegrationID2.Modified && oCompany.CompanyIntegrationID2 != textIntegrationID2.Text)
      {
        companyInfoChange.IntegrationID2 = textIntegrationID2.Text;
      }
      else if (textIntegrationID2.Text == string.Empty)
      {
        companyInfoChange.IntegrationID2 = "";
      }


      return companyInfoChange;
    }

    /// <summary>
    /// calls sub-routines to load correct information from
    /// db on to form controls
    /// </summary>
    private void LoadSettings()
    {
      // Applies the configured state and zip captions, hides the pricing group when pricing fields
      // are disabled, and loads the company's discounts. It then rearranges the layout depending
      // on which groups remain visible.
      bool noPricingGroup = false;
      bool noClientDiscountsGroup = false;

      if (m_oAppObject != null && m_oAppObject.AppConfig != null)
      {
        if (m_oAppObject.AppConfig.SystemNameStateName != "")
        {
          lblState.Text = m_oAppObject.AppConfig.SystemNameStateName + ":";
        }

        if (m_oAppObject.AppConfig.SystemNameZipName != "")
        {
          lblZip.Text = m_oAppObject.AppConfig.SystemNameZipName + ":";
        }

        if (!m_oAppObject.AppConfig.EnableTwoStepCompanyPricingFields)
        {
          grpPricing.Visible = false;
          noPricingGroup = true;
        }
      }

      // A null all-discounts list hides the discounts group entirely, and no discounts are
      // tracked.
      if (m_lAllClientDiscounts != null)
      {
        //Load all the Discounts currently used by this company
        foreach (TwoStepCompanyDiscount companyDiscount in oCompany.Discounts)
        {
          // Discounts already flagged deleted are not shown or tracked, which is why Submit's
          // RemoveAll keeps them.
          if (companyDiscount.WasDeleted)
          {
            continue;
          }

          AddDiscountToListView(companyDiscount);

          //Populate my list of discounts that any new discounts can't be of that type
          foreach (ZALDETIA.CommonLibrary.DiscountInfo discountInfo in m_lAllClientDiscounts)
          {
            // The first matching DiscountInfo is marked as used so the add dialog can exclude it.
            // A discount whose ID is missing from the full list is still shown but not marked as
            // used.
            if (discountInfo.ID == companyDiscount.DiscountID)
            {
              m_lUsedClientDiscounts.Add(discountInfo);
              break;
            }
          }
        }
      }
      else
      {
        grpClientDiscounts.Visible = false;
        noClientDiscountsGroup = true;
      }

      // When only the pricing group is hidden, the discounts group takes its position.
      if (noPricingGroup && !noClientDiscountsGroup)
      {
        grpClientDiscounts.Location = grpPricing.Location;
      }

      // TopDown when either group is hidden, and LeftToRight when both are visible.
      if (noPricingGroup || noClientDiscountsGroup)
      {
        flowLayoutPanelCustom.FlowDirection = FlowDirection.TopDown;
      }
      else
      {
        flowLayoutPanelCustom.FlowDirection = FlowDirection.LeftToRight;
      }
    }

    /// <summary>
    /// Adds a discount to the ListView on the screen.
    /// </summary>
    /// <param name="discount"></param>
    private void AddDiscountToListView(WeltaRia.WebCommon.TwoStepCompanyDiscount discount)
    {
      // The first column is the name and the second the percentage formatted with "0.##". For
      // example, 12.5 shows "12.5" and 10 shows "10". Tag keeps the discount object for edit and
      // delete, and every shown discount is also tracked in _companyDiscounts for Submit.
      ListViewItem item = new ListViewItem(discount.DiscountName);
      item.SubItems.Add(string.Format("{0:0.##}", discount.DiscountPercentage));
      item.Tag = discount;
      lvClientDiscounts.Items.Add(item);

      _companyDiscounts.Add(discount);
    }

    /// <summary>
    /// Rewrites all six pricing captions with the markup wording. rbNone has no handler, so
    /// choosing None keeps the previous captions.
    /// </summary>
    private void rbMarkup_CheckedChanged(object sender, EventArgs e)
    {
      if (rbMarkup.Checked)
      {
        lblPresetMarkupPercentage.Text = UserManagementResources.Strings.Preset + " " + UserManagementResources.Strings.Markup.ToLower() + " " + UserManagementResources.Strings.PercentageSymbol + UserManagementResources.Strings.Colon;
        lblPresetMarkupAmount.Text = UserManagementResources.Strings.Preset + " " + UserManagementResources.Strings.Markup.ToLower() + " " + UserManagementResources.Strings.AmountShorthand.ToLower() + UserManagementResources.Strings.Colon;
        lblMaxMarkupPercentage.Text = UserManagementResources.Strings.Max + " " + UserManagementResources.Strings.Markup.ToLower() + " " + UserManagementResources.Strings.PercentageSymbol + UserManagementResources.Strings.Colon;
        lblMaxMarkupAmount.Text = UserManagementResources.Strings.Max + " " + UserManagementResources.Strings.Markup.ToLower() + " " + UserManagementResources.Strings.AmountShorthand.ToLower() + UserManagementResources.Strings.Colon;
        lblMinMarkupPercentage.Text = UserManagementResources.Strings.Min + " " + UserManagementResources.Strings.Markup.ToLower() + " " + UserManagementResources.Strings.PercentageSymbol + UserManagementResources.Strings.Colon;
        lblMinMarkupAmount.Text = UserManagementResources.Strings.Min + " " + UserManagementResources.Strings.Markup.ToLower() + " " + UserManagementResources.Strings.AmountShorthand.ToLower() + UserManagementResources.Strings.Colon;
      }
    }

    /// <summary>
    /// Same as the markup handler, but with the discount wording.
    /// </summary>
    private void rbDiscount_CheckedChanged(object sender, EventArgs e)
    {
      if (rbDiscount.Checked)
      {
        lblPresetMarkupPercentage.Text = UserManagementResources.Strings.Preset + " " + UserManagementResources.Strings.Discount.ToLower() + " " + UserManagementResources.Strings.PercentageSymbol + UserManagementResources.Strings.Colon;
        lblPresetMarkupAmount.Text = UserManagementResources.Strings.Preset + " " + UserManagementResources.Strings.Discount.ToLower() + " " + UserManagementResources.Strings.AmountShorthand.ToLower() + UserManagementResources.Strings.Colon;
        lblMaxMarkupPercentage.Text = UserManagementResources.Strings.Max + " " + UserManagementResources.Strings.Discount.ToLower() + " " + UserManagementResources.Strings.PercentageSymbol + UserManagementResources.Strings.Colon;
        lblMaxMarkupAmount.Text = UserManagementResources.Strings.Max + " " + UserManagementResources.Strings.Discount.ToLower() + " " + UserManagementResources.Strings.AmountShorthand.ToLower() + UserManagementResources.Strings.Colon;
        lblMinMarkupPercentage.Text = UserManagementResources.Strings.Min + " " + UserManagementResources.Strings.Discount.ToLower() + " " + UserManagementResources.Strings.PercentageSymbol + UserManagementResources.Strings.Colon;
        lblMinMarkupAmount.Text = UserManagementResources.Strings.Min + " " + UserManagementResources.Strings.Discount.ToLower() + " " + UserManagementResources.Strings.AmountShorthand.ToLower() + UserManagementResources.Strings.Colon;
      }
    }

    /// <summary>
    /// Opens the dialog in add mode with a new discount object, the full list and the used list. On
    /// OK the discount is shown and tracked, and its DiscountInfo is marked as used.
    /// </summary>
    private void btnAddClientDiscount_Click(object sender, EventArgs e)
    {
      using (FormAddEditTwoStepCompanyDiscount formClientDiscount = new FormAddEditTwoStepCompanyDiscount(true, new WeltaRia.WebCommon.TwoStepCompanyDiscount(), m_lAllClientDiscounts, m_lUsedClientDiscounts, Icon))
      {
        if (formClientDiscount.ShowDialog() == DialogResult.OK)
        {
          WeltaRia.WebCommon.TwoStepCompanyDiscount newDiscount = formClientDiscount.Discount;
          AddDiscountToListView(newDiscount);

          //Now disable this discount from the list of discounts
          foreach (ZALDETIA.CommonLibrary.DiscountInfo discountInfo in m_lAllClientDiscounts)
          {
            if (discountInfo.ID == newDiscount.DiscountID)
            {
              m_lUsedClientDiscounts.Add(discountInfo);
              break;
            }
          }
        }
      }
    }

    private void btnEditClientDiscount_Click(object sender, EventArgs e)
    {
      if (lvClientDiscounts.SelectedItems != null && lvClientDiscounts.SelectedItems.Count > 0)
      {
        // The list view sorts rows ascending by text, so the row index is read from the selection
        // rather than from insertion order.
        int index = lvClientDiscounts.SelectedItems[0].Index;
        WeltaRia.WebCommon.TwoStepCompanyDiscount curDiscount = (WeltaRia.WebCommon.TwoStepCompanyDiscount)lvClientDiscounts.SelectedItems[0].Tag;
        using (FormAddEditTwoStepCompanyDiscount formClientDiscount = new FormAddEditTwoStepCompanyDiscount(false, curDiscount, m_lAllClientDiscounts, m_lUsedClientDiscounts, Icon))
        {
          if (formClientDiscount.ShowDialog() == DialogResult.OK)
          {
            // Only the percentage column and Tag are refreshed. The name column keeps its text.
            lvClientDiscounts.Items[index].SubItems[1].Text = string.Format("{0:0.##}", formClientDiscount.Discount.DiscountPercentage);
            lvClientDiscounts.Items[index].Tag = formClientDiscount.Discount;

            // remove existing and add new
            _companyDiscounts.Remove(curDiscount);
            // The returned discount replaces the old one in the tracked list and is appended at
            // the end, even when it is the same object.
            _companyDiscounts.Add(formClientDiscount.Discount);
          }
        }
      }
    }

    /// <summary>
    /// Deletion flags the discount object, which stays in _companyDiscounts so Submit saves it as
    /// deleted. The row is removed, and the first matching used entry is released so that discount
    /// can be added again.
    /// </summary>
    private void btnDeleteClientDiscount_Click(object sender, EventArgs e)
    {
      if (lvClientDiscounts.SelectedItems != null && lvClientDiscounts.SelectedItems.Count > 0)
      {
        WeltaRia.WebCommon.TwoStepCompanyDiscount curDiscount = (WeltaRia.WebCommon.TwoStepCompanyDiscount)lvClientDiscounts.SelectedItems[0].Tag;

        curDiscount.WasDeleted = true;

        lvClientDiscounts.Items.RemoveAt(lvClientDiscounts.SelectedItems[0].Index);

        //Now remove from list of discounts
        for (int i = 0; i < m_lUsedClientDiscounts.Count; i++)
        {
          ZALDETIA.CommonLibrary.DiscountInfo discountInfo = m_lUsedClientDiscounts[i];
          if (discountInfo.ID == curDiscount.DiscountID)
          {
            m_lUsedClientDiscounts.Remove(discountInfo);
            break;
          }
        }
      }
    }

    private void lvClientDiscounts_MouseDoubleClick(object sender, MouseEventArgs e)
    {
      // Double-clicking a row runs the same path as the Edit button, using the current selection.
      this.btnEditClientDiscount_Click(sender, e);
    }

    #region Validation Events

    /// <summary>
    /// The name is checked against the company list only when the user edited it to a value
    /// different from the stored name. A duplicate marks the error, disables Submit and moves focus
    /// back to the box.
    /// </summary>
    private void textCompanyName_Validating(object sender, System.ComponentModel.CancelEventArgs e)
    {
      m_bValidCompany = true;
      if (textCompanyName.Modified && oCompany.CompanyName != textCompanyName.Text)
      {
        m_bValidCompany = ValidateCompanyName(textCompanyName.Text);
        if (!m_bValidCompany)
        {
          InvalidCompanyName();
          textCompanyName.Focus();
        }
      }
    }

    private void textCompanyName_Validated(object sender, EventArgs e)
    {
      // A valid name clears the error marker and caption colour and enables Submit again.
      if (m_bValidCompany)
      {
        epCompanyInfo.SetError(textCompanyName, "");
        lblName.ForeColor = Color.Black;
        btn_Submit.Enabled = true;
      }
    }
    /// <summary>
    /// Determines if any other company has a given name
    /// </summary>
    /// <param name="compName"></param>
    /// <returns></returns>
    private bool ValidateCompanyName(string compName)
    {
      // Submit is re-enabled before the check. The result is false when any company in the list
      // has exactly this name; string == is ordinal and case-sensitive, so "north" does not match
      // "North".
      var validateCompanyResults = new ValidateCompanyInfoResults() { Success = true };
      btn_Submit.Enabled = true;

      if (m_oCompanyList.Exists(item => item.CompanyName == compName))
      {
        validateCompanyResults.Success = false;
        validateCompanyResults.InvalidReason |= CompanyInfoInvalidReasons.DuplicateCompanyName;
      }

      return validateCompanyResults.Success;
    }

    /// <summary>
    /// Tells the number of times that the company name for one company appears in the company list.
    /// </summary>
    /// <param name="compList"></param>
    /// <param name="compName"></param>
    /// <returns></returns>
    private int GetCompanyNameCount(TwoStepCompanyDataList compList, string compName)
    {
      // Counts exact, case-sensitive matches of the name across the whole list.
      int counter = 0;

      foreach (TwoStepCompanyData dataCompany in compList)
      {
        if (dataCompany.CompanyName == compName)
        {
          counter++;
        }
      }

      return counter;
    }

    /// <summary>
    /// Marks the name as invalid and disables Submit until a later valid check enables it again.
    /// </summary>
    private void InvalidCompanyName()
    {
      lblName.ForeColor = Color.Red;
      epCompanyInfo.SetError(textCompanyName, UserManagementResources.Strings.InvalidCompanyName);
      btn_Submit.Enabled = false;
    }

    /// <summary>
    /// Asks the validation hook about the ID2 alone, and only when it was edited to a value
    /// different from the stored one. A duplicate marks the error and refocuses the box.
    /// </summary>
    private void textIntegrationID2_Validating(object sender, System.ComponentModel.CancelEventArgs e)
    {
      m_bValidIntegrationID2 = false;

      if (textIntegrationID2.Modified && oCompany.CompanyIntegrationID2 != textIntegrationID2.Text)
      {
        var validateCompanyParams = new ValidateCompanyInfoParams(m_oAppObject)
        {
          CompanyFieldChanges = new CompanyInfoChanges() { IntegrationID2 = textIntegrationID2.Text, },
          TwoStepCompanyDataList = m_oCompanyList
        };
        var validateCompanyResults = m_oProgrammingPoints.ValidateCompany(validateCompanyParams);

        if ((validateCompanyResults.InvalidReason).HasFlag(CompanyInfoInvalidReasons.DuplicateIntegrationID2))
        {
          m_bValidIntegrationID2 = InvalidIntegrationID2();
          textIntegrationID2.Focus();
        }
      }
    }

    /// <summary>
    /// Marks ID2 as a required field and disables Submit.
    /// </summary>
    private void BlankIntegrationID2()
    {
      lblIntegrationID2.ForeColor = Color.Red;
      epCompanyInfo.SetError(textIntegrationID2, UserManagementResources.Strings.ThisFieldIsRequired);
      btn_Submit.Enabled = false;
    }

    /// <summary>
    /// Marks ID2 as invalid or duplicate, disables Submit, and returns true, which the Validating
    /// handler stores in m_bValidIntegrationID2.
    /// </summary>
    private bool InvalidIntegrationID2()
    {
      lblIntegrationID2.ForeColor = Color.Red;
      epCompanyInfo.SetError(textIntegrationID2, UserManagementResources.Strings.CompanyInfo_InvalidOrDuplicate);
      btn_Submit.Enabled = false;

      return true;
    }

    /// <summary>
    /// Clears the ID2 marker and enables Submit when the latest Validating run did not report a
    /// duplicate.
    /// </summary>
    private void textIntegrationID2_Validated(object sender, EventArgs e)
    {
      if (!m_bValidIntegrationID2)
      {
        epCompanyInfo.SetError(textIntegrationID2, "");
        lblIntegrationID2.ForeColor = Color.Black;
        btn_Submit.Enabled = true;
      }
    }

    /// <summary>
    /// Turning off auto-validation stops the Validating handlers from running while the form
    /// closes. The button already skips validation and returns Cancel as the dialog result.
    /// </summary>
    private void btnCancel_Click(object sender, EventArgs e)
    {
      AutoValidate = AutoValidate.Disable;
      Close();
    }
    #endregion
  }
}
