/*
 * Runs a fixed-size dialog that creates or edits one manual quote line. The caller passes the line
 * item master, the quote, pricing and measurement settings, the user and an extensibility hook. On
 * load, Initialize, LoadData and LoadCustomLineTypes run in that order, and then every control is
 * handed by name to the hook. While the dialog is open, Validated, TextChanged and KeyPress
 * handlers keep the working price fields in step with the text boxes through CalculateNetPrice,
 * and reformat rough-opening sizes. On OK, ValidData checks the inputs and SaveData writes them
 * into the master's first line item, optionally nesting a clone one level down.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.IO;
using System.Xml;
using System.Text;
using System.Globalization;

using ZALDETIA.CommonLibrary.Quotation;
using DorroTo.RenderControl.DrawDXF;
using DorroTo.RenderControl.Primes;
using ZALDETIA.CommonLibrary;
using ZALDETIA.User;
using ZALDETIA.ApplicationConfiguration;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.ManualLineConfigurator.UI
{
	/// <summary>
	/// Dialog for adding or editing a manual quote line.
	/// </summary>
	public class AddForm : System.Windows.Forms.Form
	{
		#region Private variables
		/// <summary>
		///  Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		private System.Windows.Forms.Button butOK;
		private System.Windows.Forms.Button butCancel;
		private System.Windows.Forms.TextBox txtQuantity;
		private System.Windows.Forms.TextBox txtCadDrawing;
		private System.Windows.Forms.TextBox txtDescription;
		private System.Windows.Forms.TextBox txtJambDepth;
		private System.Windows.Forms.TextBox txtLocation;
		private System.Windows.Forms.Button btnCadDrawingBrowse;
		private System.Windows.Forms.GroupBox gbPricing;
		private System.Windows.Forms.TextBox txtDealerPrice;
		private System.Windows.Forms.TextBox txtListPrice;
		private System.Windows.Forms.TextBox txtDiscountPct;
		private System.Windows.Forms.TextBox txtNetPrice;
		private System.Windows.Forms.TextBox txtExtNetPrice;
		private System.Windows.Forms.CheckBox chkCommissionable;
		private System.Windows.Forms.CheckBox chkDiscountable;
		private System.Windows.Forms.CheckBox chkTaxable;
		private System.Windows.Forms.ComboBox comboLineType;
		private System.Windows.Forms.GroupBox gbRoughOpenning;
		private System.Windows.Forms.Label lblExtNetPrice;
		private System.Windows.Forms.Label lblNetPrice;
		private System.Windows.Forms.Label lblDiscountPct;
		private System.Windows.Forms.Label lblListPrice;
		private System.Windows.Forms.Label lblPrice;
		private System.Windows.Forms.Label lblLineType;
		private System.Windows.Forms.Label lblWidth;
		private System.Windows.Forms.Label lblHeight;
		private System.Windows.Forms.Label lblQuantity;
		private System.Windows.Forms.Label lblLocation;
		private System.Windows.Forms.Label lblDescription;
		private System.Windows.Forms.Label lblJambDepth;
		private System.Windows.Forms.Label lblCadDrawing;
		private System.Windows.Forms.TextBox txtRoughHeight;
		private System.Windows.Forms.TextBox txtRoughWidth;
		private System.Windows.Forms.Label lblCadDrawingExists;
		private System.Windows.Forms.HelpProvider hpHelpProvider;

		/// <summary>
		/// Help file used by the help provider that the full constructor sets up; HELP_FILE_TOPIC
		/// is the page it opens.
		/// </summary>
		private const string HELP_FILE_NAME = "CenterPoint.chm";

		private const string HELP_FILE_TOPIC = "CenterPoint/Manual_Line_Item_Configurator/Manual_Line_Item_Configurator.htm";

		/// <summary>
		/// Object being created or edited; SaveData writes into it and into its first line item,
		/// adding that line item when there is none.
		/// </summary>
		private clsLineItemMaster m_oLineItemMaster;
		/// <summary>
		/// Set by LoadData only when the master already has a line item; LoadCustomLineTypes then
		/// selects that line's type instead of m_iLineItemDefaultId.
		/// </summary>
		private clsLineItem m_oLineItem;
		/// <summary>
		/// Written to the master and the line item by SaveData; when editing, LoadData replaces the
		/// constructor values with those stored on the master.
		/// </summary>
		private Guid gConfiguratorID;
		private Guid gConfiguratorVersion;
		private Label lblNegative;
		/// <summary>
		/// Holds the discount while Discountable is unchecked so UpdateDiscountable can restore it
		/// when it is checked again; zero means there is nothing to restore.
		/// </summary>
		private double m_dDiscountPctStorage = 0;
		
		/// <summary>
		/// When true, Initialize disables OK, so the dialog can only be cancelled.
		/// </summary>
		private bool m_ReadOnly = false;

		private clsQuotation m_oQuote;

		/// <summary>
		/// False means a new line, for which Initialize fills in quantity 1, zero prices and
		/// checked boxes.
		/// </summary>
		private bool m_IsEditMode;
		
		///////////////////////
		// Special one-offs variables
		///////////////////////
		private const string MSGBOX_CAPTION = "Manual Line";

		/// <summary>
		/// Becomes the dealer price label, followed by a colon, and is appended to the
		/// invalid-price message in ValidData.
		/// </summary>
		private string m_sDealerPriceName = "Dealer Price";
		/// <summary>
		/// Upper bound on quantity in ValidData and txtQuantity_Validated; the lower bound in both
		/// is 1.
		/// </summary>
		private double m_dMaximumQuantity = 99999;
		/// <summary>
		/// Follows the selected line type's AllowNegative flag; while it is false, the Validated
		/// handlers reject negative list and dealer prices and keep the previous value.
		/// </summary>
		private bool m_AllowNegativeAmounts = true;
		/// <summary>
		/// Held as a fraction, not a percent: 0.15 means 15 %. txtDiscountPct_TextChanged divides
		/// the typed number by 100, and the box shows it with the P format.
		/// </summary>
		private double m_dDiscountPct = 0;
		/// <summary>
		/// Working prices behind the price boxes; the boxes show them in C format, and
		/// CalculateNetPrice derives net and extended net from the list price.
		/// </summary>
		private double m_dDealerPrice = 0;
		private double m_dListPrice = 0;
		private double m_dNetPrice = 0;
		private double m_dExtNetPrice = 0;
		/// <summary>
		/// Taken from the FinalWallDepth element of the quote header XML in Initialize; it is empty
		/// if any step of that read fails.
		/// </summary>
		private string m_sDefaultJambDepth = "";
		/// <summary>
		/// When set and the line type allows negatives, SetListPriceNegative turns a non-negative
		/// list price negative and lblNegative is shown.
		/// </summary>
		private bool m_bForceNegativeListWhenAllowed = false;
		/// <summary>
		/// For a new line, LoadData fills the discount box with the quote header's QuoteDiscount.
		/// </summary>
		private bool m_bDefaultDiscount = false;

		///////////////////////
		// Special Fractions version
		///////////////////////
		private MeasurementTypesFractionTolerance m_frtol = MeasurementTypesFractionTolerance.SixtyFour;
		/// <summary>
		/// The full constructor replaces this with one over the fraction denominator;
		/// ValidateMeasurement and LoadData round measurements to it.
		/// </summary>
		private float m_fTolerance = 0.125f;

		///////////////////////
		// Special Line Item default control
		///////////////////////

		private int m_iLineItemDefaultId = -1;
		/// <summary>
		/// Passed to the data access call that lists the custom line types.
		/// </summary>
		private string m_sDatabasePath = "";

		/// <summary>
		/// When true, SaveData keeps the dealer price in DealerQuotePrice on the top line and nests
		/// a child clone, and LoadData reads the dealer price back from DealerQuotePrice.
		/// </summary>
		private bool m_UseExtraParentLayer = true;
		/// <summary>
		/// Flag to determine if we are a dealer user opening a dealer quote line that is
		/// part of an opening, instead of an individual manual quote line.
		/// </summary>
		private bool m_bIsDealerQuoteLine;

		/// <summary>
		/// Unit type used by manual line that is defined in ApplicationConfiguration.manualLineUnitType parameter
		/// </summary>
		private string m_sManualLineUnitType = "Manual Line";

        /// <summary>
        /// Stays null when no user is passed, and the role checks in Initialize and LoadData are
        /// then skipped.
        /// </summary>
        private clsUser m_oUser;
        /// <summary>
        /// True when the user passes the contractor security setting from the application
        /// configuration; it is treated like the CPCUser and CorporateAccountUser roles.
        /// </summary>
        private bool m_bContractorUser;
        /// <summary>
        /// AddForm_Load calls this without a null check, so the full constructor must receive a
        /// non-null value.
        /// </summary>
        private AProgrammingPoints m_oProgrammingPoints;

		#endregion

		/////////////////////////////////
		// Defaults constructor
		/////////////////////////////////
		public AddForm()
		{
		}


		/////////////////////////////////
		// Defaults + quote + readonly constructor
		/////////////////////////////////
		public AddForm(ref clsLineItemMaster LineItemMaster, Guid ConfiguratorID, Guid ConfiguratorVersion, bool ReadOnly, bool isEdit, System.Drawing.Icon icon, clsQuotation Quote, MeasurementTypesFractionTolerance FracTol, double MaximumQuantity, string DealerPriceName, int LineItemDefaultId, string DatabasePath, bool UseExtraParentLayer, bool ForceNegativeListWhenAllowed ,bool DefaultDiscount, bool IsDealerQuoteLine, ApplicationConfiguration.clsApplicationConfiguration AppConfigCP, string ManualLineUnitType, clsUser userObj, AProgrammingPoints programingPoint)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// The help button in the caption can show because InitializeComponent turns off the
			// minimize and maximize boxes.
			hpHelpProvider = new HelpProvider();
			this.HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);

			// These settings are only read later, by AddForm_Load and the event handlers.
			m_oQuote = Quote;
			m_oLineItemMaster = LineItemMaster;
			gConfiguratorID = ConfiguratorID;
			gConfiguratorVersion = ConfiguratorVersion;
			this.Icon = icon;
			m_frtol = FracTol;
			m_iLineItemDefaultId = LineItemDefaultId;
			m_sDatabasePath = DatabasePath;
			m_bIsDealerQuoteLine = IsDealerQuoteLine;

			// Maps the tolerance to a fraction denominator; any other value falls back to 64, the
			// same as SixtyFour.
			int denom = 0;
			switch (m_frtol)
			{
				case MeasurementTypesFractionTolerance.Eight:
					denom = 8;
					break;
				case MeasurementTypesFractionTolerance.Sixteen:
					denom = 16;
					break;
				case MeasurementTypesFractionTolerance.ThirtyTwo:
					denom = 32;
					break;
				case MeasurementTypesFractionTolerance.SixtyFour:
					denom = 64;
					break;
				default:
					denom = 64;
					break;
			}

			// For example, Sixteen gives 1/16 = 0.0625. Measurements are rounded to the nearest
			// multiple of this value.
			m_fTolerance = GeneralMath.ConvertFractionToDecimal("1/" + denom.ToString());

			m_sDealerPriceName = DealerPriceName;
			m_dMaximumQuantity = MaximumQuantity;
			m_IsEditMode = isEdit;
			m_bForceNegativeListWhenAllowed = ForceNegativeListWhenAllowed;
			m_bDefaultDiscount = DefaultDiscount;
			m_ReadOnly =ReadOnly;
			m_UseExtraParentLayer = UseExtraParentLayer;

            // Without a configuration, the location box keeps its designer length limit and the
            // user is never treated as a contractor.
            if (AppConfigCP != null)
            {
                // A length of zero or less leaves the designer MaxLength in place.
                if (AppConfigCP.CommentRoomFieldLength > 0)
                {
                    txtLocation.MaxLength = AppConfigCP.CommentRoomFieldLength;
                }

                if (userObj != null)
                {
                    this.m_bContractorUser = userObj.ValidateSecurity(AppConfigCP.ContractorSecuritySetting);
                }
            }

			// A null or empty unit type keeps the "Manual Line" default.
			if (ManualLineUnitType != null && ManualLineUnitType.Length > 0)
			{
				m_sManualLineUnitType = ManualLineUnitType;
			}

            if (userObj != null)
            {
                this.m_oUser = userObj;
            }

            this.m_oProgrammingPoints = programingPoint;

		}


		#region Windows Form Designer generated code
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if ( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}


		/// <summary>
		/// Required method for designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AddForm));
			this.butOK = new System.Windows.Forms.Button();
			this.butCancel = new System.Windows.Forms.Button();
			this.txtQuantity = new System.Windows.Forms.TextBox();
			this.txtCadDrawing = new System.Windows.Forms.TextBox();
			this.txtDescription = new System.Windows.Forms.TextBox();
			this.txtJambDepth = new System.Windows.Forms.TextBox();
			this.txtLocation = new System.Windows.Forms.TextBox();
			this.btnCadDrawingBrowse = new System.Windows.Forms.Button();
			this.gbPricing = new System.Windows.Forms.GroupBox();
			this.lblLineType = new System.Windows.Forms.Label();
			this.lblExtNetPrice = new System.Windows.Forms.Label();
			this.lblNetPrice = new System.Windows.Forms.Label();
			this.lblDiscountPct = new System.Windows.Forms.Label();
			this.lblListPrice = new System.Windows.Forms.Label();
			this.lblPrice = new System.Windows.Forms.Label();
			this.txtDealerPrice = new System.Windows.Forms.TextBox();
			this.txtListPrice = new System.Windows.Forms.TextBox();
			this.txtDiscountPct = new System.Windows.Forms.TextBox();
			this.txtNetPrice = new System.Windows.Forms.TextBox();
			this.txtExtNetPrice = new System.Windows.Forms.TextBox();
			this.chkCommissionable = new System.Windows.Forms.CheckBox();
			this.chkDiscountable = new System.Windows.Forms.CheckBox();
			this.chkTaxable = new System.Windows.Forms.CheckBox();
			this.comboLineType = new System.Windows.Forms.ComboBox();
			this.lblNegative = new System.Windows.Forms.Label();
			this.gbRoughOpenning = new System.Windows.Forms.GroupBox();
			this.txtRoughHeight = new System.Windows.Forms.TextBox();
			this.txtRoughWidth = new System.Windows.Forms.TextBox();
			this.lblWidth = new System.Windows.Forms.Label();
			this.lblHeight = new System.Windows.Forms.Label();
			this.lblQuantity = new System.Windows.Forms.Label();
			this.lblLocation = new System.Windows.Forms.Label();
			this.lblDescription = new System.Windows.Forms.Label();
			this.lblJambDepth = new System.Windows.Forms.Label();
			this.lblCadDrawing = new System.Windows.Forms.Label();
			this.lblCadDrawingExists = new System.Windows.Forms.Label();
			this.gbPricing.SuspendLayout();
			this.gbRoughOpenning.SuspendLayout();
			this.SuspendLayout();
			// 
			// butOK
			// 
			resources.ApplyResources(this.butOK, "butOK");
			this.butOK.Name = "butOK";
			this.butOK.Click += new System.EventHandler(this.butOK_Click);
			// 
			// butCancel
			// 
			this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.butCancel, "butCancel");
			this.butCancel.Name = "butCancel";
			// 
			// txtQuantity
			// 
			resources.ApplyResources(this.txtQuantity, "txtQuantity");
			this.txtQuantity.Name = "txtQuantity";
			this.txtQuantity.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtQuantity_KeyPress);
			this.txtQuantity.Validated += new System.EventHandler(this.txtQuantity_Validated);
			// 
			// txtCadDrawing
			// 
			resources.ApplyResources(this.txtCadDrawing, "txtCadDrawing");
			this.txtCadDrawing.Name = "txtCadDrawing";
			this.txtCadDrawing.Validated += new System.EventHandler(this.txtCadDrawing_Validated);
			// 
			// txtDescription
			// 
			resources.ApplyResources(this.txtDescription, "txtDescription");
			this.txtDescription.Name = "txtDescription";
			// 
			// txtJambDepth
			// 
			resources.ApplyResources(this.txtJambDepth, "txtJambDepth");
			this.txtJambDepth.Name = "txtJambDepth";
			this.txtJambDepth.TextChanged += new System.EventHandler(this.txtJambDepth_TextChanged);
			this.txtJambDepth.Validated += new System.EventHandler(this.txtJambDepth_Validated);
			// 
			// txtLocation
			// 
			resources.ApplyResources(this.txtLocation, "txtLocation");
			this.txtLocation.Name = "txtLocation";
			// 
			// btnCadDrawingBrowse
			// 
			resources.ApplyResources(this.btnCadDrawingBrowse, "btnCadDrawingBrowse");
			this.btnCadDrawingBrowse.Name = "btnCadDrawingBrowse";
			this.btnCadDrawingBrowse.UseVisualStyleBackColor = true;
			this.btnCadDrawingBrowse.Click += new System.EventHandler(this.btnCadDrawingBrowse_Click);
			// 
			// gbPricing
			// 
			this.gbPricing.Controls.Add(this.lblLineType);
			this.gbPricing.Controls.Add(this.lblExtNetPrice);
			this.gbPricing.Controls.Add(this.lblNetPrice);
			this.gbPricing.Controls.Add(this.lblDiscountPct);
			this.gbPricing.Controls.Add(this.lblListPrice);
			this.gbPricing.Controls.Add(this.lblPrice);
			this.gbPricing.Controls.Add(this.txtDealerPrice);
			this.gbPricing.Controls.Add(this.txtListPrice);
			this.gbPricing.Controls.Add(this.txtDiscountPct);
			this.gbPricing.Controls.Add(this.txtNetPrice);
			this.gbPricing.Controls.Add(this.txtExtNetPrice);
			this.gbPricing.Controls.Add(this.chkCommissionable);
			this.gbPricing.Controls.Add(this.chkDiscountable);
			this.gbPricing.Controls.Add(this.chkTaxable);
			this.gbPricing.Controls.Add(this.comboLineType);
			this.gbPricing.Controls.Add(this.lblNegative);
			resources.ApplyResources(this.gbPricing, "gbPricing");
			this.gbPricing.Name = "gbPricing";
			this.gbPricing.TabStop = false;
			// 
			// lblLineType
			// 
			resources.ApplyResources(this.lblLineType, "lblLineType");
			this.lblLineType.Name = "lblLineType";
			// 
			// lblExtNetPrice
			// 
			resources.ApplyResources(this.lblExtNetPrice, "lblExtNetPrice");
			this.lblExtNetPrice.Name = "lblExtNetPrice";
			// 
			// lblNetPrice
			// 
			resources.ApplyResources(this.lblNetPrice, "lblNetPrice");
			this.lblNetPrice.Name = "lblNetPrice";
			// 
			// lblDiscountPct
			// 
			resources.ApplyResources(this.lblDiscountPct, "lblDiscountPct");
			this.lblDiscountPct.Name = "lblDiscountPct";
			// 
			// lblListPrice
			// 
			resources.ApplyResources(this.lblListPrice, "lblListPrice");
			this.lblListPrice.Name = "lblListPrice";
			// 
			// lblPrice
			// 
			resources.ApplyResources(this.lblPrice, "lblPrice");
			this.lblPrice.Name = "lblPrice";
			// 
			// txtDealerPrice
			// 
			resources.ApplyResources(this.txtDealerPrice, "txtDealerPrice");
			this.txtDealerPrice.Name = "txtDealerPrice";
			this.txtDealerPrice.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtPrice_KeyPress);
			this.txtDealerPrice.Validated += new System.EventHandler(this.txtDealerPrice_Validated);
			// 
			// txtListPrice
			// 
			resources.ApplyResources(this.txtListPrice, "txtListPrice");
			this.txtListPrice.Name = "txtListPrice";
			this.txtListPrice.Validated += new System.EventHandler(this.txtListPrice_Validated);
			// 
			// txtDiscountPct
			// 
			resources.ApplyResources(this.txtDiscountPct, "txtDiscountPct");
			this.txtDiscountPct.Name = "txtDiscountPct";
			this.txtDiscountPct.TextChanged += new System.EventHandler(this.txtDiscountPct_TextChanged);
			this.txtDiscountPct.Validated += new System.EventHandler(this.txtDiscountPct_Validated);
			// 
			// txtNetPrice
			// 
			this.txtNetPrice.BackColor = System.Drawing.SystemColors.ButtonFace;
			resources.ApplyResources(this.txtNetPrice, "txtNetPrice");
			this.txtNetPrice.Name = "txtNetPrice";
			// 
			// txtExtNetPrice
			// 
			this.txtExtNetPrice.BackColor = System.Drawing.SystemColors.ButtonFace;
			resources.ApplyResources(this.txtExtNetPrice, "txtExtNetPrice");
			this.txtExtNetPrice.Name = "txtExtNetPrice";
			// 
			// chkCommissionable
			// 
			resources.ApplyResources(this.chkCommissionable, "chkCommissionable");
			this.chkCommissionable.Name = "chkCommissionable";
			this.chkCommissionable.UseVisualStyleBackColor = true;
			// 
			// chkDiscountable
			// 
			resources.ApplyResources(this.chkDiscountable, "chkDiscountable");
			this.chkDiscountable.Name = "chkDiscountable";
			this.chkDiscountable.UseVisualStyleBackColor = true;
			this.chkDiscountable.CheckedChanged += new System.EventHandler(this.chkDiscountable_CheckedChanged);
			// 
			// chkTaxable
			// 
			resources.ApplyResources(this.chkTaxable, "chkTaxable");
			this.chkTaxable.Name = "chkTaxable";
			this.chkTaxable.UseVisualStyleBackColor = true;
			// 
			// comboLineType
			// 
			this.comboLineType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboLineType.FormattingEnabled = true;
			resources.ApplyResources(this.comboLineType, "comboLineType");
			this.comboLineType.Name = "comboLineType";
			this.comboLineType.SelectedIndexChanged += new System.EventHandler(this.comboLineType_SelectedIndexChanged);
			// 
			// lblNegative
			// 
			resources.ApplyResources(this.lblNegative, "lblNegative");
			this.lblNegative.Name = "lblNegative";
			// 
			// gbRoughOpenning
			// 
			this.gbRoughOpenning.Controls.Add(this.txtRoughHeight);
			this.gbRoughOpenning.Controls.Add(this.txtRoughWidth);
			this.gbRoughOpenning.Controls.Add(this.lblWidth);
			this.gbRoughOpenning.Controls.Add(this.lblHeight);
			resources.ApplyResources(this.gbRoughOpenning, "gbRoughOpenning");
			this.gbRoughOpenning.Name = "gbRoughOpenning";
			this.gbRoughOpenning.TabStop = false;
			// 
			// txtRoughHeight
			// 
			resources.ApplyResources(this.txtRoughHeight, "txtRoughHeight");
			this.txtRoughHeight.Name = "txtRoughHeight";
			this.txtRoughHeight.Validated += new System.EventHandler(this.txtRoughHeight_Validated);
			// 
			// txtRoughWidth
			// 
			resources.ApplyResources(this.txtRoughWidth, "txtRoughWidth");
			this.txtRoughWidth.Name = "txtRoughWidth";
			this.txtRoughWidth.Validated += new System.EventHandler(this.txtRoughWidth_Validated);
			// 
			// lblWidth
			// 
			resources.ApplyResources(this.lblWidth, "lblWidth");
			this.lblWidth.Name = "lblWidth";
			// 
			// lblHeight
			// 
			resources.ApplyResources(this.lblHeight, "lblHeight");
			this.lblHeight.Name = "lblHeight";
			// 
			// lblQuantity
			// 
			resources.ApplyResources(this.lblQuantity, "lblQuantity");
			this.lblQuantity.Name = "lblQuantity";
			// 
			// lblLocation
			// 
			resources.ApplyResources(this.lblLocation, "lblLocation");
			this.lblLocation.Name = "lblLocation";
			// 
			// lblDescription
			// 
			resources.ApplyResources(this.lblDescription, "lblDescription");
			this.lblDescription.Name = "lblDescription";
			// 
			// lblJambDepth
			// 
			resources.ApplyResources(this.lblJambDepth, "lblJambDepth");
			this.lblJambDepth.Name = "lblJambDepth";
			// 
			// lblCadDrawing
			// 
			resources.ApplyResources(this.lblCadDrawing, "lblCadDrawing");
			this.lblCadDrawing.Name = "lblCadDrawing";
			// 
			// lblCadDrawingExists
			// 
			resources.ApplyResources(this.lblCadDrawingExists, "lblCadDrawingExists");
			this.lblCadDrawingExists.Name = "lblCadDrawingExists";
			// 
			// AddForm
			// 
			this.AcceptButton = this.butOK;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.butCancel;
			this.Controls.Add(this.lblCadDrawingExists);
			this.Controls.Add(this.lblCadDrawing);
			this.Controls.Add(this.lblJambDepth);
			this.Controls.Add(this.lblDescription);
			this.Controls.Add(this.lblLocation);
			this.Controls.Add(this.lblQuantity);
			this.Controls.Add(this.gbRoughOpenning);
			this.Controls.Add(this.gbPricing);
			this.Controls.Add(this.btnCadDrawingBrowse);
			this.Controls.Add(this.txtLocation);
			this.Controls.Add(this.txtJambDepth);
			this.Controls.Add(this.txtDescription);
			this.Controls.Add(this.txtCadDrawing);
			this.Controls.Add(this.txtQuantity);
			this.Controls.Add(this.butCancel);
			this.Controls.Add(this.butOK);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "AddForm";
			this.ShowInTaskbar = false;
			this.Load += new System.EventHandler(this.AddForm_Load);
			this.gbPricing.ResumeLayout(false);
			this.gbPricing.PerformLayout();
			this.gbRoughOpenning.ResumeLayout(false);
			this.gbRoughOpenning.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion


		/////////////////////////////////
		// Default settings
		/////////////////////////////////
		private void Initialize()
		{	
			// Runs first in AddForm_Load, so that LoadData can overwrite these defaults when
			// editing. It reads the default jamb depth, labels the dealer price, applies read-only
			// mode, fills defaults for a new line and hides fields for restricted roles.
			XmlDocument doc2 = new XmlDocument();
			XmlNode node;

			try
			{		
				m_sDefaultJambDepth = "";

				// Any failure in this block lands in the catch and leaves the default jamb depth
				// empty. That includes a malformed header or a missing FinalWallDepth node, where
				// node is null at its InnerText read.
				doc2.LoadXml(m_oQuote.QuoteHeader.QuoteHeaderXML);

				CultureInfo MyCulture;
				MyCulture = CultureInfo.InvariantCulture;
           
				node = doc2.DocumentElement.SelectSingleNode("/QuoteHeaderXML/QuoteHeaderData/QuoteHeader/customcontrol/CustomQuoteHeader");

				if (node != null && node.Attributes != null)
				{
					node = node.Attributes.GetNamedItem("CultureInfo");
					if (node != null)
					{
						CultureInfo MyCI;
						// An unrecognised culture name throws here, which also skips the
						// FinalWallDepth read.
						MyCI = new CultureInfo(node.Value, true);
					}
				}

				node = doc2.DocumentElement.SelectSingleNode("/QuoteHeaderXML/QuoteHeaderData/QuoteHeader/customcontrol/CustomQuoteHeader/FinalWallDepth");

				m_sDefaultJambDepth = node.InnerText;
			}
			catch
			{
				m_sDefaultJambDepth = "";
			}

			// With the default name this reads "Dealer Price:".
			lblPrice.Text = m_sDealerPriceName + ":";

			if(m_ReadOnly)
			{
				butOK.Enabled = false;
			}

			if(!m_IsEditMode)
			{
				NumberParser oNumparse = new NumberParser();
				float fNum = 0;

				try
				{
					fNum = oNumparse.ParseToInches(m_sDefaultJambDepth);
				}
				catch
				{
				}

				if(fNum == 0)
				{
					txtJambDepth.Text = m_sDefaultJambDepth;
				}
				else
				{
					txtJambDepth.Text = m_sDefaultJambDepth;
				}
				
				// The prices start at zero. The C and P formats follow the current culture, and
				// txtDiscountPct_TextChanged strips the trailing percent sign when it parses the
				// text back.
				txtQuantity.Text = "1";									

				txtDealerPrice.Text = m_dDealerPrice.ToString("C");
				txtNetPrice.Text = m_dNetPrice.ToString("C");
				txtExtNetPrice.Text = m_dExtNetPrice.ToString("C");
				txtListPrice.Text = m_dListPrice.ToString("C");

				txtDiscountPct.Text = m_dDiscountPct.ToString("P");	

				chkCommissionable.Checked = true;
				chkTaxable.Checked = true;
				chkDiscountable.Checked = true;
			}

            // Users with the CPCUser or CorporateAccountUser role, and contractors, cannot
            // discount. Unchecking the box, when it was checked, runs UpdateDiscountable, which
            // zeroes the discount, and the discount and dealer price controls are hidden.
            if (this.m_oUser != null)
            {
                if (this.m_oUser.ValidateSecurity("CPCUser") || this.m_oUser.ValidateSecurity("CorporateAccountUser") || this.m_bContractorUser)
                {
                    this.chkDiscountable.Checked = false;

                    this.lblDiscountPct.Visible = false;
                    this.txtDiscountPct.Visible = false;
                    this.chkDiscountable.Visible = false;

                    this.lblPrice.Visible = false;
                    this.txtDealerPrice.Visible = false;

                    // The remaining controls move up into the hidden ones' places. Order matters:
                    // each control's old position is copied to another control before that control
                    // is itself moved, for example lblPrice takes lblListPrice's spot before
                    // lblListPrice moves.
                    this.chkCommissionable.Location = new System.Drawing.Point(chkDiscountable.Location.X, chkDiscountable.Location.Y);
                    this.lblPrice.Location = new System.Drawing.Point(lblListPrice.Location.X, lblListPrice.Location.Y);
                    this.lblListPrice.Location = new System.Drawing.Point(lblDiscountPct.Location.X, lblDiscountPct.Location.Y);
                    this.txtDealerPrice.Location = new System.Drawing.Point(txtListPrice.Location.X, txtListPrice.Location.Y);
                    this.txtListPrice.Location = new System.Drawing.Point(txtDiscountPct.Location.X, txtDiscountPct.Location.Y);
                }
            }
		}

		
		/////////////////////////////////
		// Flip those fractions
		/////////////////////////////////
		private void ValidateMeasurement(System.Windows.Forms.TextBox txtMeasurementTextBox)
		{
			// Variant that clears the box when the text does not parse to a nonzero length.
			ValidateMeasurement(txtMeasurementTextBox, false);
		}
		private void ValidateMeasurement(System.Windows.Forms.TextBox txtMeasurementTextBox, bool AllowText)
		{
			// NumberParser reads the feet-and-inches text. A parse failure and a value of zero
			// both count as no value.
			float f = 0;
			NumberParser oNumparse = new NumberParser();

			try
			{
				f = oNumparse.ParseToInches(txtMeasurementTextBox.Text);
			}
			catch
			{
			}
			
			// With AllowText, unparsable text is left as typed instead of being cleared.
			if(f == 0)
			{
				if(!AllowText)
				{
					txtMeasurementTextBox.Text = "";				
				}
			}
			else
			{
				// A nonzero value is rewritten rounded to the nearest multiple of m_fTolerance;
				// with a 1/16 tolerance the inches snap to sixteenths.
				txtMeasurementTextBox.Text =	GeneralMath.GetFeetInchesAndFraction(f, m_fTolerance, GeneralMath.RoundDirection.Nearest);
			}
		}
		
		/////////////////////////////////
		// Forces the user to type in what we want
		/////////////////////////////////
		private void KeyPressedFloat(object sender, System.Windows.Forms.KeyPressEventArgs e, bool AllowNegative)
		{ 
			// Filters keystrokes so that the box text, after the key is applied, still parses as a
			// float under the current culture.
			System.Windows.Forms.TextBox tbTextBox;
			string s;

			tbTextBox = (System.Windows.Forms.TextBox)sender;

			// Character 8 is Backspace, which is never filtered.
			if(e.KeyChar == 8)
			{
				//Allow Backspace
			}
			else
			{
				// A minus sign is rejected outright when negatives are not allowed, even where it
				// would form a valid number.
				if(e.KeyChar == '-' && !AllowNegative)
				{
					//Don't allow
					e.Handled = true;
				}
				else
				{		
					// The key is tested where it is typed, at the caret over any selection. A
					// lone "-" is let through as the start of a negative number.
					s = tbTextBox.Text.Remove(tbTextBox.SelectionStart, tbTextBox.SelectionLength).Insert(tbTextBox.SelectionStart, e.KeyChar.ToString());
					// With "12" and the caret at the end, typing "a" gives "12a", which fails
					// float.Parse and is blocked; typing "5" gives "125" and passes.
					if(s != "-")
					{
						try
						{
							float.Parse(s);					
						}
						catch
						{
							//Don't allow
							e.Handled = true;
						}
					}
				}
			}			
		}		

		/////////////////////////////////
		// Save the settings
		/////////////////////////////////
		private void butOK_Click(object sender, System.EventArgs e)
		{
			// Setting DialogResult closes the modal dialog, so it is set only after a save; failed
			// validation leaves the dialog open.
			if(ValidData())
			{
				SaveData();
				this.DialogResult = DialogResult.OK;
			}
		}

		/////////////////////////////////
		// Validate the data
		/////////////////////////////////
		private bool ValidData()
		{
			// Every check runs and each failure overwrites strErrMsg, so only the last failing
			// check is shown. Quantity wins over description, which wins over line type, then list
			// price, then dealer price.
			bool bReturn = true;
			string strErrMsg = "";

			// Dealer price is only required while its box is visible, so restricted roles skip
			// this check.
			if(txtDealerPrice.Text.Length == 0 && txtDealerPrice.Visible)
			{
				strErrMsg = ManualLineUI.resources.Strings.Invalid + m_sDealerPriceName;
			}

			if (txtListPrice.Text.Length == 0) 
			{
				strErrMsg = ManualLineUI.resources.Strings.InvalidListPrice;
			}

			if (comboLineType.SelectedItem == null) 
			{
				strErrMsg = ManualLineUI.resources.Strings.PleaseChooseALineType;
			}
			
			if (txtDescription.Text == null || txtDescription.Text.Trim().Length == 0) 
			{
				strErrMsg = ManualLineUI.resources.Strings.PleaseEnterADescription;
			}
			
			try
			{
				// Both bounds are tested here. txtQuantity_Validated only shows a message.
				int iQuantity = int.Parse(txtQuantity.Text);
				// With the default maximum of 99999, "100000" gives MaxQuantityExceeded, "0" gives
				// InvalidQuantity, and an empty or non-numeric text fails int.Parse, which also
				// gives InvalidQuantity.
				if (iQuantity > m_dMaximumQuantity)
				{
					strErrMsg = ManualLineUI.resources.Strings.MaxQuantityExceeded;
				}
				else if (iQuantity < 1)
				{
					strErrMsg = ManualLineUI.resources.Strings.InvalidQuantity;
				}
			}
			catch
			{
				strErrMsg = ManualLineUI.resources.Strings.InvalidQuantity;
			}


			if(strErrMsg.Length > 0)
			{
				bReturn = false;
				MessageBox.Show(this, strErrMsg, this.Text);
			}

			return bReturn;
		}

		
		/////////////////////////////////
		// Once we save the data, we need to Format
		/////////////////////////////////
		private void SaveData()
		{
			// Prices come from the working fields maintained by the handlers, not from the box
			// text. The line item is the master's first one, or a new one added to the master.
			NumberParser oNumParse = new NumberParser();
			clsLineItem oLineItem;
			if (m_oLineItemMaster.LineItemCount() > 0)
			{
				oLineItem = (clsLineItem)m_oLineItemMaster.LineItems[0];
			}
			else
			{
				oLineItem = new clsLineItem();
				m_oLineItemMaster.AddLineItem(oLineItem);
			}

			m_oLineItemMaster.Description = txtDescription.Text;
			m_oLineItemMaster.Price = m_dExtNetPrice;
			// ValidData has already confirmed that the quantity parses and lies between 1 and the
			// maximum.
			m_oLineItemMaster.Quantity = int.Parse(this.txtQuantity.Text);
			m_oLineItemMaster.ConfiguratorID = this.gConfiguratorID;
			m_oLineItemMaster.ProductKnowledgeVer = 1;
			m_oLineItemMaster.ConfiguratorVersion = this.gConfiguratorVersion;
			m_oLineItemMaster.StopType = StopTypeEnum.PriceStop;

			// Manufacturer and base list prices are zeroed, and the entered list price goes to the
			// customer list fields. The Original copies below therefore record a list price of 0
			// and the dealer price.
			oLineItem.ManufacturerPrice = 0;
			oLineItem.ManufacturerExtendedPrice = 0;
			oLineItem.ListPrice = 0;
			oLineItem.DealerPrice = m_dDealerPrice;
			// For example, a dealer price of 12.50 with quantity 4 gives 50.00; the customer
			// extended price is the net total from CalculateNetPrice.
			oLineItem.DealerExtendedPrice = m_dDealerPrice * int.Parse(txtQuantity.Text);
			oLineItem.CustomerListPrice = m_dListPrice;
			oLineItem.CustomerListPriceService = m_dListPrice;			
			oLineItem.CustomerPrice = m_dNetPrice;
			oLineItem.CustomerExtendedPrice = m_dExtNetPrice;
			oLineItem.TwoStepPrice = m_dNetPrice;
			oLineItem.TwoStepExtendedPrice = m_dExtNetPrice;
			oLineItem.OriginalDealerPrice = oLineItem.DealerPrice;
			oLineItem.OriginalListPrice = oLineItem.ListPrice;
			oLineItem.OriginalManufacturerPrice = oLineItem.ManufacturerPrice;
			oLineItem.CustomerIsTaxable = chkTaxable.Checked;
			oLineItem.Commissionable = chkCommissionable.Checked;
			oLineItem.MarkupPctSetByConfigurator = true;

			// The discount is kept in MarkupPct, or in TwoStepMarkupPct for two-step dealer
			// quotes, where it is narrowed to float; LoadData reads it back the same way.
			if(chkDiscountable.Checked)
			{
				oLineItem.Discountable = true;

				if(m_oQuote.QuoteType != QuoteTypes.twoStepDealer)
				{
					oLineItem.MarkupPct = m_dDiscountPct;
				}
				else
				{
					oLineItem.TwoStepMarkupPct = (float)m_dDiscountPct;
				}

				oLineItem.CustomerDiscountableAmount = m_dListPrice;
			}
			else
			{
				oLineItem.Discountable = false;
				
				if(m_oQuote.QuoteType != QuoteTypes.twoStepDealer)
				{
					oLineItem.MarkupPct = 0;
				}
				else
				{
					oLineItem.TwoStepMarkupPct = 0;
				}

				oLineItem.CustomerDiscountableAmount = 0;
			}

			oLineItem.UnitType = m_sManualLineUnitType;

			// The typed jamb depth text is always stored. The numeric JambDepth is 0 unless the
			// text parses to a nonzero length, so a text-only depth keeps its wording.
			float f = 0;

			try
			{
				f = oNumParse.ParseToInches(txtJambDepth.Text);
			}
			catch
			{
			}

			if(f == 0)
			{
				oLineItem.JambDepthText = txtJambDepth.Text;
				oLineItem.JambDepth = 0;
			}
			else
			{
				oLineItem.JambDepth = oNumParse.ParseToInches(txtJambDepth.Text);
				oLineItem.JambDepthText = txtJambDepth.Text;
			}

			oLineItem.Description = txtDescription.Text;
			oLineItem.Quantity = int.Parse(txtQuantity.Text);
			oLineItem.ConfiguratorType = ConfiguratorTypes.ManualLineType;
			oLineItem.ConfiguratorID = this.gConfiguratorID;
			oLineItem.LineItemOrder = 1;
			oLineItem.LineLevel = 0;

			// Empty boxes leave the line item's stored rough-opening values as they were.
			if(txtRoughWidth.Text.Length > 0)
			{
				oLineItem.RoughOpeningWidth = oNumParse.ParseToInches(txtRoughWidth.Text);
			}

			if(txtRoughHeight.Text.Length > 0)
			{
				oLineItem.RoughOpeningHeight = oNumParse.ParseToInches(txtRoughHeight.Text);
			}

			// When the line type is one of the ones from the LineTypes table,
			// grab the PreFinish yes\no property right away instead of using the "startswith"
			// string comparison.
			StoreRoomRecursively(oLineItem, txtLocation.Text);

			// Without a selection, the cast yields null and reading ID throws, so CustomLineType
			// is stored as -1.
			try
			{
				CustomLineTypes oCustomLineType =(CustomLineTypes)comboLineType.SelectedItem;
				
				oLineItem.CustomLineType = oCustomLineType.ID;
				oLineItem.CatalogItemType = oCustomLineType.Name;

				// Pre-Finishing is matched ignoring case on the chosen type, but
				// LineItemChildrenHavePreFinished compares the children's text exactly.
				if(oCustomLineType.Name.Equals("Pre-Finishing", System.StringComparison.InvariantCultureIgnoreCase) || LineItemChildrenHavePreFinished(oLineItem))
				{
					oLineItem.PreFinished = true;
				}
				else
				{
					oLineItem.PreFinished = false;
				}
			}
			catch 
			{
				//Could not find line item

				oLineItem.CustomLineType = -1;
			}
			
			// Bring in Cad Drawing
			try
			{
				// The file is read only while the "drawing exists" label is hidden. Otherwise the
				// stored drawing is left untouched.
				string sPath = txtCadDrawing.Text;

				// LoadData shows the label for a line with a stored drawing, and
				// txtCadDrawing_Validated hides it once the path box is left empty or with an
				// existing file; an empty path then stores null.
				if(!lblCadDrawingExists.Visible)
				{
					if (sPath.Length > 0 && File.Exists(sPath))
					{
						StreamReader octestreader = File.OpenText(sPath);
						ArrayList octestarray = new ArrayList();
						RenderDXF renderdxf = new RenderDXF();
						// The DXF text is parsed into a list of drawing primitives, which is
						// serialized onto the line item; any failure stores null.
						octestarray = renderdxf.RenderDXFDrawing(octestreader, DrawingType.Native);
						octestreader.Close();
						octestreader = null;

						oLineItem.SerializedDrawingPrimes = new PrimeConverter().ConvertPrimeToStream(octestarray);
					}
					else
					{
						oLineItem.SerializedDrawingPrimes = null;
					}
				}
			}
			catch
			{
				oLineItem.SerializedDrawingPrimes = null;
			}

			// Built after the rough openings are set, so the extra data carries the values just
			// entered.
			oLineItem.ExtraData = GenerateLineItemExtraData(oLineItem);			

			// Defect 25877: Optionally add an extra parent layer that we can tag with the Dealer price
			if (m_UseExtraParentLayer == true)
			{
				// The top line becomes a header: its number, order and dealer prices are zeroed,
				// and DealerQuotePrice keeps the entered dealer price for LoadData.
				oLineItem.Number = 0;
				oLineItem.LineItemOrder = 0;
				oLineItem.DealerPrice = 0;
				oLineItem.DealerExtendedPrice = 0;
				oLineItem.DealerQuotePrice = m_dDealerPrice;
				
				// The clone is taken after the top line's dealer prices are zeroed and
				// DealerQuotePrice is set. It is placed at level 1 with order 1 and number -1.
				clsLineItem oChildLineItem = oLineItem.SmartClone();
				oChildLineItem.LineLevel = 1;
				oChildLineItem.LineItemOrder = 1;
				oChildLineItem.Number = -1;
				oChildLineItem.ResetPOID();
				
				System.Collections.Generic.List<clsLineItem> lineItems = oLineItem.LineItems;
				// On a first save the clone becomes the only child. On later saves any existing
				// manual-line child is removed and the clone, with its own children cleared, is
				// appended, so there is one level below the top line.
				if (lineItems.Count == 0)
				{
					lineItems.Add(oChildLineItem);
				}
				else
				{
					// Remove the Manual Line Item record since it is replaced by the clone.
					clsLineItem realManualLineChildLI = lineItems.Find(delegate(clsLineItem i) { return i.ConfiguratorType == ConfiguratorTypes.ManualLineType; } );
					if (realManualLineChildLI != null)
					{
						lineItems.Remove(realManualLineChildLI);
					}

					oChildLineItem.LineItems.Clear();
					oLineItem.LineItems.Add(oChildLineItem);
				}
			} 
		}

		private bool LineItemChildrenHavePreFinished(clsLineItem oLI)
		{
			// Recursive and true if any descendant's CatalogItemType is exactly "Pre-Finishing";
			// the line passed in is not itself checked, and a line with no children gives false.
			bool bReturn = false;
			foreach (clsLineItem cli in oLI.LineItems)
			{
				bReturn = bReturn || (cli.CatalogItemType == "Pre-Finishing") || LineItemChildrenHavePreFinished(cli);
			}

			return bReturn;
		}

		private void StoreRoomRecursively(clsLineItem oLI, string RoomInfo)
		{
			// Writes the room onto the line and, depth first, onto every descendant, so nested
			// lines show the same location.
			oLI.Room = RoomInfo;
			foreach(clsLineItem cli in oLI.LineItems)
			{
				StoreRoomRecursively(cli, RoomInfo);
			}
		}
		private double GetQuoteHeaderDiscountPercent(string sXML)
		{
			// Returns the header's QuoteDiscount as a fraction: "15" gives 0.15. A null or empty
			// XML, a missing node or an unparsable number gives 0, but malformed XML throws from
			// LoadXml to the caller.
			double dReturn = 0;

			if(sXML != null && sXML.Length > 0)
			{
				XmlDocument doc2 = new XmlDocument();
				doc2.LoadXml(sXML);

				XmlNode nodehere;
				XmlNode docRoot = doc2.DocumentElement;

				try
				{
					// This path is relative to the document element, whereas Initialize uses an
					// absolute path from /QuoteHeaderXML.
					nodehere = docRoot.SelectSingleNode("QuoteHeaderData/QuoteHeader/customcontrol/CustomQuoteHeader/QuoteDiscount");
					
					if(nodehere != null)
					{
						dReturn = double.Parse(nodehere.InnerText) / 100;
					}
				}
				catch
				{
				}
			}

			return dReturn;
		}

		private void LoadData()
		{
			// The whole load sits in one try with an empty catch, so a failure partway leaves the
			// later fields at their Initialize or designer values.
			try
			{
                if (this.m_oQuote != null)
                {
                    // In markup mode the label changes and CalculateNetPrice adds the percentage
                    // instead of subtracting it.
                    if (this.m_oQuote.MarkupType == MarkupTypes.Markup)
                    {
                        lblDiscountPct.Text = "Markup (%):";
                    }
                }

				if(m_oLineItemMaster.LineItemCount() > 0)
				{
					clsLineItem oLineItem = (clsLineItem)(m_oLineItemMaster.LineItems[0]);
					m_oLineItem = oLineItem;
					// Line type and jamb depth are locked once any descendant line has a book
					// date.
					comboLineType.Enabled = !LineItemWasBooked(m_oLineItem);
					txtJambDepth.Enabled = !LineItemWasBooked(m_oLineItem);
					
					txtDescription.Text = m_oLineItemMaster.Description;
					gConfiguratorID = m_oLineItemMaster.ConfiguratorID;
					gConfiguratorVersion = m_oLineItemMaster.ConfiguratorVersion;

					// Defect 25877: Optionally remove the Dealer price from a top level layer and set it at
					// the child level instead
					if (m_UseExtraParentLayer == true)
					{
						m_dDealerPrice = oLineItem.DealerQuotePrice;
					}
					else
					{
						m_dDealerPrice = oLineItem.DealerPrice;
					}

					m_dListPrice = oLineItem.CustomerListPrice;
					m_dNetPrice = oLineItem.CustomerPrice;
					m_dExtNetPrice = oLineItem.CustomerExtendedPrice;

					// The discount is read from the same field that SaveData writes for this quote
					// type.
					if(m_oQuote.QuoteType != QuoteTypes.twoStepDealer)
					{
						m_dDiscountPct = oLineItem.MarkupPct;
					}
					else
					{
						m_dDiscountPct = Convert.ToDouble(oLineItem.TwoStepMarkupPct);
					}

					// Setting the text fires txtDiscountPct_TextChanged, which parses it back into
					// m_dDiscountPct.
					txtDiscountPct.Text = m_dDiscountPct.ToString("P");

					// Defect 25877: Optionally remove the Dealer price from a top level layer and set it at
					// the child level instead
					if (m_UseExtraParentLayer == true)
					{
						txtDealerPrice.Text = oLineItem.DealerQuotePrice.ToString("C");
					}
					else
					{
						txtDealerPrice.Text = oLineItem.DealerPrice.ToString("C");
					}

					txtListPrice.Text = oLineItem.CustomerListPrice.ToString("C");
					chkTaxable.Checked = oLineItem.CustomerIsTaxable;
					chkDiscountable.Checked = oLineItem.Discountable;
					chkCommissionable.Checked = oLineItem.Commissionable;

					// Defect 24375 edited disabled at 5/06/10.
					// Defect 27601 re-added check to see if it should be disabled. This time it is inside load data.
					if(oLineItem.ManufacturerPricingLocked) 
					{
						txtDealerPrice.ReadOnly = true;
					}

					// Defect 25877: Optionally show the rough openings since there are no fields for them at the
					// top level
					if (oLineItem.RoughOpeningWidth > 0)
					{
						// Only positive values are shown, rounded to the current fraction
						// tolerance.
						txtRoughWidth.Text = GeneralMath.GetFeetInchesAndFraction(oLineItem.RoughOpeningWidth, m_fTolerance, GeneralMath.RoundDirection.Nearest);
					}
					if (oLineItem.RoughOpeningHeight > 0)
					{
						txtRoughHeight.Text = GeneralMath.GetFeetInchesAndFraction(oLineItem.RoughOpeningHeight, m_fTolerance, GeneralMath.RoundDirection.Nearest);
					}
					
					txtJambDepth.Text = oLineItem.JambDepthText;
					txtDescription.Text = oLineItem.Description;
					txtQuantity.Text = oLineItem.Quantity.ToString();
					txtLocation.Text = oLineItem.Room;

					// A stored drawing is shown by the label rather than by a path, so the path
					// box is emptied.
					if(oLineItem.SerializedDrawingPrimesNative != null)
					{
						//Has more special data stored

						txtCadDrawing.Text = "";
						lblCadDrawingExists.Visible = true;
					}

					// Recalculate extended price
					CalculateNetPrice();

                    // Restricted roles get a read-only view of a discountable line: OK and Browse
                    // are disabled, while Cancel stays usable.
                    if (this.m_oUser != null)
                    {
                        if (this.m_oUser.ValidateSecurity("CPCUser") || this.m_oUser.ValidateSecurity("CorporateAccountUser") || this.m_bContractorUser)
                        {
                            if (oLineItem.Discountable)
                            {
                                // The controls are walked with a stack that descends only into
                                // group boxes. Text boxes, combo boxes and check boxes are
                                // disabled by exact type, and labels and buttons are skipped.
                                Stack<Control> controls = new Stack<Control>();
                                foreach (Control ctrl in this.Controls)
                                {
                                    controls.Push(ctrl);
                                }

                                while (controls.Count > 0)
                                {
                                    Control aCtrl = controls.Pop();
                                    if (aCtrl.GetType() == typeof(ComboBox) ||
                                        aCtrl.GetType() == typeof(CheckBox) ||
                                        aCtrl.GetType() == typeof(TextBox))
                                    {
                                        aCtrl.Enabled = false;
                                    }
                                    else if (aCtrl.GetType() == typeof(GroupBox))
                                    {
                                        foreach (Control ctrl in aCtrl.Controls)
                                        {
                                            controls.Push(ctrl);
                                        }
                                    }
                                }

                                this.btnCadDrawingBrowse.Enabled = false;
                                this.butOK.Enabled = false;
                            }
                        }
                    }
				}
				else
				{				
					// For example, a QuoteDiscount of 10 becomes 0.1 and shows as 10 % in P
					// format; txtDiscountPct_TextChanged then sets m_dDiscountPct back to 0.1.
					if(m_bDefaultDiscount)
					{
						txtDiscountPct.Text = GetQuoteHeaderDiscountPercent(m_oQuote.QuoteHeader.QuoteHeaderXML).ToString("P");
					}
				}
                
			}
			catch
			{
			}

		}

		/////////////////////////////////
		// caculate fractions/feet
		/////////////////////////////////
		private void ConvertFromDecimalFeet(double val, MeasurementTypesFractionTolerance mtft, 
												ref int Feet, ref int Inches, ref int InchesNum, ref int InchesDen)
		{
			// Splits decimal feet by truncation, not rounding. For example, 2.3125 with Sixteen
			// gives 2 ft, then 0.3125 × 12 = 3.75 gives 3 in, then 0.75 × 16 = 12 gives 12/16. An
			// unknown tolerance keeps the caller's InchesDen.
			double remainder;
			switch (mtft)
			{
				case MeasurementTypesFractionTolerance.Eight:
					InchesDen = 8;
					break;
				case MeasurementTypesFractionTolerance.Sixteen:
					InchesDen = 16;
					break;
				case MeasurementTypesFractionTolerance.ThirtyTwo:
					InchesDen = 32;
					break;
				case MeasurementTypesFractionTolerance.SixtyFour:
					InchesDen = 64;
					break;
			}

			Feet = Convert.ToInt32(Math.Truncate(val));
			remainder = val - Feet;
			remainder = remainder * 12;
			Inches = Convert.ToInt32(Math.Truncate(remainder));
			remainder = remainder - Inches;
			remainder = remainder * InchesDen;
			InchesNum = Convert.ToInt32(Math.Truncate(remainder));
		}

		/////////////////////////////////
		// # 1/(2,4,8,16,32,64)
		/////////////////////////////////
		private void ReduceBase2Fractions(ref int Numerator, ref int Denominator)
		{
			// Reduce the fraction
			double dNumerator = Convert.ToDouble(Numerator);
			// Halves both parts while both are even and nonzero, for example 12/16 to 6/8 to 3/4;
			// a zero numerator leaves the fraction as it is.
			double dDenominator = Convert.ToDouble(Denominator);
			int Numremain = 0;
			int Denomremain = 0;

			Math.DivRem(Denominator, 2, out Numremain);
			Math.DivRem(Numerator, 2, out Denomremain);

			while (Denomremain == 0 && Numremain == 0 && Numerator != 0 && Denominator != 0)
			{
				Numerator = Numerator / 2;
				Denominator = Denominator / 2;

				Math.DivRem(Denominator, 2, out Numremain);
				Math.DivRem(Numerator, 2, out Denomremain);
			}
		}

		/////////////////////////////////
		// Remove %, remove reduce
		/////////////////////////////////
		private double ConvertToDecimalFeet(int Feet, int Inches, int InchesNum, int InchesDen)
		{
			// For example, 2 ft, 3 in and 12/16 give 2 + 3/12 + 12/(16 × 12) = 2.3125 feet; a zero
			// denominator drops the fraction.
			try
			{
				double dValue;
			
				// convert  to decimal
				if (InchesDen != 0)
					dValue = Feet + Inches/12.0 + (double)InchesNum/((double)(InchesDen) * 12);
				else
					dValue = Feet + Inches/12.0;
				
				return dValue;
			}
			catch
			{
				return 0;
			}
		}

		/////////////////////////////////
		// Open CAD
		/////////////////////////////////
		private string GetFile()
		{
			// The dialog's result is not checked; cancelling leaves FileName empty, which clears
			// the path box.
			System.Windows.Forms.OpenFileDialog fd = new System.Windows.Forms.OpenFileDialog();
			fd.Filter = "Cad Drawing (*.dxf)|*.dxf|All (*.*)|*.*";
			fd.ShowDialog();

			return fd.FileName;
		}
		
		/////////////////////////////////
		// Load the line types
		/////////////////////////////////
		private void LoadCustomLineTypes()
		{
			try 
			{	
				// Runs after LoadData, so m_oLineItem is already set when editing and the saved
				// type is selected; otherwise the default type id is selected.
				List<CustomLineTypes> oLineTypes = LocalDataAccess.clsDataAccessStatic.GetAllCustomLineTypes(m_sDatabasePath);

				comboLineType.BeginUpdate();
				comboLineType.Items.Clear();
			
				foreach(CustomLineTypes oLt in oLineTypes) 
				{ 
					comboLineType.Items.Add(oLt);

					if(m_oLineItem != null)
					{
						if(m_oLineItem.CustomLineType == oLt.ID)
						{												
							// Selecting fires comboLineType_SelectedIndexChanged. That applies the
							// type's negative rule to the prices already loaded, re-reads the list
							// price box and sets lblNegative.
							comboLineType.SelectedItem = oLt;
							m_AllowNegativeAmounts = oLt.AllowNegative;
						}
					}
					else if(m_iLineItemDefaultId == oLt.ID)
					{
						comboLineType.SelectedItem = oLt;
						m_AllowNegativeAmounts = oLt.AllowNegative;
					}
				}
				// If loading the types fails, the empty catch leaves the list unfilled, and
				// ValidData then asks for a line type.
				comboLineType.EndUpdate();
			}			
			catch 
			{ 
			}
		}

		/////////////////////////////////
		// Force INT's, no negatives
		/////////////////////////////////
		private void KeyPressedIntNoNegative(object sender, System.Windows.Forms.KeyPressEventArgs e, string WhereFrom)
		{ 
			// Rejects minus signs and parentheses with a message. Any other key is tested by
			// parsing the resulting text as an int: "12" plus "3" passes, while "1" plus "."
			// fails, and so does a digit that overflows int.
			System.Windows.Forms.TextBox TheTextBox = (System.Windows.Forms.TextBox)sender;

			if(e.KeyChar == 8)
			{
				//Allow Backspace
			}
			else
			{
				//Check and don't allow negitive sign
				if(e.KeyChar == '-' || e.KeyChar == '(' || e.KeyChar == ')')
				{
					MessageBox.Show(this, ManualLineUI.resources.Strings.ValueMustBeAPositiveNumberPleaseRetry, MSGBOX_CAPTION , MessageBoxButtons.OK, MessageBoxIcon.Error);
					e.Handled = true;
				}
				else
				{
					// Check for int, don't allow
					string s;
					s = TheTextBox.Text.Remove(TheTextBox.SelectionStart, TheTextBox.SelectionLength).Insert(TheTextBox.SelectionStart, e.KeyChar.ToString());
					try
					{
						int.Parse(s);					
					}
					catch
					{
						MessageBox.Show(this, ManualLineUI.resources.Strings.ValueMustBeAPositiveNumberPleaseRetry, MSGBOX_CAPTION , MessageBoxButtons.OK, MessageBoxIcon.Error);
						e.Handled = true;
					}
				}
			}			

		}

		private void txtQuantity_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			KeyPressedIntNoNegative(sender, e, "txtQuantity");
		}

		private void txtPrice_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
		}

		private void txtDiscountPct_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
		}

		private void SetListPriceNegative()
		{
			// Negates a list price of zero or more, so 100 becomes -100; a price already negative
			// is left alone.
			if (m_bForceNegativeListWhenAllowed && m_AllowNegativeAmounts && m_dListPrice >=0 )
			{
				m_dListPrice = -m_dListPrice;
			}
		}
		
		private void SetNegativeLblVisibility()
		{
			// The marker shows only while negative list prices are forced and the current type
			// allows them.
			if (m_bForceNegativeListWhenAllowed)
			{
				lblNegative.Visible = m_AllowNegativeAmounts;
			}
			else
			{
				lblNegative.Visible = false;
			}
		}

		private void txtListPrice_Validated(object sender, System.EventArgs e)
		{
			// Starts from the current value, so a failed parse keeps it, and the box is always
			// rewritten from m_dListPrice. Currency style accepts symbols and parentheses, so
			// "($5.00)" reads as -5, which is refused when the type disallows negatives.
			double dListPrice = m_dListPrice ;
			if (double.TryParse(this.txtListPrice.Text, NumberStyles.Currency, null, out dListPrice))
			{
				if (m_AllowNegativeAmounts || dListPrice >= 0)
				{
					m_dListPrice = dListPrice;
					SetListPriceNegative();
					CalculateNetPrice();
				}
			}

			txtListPrice.Text = m_dListPrice.ToString("C");
		}

		private void txtDiscountPct_Validated(object sender, System.EventArgs e)
		{	
			// m_dDiscountPct has already been set by TextChanged; this recomputes the prices and
			// reformats the box, so "15" becomes 15 % in P format.
			CalculateNetPrice();
		
			try
			{
				txtDiscountPct.Text = m_dDiscountPct.ToString("P");
			}
			catch
			{
				txtDiscountPct.Text = "";
			}
		}

		private void CalculateNetPrice()
		{			
			// For a list price of 200 and a discount of 0.15, discount mode gives 170.00 and
			// markup mode gives 230.00. With no quote, discount mode is used.
			if(!chkDiscountable.Checked)
			{
				m_dNetPrice = m_dListPrice;
			}
			else
			{
                if ((m_oQuote != null) && (m_oQuote.MarkupType == MarkupTypes.Markup))
				{
					m_dNetPrice = m_dListPrice * (1 + m_dDiscountPct);
				}
				else
				{
					m_dNetPrice = m_dListPrice * (1 - m_dDiscountPct);
				}
			}
			
			// The net is rounded to cents before multiplying, so with quantity 3 the extended
			// price is 3 × 170.00 = 510.00.
			m_dNetPrice = Math.Round(m_dNetPrice, 2);
			txtNetPrice.Text = m_dNetPrice.ToString("C");

			// With an empty or unparsable quantity the extended price keeps its last value.
			int iExt;
			if(int.TryParse(txtQuantity.Text, out iExt))
			{
				m_dExtNetPrice = m_dNetPrice * iExt;
				txtExtNetPrice.Text = m_dExtNetPrice.ToString("C");
			}
		}

		private void txtQuantity_Validated(object sender, System.EventArgs e)
		{	
			// An invalid quantity shows a message and skips the recompute; the text is left as
			// typed, and ValidData blocks the save.
			int iVal = 0;
			bool bParsed = false;
			try
			{
				iVal = int.Parse(txtQuantity.Text);
				bParsed = true;
			}
			catch
			{
				bParsed = false;
			}
			if(bParsed)
			{
				bParsed = (iVal > 0) && (iVal <= m_dMaximumQuantity);
			}

			if(!bParsed)
			{
				MessageBox.Show(ManualLineUI.resources.Strings.QuantityMustBeBetween1And + m_dMaximumQuantity.ToString() , MSGBOX_CAPTION , MessageBoxButtons.OK, MessageBoxIcon.Information);
				return;
			}
			
			CalculateNetPrice();
		}

		private void AddForm_Load(object sender, System.EventArgs e)
		{
			// Order matters: Initialize sets the defaults, LoadData overwrites them with the saved
			// line and sets m_oLineItem, and the line types then use it for selection.
			Initialize();
			LoadData();
			LoadCustomLineTypes();

            // Server or dealer extensibility point
            CustomizeManualLineFormParameters customizeParams = new CustomizeManualLineFormParameters();
            customizeParams.User = this.m_oUser;
            
            // Maps every control, the form included, by Name so the hook can change fields after
            // all loading is done.
            Dictionary<string, Control> fields = new Dictionary<string, Control>();
            this.BuildControls(fields, this);
            
            customizeParams.Fields = fields;

            this.m_oProgrammingPoints.CustomizeManualLineForm(customizeParams);
		}

        /// <summary>
        /// Recursive method to get all controls with their names, starting from the root control
        /// </summary>
        private void BuildControls(Dictionary<string, Control> AllControl, Control control)
        {
            // Add current control
            if (AllControl.ContainsKey(control.Name) == false)
            {
                // When names repeat, the first control visited keeps the key and the later ones
                // are skipped.
                AllControl.Add(control.Name, control);
            }
            
            // Add all children
            if (control.HasChildren)
            {
                foreach (Control child in control.Controls)
                {
                    this.BuildControls(AllControl, child);
                }
            }
        }

		private void btnCadDrawingBrowse_Click(object sender, System.EventArgs e)
		{
			txtCadDrawing.Text = GetFile();
		}

		private void chkDiscountable_CheckedChanged(object sender, System.EventArgs e)
		{
			UpdateDiscountable();
		}

		private void UpdateDiscountable()
		{
			// For a discount of 0.1, unchecking stores 0.1 and zeroes the discount; checking again
			// restores 0.1 and recomputes. A discount of 0 when unchecked leaves nothing to
			// restore.
			if(chkDiscountable.Checked)
			{
				this.txtDiscountPct.Enabled = true;

				if(m_dDiscountPctStorage != 0)
				{
					m_dDiscountPct = m_dDiscountPctStorage;
					this.txtDiscountPct.Text = m_dDiscountPct.ToString("P");

					m_dDiscountPctStorage = 0;
					CalculateNetPrice();
				}
			}
			else
			{
				m_dDiscountPctStorage = m_dDiscountPct;
				
				// The empty text fails to parse in TextChanged, so the next line sets the zero
				// explicitly.
				this.txtDiscountPct.Text = "";
				m_dDiscountPct = 0;
				this.txtDiscountPct.Enabled = false;

				CalculateNetPrice();
			}
		}

		private void comboLineType_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// The type's negative rule is applied before the list price is re-read, so the
			// force-negative step sees the new type's flag.
			SelectedLineTypeChanged();
			//set the list price with the current 'txtListPrice' text box value and prepend '-' on to the price if '-' needed
			txtListPrice_Validated(sender, e);
			SetNegativeLblVisibility();
		}
	
		private void SelectedLineTypeChanged()
		{
			// Prices are cleared only on a change from a type that allows negatives to one that
			// does not; a null selection simply disallows negatives.
			if(comboLineType.SelectedItem != null)
			{
				CustomLineTypes oCustomLineType = (CustomLineTypes)comboLineType.SelectedItem;
				if(m_AllowNegativeAmounts && !oCustomLineType.AllowNegative)
				{
					ClearPrices(true);
				}
			
				m_AllowNegativeAmounts = oCustomLineType.AllowNegative;
			}
			else
			{
				m_AllowNegativeAmounts = false;
			}
		}
		private void ClearPrices(bool OnlyNegatives)
		{
			// With OnlyNegatives, only list or dealer prices below zero are reset to 0, and the
			// net is recomputed only if one of them changed.
			if(OnlyNegatives)
			{
				//Clear negitives
				try
				{
					bool bUpdateNetPrice = false;
					if(m_dListPrice < 0)
					{
						m_dListPrice = 0;
						txtListPrice.Text = m_dListPrice.ToString("C");
						bUpdateNetPrice = true;
					}
					if(m_dDealerPrice < 0)
					{
						m_dDealerPrice = 0;
						txtDealerPrice.Text = m_dDealerPrice.ToString("C");
						bUpdateNetPrice = true;
					}
					if(bUpdateNetPrice)
					{
						CalculateNetPrice();
					}
				}
				catch
				{
					//If it doesn't parse, just reset to zero
					m_dListPrice = 0;
					txtListPrice.Text = m_dListPrice.ToString("C");
					m_dDealerPrice = 0;
					txtDealerPrice.Text = m_dDealerPrice.ToString("C");
					CalculateNetPrice();
				}
			}
			else
			{
				//Clear the prices
				m_dListPrice = 0;
				txtListPrice.Text = m_dListPrice.ToString("C");
				m_dDealerPrice = 0;
				txtDealerPrice.Text = m_dDealerPrice.ToString("C");
				CalculateNetPrice();
			}
		}
		
		private void txtWInchesDen_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			// Each of these handlers passes its own name as WhereFrom to the integer-only
			// keystroke filter.
			KeyPressedIntNoNegative(sender, e, "txtWInchesDen");
		}

		private void txtWInchesNum_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			KeyPressedIntNoNegative(sender, e, "txtWInchesNum");
		}

		private void txtWInches_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			KeyPressedIntNoNegative(sender, e, "txtWInches");
		}

		private void txtWFeet_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			KeyPressedIntNoNegative(sender, e, "txtWFeet");
		}

		private void txtHInchesDen_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			KeyPressedIntNoNegative(sender, e, "txtHInchesDen");
		}

		private void txtHInchesNum_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			KeyPressedIntNoNegative(sender, e, "txtHInchesNum");
		}

		private void txtHInches_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			KeyPressedIntNoNegative(sender, e, "txtHInches");
		}

		private void txtHFeet_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			KeyPressedIntNoNegative(sender, e, "txtHFeet");
		}	

		private void txtCadDrawing_Validated(object sender, System.EventArgs e)
		{
			// A non-empty path that does not exist is reported and cleared, and the drawing label
			// stays as it was. An empty or existing path hides the label, so SaveData re-reads the
			// path and an empty one removes the stored drawing.
			if(!File.Exists(txtCadDrawing.Text) && txtCadDrawing.Text.Length > 0)
			{
				MessageBox.Show(ManualLineUI.resources.Strings.File + txtCadDrawing.Text + ManualLineUI.resources.Strings.DoesNotExist, MSGBOX_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Information);
				txtCadDrawing.Text = "";
			}
			else
			{
				lblCadDrawingExists.Visible = false;
			}
		}

		private void txtDealerPrice_Validated(object sender, EventArgs e)
		{
			// Follows the same pattern as the list price: a failed parse or a refused negative
			// keeps m_dDealerPrice, and the box is rewritten from it. No negative is forced here.
			double dPriceValidated = 0;
			// Validate the quote line price is a valid currency format, if so proceed ..
			if (double.TryParse(this.txtDealerPrice.Text, NumberStyles.Currency, null, out dPriceValidated))
			{
				if (m_AllowNegativeAmounts || dPriceValidated >= 0)
				{
                    m_dDealerPrice = dPriceValidated;
					CalculateNetPrice();
				}
			}

			this.txtDealerPrice.Text = m_dDealerPrice.ToString("C");
		}

		private void txtJambDepth_TextChanged(object sender, EventArgs e)
		{

		}
	
		private void txtRoughWidth_Validated(object sender, System.EventArgs e)
		{
			// Leaving either rough-opening box snaps its text to the fraction tolerance or clears
			// it.
			ValidateMeasurement(txtRoughWidth);
		}

		private void txtRoughHeight_Validated(object sender, System.EventArgs e)
		{
			ValidateMeasurement(txtRoughHeight);
		}
		
		private void txtJambDepth_Validated(object sender, System.EventArgs e)
		{
		}

		private void txtDiscountPct_TextChanged(object sender, EventArgs e)
		{
			try
			{
				// Runs on every change, typed or set in code. It strips one trailing "%" or " %":
				// "12.50 %" gives 12.5 and then 0.125. Text that does not parse, including empty
				// text, keeps the previous fraction.
				string val = this.txtDiscountPct.Text;

				// Could use 'Contains(" %")' in case more chars get appended to the end?
				if (val.EndsWith(" %"))
				{
					val = val.Substring(0, val.Length-2);
				}
				else if(val.EndsWith("%"))
				{
					val = val.Substring(0, val.Length-1);
				}

				m_dDiscountPct = double.Parse(val)/100;
			}
			catch
			{
			}
		}

		#region Help method to know if a line item was already booked

		private bool LineItemWasBooked(clsLineItem oLI)
		{
			// Checks descendants only, not the line passed in, and stops at the first book date
			// other than DateTime.MinValue. A null line or one with no children gives false.
			bool bReturn = false;
			if (oLI != null)
			{
				foreach(clsLineItem cli in oLI.LineItems)
				{
					if(cli.POLineItem.BookDate != DateTime.MinValue || LineItemWasBooked(cli))
					{
						bReturn = true;
						break;
					}
				}
			}

			return bReturn;
		}
		#endregion

		#region Extra data helper methods
		
		private string GenerateLineItemExtraData(clsLineItem cli)
		{
			// Writes an extradata element holding roheight and rowidth elements, each with a Value
			// attribute.
			StringBuilder builder = new StringBuilder();
			XmlWriter writer = XmlWriter.Create(builder, XmlSettingHelper.GetSettings());

			writer.WriteStartElement("extradata");

			// The invariant culture keeps "." as the decimal point whatever the user's culture, so
			// 36.5 is written as "36.5".
			IFormatProvider culture = CultureInfo.InvariantCulture;
			writer.WriteStartElement("roheight", null);
			writer.WriteAttributeString("Value", cli.RoughOpeningHeight.ToString(culture));
			writer.WriteEndElement();

			writer.WriteStartElement("rowidth", null);
			writer.WriteAttributeString("Value", cli.RoughOpeningWidth.ToString(culture));
			writer.WriteEndElement();

			writer.WriteEndElement();

			// The writer is flushed and closed before the builder is read, so all buffered output
			// is in the returned string.
			writer.Flush();
			writer.Close();

			return builder.ToString();
		}
		#endregion
	}
}
