/*
 * Shows a quote line's dealer price modifiers and dealer discounts side by side, plus optional
 * customer price modifiers and cost modifiers, each on a panel picked with radio buttons. The
 * constructor works out edit and display rights from the application configuration, the user's
 * security checks and the view-only flag, then initializes and loads each table control with those
 * rights. Accept validates the editable tables and closes with OK only if every check passes.
 * After the dialog closes, callers read the Updated properties and GetUpdated methods to collect
 * the changed lists.
 */
#region namespaces

using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.User;


#endregion

namespace ZALDETIA.PriceMods
{
  public class FormPriceModsDiscounts : System.Windows.Forms.Form
  {
    /// <summary>
    /// Built in the constructor rather than in InitializeComponent, and pointed at one help file
    /// topic so the form's help opens that page.
    /// </summary>
    System.Windows.Forms.HelpProvider hpHelpProvider;  // adds help capability
    const string HELP_FILE_NAME = "CenterPoint.chm";
    const string HELP_FILE_TOPIC = @"CenterPoint/The_Quote_Header/Line_Item_Pricing_Form.htm";

    /// <summary>
    /// These four flags are set once in the constructor; ViewOnly, UpdatedCustomerPriceMods and
    /// btnAccept_Click read them later.
    /// </summary>
    bool m_CanEditDealerDiscounts;
    bool m_CanEditPriceMods;
    bool m_ShowCustomerList;
    bool m_ShowCostMods;

    #region System Generated Code

    private System.Windows.Forms.Button btnCancel;
    private System.Windows.Forms.Button btnAccept;
    private System.ComponentModel.IContainer components;
    private Panel panelDealer;
    private SplitContainer splitPriceModVsDisc;
    private GroupBox gbxPriceMods;
    private PriceModTableControl priceModTableDealer;
    private GroupBox gbxDiscounts;
    private Panel panelCustomer;
    private GroupBox gbxCustPriceMods;
    private PriceModTableControl priceModTableCustomer;
    private GroupBox gbxOptions;
    private RadioButton optCustomer;
    private RadioButton optDealer;
    private DiscountTableControl discountTableDealer;
    private Panel panelCost;
    private GroupBox gbxCostMods;
    private PriceModTableControl priceModTableControlCost;
    private RadioButton optCost;

    #endregion
    
    public FormPriceModsDiscounts(clsNameValueVisibleList PriceMods, 
        clsNameValueVisibleList Discounts,
        clsNameValueVisibleList CustomerPriceMods,
        double ListPrice,
        clsUser User,
        clsApplicationConfiguration AppConfig,
        bool ViewOnly,
      clsNameValueVisibleList CostMods,
      bool UseCustomerListPriceCodes)
    {
      // Must run first, because every control used below is created here.
      InitializeComponent();

      this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
      this.HelpButton = true;

      // Set up the help
      this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

      this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
      this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
      this.hpHelpProvider.SetShowHelp(this, true);

      UIHelper.ScaleSplitContainer(splitPriceModVsDisc);

      // The designer gives Accept no DialogResult, so this handler decides whether the dialog
      // closes; Cancel closes through its own DialogResult.Cancel.
      btnAccept.Click += new EventHandler(btnAccept_Click);

      // Everything starts denied, so with a null config and a null user the form opens read-only
      // and shows only the dealer panel.
      bool canViewAllModifiers = false;
      float negQTPW = 0f;
      m_CanEditDealerDiscounts = false;
      m_CanEditPriceMods = false;
      m_ShowCustomerList = false;
      m_ShowCostMods = false;

      if (AppConfig != null)
      {
        negQTPW = AppConfig.MaxDealerCustomPricingNegativeValue;
        m_CanEditPriceMods = AppConfig.EditCustomPriceMods;
        // The customer panel is offered when either the configuration or the caller asks for it.
        m_ShowCustomerList = AppConfig.UseCustomerListPrice || UseCustomerListPriceCodes;
      }

      if (User != null)
      {
        canViewAllModifiers = User.ValidateSecurity("viewallmodifiers");
        // Editing price mods needs both the configuration switch and the user right. Dealer
        // discounts are also editable with a separate right, so a user with EditDealerDiscounts
        // but the switch off can edit discounts only.
        m_CanEditPriceMods = m_CanEditPriceMods && User.ValidateSecurity("EditCustomPriceMods");
        m_CanEditDealerDiscounts = m_CanEditPriceMods || User.ValidateSecurity("EditDealerDiscounts");
        m_ShowCostMods = User.ValidateSecurity("DisplayUnitCost");
      }

      // This runs after the security checks, so view-only mode overrides any right granted above.
      if (ViewOnly)
      {
        m_CanEditDealerDiscounts = false;
        m_CanEditPriceMods = false;
      }

      // this is for view only or if user has neither security
      if (!m_CanEditPriceMods && !m_CanEditDealerDiscounts)
      {
        // With nothing editable, Cancel is relabelled as Close and Accept is hidden, leaving one
        // way out.
        btnCancel.Text = PriceModsDiscountsResources.Strings.CloseButton;
        btnAccept.Visible = false;
      }

      // load dealer price mods
      priceModTableDealer.Initialize(canViewAllModifiers, !m_CanEditPriceMods, negQTPW);
      priceModTableDealer.LoadList(PriceMods);

      // load discounts
      bool hideAddRemove = User != null && User.ValidateSecurity("PreventAddRemoveDiscounts"); 
      // The discount table gets true for its second argument when discounts are not editable or
      // the user is barred from adding and removing them.
      discountTableDealer.Initialize(canViewAllModifiers, !m_CanEditDealerDiscounts || hideAddRemove);
      discountTableDealer.LoadList(Discounts, ListPrice);

      // setup customer price mods
      if (m_ShowCustomerList)
      {
        // The customer table is only initialized and loaded here, which is why
        // UpdatedCustomerPriceMods checks m_ShowCustomerList first.
        priceModTableCustomer.Initialize(canViewAllModifiers, !m_CanEditPriceMods, negQTPW);
        priceModTableCustomer.LoadList(CustomerPriceMods);
        gbxOptions.Visible = true;
      }
      else
      {
        optCustomer.Visible = false;
      }

      // setup cost mods
      if (m_ShowCostMods)
      {
        // Cost mods pass true as the second argument whatever the user's rights, and
        // btnAccept_Click does not validate this table.
        priceModTableControlCost.Initialize(canViewAllModifiers, true, negQTPW);
        priceModTableControlCost.LoadList(CostMods);
        gbxOptions.Visible = true;
      }
      else
      {
        optCost.Visible = false;
      }

      // With neither extra panel available, the option group is hidden and the dealer panel,
      // checked by default, is all that shows.
      if (!m_ShowCostMods && !m_ShowCustomerList) 
        gbxOptions.Visible = false;

      // hide add/remove buttons if prevent add/remove price mods
      if (User != null && User.ValidateSecurity("PreventAddRemovePriceMods"))
      {
        // Applied to all three tables, even ones whose panels are hidden.
        priceModTableControlCost.HideAddRemoveButtons();
        priceModTableCustomer.HideAddRemoveButtons();
        priceModTableDealer.HideAddRemoveButtons();
      }
    }

    /// <summary>
    /// All three radio buttons share this handler. CheckedChanged fires on both the button losing
    /// and the button gaining the check, so the handler reads the current states rather than the
    /// sender.
    /// </summary>
    private void optCustomer_CheckedChanged(object sender, EventArgs e)
    {
      if (optCost.Checked)
      {
        panelDealer.Visible = false;
        panelCustomer.Visible = false;
        panelCost.Visible = true;
      }
      else if (optCustomer.Checked)
      {
        panelDealer.Visible = false;
        panelCustomer.Visible = true;
        panelCost.Visible = false;
      }
      else if (optDealer.Checked)
      {
        panelDealer.Visible = true;
        panelCustomer.Visible = false;
        panelCost.Visible = false;
      }
    }

    /// <summary>
    /// Stops at the first table that fails, which leaves the dialog open for correction. The
    /// customer table is checked only when it was loaded.
    /// </summary>
    private void btnAccept_Click(object sender, EventArgs e)
    {
      // dealer discounts
      if (!discountTableDealer.ValidateBeforeSave())
        return;

      // dealer price mods
      if (!priceModTableDealer.ValidateBeforeSave())
        return;

      // customer price mods
      if (m_ShowCustomerList)
      {
        if (!priceModTableCustomer.ValidateBeforeSave())
          return;
      }

      // Setting DialogResult on a modal form closes it with OK.
      this.DialogResult = DialogResult.OK;
    }

    /// <summary>
    /// Copies the items in order into a non-generic ArrayList.
    /// </summary>
    private ArrayList ConvertListToArrayList(List<clsNameValueVisible> data)
    {
      ArrayList ret = new ArrayList();
      foreach (clsNameValueVisible item in data)
        ret.Add(item);
      return ret;
    }

    public bool ViewOnly { get { return !m_CanEditPriceMods && !m_CanEditDealerDiscounts; } }
    public bool UpdatedPriceMods { get { return this.priceModTableDealer.ListWasUpdated(); } }
    public bool UpdatedDiscounts { get { return this.discountTableDealer.ListWasUpdated(); } }
    /// <summary>
    /// The short-circuit means a customer table that was never loaded is never queried.
    /// </summary>
    public bool UpdatedCustomerPriceMods { get { return this.m_ShowCustomerList && this.priceModTableCustomer.ListWasUpdated(); } }

    public clsNameValueVisibleList GetUpdatedPriceMods() { return this.priceModTableDealer.GetUpdatedList(); }
    public clsNameValueVisibleList GetUpdatedDiscounts() { return this.discountTableDealer.GetUpdatedList(); }
    /// <summary>
    /// Unlike UpdatedCustomerPriceMods, this does not check whether the customer panel was shown.
    /// </summary>
    public clsNameValueVisibleList GetUpdatedCustomerPriceMods() { return this.priceModTableCustomer.GetUpdatedList(); }

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose( bool disposing )
    {
        // Designer components are released only on an explicit Dispose, not during finalization.
        if( disposing )
        {
            if (components != null) 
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
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormPriceModsDiscounts));
      this.btnCancel = new System.Windows.Forms.Button();
      this.btnAccept = new System.Windows.Forms.Button();
      this.panelDealer = new System.Windows.Forms.Panel();
      this.splitPriceModVsDisc = new System.Windows.Forms.SplitContainer();
      this.gbxPriceMods = new System.Windows.Forms.GroupBox();
      this.priceModTableDealer = new PriceModTableControl();
      this.gbxDiscounts = new System.Windows.Forms.GroupBox();
      this.discountTableDealer = new DiscountTableControl();
      this.panelCustomer = new System.Windows.Forms.Panel();
      this.gbxCustPriceMods = new System.Windows.Forms.GroupBox();
      this.priceModTableCustomer = new PriceModTableControl();
      this.gbxOptions = new System.Windows.Forms.GroupBox();
      this.optCost = new System.Windows.Forms.RadioButton();
      this.optCustomer = new System.Windows.Forms.RadioButton();
      this.optDealer = new System.Windows.Forms.RadioButton();
      this.panelCost = new System.Windows.Forms.Panel();
      this.gbxCostMods = new System.Windows.Forms.GroupBox();
      this.priceModTableControlCost = new PriceModTableControl();
      this.panelDealer.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.splitPriceModVsDisc)).BeginInit();
      this.splitPriceModVsDisc.Panel1.SuspendLayout();
      this.splitPriceModVsDisc.Panel2.SuspendLayout();
      this.splitPriceModVsDisc.SuspendLayout();
      this.gbxPriceMods.SuspendLayout();
      this.gbxDiscounts.SuspendLayout();
      this.panelCustomer.SuspendLayout();
      this.gbxCustPriceMods.SuspendLayout();
      this.gbxOptions.SuspendLayout();
      this.panelCost.SuspendLayout();
      this.gbxCostMods.SuspendLayout();
      this.SuspendLayout();
      // 
      // btnCancel
      // 
      resources.ApplyResources(this.btnCancel, "btnCancel");
      this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.btnCancel.Name = "btnCancel";
      this.btnCancel.UseVisualStyleBackColor = true;
      // 
      // btnAccept
      // 
      resources.ApplyResources(this.btnAccept, "btnAccept");
      this.btnAccept.Name = "btnAccept";
      this.btnAccept.UseVisualStyleBackColor = true;
      // 
      // panelDealer
      // 
      resources.ApplyResources(this.panelDealer, "panelDealer");
      this.panelDealer.Controls.Add(this.splitPriceModVsDisc);
      this.panelDealer.Name = "panelDealer";
      // 
      // splitPriceModVsDisc
      // 
      resources.ApplyResources(this.splitPriceModVsDisc, "splitPriceModVsDisc");
      this.splitPriceModVsDisc.Name = "splitPriceModVsDisc";
      // 
      // splitPriceModVsDisc.Panel1
      // 
      this.splitPriceModVsDisc.Panel1.Controls.Add(this.gbxPriceMods);
      // 
      // splitPriceModVsDisc.Panel2
      // 
      this.splitPriceModVsDisc.Panel2.Controls.Add(this.gbxDiscounts);
      // 
      // gbxPriceMods
      // 
      this.gbxPriceMods.Controls.Add(this.priceModTableDealer);
      resources.ApplyResources(this.gbxPriceMods, "gbxPriceMods");
      this.gbxPriceMods.Name = "gbxPriceMods";
      this.gbxPriceMods.TabStop = false;
      // 
      // priceModTableDealer
      // 
      resources.ApplyResources(this.priceModTableDealer, "priceModTableDealer");
      this.priceModTableDealer.Name = "priceModTableDealer";
      // 
      // gbxDiscounts
      // 
      this.gbxDiscounts.Controls.Add(this.discountTableDealer);
      resources.ApplyResources(this.gbxDiscounts, "gbxDiscounts");
      this.gbxDiscounts.Name = "gbxDiscounts";
      this.gbxDiscounts.TabStop = false;
      // 
      // discountTableDealer
      // 
      resources.ApplyResources(this.discountTableDealer, "discountTableDealer");
      this.discountTableDealer.Name = "discountTableDealer";
      // 
      // panelCustomer
      // 
      resources.ApplyResources(this.panelCustomer, "panelCustomer");
      this.panelCustomer.Controls.Add(this.gbxCustPriceMods);
      this.panelCustomer.Name = "panelCustomer";
      // 
      // gbxCustPriceMods
      // 
      this.gbxCustPriceMods.Controls.Add(this.priceModTableCustomer);
      resources.ApplyResources(this.gbxCustPriceMods, "gbxCustPriceMods");
      this.gbxCustPriceMods.Name = "gbxCustPriceMods";
      this.gbxCustPriceMods.TabStop = false;
      // 
      // priceModTableCustomer
      // 
      resources.ApplyResources(this.priceModTableCustomer, "priceModTableCustomer");
      this.priceModTableCustomer.Name = "priceModTableCustomer";
      // 
      // gbxOptions
      // 
      resources.ApplyResources(this.gbxOptions, "gbxOptions");
      this.gbxOptions.Controls.Add(this.optCost);
      this.gbxOptions.Controls.Add(this.optCustomer);
      this.gbxOptions.Controls.Add(this.optDealer);
      this.gbxOptions.Name = "gbxOptions";
      this.gbxOptions.TabStop = false;
      // 
      // optCost
      // 
      resources.ApplyResources(this.optCost, "optCost");
      this.optCost.Name = "optCost";
      this.optCost.UseVisualStyleBackColor = true;
      this.optCost.CheckedChanged += new System.EventHandler(this.optCustomer_CheckedChanged);
      // 
      // optCustomer
      // 
      resources.ApplyResources(this.optCustomer, "optCustomer");
      this.optCustomer.Name = "optCustomer";
      this.optCustomer.UseVisualStyleBackColor = true;
      this.optCustomer.CheckedChanged += new System.EventHandler(this.optCustomer_CheckedChanged);
      // 
      // optDealer
      // 
      resources.ApplyResources(this.optDealer, "optDealer");
      this.optDealer.Checked = true;
      this.optDealer.Name = "optDealer";
      this.optDealer.TabStop = true;
      this.optDealer.UseVisualStyleBackColor = true;
      this.optDealer.CheckedChanged += new System.EventHandler(this.optCustomer_CheckedChanged);
      // 
      // panelCost
      // 
      resources.ApplyResources(this.panelCost, "panelCost");
      this.panelCost.Controls.Add(this.gbxCostMods);
      this.panelCost.Name = "panelCost";
      // 
      // gbxCostMods
      // 
      this.gbxCostMods.Controls.Add(this.priceModTableControlCost);
      resources.ApplyResources(this.gbxCostMods, "gbxCostMods");
      this.gbxCostMods.Name = "gbxCostMods";
      this.gbxCostMods.TabStop = false;
      // 
      // priceModTableControlCost
      // 
      resources.ApplyResources(this.priceModTableControlCost, "priceModTableControlCost");
      this.priceModTableControlCost.Name = "priceModTableControlCost";
      // 
      // FormPriceModsDiscounts
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.CancelButton = this.btnCancel;
      this.Controls.Add(this.panelCost);
      this.Controls.Add(this.panelDealer);
      this.Controls.Add(this.gbxOptions);
      this.Controls.Add(this.panelCustomer);
      this.Controls.Add(this.btnAccept);
      this.Controls.Add(this.btnCancel);
      this.Name = "FormPriceModsDiscounts";
      this.panelDealer.ResumeLayout(false);
      this.splitPriceModVsDisc.Panel1.ResumeLayout(false);
      this.splitPriceModVsDisc.Panel2.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.splitPriceModVsDisc)).EndInit();
      this.splitPriceModVsDisc.ResumeLayout(false);
      this.gbxPriceMods.ResumeLayout(false);
      this.gbxDiscounts.ResumeLayout(false);
      this.panelCustomer.ResumeLayout(false);
      this.gbxCustPriceMods.ResumeLayout(false);
      this.gbxOptions.ResumeLayout(false);
      this.gbxOptions.PerformLayout();
      this.panelCost.ResumeLayout(false);
      this.gbxCostMods.ResumeLayout(false);
      this.ResumeLayout(false);

    }
    #endregion

  }
}
