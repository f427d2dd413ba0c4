/*
 * Builds the line item preferences page. Initialize reads the application object's configuration,
 * the user's security rights and the user's saved preferences. From these it decides which
 * hide-pricing, view, tooltip and rendering options are shown, enabled and pre-checked. Save then
 * copies the control states back into the user's ApplicationPreferences, so Initialize must run
 * first: Save reads through the application object that Initialize stores. Hidden options keep a
 * checked state and Save writes it as well, so a forced hide becomes the saved preference.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.GeneralUI.GeneralUIResources;
using System.ComponentModel;

namespace ZALDETIA.ApplicationPrefs
{
	/// <summary>
	/// Summary description for LineItemOptionsControl.
	/// </summary>
	public class LineItemOptionsControl : System.Windows.Forms.UserControl
	{
		#region Local Fields
		/// <summary>
		/// Set by Initialize and read by Save and GetContextualDealerName; it is null until
		/// Initialize runs.
		/// </summary>
		private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
		/// <summary>
		/// Upper bound that Save applies to the tooltip image size.
		/// </summary>
		private const int TOOLTIP_IMAGE_MAX_SIZE = 800;
    /// <summary>
    /// Holds the caller's request, forced to false for manufacturer users and cleared again when
    /// the user holds the contractor security setting.
    /// </summary>
    private bool m_bHideDealerPricing;
    /// <summary>
    /// True on a dealer system or for any non-manufacturer user; either case removes the
    /// manufacturer option.
    /// </summary>
    private bool m_bHideManufacturerPricing;
    private bool m_bAllowHideCustomerPricing;
    /// <summary>
    /// Comes from the HideListPrices security right, not from the saved preference.
    /// </summary>
    private bool m_bHideListPrice;
    #endregion

		#region Dispose Business Rules
		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
        if (components != null)
        {
          components.Dispose();
        }
      }
			base.Dispose( disposing );
		}
		#endregion

		#region Constructors
		public LineItemOptionsControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}
		#endregion

		#region Public Methods
    public void Initialize(ZALDETIA.ApplicationObject.clsApplicationObject appObject, bool HideDealerPricing)
    {
      m_oAppObject = appObject;
      // Do not allow any Manufacturer users to hide dealer pricing.
      m_bHideDealerPricing = HideDealerPricing && !appObject.User.Manufacturer;

      m_bHideManufacturerPricing = appObject.AppConfig.DealerSystem ||
        !appObject.User.Manufacturer;

      m_bAllowHideCustomerPricing = appObject.AppConfig.AllowHideCustomerPricing;
      // No one can override the setting.
      // (This cannot passed in and has to appear in the preferences window.
      //  The user needs access to a button to hide the pricing.)
      m_bHideListPrice = appObject.User.ValidateSecurity("HideListPrices");


      // hideMfrPrice is true when hide manufacturer pricing control is hidden
      bool hideMfrPrice = (m_bHideManufacturerPricing ||
        (appObject.AppConfig.HideManufacturerPricesOnLIControl &&
         appObject.AppConfig.DisableHidePricingButtonOnLIControl));

      // hideDealerPrice is true when hide dealer pricing control is hidden
      bool hideDealerPrice = (m_bHideDealerPricing ||
        (appObject.AppConfig.HideManufacturerPricesOnLIControl &&
         appObject.AppConfig.DisableHidePricingButtonOnLIControl));

      // Hides the hide customer pricing control.
      bool hideCustPrice = !m_bAllowHideCustomerPricing;


      // A user with the contractor security setting always gets the dealer option. Both dealer
      // flags are cleared even when HideManufacturerPricesOnLIControl and
      // DisableHidePricingButtonOnLIControl are both true, which would otherwise have set
      // hideDealerPrice.
      if (appObject.User.ValidateSecurity(appObject.AppConfig.ContractorSecuritySetting))
      {
        m_bHideDealerPricing = false;
        hideDealerPrice = false;
      }
      // A hidden manufacturer option is still checked, so Save stores HideManufacturerPricing as
      // true.
      if (hideMfrPrice)
      {
        // We always want to check and hide this preference
        chkHideMfrPricing.Checked = true;
        panelManufacturerPrice.Visible = false;
      }
      else
      {
        // We need to check and display based on the one-step rules
        // or the preference.
        chkHideMfrPricing.Checked =
          (m_bHideManufacturerPricing ||
           appObject.User.ApplicationPreferences.HideManufacturerPricing);
        panelManufacturerPrice.Visible = true;
        // Reaching this branch means m_bHideManufacturerPricing is false, so the box shows the
        // saved preference and stays enabled.
        chkHideMfrPricing.Enabled = !m_bHideManufacturerPricing;
      }
      if (hideDealerPrice)
      {
        // As with the manufacturer option, the hidden box is checked so that Save stores the hide.
        chkHideDealerPricing.Checked = true;
        panelDealerPrice.Visible = false;
      }
      else
      {
        chkHideDealerPricing.Checked =
          appObject.User.ApplicationPreferences.HideDealerPricing;
        // hideDealerPrice is false here, which requires m_bHideDealerPricing to be false, so the
        // panel is shown and the box is enabled.
        panelDealerPrice.Visible = !m_bHideDealerPricing;
        chkHideDealerPricing.Enabled = !m_bHideDealerPricing;
      }
      // Should we display Customer hidden?
      if (hideCustPrice)
      {
        // Unlike the other options, a disallowed customer hide is unchecked, so Save stores
        // HideCustomerPricing as false.
        chkHideCustPrice.Checked = false;
        panelCustomerPrice.Visible = false;
      }
      else
      {
        chkHideCustPrice.Checked =
        appObject.User.ApplicationPreferences.HideCustomerPricing;
        panelCustomerPrice.Visible = true;
        chkHideCustPrice.Enabled = true;
      }
      // We only want to show the pricing options if one of them is visible.
      if (hideCustPrice && hideDealerPrice && hideMfrPrice && m_bHideListPrice)
      {
        // The whole pricing group is hidden only when all four options are hidden; the contractor
        // override above can keep it visible.
        cboLIPricing.Visible = false;
        pnlLIPricing.Visible = false;
      }

      // List Price
      if (m_bHideListPrice)
      {
        panelListPrice.Visible = false;
        // Checked so that Save stores HideListPrice as true for users holding the HideListPrices
        // right.
        chkHideListPrice.Checked = true;
      }
      else
      {
        panelListPrice.Visible = true;
        chkHideListPrice.Checked =
          appObject.User.ApplicationPreferences.HideListPrice;
      }



      // Each caption fills the same resource format string with a price name; the dealer name
      // depends on the TwoStep right.
      chkHideMfrPricing.Text = string.Format(GeneralUIResources.Strings.HidePricingString,
        appObject.AppConfig.SystemNameManufacturerPriceSingular);


      chkHideDealerPricing.Text = string.Format(GeneralUIResources.Strings.HidePricingString, GetContextualDealerName());

      chkHideCustPrice.Text = string.Format(GeneralUIResources.Strings.HidePricingString, appObject.AppConfig.SystemNameCustomerPriceSingular);


      // Prepopulate the Line Item Control view report.      
      if (appObject.User.ApplicationPreferences.LineItemControlView == LineItemControlViews.FullView)
      {
        checkBoxFullLineView.Checked = true;
      }
      else
      {
        checkBoxFullLineView.Checked = false;
      }

      // Prepopulate the Show Line Item children.
      checkBoxShowChildLines.Checked = appObject.User.ApplicationPreferences.ShowChildLineItems;
      if (appObject.AppConfig.ShowFirstLIOnlyOnLIControl)
      {
        // This hiding is undone below when the user lacks the HideLineItemChildrenButton right,
        // because the later assignment sets Visible again.
        checkBoxShowChildLines.Visible = false;
      }

      // Prepopulate the Tooltip image size.
      textBoxTooltipImageSize.Text = appObject.User.ApplicationPreferences.ImageToolTipSize.ToString();

      // Prepopulate the WPF rendering mode setting
      int currentTruncatedRenderTier = System.Windows.Media.RenderCapability.Tier >> 16; // truncate first 16 bits
      // RenderCapability.Tier keeps the tier in its high word, so a value of 0x00020000 becomes 2
      // before the cast. If RenderingTiers has no member with that value, ToString shows the
      // number.
      this.labelWPFRenderMode.Text = ((RenderingTiers)currentTruncatedRenderTier).ToString();

      // Prepopulate the Force Software setting.
      checkBoxForceSoftware.Checked = appObject.User.ApplicationPreferences.ForceLineItemControlSoftwareRenderMode;


      // Hide the preferences using security settings

      if (appObject.User.ValidateSecurity("HideLineItemChildrenButton")
      && appObject.User.ValidateSecurity("HideLineItemViewButton"))
      {
        // Holding both rights hides the whole view group; holding only one hides just that
        // checkbox, in the else branch.
        panelLineItemView.Visible = false;
      }
      else
      {
        // This replaces any visibility set from ShowFirstLIOnlyOnLIControl above.
        checkBoxShowChildLines.Visible = !appObject.User.ValidateSecurity("HideLineItemChildrenButton");
        checkBoxFullLineView.Visible = !appObject.User.ValidateSecurity("HideLineItemViewButton");
      }

      if (appObject.User.ValidateSecurity("HideLineItemPriceOptionsButton"))
      {
        // This right hides the pricing group whatever the four option checks decided.
        pnlLIPricing.Visible = false;
      }
    }

    /// <summary>
    /// Returns the caption name for the dealer option: the literal Two-Step for users with the
    /// TwoStep right, otherwise the configured singular dealer price name. It reads m_oAppObject,
    /// so it only works after Initialize has stored it.
    /// </summary>
    private string GetContextualDealerName()
    {
      if (m_oAppObject.User.ValidateSecurity("TwoStep"))
      {
        return "Two-Step";
      }
      return m_oAppObject.AppConfig.SystemNameDealerPriceSingular;
    }

		/// <summary>
		/// Writes every option back, hidden ones included, so the values forced in Initialize are
		/// persisted. Throws if Initialize has not run, since m_oAppObject is still null.
		/// </summary>
		public void Save()
		{
      m_oAppObject.User.ApplicationPreferences.HideManufacturerPricing =
        chkHideMfrPricing.Checked;

      m_oAppObject.User.ApplicationPreferences.HideDealerPricing =
        chkHideDealerPricing.Checked;

      m_oAppObject.User.ApplicationPreferences.HideCustomerPricing =
        chkHideCustPrice.Checked;

      m_oAppObject.User.ApplicationPreferences.HideListPrice =
        chkHideListPrice.Checked;


      // Checkbox - view.
      if(checkBoxFullLineView.Checked)
      {
        // Stores FullView when checked and CommonView otherwise; parsing a member's own name
        // returns that same member.
        m_oAppObject.User.ApplicationPreferences.LineItemControlView =
          (LineItemControlViews)Enum.Parse(typeof(LineItemControlViews),LineItemControlViews.FullView.ToString());
      }
      else
      {
        m_oAppObject.User.ApplicationPreferences.LineItemControlView =
          (LineItemControlViews)Enum.Parse(typeof(LineItemControlViews),LineItemControlViews.CommonView.ToString());
      }

      // Checkbox - child.
      m_oAppObject.User.ApplicationPreferences.ShowChildLineItems = 
        checkBoxShowChildLines.Checked;

      // Textbox - tooltip size.
      int iImageSize = 0;
      // Text that does not parse, such as an empty box, leaves the saved size unchanged.
      if(Int32.TryParse(textBoxTooltipImageSize.Text, out iImageSize))
      {
        // Only the upper bound is applied: 1200 is stored as 800, while 0 or a negative value is
        // kept as is.
        if(iImageSize > TOOLTIP_IMAGE_MAX_SIZE)
        {
          iImageSize = TOOLTIP_IMAGE_MAX_SIZE;
        }
        m_oAppObject.User.ApplicationPreferences.ImageToolTipSize = iImageSize;
      }

      m_oAppObject.User.ApplicationPreferences.ForceLineItemControlSoftwareRenderMode = checkBoxForceSoftware.Checked;
    }

    /// <summary>
    /// Rejects a keystroke when the current text with the key typed at the caret would not parse
    /// as an Int32, so letters, a lone minus sign and values past 2147483647 are refused. Pasted
    /// text does not raise KeyPress.
    /// </summary>
    private void KeyPressedInt(object sender, System.Windows.Forms.KeyPressEventArgs e)
    {
      TextBox txt = (TextBox)sender;
      // Backspace (char 8) is let through without a check.
      if (e.KeyChar != 8)
      {
        // Builds the text as it would be after the key replaces the selection. For example, text
        // 250 with 50 selected and 7 typed gives 27, which parses and is accepted.
        String str = txt.Text.Remove(txt.SelectionStart, txt.SelectionLength).Insert(txt.SelectionStart, e.KeyChar.ToString());
        int i = 0;
        if (!Int32.TryParse(str, out i))
        {
          e.Handled = true;
        }
      }
    }

    #endregion
    #region Windows Form Designer generated code 
    /// <summary> 
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.IContainer components = null;
    
    private System.Windows.Forms.Panel pnlLIPricing;
    private System.Windows.Forms.GroupBox cboLIPricing;
    private System.Windows.Forms.Panel panelLineItemView;
    private System.Windows.Forms.GroupBox groupBoxView;
    private System.Windows.Forms.Panel panelMisc;
    private System.Windows.Forms.GroupBox groupBoxMisc;
    private System.Windows.Forms.CheckBox checkBoxShowChildLines;
    private System.Windows.Forms.TextBox textBoxTooltipImageSize;
    private System.Windows.Forms.Label labelTooltipImageSize;
    private System.Windows.Forms.Panel panelWPFRender;
    private System.Windows.Forms.GroupBox groupBoxWPFRender;
    private System.Windows.Forms.Label labelWPFRenderMode;
    private System.Windows.Forms.Label label1;
    private System.Windows.Forms.CheckBox checkBoxForceSoftware;
    private System.Windows.Forms.Panel panelManufacturerPrice;
    private System.Windows.Forms.Panel panelCustomerPrice;
    private System.Windows.Forms.CheckBox chkHideCustPrice;
    private System.Windows.Forms.Panel panelDealerPrice;
    private System.Windows.Forms.CheckBox chkHideDealerPricing;
    private System.Windows.Forms.CheckBox chkHideMfrPricing;
    private System.Windows.Forms.CheckBox checkBoxFullLineView;
    private System.Windows.Forms.Panel panelListPrice;
    private System.Windows.Forms.CheckBox chkHideListPrice;
    /// <summary>
    /// Creates the controls and applies their layout and captions from the resources. The four
    /// price panels sit inside cboLIPricing, which sits inside pnlLIPricing, so hiding pnlLIPricing
    /// hides all of them. The tooltip size box is wired to KeyPressedInt here.
    /// </summary>
    private void InitializeComponent()
    {
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LineItemOptionsControl));
			this.pnlLIPricing = new System.Windows.Forms.Panel();
			this.cboLIPricing = new System.Windows.Forms.GroupBox();
			this.panelListPrice = new System.Windows.Forms.Panel();
			this.chkHideListPrice = new System.Windows.Forms.CheckBox();
			this.panelCustomerPrice = new System.Windows.Forms.Panel();
			this.chkHideCustPrice = new System.Windows.Forms.CheckBox();
			this.panelDealerPrice = new System.Windows.Forms.Panel();
			this.chkHideDealerPricing = new System.Windows.Forms.CheckBox();
			this.panelManufacturerPrice = new System.Windows.Forms.Panel();
			this.chkHideMfrPricing = new System.Windows.Forms.CheckBox();
			this.panelLineItemView = new System.Windows.Forms.Panel();
			this.groupBoxView = new System.Windows.Forms.GroupBox();
			this.checkBoxFullLineView = new System.Windows.Forms.CheckBox();
			this.checkBoxShowChildLines = new System.Windows.Forms.CheckBox();
			this.panelMisc = new System.Windows.Forms.Panel();
			this.groupBoxMisc = new System.Windows.Forms.GroupBox();
			this.textBoxTooltipImageSize = new System.Windows.Forms.TextBox();
			this.labelTooltipImageSize = new System.Windows.Forms.Label();
			this.panelWPFRender = new System.Windows.Forms.Panel();
			this.groupBoxWPFRender = new System.Windows.Forms.GroupBox();
			this.label1 = new System.Windows.Forms.Label();
			this.checkBoxForceSoftware = new System.Windows.Forms.CheckBox();
			this.labelWPFRenderMode = new System.Windows.Forms.Label();
			this.pnlLIPricing.SuspendLayout();
			this.cboLIPricing.SuspendLayout();
			this.panelListPrice.SuspendLayout();
			this.panelCustomerPrice.SuspendLayout();
			this.panelDealerPrice.SuspendLayout();
			this.panelManufacturerPrice.SuspendLayout();
			this.panelLineItemView.SuspendLayout();
			this.groupBoxView.SuspendLayout();
			this.panelMisc.SuspendLayout();
			this.groupBoxMisc.SuspendLayout();
			this.panelWPFRender.SuspendLayout();
			this.groupBoxWPFRender.SuspendLayout();
			this.SuspendLayout();
			// 
			// pnlLIPricing
			// 
			resources.ApplyResources(this.pnlLIPricing, "pnlLIPricing");
			this.pnlLIPricing.Controls.Add(this.cboLIPricing);
			this.pnlLIPricing.Name = "pnlLIPricing";
			// 
			// cboLIPricing
			// 
			resources.ApplyResources(this.cboLIPricing, "cboLIPricing");
			this.cboLIPricing.Controls.Add(this.panelListPrice);
			this.cboLIPricing.Controls.Add(this.panelCustomerPrice);
			this.cboLIPricing.Controls.Add(this.panelDealerPrice);
			this.cboLIPricing.Controls.Add(this.panelManufacturerPrice);
			this.cboLIPricing.Name = "cboLIPricing";
			this.cboLIPricing.TabStop = false;
			// 
			// panelListPrice
			// 
			this.panelListPrice.Controls.Add(this.chkHideListPrice);
			resources.ApplyResources(this.panelListPrice, "panelListPrice");
			this.panelListPrice.Name = "panelListPrice";
			// 
			// chkHideListPrice
			// 
			resources.ApplyResources(this.chkHideListPrice, "chkHideListPrice");
			this.chkHideListPrice.Name = "chkHideListPrice";
			this.chkHideListPrice.UseVisualStyleBackColor = true;
			// 
			// panelCustomerPrice
			// 
			this.panelCustomerPrice.Controls.Add(this.chkHideCustPrice);
			resources.ApplyResources(this.panelCustomerPrice, "panelCustomerPrice");
			this.panelCustomerPrice.Name = "panelCustomerPrice";
			// 
			// chkHideCustPrice
			// 
			resources.ApplyResources(this.chkHideCustPrice, "chkHideCustPrice");
			this.chkHideCustPrice.Name = "chkHideCustPrice";
			this.chkHideCustPrice.UseVisualStyleBackColor = true;
			// 
			// panelDealerPrice
			// 
			this.panelDealerPrice.Controls.Add(this.chkHideDealerPricing);
			resources.ApplyResources(this.panelDealerPrice, "panelDealerPrice");
			this.panelDealerPrice.Name = "panelDealerPrice";
			// 
			// chkHideDealerPricing
			// 
			resources.ApplyResources(this.chkHideDealerPricing, "chkHideDealerPricing");
			this.chkHideDealerPricing.Name = "chkHideDealerPricing";
			this.chkHideDealerPricing.UseVisualStyleBackColor = true;
			// 
			// panelManufacturerPrice
			// 
			this.panelManufacturerPrice.Controls.Add(this.chkHideMfrPricing);
			resources.ApplyResources(this.panelManufacturerPrice, "panelManufacturerPrice");
			this.panelManufacturerPrice.Name = "panelManufacturerPrice";
			// 
			// chkHideMfrPricing
			// 
			resources.ApplyResources(this.chkHideMfrPricing, "chkHideMfrPricing");
			this.chkHideMfrPricing.Name = "chkHideMfrPricing";
			this.chkHideMfrPricing.UseVisualStyleBackColor = true;
			// 
			// panelLineItemView
			// 
			this.panelLineItemView.Controls.Add(this.groupBoxView);
			resources.ApplyResources(this.panelLineItemView, "panelLineItemView");
			this.panelLineItemView.Name = "panelLineItemView";
			// 
			// groupBoxView
			// 
			this.groupBoxView.Controls.Add(this.checkBoxFullLineView);
			this.groupBoxView.Controls.Add(this.checkBoxShowChildLines);
			resources.ApplyResources(this.groupBoxView, "groupBoxView");
			this.groupBoxView.Name = "groupBoxView";
			this.groupBoxView.TabStop = false;
			// 
			// checkBoxFullLineView
			// 
			resources.ApplyResources(this.checkBoxFullLineView, "checkBoxFullLineView");
			this.checkBoxFullLineView.Name = "checkBoxFullLineView";
			this.checkBoxFullLineView.UseVisualStyleBackColor = true;
			// 
			// checkBoxShowChildLines
			// 
			resources.ApplyResources(this.checkBoxShowChildLines, "checkBoxShowChildLines");
			this.checkBoxShowChildLines.Name = "checkBoxShowChildLines";
			this.checkBoxShowChildLines.UseVisualStyleBackColor = true;
			// 
			// panelMisc
			// 
			this.panelMisc.Controls.Add(this.groupBoxMisc);
			resources.ApplyResources(this.panelMisc, "panelMisc");
			this.panelMisc.Name = "panelMisc";
			// 
			// groupBoxMisc
			// 
			this.groupBoxMisc.Controls.Add(this.textBoxTooltipImageSize);
			this.groupBoxMisc.Controls.Add(this.labelTooltipImageSize);
			resources.ApplyResources(this.groupBoxMisc, "groupBoxMisc");
			this.groupBoxMisc.Name = "groupBoxMisc";
			this.groupBoxMisc.TabStop = false;
			// 
			// textBoxTooltipImageSize
			// 
			resources.ApplyResources(this.textBoxTooltipImageSize, "textBoxTooltipImageSize");
			this.textBoxTooltipImageSize.Name = "textBoxTooltipImageSize";
			this.textBoxTooltipImageSize.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KeyPressedInt);
			// 
			// labelTooltipImageSize
			// 
			resources.ApplyResources(this.labelTooltipImageSize, "labelTooltipImageSize");
			this.labelTooltipImageSize.Name = "labelTooltipImageSize";
			// 
			// panelWPFRender
			// 
			this.panelWPFRender.Controls.Add(this.groupBoxWPFRender);
			resources.ApplyResources(this.panelWPFRender, "panelWPFRender");
			this.panelWPFRender.Name = "panelWPFRender";
			// 
			// groupBoxWPFRender
			// 
			this.groupBoxWPFRender.Controls.Add(this.label1);
			this.groupBoxWPFRender.Controls.Add(this.checkBoxForceSoftware);
			this.groupBoxWPFRender.Controls.Add(this.labelWPFRenderMode);
			resources.ApplyResources(this.groupBoxWPFRender, "groupBoxWPFRender");
			this.groupBoxWPFRender.Name = "groupBoxWPFRender";
			this.groupBoxWPFRender.TabStop = false;
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// checkBoxForceSoftware
			// 
			resources.ApplyResources(this.checkBoxForceSoftware, "checkBoxForceSoftware");
			this.checkBoxForceSoftware.Name = "checkBoxForceSoftware";
			this.checkBoxForceSoftware.UseVisualStyleBackColor = true;
			// 
			// labelWPFRenderMode
			// 
			resources.ApplyResources(this.labelWPFRenderMode, "labelWPFRenderMode");
			this.labelWPFRenderMode.Name = "labelWPFRenderMode";
			// 
			// LineItemOptionsControl
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.panelWPFRender);
			this.Controls.Add(this.panelMisc);
			this.Controls.Add(this.pnlLIPricing);
			this.Controls.Add(this.panelLineItemView);
			this.Name = "LineItemOptionsControl";
			this.pnlLIPricing.ResumeLayout(false);
			this.pnlLIPricing.PerformLayout();
			this.cboLIPricing.ResumeLayout(false);
			this.panelListPrice.ResumeLayout(false);
			this.panelListPrice.PerformLayout();
			this.panelCustomerPrice.ResumeLayout(false);
			this.panelCustomerPrice.PerformLayout();
			this.panelDealerPrice.ResumeLayout(false);
			this.panelDealerPrice.PerformLayout();
			this.panelManufacturerPrice.ResumeLayout(false);
			this.panelManufacturerPrice.PerformLayout();
			this.panelLineItemView.ResumeLayout(false);
			this.groupBoxView.ResumeLayout(false);
			this.groupBoxView.PerformLayout();
			this.panelMisc.ResumeLayout(false);
			this.groupBoxMisc.ResumeLayout(false);
			this.groupBoxMisc.PerformLayout();
			this.panelWPFRender.ResumeLayout(false);
			this.groupBoxWPFRender.ResumeLayout(false);
			this.groupBoxWPFRender.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

    }
		#endregion
	}
}
