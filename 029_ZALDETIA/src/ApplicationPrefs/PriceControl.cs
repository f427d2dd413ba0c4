/*
 * Lets a user view and edit pricing preferences: whether to keep overridden dealer and customer
 * prices, whether to show the override options, and how vendor-independent pricing is handled.
 * Initialize must run first, because it stores the configuration and the user's preferences object
 * that Save later writes into. Initialize combines configuration flags, security rights and saved
 * preferences to decide which radio buttons are visible, checked or enabled. Save then copies the
 * checked states back into the same preferences object.
 */
using System;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.LocalDataAccess;
namespace ZALDETIA.ApplicationPrefs
{
	/// <summary>
	/// Summary description for PriceControl.
	/// </summary>
	public class PriceControl : System.Windows.Forms.UserControl
	{
		private System.Windows.Forms.Panel pnlPriceOverride;
		private System.Windows.Forms.GroupBox grpPriceOverride;
		private System.Windows.Forms.RadioButton radioKeep;
		private System.Windows.Forms.RadioButton radioNew;
		private System.Windows.Forms.CheckBox checkRemember;
		private System.Windows.Forms.Label lblCustomerPrice;
		private System.Windows.Forms.Label lblDealerPrice;
		private System.Windows.Forms.RadioButton radioCustKeep;
		private System.Windows.Forms.RadioButton radioCustNew;
		private System.Windows.Forms.Panel pnlDealerPrice;
		private System.Windows.Forms.Panel panel1;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		#region private member variables
		/// <summary>
		/// Read-only source of configuration flags and display names; set only by Initialize.
		/// </summary>
		private ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration m_oAppConfig;
		/// <summary>
		/// The user's preferences object, read by Initialize and written by Save, so Save must not
		/// run before Initialize.
		/// </summary>
		private ApplicationPrefs m_oAppPrefs;
		private bool m_bCanOverRidePrice;
		private bool m_bDisablePriceOverRidePanel;
		private bool m_bIsManufacturer;
		private bool m_bCanOverRideCustomerPrice;
		#endregion
		private System.Windows.Forms.Panel pnlOptions;
		private System.Windows.Forms.RadioButton rbtnPrompt;
		private System.Windows.Forms.RadioButton rbtnKeepCustom;
		private System.Windows.Forms.RadioButton rbtnKeepAll;
		private System.Windows.Forms.RadioButton rbtnReset;
		private System.Windows.Forms.GroupBox grpVendorPricing;
		public PriceControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}
		/// <summary>
		/// Sets up the control once from configuration and preferences. The designer text of the
		/// labels and vendor radio buttons is used as a format string and overwritten with the
		/// result, so a second call would format already formatted text.
		/// </summary>
		public void Initialize(clsApplicationObject appObject, bool CanOverRidePrice, bool DisablePriceOverRidePanel, bool IsManufacturer, bool HideDealerPricing)
		{
			this.m_oAppConfig = appObject.AppConfig;
			this.m_oAppPrefs = appObject.User.ApplicationPreferences;
			this.m_bIsManufacturer = IsManufacturer;
			this.m_bCanOverRidePrice = CanOverRidePrice;
			this.m_bDisablePriceOverRidePanel = DisablePriceOverRidePanel;
            
            // Customer prices may be overridden if either the configuration flag or the user's
            // security right allows it.
            this.m_bCanOverRideCustomerPrice = this.m_oAppConfig.EditCustomerPrice || appObject.User.ValidateSecurity("CanEditCustomerPrice");

			//Set up the defaults for the override price options
			if (this.m_oAppConfig.AllwaysKeepOverridePrices)
			{
				// The always-keep setting shows only the keep option and forces it on, so Save
				// stores true for KeepCurrentPrice.
				this.radioKeep.Visible = true;
				this.radioNew.Visible = false;
				this.radioKeep.Checked = true;
				this.radioNew.Checked = false;
			}
			else
			{
				// With override rights both options are shown and the saved preference picks the
				// checked one.
				if(this.m_bCanOverRidePrice)
				{
					this.radioKeep.Visible = true;
					this.radioNew.Visible = true;
					if(this.m_oAppPrefs.KeepCurrentPrice)
					{
						this.radioKeep.Checked = true;
						this.radioNew.Checked = false;
					}
					else
					{
						this.radioKeep.Checked = false;
						this.radioNew.Checked = true;
					}
				}
				else
				{
					// Without override rights only the new-price option is shown and checked, so
					// Save stores false for KeepCurrentPrice.
					this.radioKeep.Visible = false;
					this.radioNew.Visible = true;
					this.radioKeep.Checked = false;
					this.radioNew.Checked = true;
				}
			}

			// Customer prices follow the same three cases as dealer prices, plus a configured
			// default that locks the choice.
			if (this.m_oAppConfig.AlwaysKeepOverriddenCustomerPrices)
			{
				this.radioCustKeep.Visible = true;
				this.radioCustNew.Visible = false;
				this.radioCustKeep.Checked = true;
				this.radioCustNew.Checked = false;
			}
			else
			{
				if(this.m_bCanOverRideCustomerPrice)
				{
					this.radioCustKeep.Visible = true;
					this.radioCustNew.Visible = true;

					//If our new application configuration flag is set, then set the Customer pricing options directly.
					if (this.m_oAppConfig.DefaultKeepCustomerPricesOption)
					{
						this.radioCustKeep.Checked = true;
						this.radioCustNew.Checked = false;
						// Both options are disabled, so the user cannot change away from keep and
						// Save always stores true here.
						this.radioCustKeep.Enabled = false;
						this.radioCustNew.Enabled = false;
					}
					else if(this.m_oAppPrefs.KeepCurrentCustomerPrice)
					{
						this.radioCustKeep.Checked = true;
						this.radioCustNew.Checked = false;
					}
					else
					{
						this.radioCustKeep.Checked = false;
						this.radioCustNew.Checked = true;
					}
				}
				else
				{
					this.radioCustKeep.Visible = false;
					this.radioCustNew.Visible = true;
					this.radioCustKeep.Checked = false;
					this.radioCustNew.Checked = true;
				}
			}
			if (m_oAppConfig.AlwaysPromptForPriceOverride)
			{
				// The configuration forces the remember box on and disables it, so Save always
				// stores true for ShowOverRidePriceOptions.
				this.checkRemember.Checked = true;
				this.checkRemember.Enabled = false;
			}
			else
			{
				this.checkRemember.Checked = this.m_oAppPrefs.ShowOverRidePriceOptions;
			}
			if(this.m_bDisablePriceOverRidePanel)
			{
				// Only the group is disabled; Save still writes the states its controls were given
				// above.
				this.grpPriceOverride.Enabled = false;
			}

			string manufacturerPriceSingular = this.m_oAppConfig.SystemNameManufacturerPriceSingular;
			string dealerPriceSingular = this.m_oAppConfig.SystemNameDealerPriceSingular;
			string customerPriceSingular = this.m_oAppConfig.SystemNameCustomerPriceSingular;

			//Set up the labels on the Pref Screen
			this.lblCustomerPrice.Text = String.Format(this.lblCustomerPrice.Text,customerPriceSingular);
			// Each label's own text supplies the format, with the configured singular price name
			// filling its placeholder.
			this.lblDealerPrice.Text = String.Format(this.lblDealerPrice.Text,dealerPriceSingular);

            // Initialize the vendor sourcing options for default preference values on both SRET and New Quote wizard.
            if (this.m_oAppConfig.DealerSystem && this.m_oAppConfig.AllowVendorIndependentPricingChanges != AllowVendorIndependentPricingChanges.NoDependentVendorPricing)
			{
				this.grpVendorPricing.Visible = true;

				// Set the defaults
				this.rbtnReset.Text = String.Format(rbtnReset.Text, customerPriceSingular);
				this.rbtnKeepAll.Text = String.Format(rbtnKeepAll.Text, customerPriceSingular);
				this.rbtnKeepCustom.Text = String.Format(rbtnKeepCustom.Text, customerPriceSingular);
				// A null preference means no stored choice, shown as the prompt option.
				if (m_oAppPrefs.ResetVendorPricingPref != null)
				{
					switch (m_oAppPrefs.ResetVendorPricingPref.Value)
					{
						case IndependentPricingOptions.AlwaysRemove:
							this.rbtnReset.Checked = true;
							break;
						case IndependentPricingOptions.AlwaysKeep:
							this.rbtnKeepAll.Checked = true;
							break;
						case IndependentPricingOptions.AlwaysKeepCustom:
							this.rbtnKeepCustom.Checked = true;
							break;
						// A value outside the three handled cases leaves every vendor option
						// unchecked.
						default:
							break;
					}
				}
				else
				{
					this.rbtnPrompt.Checked = true;
				}
			}
			else
			{
				// The hidden group's radio buttons stay unchecked, which affects what Save stores.
				this.grpVendorPricing.Visible = false;
			}
		}
		/// <summary>
		/// Writes every option to the preferences object whether or not its control was visible or
		/// enabled.
		/// </summary>
		public void Save()
		{
			//Save our selection
			this.m_oAppPrefs.ShowOverRidePriceOptions = this.checkRemember.Checked;
			this.m_oAppPrefs.KeepCurrentPrice = this.radioKeep.Checked;
			// Reads radioCustKeep even when it was hidden, in which case Initialize left it
			// unchecked and false is stored.
			this.m_oAppPrefs.KeepCurrentCustomerPrice = this.radioCustKeep.Checked;

			//If user selected Prompt me, then set the nullable option to null so it will prompt every time.
			if (this.rbtnPrompt.Checked)
			{
				// Null means the user is asked each time, matching how Initialize shows a null
				// preference.
				m_oAppPrefs.ResetVendorPricingPref = null;
			}
			else if (this.rbtnReset.Checked)
			{
				m_oAppPrefs.ResetVendorPricingPref = IndependentPricingOptions.AlwaysRemove;
			}
			else if (this.rbtnKeepAll.Checked)
			{
				m_oAppPrefs.ResetVendorPricingPref = IndependentPricingOptions.AlwaysKeep;
			}
			else
			{
				// Reached whenever no other vendor option is checked, including when the group was
				// hidden or a stored value matched no case, so those cases store AlwaysKeepCustom.
				m_oAppPrefs.ResetVendorPricingPref = IndependentPricingOptions.AlwaysKeepCustom;
			}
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
        #region Component Designer generated code

        /// <summary>
        /// Builds the layout and applies localized resources; the texts set here become the format
        /// strings Initialize later fills in.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PriceControl));
            this.pnlPriceOverride = new System.Windows.Forms.Panel();
            this.grpPriceOverride = new System.Windows.Forms.GroupBox();
            this.pnlDealerPrice = new System.Windows.Forms.Panel();
            this.radioCustKeep = new System.Windows.Forms.RadioButton();
            this.lblCustomerPrice = new System.Windows.Forms.Label();
            this.radioCustNew = new System.Windows.Forms.RadioButton();
            this.panel1 = new System.Windows.Forms.Panel();
            this.lblDealerPrice = new System.Windows.Forms.Label();
            this.radioNew = new System.Windows.Forms.RadioButton();
            this.radioKeep = new System.Windows.Forms.RadioButton();
            this.checkRemember = new System.Windows.Forms.CheckBox();
            this.pnlOptions = new System.Windows.Forms.Panel();
            this.rbtnPrompt = new System.Windows.Forms.RadioButton();
            this.rbtnKeepCustom = new System.Windows.Forms.RadioButton();
            this.rbtnKeepAll = new System.Windows.Forms.RadioButton();
            this.rbtnReset = new System.Windows.Forms.RadioButton();
            this.grpVendorPricing = new System.Windows.Forms.GroupBox();
            this.pnlPriceOverride.SuspendLayout();
            this.grpPriceOverride.SuspendLayout();
            this.pnlDealerPrice.SuspendLayout();
            this.panel1.SuspendLayout();
            this.pnlOptions.SuspendLayout();
            this.grpVendorPricing.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlPriceOverride
            // 
            this.pnlPriceOverride.Controls.Add(this.grpPriceOverride);
            resources.ApplyResources(this.pnlPriceOverride, "pnlPriceOverride");
            this.pnlPriceOverride.Name = "pnlPriceOverride";
            // 
            // grpPriceOverride
            // 
            this.grpPriceOverride.Controls.Add(this.pnlDealerPrice);
            this.grpPriceOverride.Controls.Add(this.panel1);
            this.grpPriceOverride.Controls.Add(this.checkRemember);
            resources.ApplyResources(this.grpPriceOverride, "grpPriceOverride");
            this.grpPriceOverride.Name = "grpPriceOverride";
            this.grpPriceOverride.TabStop = false;
            // 
            // pnlDealerPrice
            // 
            this.pnlDealerPrice.Controls.Add(this.radioCustKeep);
            this.pnlDealerPrice.Controls.Add(this.lblCustomerPrice);
            this.pnlDealerPrice.Controls.Add(this.radioCustNew);
            resources.ApplyResources(this.pnlDealerPrice, "pnlDealerPrice");
            this.pnlDealerPrice.Name = "pnlDealerPrice";
            // 
            // radioCustKeep
            // 
            resources.ApplyResources(this.radioCustKeep, "radioCustKeep");
            this.radioCustKeep.Name = "radioCustKeep";
            // 
            // lblCustomerPrice
            // 
            resources.ApplyResources(this.lblCustomerPrice, "lblCustomerPrice");
            this.lblCustomerPrice.Name = "lblCustomerPrice";
            // 
            // radioCustNew
            // 
            resources.ApplyResources(this.radioCustNew, "radioCustNew");
            this.radioCustNew.Name = "radioCustNew";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.lblDealerPrice);
            this.panel1.Controls.Add(this.radioNew);
            this.panel1.Controls.Add(this.radioKeep);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // lblDealerPrice
            // 
            resources.ApplyResources(this.lblDealerPrice, "lblDealerPrice");
            this.lblDealerPrice.Name = "lblDealerPrice";
            // 
            // radioNew
            // 
            resources.ApplyResources(this.radioNew, "radioNew");
            this.radioNew.Name = "radioNew";
            // 
            // radioKeep
            // 
            resources.ApplyResources(this.radioKeep, "radioKeep");
            this.radioKeep.Name = "radioKeep";
            // 
            // checkRemember
            // 
            resources.ApplyResources(this.checkRemember, "checkRemember");
            this.checkRemember.Name = "checkRemember";
            // 
            // pnlOptions
            // 
            this.pnlOptions.Controls.Add(this.rbtnPrompt);
            this.pnlOptions.Controls.Add(this.rbtnKeepCustom);
            this.pnlOptions.Controls.Add(this.rbtnKeepAll);
            this.pnlOptions.Controls.Add(this.rbtnReset);
            resources.ApplyResources(this.pnlOptions, "pnlOptions");
            this.pnlOptions.Name = "pnlOptions";
            // 
            // rbtnPrompt
            // 
            resources.ApplyResources(this.rbtnPrompt, "rbtnPrompt");
            this.rbtnPrompt.Name = "rbtnPrompt";
            this.rbtnPrompt.TabStop = true;
            this.rbtnPrompt.UseVisualStyleBackColor = true;
            // 
            // rbtnKeepCustom
            // 
            resources.ApplyResources(this.rbtnKeepCustom, "rbtnKeepCustom");
            this.rbtnKeepCustom.Name = "rbtnKeepCustom";
            this.rbtnKeepCustom.TabStop = true;
            this.rbtnKeepCustom.UseVisualStyleBackColor = true;
            // 
            // rbtnKeepAll
            // 
            resources.ApplyResources(this.rbtnKeepAll, "rbtnKeepAll");
            this.rbtnKeepAll.Name = "rbtnKeepAll";
            this.rbtnKeepAll.TabStop = true;
            this.rbtnKeepAll.UseVisualStyleBackColor = true;
            // 
            // rbtnReset
            // 
            resources.ApplyResources(this.rbtnReset, "rbtnReset");
            this.rbtnReset.Name = "rbtnReset";
            this.rbtnReset.TabStop = true;
            this.rbtnReset.UseVisualStyleBackColor = true;
            // 
            // grpVendorPricing
            // 
            this.grpVendorPricing.Controls.Add(this.pnlOptions);
            resources.ApplyResources(this.grpVendorPricing, "grpVendorPricing");
            this.grpVendorPricing.Name = "grpVendorPricing";
            this.grpVendorPricing.TabStop = false;
            // 
            // PriceControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.grpVendorPricing);
            this.Controls.Add(this.pnlPriceOverride);
            this.Name = "PriceControl";
            this.pnlPriceOverride.ResumeLayout(false);
            this.grpPriceOverride.ResumeLayout(false);
            this.pnlDealerPrice.ResumeLayout(false);
            this.pnlDealerPrice.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.pnlOptions.ResumeLayout(false);
            this.grpVendorPricing.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
