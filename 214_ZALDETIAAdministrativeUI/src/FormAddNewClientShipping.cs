/*
 * Provides a dialog for creating or editing one client shipping location: address, routing, ship
 * method, tax, price adjustment, discounts, contacts and a free-text comment. The constructor
 * loads branch, zone, ship-method and tax-code lists plus an optional custom tab, and SetAllInfo
 * then fills the controls from an existing record; m_CurrentEditClient is what the filter methods
 * use to reselect that record's branch and zone. Submit builds a fresh ClientShipData from the
 * controls and passes it to m_RDA.SaveClientShipping, unless a custom region clears ContinueSave.
 * Discounts, ship-method links and calendars are written at once by sub-dialogs keyed on
 * m_gClientShipID. Contacts stay only in the list view tags until submit.
 */
using System;
using System.Drawing;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;

using ZALDETIA.AdministrativeUI.AdministrativeUIresources;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.CustomUIFramework;
using ZALDETIA.CustomUIFramework.Regions;
using ZALDETIA.AdministrativeUI.CustomUI;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;
using ZALDETIA.User;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.AdministrativeUI
{
	/// <summary>
	/// Summary description for FormAddNewClientShipping.
	/// </summary>
	public partial class FormAddNewClientShipping : System.Windows.Forms.Form
	{
		/// <summary>
		/// Signature of the CopyBillAddress event; btnCopyFromBilling_Click calls it and copies the
		/// address fields of the returned record into the form.
		/// </summary>
		public delegate ClientShipData OnCopyBillAddress();

		#region Member Variables

		private ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration m_ConfigObject;
		/// <summary>
		/// When true, cancelling calls the data-access cleanup methods for the generated
		/// m_gClientShipID.
		/// </summary>
		private bool m_IsNewClientShip;
		private ZALDETIA.User.clsUser m_User;
		private ZALDETIA.IDataAccess.ARemoteDataAccessSQL m_RDA;
		/// <summary>
		/// Null until SetAllInfo runs. FilterShippingZones and FilterShippingBranches read it to
		/// reselect the record's zone and branch, and LoadClientContacts reads its contacts.
		/// </summary>
		private ClientShipData m_CurrentEditClient;
				
		/// <summary>
		/// Key for every data-access call on this location. For a new record it is generated in the
		/// constructor; SetAllInfo replaces it with the edited record's ID.
		/// </summary>
		private Guid m_gClientShipID;
		private Guid m_gClientID;
		private Guid m_gParentClientID;

		/// <summary>
		/// When null, no custom tab is added and the zone and branch filters keep the full lists
		/// from m_RDA.
		/// </summary>
		private WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints = null;

		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.HelpProvider hpHelpProvider;

		private System.Windows.Forms.Button btn_Cancel;
		private System.Windows.Forms.Button btn_Submit;
		private System.Windows.Forms.TabControl tabControl;
		private System.Windows.Forms.TabPage tabPage1;
		private System.Windows.Forms.Button btnShipMethods;
		private System.Windows.Forms.Button btnShipCalendar;
		private System.Windows.Forms.Button btnCopyFromBilling;
		private System.Windows.Forms.TextBox txtMobile;
		private System.Windows.Forms.Label lblMobile;
		private System.Windows.Forms.CheckBox chkTwoStep;
		private System.Windows.Forms.TextBox txtEmail;
		private System.Windows.Forms.Label lblEmail;
		private System.Windows.Forms.Button btnCopyAddress;
		private System.Windows.Forms.GroupBox gbxContacts;
		private System.Windows.Forms.ListView lvContacts;
		private System.Windows.Forms.ColumnHeader colContactName;
		private System.Windows.Forms.ColumnHeader colContactRole;
		private System.Windows.Forms.Button btnDeleteContact;
		private System.Windows.Forms.Button btnEditContact;
		private System.Windows.Forms.Button btnAddContact;
		private System.Windows.Forms.TextBox txtCountry;
		private System.Windows.Forms.Label lblCountry;
		private System.Windows.Forms.TextBox txtCounty;
		private System.Windows.Forms.Label lblCounty;
		private System.Windows.Forms.ComboBox cboShippingMethod;
		private System.Windows.Forms.Label lblShipMethod;
		private System.Windows.Forms.TextBox txtCity;
		private System.Windows.Forms.TextBox txtAddress3;
		private System.Windows.Forms.TextBox txtAddress2;
		private System.Windows.Forms.TextBox txtAddress1;
		private System.Windows.Forms.TextBox txtName;
		private System.Windows.Forms.Label lblIntegrationID;
		private System.Windows.Forms.Label lblFax;
		private System.Windows.Forms.Label lblPhone;
		private System.Windows.Forms.Label lblZip;
		private System.Windows.Forms.Label lblState;
		private System.Windows.Forms.Label lblCity;
		private System.Windows.Forms.Label lblAddress3;
		private System.Windows.Forms.Label lblAddress2;
		private System.Windows.Forms.Label lblName;
		private System.Windows.Forms.Label lblAddress1;
		private System.Windows.Forms.TextBox txtIntegrationID;
		private System.Windows.Forms.TextBox txtFax;
		private System.Windows.Forms.TextBox txtPhone;
		private System.Windows.Forms.TextBox txtZip;
		private System.Windows.Forms.TextBox txtState;
		private System.Windows.Forms.TextBox txtShipLeadTime;
		private System.Windows.Forms.Label lblLeadTime;
		private System.Windows.Forms.Label lblShipZone;
		private System.Windows.Forms.TabPage tabPage2;
		private System.Windows.Forms.Label lblAdjustmentFactor;
		private System.Windows.Forms.TextBox txtAdjustmentFactor;
		private System.Windows.Forms.TextBox txtRouteCode;
		private System.Windows.Forms.TextBox txtDropNumber;
        private GroupBox gbxDiscounts;
        private ListView lvDiscounts;
        private ColumnHeader colDiscountName;
        private ColumnHeader colDiscountPreset;
        private ColumnHeader colDiscountPct;
        private Button btnDeleteDiscount;
        private Button btnEditDiscount;
        private Button btnAddDiscount;
        private ComboBox cboTaxCode;
        private Label lblTaxCode;
        private TextBox txtTax1;
        private Label lblTax1;
        private TextBox txtTax2;
        private Label lblTax2;
        private Label lblRouteCode;
        private Label lblDropNumber;
        private ComboBox cboShipZone;
        private ComboBox cboShipBranch;
        private Label lblShipBranch;
        private TabPage tabPage3;
        private TextBox txtComment;

        /// <summary>
        /// Help file and topic used by the F1/help-button provider set up in the constructor.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Client_Management/Client_Shipping_Form.htm";
		/// <summary>
		/// Adjustment held as a fraction: the text "12.5 %" is stored as 0.125. Submit saves this
		/// value; it does not reparse the text box.
		/// </summary>
		private float m_fAdjustmentFactor;
		/// <summary>
		/// Set by txtAdjFactor_TextChanged; false after a parse failure or a negative result, and
		/// then Validating keeps focus in the field.
		/// </summary>
		private bool m_bValidAdjFactor = true;
		/// <summary>
		/// Reentrancy guard, true only while txtAdjFactor_Validated rewrites the text, so
		/// TextChanged does not reparse the rounded display.
		/// </summary>
		private bool m_bAdjFactorChange = false;
		/// <summary>
		/// Unfiltered zone names from m_RDA, loaded once; FilterShippingZones uses it when no
		/// programming point overrides the list.
		/// </summary>
		private List<string> m_lAllShippingZones;
		private ShippingBranchList m_oAllShippingBranches;
		private ZALDETIA.CustomUIFramework.Regions.IRegionWrapper m_oCustomRegion;
		private WeltaRia.WebCommon.ClientShipData m_oCurrentClientShipData;
		/// <summary>
		/// Raised by the copy-from-billing button; with no subscriber that button does nothing.
		/// </summary>
		public event OnCopyBillAddress CopyBillAddress;
		#endregion

		#region Constructor

		/// <summary>
		/// Creates the form for adding or editing a client shipping location.
		/// </summary>
		/// <param name="IsNewClientShip"></param>
		/// <param name="ConfigObject"></param>
        public FormAddNewClientShipping(bool IsNewClientShip, 
            ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration ConfigObject, 
            clsUser User,
            ZALDETIA.IDataAccess.ARemoteDataAccessSQL RDA,
			System.Guid ClientID,
			Icon icon, 
			Guid parentClientID,
			bool twoStepAllowed,
			WeltaRia.ProgrammingPoints.AProgrammingPoints programmingPoints)
		{
			// Stored before any list is loaded because FilterShippingBranches and
			// FilterShippingZones consult it.
			m_oProgrammingPoints = programmingPoints;

			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// Wires the title-bar help button and F1 to the help topic named by the constants.
			hpHelpProvider = new HelpProvider();
			this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
			this.hpHelpProvider.SetShowHelp(this, true);

			m_ConfigObject = ConfigObject;
			m_User = User;
			m_RDA = RDA;
			m_gClientID = ClientID;
			m_gParentClientID = parentClientID;
			if (icon != null)
			{
				this.Icon = icon;
			}

			m_IsNewClientShip = IsNewClientShip;
			if (IsNewClientShip)
            {
                // A new ID is made up front so the ship-method, calendar and discount dialogs can
                // attach data to this location before it is first saved.
                m_gClientShipID = Guid.NewGuid();
				m_oCurrentClientShipData = new WeltaRia.WebCommon.ClientShipData();
                m_oCurrentClientShipData.ID = m_gClientShipID;
			}

			// Both collections must exist before loading: selecting a default branch in
			// LoadShipBranches raises cboShipBranch_SelectedIndexChanged, which filters zones from
			// m_lAllShippingZones. Branches load before zones so the zone filter sees the selected
			// branch.
			m_lAllShippingZones = new List<string>();
			m_oAllShippingBranches = new ShippingBranchList();
			LoadShipBranches();		// this sets the default branch.
			LoadShipZones();
			// Uses m_gClientShipID, which for a new record is the fresh ID; SetAllInfo reloads
			// with the edited record's ID.
			LoadClientShippingMethods();

			if (m_ConfigObject != null)
			{
				// Replaces the designer's label text only when the configuration gives a non-empty
				// name, adding a colon, e.g. a name "Province" gives "Province:".
				if (m_ConfigObject.SystemNameStateName != "")
				{
					lblState.Text = String.Concat(m_ConfigObject.SystemNameStateName, ":");
				}
				if (m_ConfigObject.SystemNameZipName != "")
				{
					lblZip.Text = String.Concat(m_ConfigObject.SystemNameZipName, ":");
				}
			}
			// The two-step box appears only when the caller allows it; copying from the parent
			// client's address list needs a parent ID.
			this.chkTwoStep.Visible = twoStepAllowed;
			this.btnCopyAddress.Visible = m_gParentClientID != Guid.Empty;

			//Moved this from the control's Enter event to the TaxLostFocus event to prevent the TaxLostFocus from being triggered first
			//when navigating to the control by using the keyboard (Enter()->LostFocus()). This backwards event flow was causing an
			//infinite loop in some cases.
			txtTax1.LostFocus += new System.EventHandler(TaxLostFocus);
			txtTax2.LostFocus += new System.EventHandler(TaxLostFocus);
			// Tax codes may depend on the county text, so leaving the county field can change the
			// code list.
			txtCounty.LostFocus += new EventHandler(this.txtCounty_LostFocus);

			// Loaded here with the county field still empty; SetAllInfo and county changes reload
			// it.
			this.LoadClientTaxCodes();

			// Done last so any custom tab is appended after the three designer tab pages.
			this.LoadCustomTab();
		}

		private void txtCounty_LostFocus(object sender, EventArgs e)
		{
			// Reloading keeps the current tax code selected only if its ID is still in the new
			// list.
			if (m_ConfigObject.LimitTaxCodesByCountyForManagement)
			{
				this.LoadClientTaxCodes();
			}
		}

		public Guid ID
		{
			get {return m_gClientShipID; }
		}
		#endregion

		#region Public Methods
		
		/// <summary>
		/// 
		/// </summary>
		/// <param name="Client"></param>
        public void SetAllInfo(ClientShipData Client)
		{
			// Call after the constructor to switch the form to an existing record. Storing Client
			// first lets the filter methods below reselect its branch and zone.
			m_CurrentEditClient  = Client;
			m_gClientShipID = Client.ID;
			m_gClientID = Client.ClientID;
			SetAddressInfo(Client);
			txtIntegrationID.Text = Client.IntegrationID;
			txtShipLeadTime.Text = Client.ShipLeadTime.ToString();
			txtRouteCode.Text = Client.RouteCode;
			txtDropNumber.Text = Client.DropNumber;
			this.LoadClientTaxCodes();			// MUST LOAD BEFORE FILTERING OR TAX VALUES ARE WRONG and before shipping locations for tax code and shipping location filtering.
			// Selecting the record's branch raises SelectedIndexChanged, which already filters
			// zones; the explicit call below covers the case where the selection did not change.
			this.FilterShippingBranches();
			this.FilterShippingZones();
			this.txtComment.Text = Client.Comment;

			// A value of -1 means no manual rate, and the field is left as it is.
			if (Client.Tax1 != -1)
			{
				this.txtTax1.Text = Client.Tax1.ToString();
			}
			if (Client.Tax2 != -1)
			{
				this.txtTax2.Text = Client.Tax2.ToString();
			}
			// Reloaded because m_gClientShipID has just changed to the edited record's ID.
			this.LoadClientShippingMethods();
			// The "No Default" item carries Guid.Empty, so it stays selected when the record has
			// no method or its method is not in the list.
			if (Client.ShippingMethodID != Guid.Empty && this.cboShippingMethod.Items.Count > 0)
			{
				foreach (ShippingMethod oItem in cboShippingMethod.Items)
				{
					if (oItem.ShippingMethodID == Client.ShippingMethodID)
					{
						cboShippingMethod.SelectedItem = oItem;
					}
				}
			}

			// A ClientTaxCodeID of 0 matches the blank first item. Selecting a code with ID above
			// 0 raises SelectedIndexChanged, which clears and disables the manual rate fields.
			foreach(ClientTaxCode oItem in this.cboTaxCode.Items)
			{
				if (oItem.ID == Client.ClientTaxCodeID)
				{
					this.cboTaxCode.SelectedItem = oItem;
					break;
				}
			}

			m_fAdjustmentFactor = Client.PriceAdjustmentFactor;
			// Format "P" multiplies by 100: 0.05 shows as "5.00 %" or "5.00%" depending on
			// culture. This assignment raises TextChanged with the guard off, and the handler
			// strips the sign and parses 5.00 / 100 back to 0.05.
			txtAdjustmentFactor.Text = m_fAdjustmentFactor.ToString("P");

			this.chkTwoStep.Checked = Client.TwoStep;
			// Runs after the rates are filled so that manual rates, when present, lock out the tax
			// code combo.
			this.EnableDisableTaxes();
			this.LoadDiscounts();
			this.LoadClientContacts();

            // Lets a loaded custom module fill its own fields from the record; it is skipped when
            // nothing has subscribed.
            if (m_oCustomRegion != null &&
                m_oCustomRegion.RegionEventAggregator != null &&
                m_oCustomRegion.RegionEventAggregator.GetEvent<InitialClientShippingCustomRegionEvent>().HasSubscribers)
			{
                InitialClientShippingCustomRegionEventArgs args = new InitialClientShippingCustomRegionEventArgs()
                {
                    ClientShipData = Client
                };

                m_oCustomRegion.RegionEventAggregator.GetEvent<InitialClientShippingCustomRegionEvent>().Publish(args);
			}	
		}

		private void LoadCustomTab()
		{
			if (m_oProgrammingPoints != null)
			{
                // A null framework instance means no custom tab.
                var program = m_oProgrammingPoints.GetCustomUIFrameworkInstance();
				if(program != null)
				{
					TabPage customTabPage = new TabPage();
                    customTabPage.Name = "Custom";
                    customTabPage.Text = AdministrativeUIresources.Strings.CustomerSpecificFieldsTabName;
                    customTabPage.UseVisualStyleBackColor = true;

                    var param = new CustomClientShippingParameters(m_RDA, m_ConfigObject);
					// The module builds its view inside customTabPage and may set
					// TabPageDisplayName on param.
					m_oCustomRegion = program.LoadCustomRegion(customTabPage, "CustomClientShippingModule", param);

                    // flatten out a little
                    if (m_oCustomRegion != null)
                    {
                        if (!string.IsNullOrEmpty(param.TabPageDisplayName))
                        {
                            customTabPage.Text = param.TabPageDisplayName;
                        }
                        // Custom views are stretched to fill the page.
                        foreach (Control control in customTabPage.Controls)
                        {
                            if (control is CustomUIFramework.Views.IView)
                            {
                                control.Dock = DockStyle.Fill;
                            }
                        }

                        // Lets the custom module push address data into the form's address fields.
                        m_oCustomRegion.RegionEventAggregator.GetEvent<SetAddressInfoEvent>().Subscribe((args) => SetAddressInfoEventHandler(args));
                    }

                    // The tab is shown only when something was placed on it, even if no region was
                    // returned.
                    if(customTabPage.Controls.Count > 0)
					{
                        tabControl.TabPages.Add(customTabPage);
					}
				}
			}
		}
        #endregion

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				// Removes the handlers added in the constructor; a new delegate to the same target
				// and method compares equal, so removal works.
				txtTax1.LostFocus -= new System.EventHandler(TaxLostFocus);
				txtTax2.LostFocus -= new System.EventHandler(TaxLostFocus);
				txtCounty.LostFocus -= new EventHandler(this.txtCounty_LostFocus);

				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

        private void SetAddressInfoEventHandler(SetAddressInfoEventArgs args)
        {
            SetAddressInfo(args.ClientShipData);
        }

		#region Window Controls Implementation

        /// <summary>
        /// Shared by SetAllInfo, the custom-region event and both copy buttons; it writes only the
        /// thirteen contact and address fields and leaves routing, tax and shipping fields
        /// untouched.
        /// </summary>
        private void SetAddressInfo(WeltaRia.WebCommon.ClientShipData shipData)
        {
            txtName.Text = shipData.Name;
            txtAddress1.Text = shipData.Address1;
            txtAddress2.Text = shipData.Address2;
            txtAddress3.Text = shipData.Address3;
            txtCity.Text = shipData.City;
            txtCounty.Text = shipData.County;
            txtState.Text = shipData.State;
            txtZip.Text = shipData.Zip;
            txtCountry.Text = shipData.Country;
            txtPhone.Text = shipData.Phone;
            txtMobile.Text = shipData.MobilePhone;
            txtFax.Text = shipData.Fax;
            txtEmail.Text = shipData.Email;
        }


		private void LoadShipZones()
		{
			// Only the Name column of the first table is used.
			DataSet oDS = m_RDA.GetShippingZones();
			foreach (DataRow oRow in oDS.Tables[0].Rows)
			{
				m_lAllShippingZones.Add((string)oRow["Name"]);
			}

			this.FilterShippingZones();
		}

		private void LoadClientTaxCodes()
		{
			// Remembers the selected code's ID (0 when none) so the same code can be reselected
			// after the list is rebuilt. Example: code 7 is selected and the county changes; if
			// the new list lacks ID 7, nothing is selected afterwards.
			int iCurrentID = 0;
			if (this.cboTaxCode.SelectedItem != null)
			{
				iCurrentID = ((ClientTaxCode)this.cboTaxCode.SelectedItem).ID;
			}
			this.cboTaxCode.BeginUpdate();
			this.cboTaxCode.Items.Clear();
			// Blank first entry with ID 0 means no tax code; EnableDisableTaxes treats only IDs
			// above 0 as a real code.
			ClientTaxCode oItem = new ClientTaxCode();
			oItem.Name = "";
			oItem.ID = 0;
			this.cboTaxCode.Items.Add(oItem);
			ClientTaxCodeList oTaxCodes;
			// With the county limit on, codes are requested for the trimmed county text.
			if (m_ConfigObject.LimitTaxCodesByCountyForManagement)
			{
				oTaxCodes = this.m_RDA.GetClientTaxCodes(this.txtCounty.Text.Trim());
			}
			else
			{
				oTaxCodes = this.m_RDA.GetClientTaxCodes();
			}
			foreach (ClientTaxCode oTaxCode in oTaxCodes)
			{
				this.cboTaxCode.Items.Add(oTaxCode);
				
				if (oTaxCode.ID == iCurrentID)
				{
					this.cboTaxCode.SelectedItem = oTaxCode;
				}
			}
			this.cboTaxCode.EndUpdate();
		}

		private void EnableDisableTaxes()
		{
			// Keeps tax code and manual rates mutually exclusive. All three controls are enabled
			// first, then a code with ID above 0 disables and clears both rate fields.
			this.txtTax1.Enabled = true;
			this.txtTax2.Enabled = true;
			this.cboTaxCode.Enabled = true;
			if (this.cboTaxCode.SelectedItem != null &&
				((ClientTaxCode)this.cboTaxCode.SelectedItem).ID > 0)
			{
				this.txtTax1.Enabled = false;
				this.txtTax2.Enabled = false;
				this.txtTax1.Text = "";
				this.txtTax2.Text = "";
				return;
			}
			
			// With no real code, any text in either rate field disables the combo and clears its
			// selection. Example: Tax1 "6.5" locks the combo until both rate fields are emptied
			// and focus leaves one of them.
			if (this.txtTax1.Text.Trim().Length > 0 ||
				this.txtTax2.Text.Trim().Length > 0)
			{
				this.cboTaxCode.Enabled = false;
				this.cboTaxCode.SelectedItem = null;
			}
		}

		private void LoadShipBranches()
		{
			// The full list is kept so later refilters start from it.
			ShippingBranchList oShipBranches = m_RDA.GetShippingBranches();
			m_oAllShippingBranches = oShipBranches;
			this.FilterShippingBranches();
		}

		private bool EditFields()
		{
			// Only checks that non-empty fields parse with the current culture; the parsed values
			// are thrown away and btn_Submit_Click parses again. Checks run in order and stop at
			// the first failure, e.g. "abc" in Tax2 shows the Tax2 message and returns false.
			try
			{
				if (this.txtTax1.Text.Length > 0)
				{
					float fTax1 = float.Parse(txtTax1.Text);
				}
			}
			catch
			{
				ZALDETIA.CommonLibrary.ZALDETIABox.Show(ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.Tax1IsInvalid, ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.TaxValidation, MessageBoxButtons.OK, System.Drawing.SystemIcons.Error);
				return false;
			}

			try
			{
				if (this.txtTax2.Text.Length > 0)
				{
					float fTax2 = float.Parse(txtTax2.Text);
				}
			}
			catch
			{
				ZALDETIA.CommonLibrary.ZALDETIABox.Show(ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.Tax2IsInvalid, ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.TaxValidation, MessageBoxButtons.OK, System.Drawing.SystemIcons.Error);
				return false;
			}

			try
			{
				if (this.txtShipLeadTime.Text.Length > 0)
				{
					int iLeadTime = Int32.Parse(txtShipLeadTime.Text);
				}
			}
			catch
			{
				ZALDETIA.CommonLibrary.ZALDETIABox.Show(ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.ShippingLeadTimeIsInvalid, ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.LeadtimeValidation, MessageBoxButtons.OK, System.Drawing.SystemIcons.Error);
				return false;
			}

			return true;
		}

		private void btn_Cancel_Click(object sender, System.EventArgs e)
		{
			// The ship-method, calendar and discount dialogs take m_gClientShipID, so data may
			// already exist under the generated ID; for a new record these calls clear the
			// ship-method links and discounts and delete the shipping row for that ID.
			if(m_IsNewClientShip)
			{
				m_RDA.SaveClientAddrToShipMethods(m_gClientShipID, new ZALDETIA.CommonLibrary.NameValue.NameGUIDList());
				m_RDA.DeleteClientShipAddrDiscounts(m_gClientShipID);
				m_RDA.DeleteClientShipping(m_gClientShipID);
			}
			this.Close();
		}

		private void btn_Submit_Click(object sender, System.EventArgs e)
		{
			// Nothing is saved when a field fails; the dialog stays open.
			if(EditFields())
			{
                // A new object is built from the controls instead of editing m_CurrentEditClient.
                WeltaRia.WebCommon.ClientShipData Client = new ClientShipData();

                Client.ID = m_gClientShipID;
                Client.ClientID = m_gClientID;
                
                Client.Address1 = txtAddress1.Text;
				Client.Address2 = txtAddress2.Text;
				Client.Address3 = txtAddress3.Text;
				Client.City = txtCity.Text;
				Client.Fax = txtFax.Text; 
				Client.Phone = txtPhone.Text;
				Client.MobilePhone = txtMobile.Text;
				Client.State = txtState.Text;
				Client.Zip = txtZip.Text;
				Client.Name = txtName.Text; 
				Client.IntegrationID = txtIntegrationID.Text;
				Client.DropNumber = txtDropNumber.Text;
				Client.RouteCode = txtRouteCode.Text;
				Client.ShippingMethodID = ((ShippingMethod)cboShippingMethod.SelectedItem).ShippingMethodID;
				Client.County = this.txtCounty.Text;
				Client.Country = this.txtCountry.Text;
				// With no zone selected the zone is saved as an empty string.
				if (cboShipZone.SelectedIndex > -1)
				{
					Client.ShipZone = (string)cboShipZone.Text;
				}
				else
				{
					Client.ShipZone = "";
				}
				Client.Comment = this.txtComment.Text;
				// Empty lead time saves as 0; non-empty text already passed EditFields.
				if (txtShipLeadTime.Text.Length > 0)
				{
					Client.ShipLeadTime = Int32.Parse(txtShipLeadTime.Text);
				}
				else
				{
					Client.ShipLeadTime = 0;
				}
			
				// An empty rate field leaves that rate unassigned on the new object.
				if (txtTax1.Text.Length > 0)
				{
					Client.Tax1 = float.Parse(txtTax1.Text);
				}
				if (this.txtTax2.Text.Length > 0)
				{
					Client.Tax2 = float.Parse(txtTax2.Text);
				}

				// No selection (for example after manual rates cleared it) and the blank item both
				// save as code 0.
				if (this.cboTaxCode.SelectedItem != null)
				{
					Client.ClientTaxCodeID = ((ClientTaxCode)this.cboTaxCode.SelectedItem).ID;
				}
				else
				{
					Client.ClientTaxCodeID = 0;
				}

				if (cboShipBranch.SelectedItem != null)
				{
					Client.ShippingBranchID = ((NameGUID)cboShipBranch.SelectedItem).ID;
				}
				else
				{
					Client.ShippingBranchID = Guid.Empty;
				}

				// Submit keeps its default CausesValidation, so if focus is in the adjustment
				// field its Validating handler runs before this click and blocks it when the text
				// is invalid.
				Client.PriceAdjustmentFactor = this.m_fAdjustmentFactor;
				Client.Email = this.txtEmail.Text;
				Client.TwoStep = this.chkTwoStep.Checked;

				// Contacts come from the list view tags, so adds, edits and deletes made in this
				// dialog are saved only here.
				foreach (ListViewItem oItem in lvContacts.Items)
				{
					((List<ClientContact>)Client.ClientContacts).Add((ClientContact)oItem.Tag);
				}
				// A custom module can validate or change Client and veto the save by clearing
				// ContinueSave.
				bool contin = true;

				if (this.m_oCustomRegion != null &&
					this.m_oCustomRegion.RegionEventAggregator != null &&
					this.m_oCustomRegion.RegionEventAggregator.GetEvent<ValidateAndUpdateClientShippingDataEvent>().HasSubscribers)
				{
                    ValidateAndUpdateClientShippingDataEventArgs args = new ValidateAndUpdateClientShippingDataEventArgs()
                    {
                        ClientShipData = Client
                    };
                    m_oCustomRegion.RegionEventAggregator.GetEvent<ValidateAndUpdateClientShippingDataEvent>(). Publish(args);
                    contin = args.ContinueSave;
				}

				if (contin)
				{

					// SAVE SHIPPING
					m_RDA.SaveClientShipping(Client);
					// Setting DialogResult closes the modal dialog with OK; a vetoed save leaves
					// it open.
					this.DialogResult = DialogResult.OK;
				}
			}
		}

		private void btnShipMethods_Click(object sender, System.EventArgs e)
		{
            // The dialog works on this location's ID; afterwards the method combo is rebuilt so it
            // reflects any changes.
            using (ZALDETIA.AdministrativeUI.formClientShippingToShipMethod formClientShippingToShipMethod = new ZALDETIA.AdministrativeUI.formClientShippingToShipMethod(m_RDA, m_gClientShipID))
            {
                formClientShippingToShipMethod.Icon = this.Icon;
                formClientShippingToShipMethod.ShowDialog(this);
            }
			
			this.LoadClientShippingMethods();
		}

		private void btnShipCalendar_Click(object sender, System.EventArgs e)
		{
			// The configuration flag picks which calendar dialog opens: formShippingCalender when
			// UseShippingCalendar is false, the grid association form when it is true.
			if (!m_ConfigObject.UseShippingCalendar)
			{
				using (formShippingCalender oForm = new formShippingCalender(m_RDA, m_gClientShipID, this.m_gClientID))
				{
					oForm.Icon = this.Icon;
					oForm.ShowDialog(this);
				}
			}
			else
			{
				using (FormShippingCalendarGridAssociation oForm = new FormShippingCalendarGridAssociation(this.Icon, m_RDA, m_gClientID, m_gClientShipID))
				{
					
					oForm.ShowDialog(this);
				}
			}
            

		}

		private void LoadClientShippingMethods()
		{
            // Rebuilds the combo while keeping the current choice. The selected method's ID is
            // remembered, "No Default" (Guid.Empty) goes first, then the location's methods, and
            // the old ID is reselected. Example: if the selected method was removed in the
            // ship-methods dialog, selection falls back to index 0, "No Default".
            ShippingMethod oExistingItem = null;

			if (cboShippingMethod.SelectedItem != null)
			{
				oExistingItem = (ShippingMethod)cboShippingMethod.SelectedItem;
			}

			cboShippingMethod.BeginUpdate();
			cboShippingMethod.Items.Clear();

            ZALDETIA.CommonLibrary.Scheduling.ShippingMethod oItem = new ShippingMethod();
            oItem.Name = "No Default";
            oItem.ShippingMethodID = Guid.Empty;
			cboShippingMethod.Items.Add(oItem);

            List<ShippingMethod> oShippMethods = m_RDA.GetShippingMethods(m_gClientShipID, false);
            foreach (ZALDETIA.CommonLibrary.Scheduling.ShippingMethod oShpMethod in oShippMethods)
			{
                cboShippingMethod.Items.Add(oShpMethod);
			}

			if (oExistingItem != null)
			{
				foreach (ZALDETIA.CommonLibrary.Scheduling.ShippingMethod oShipMethod in cboShippingMethod.Items)
				{
                    if (oExistingItem.ShippingMethodID  == oShipMethod.ShippingMethodID)
					{
						cboShippingMethod.SelectedItem = oShipMethod;
						break;
					}
				}
			}

			if(cboShippingMethod.SelectedItem == null)
			{
				cboShippingMethod.SelectedIndex = 0;
			}
			cboShippingMethod.EndUpdate();
		}

		private void cboTaxCode_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Keeps the rate fields in step with the chosen code.
			this.EnableDisableTaxes();
		}

		/// <summary>
		/// Called from 
		/// LostFocus event of "Tax1" or "Tax2" <see cref="txtTax1.LostFocus"/> <see cref="txtTax2.LostFocus"/>
		/// <br></br><br></br>
		/// Enables or disables the fields used to enter the tax rates
		/// <br></br><br></br>
		/// Tax Rate fields are disabled if a tax Code is selected.
		/// </summary>
		/// <param name="sender">Which control is calling this procedure</param>
		/// <param name="e">Default Call Parameters</param>
		private void TaxLostFocus(object sender, System.EventArgs e)
		{
			this.EnableDisableTaxes();
		}

		private void txtAdjFactor_TextChanged(object sender, System.EventArgs e)
		{
			try
			{
				// Skips the text written by txtAdjFactor_Validated so the rounded display does not
				// overwrite the exact value.
				if(m_bAdjFactorChange)
					return;

				string strVal = txtAdjustmentFactor.Text;
				// Both percent suffixes are stripped, so "12.5 %", "12.5%" and "12.5" all parse to
				// 0.125.
				if (strVal.EndsWith(" %"))
				{
					strVal = strVal.Substring(0, strVal.Length - 2);
				}
				else if (strVal.EndsWith("%"))
				{
					strVal = strVal.Substring(0, strVal.Length - 1);
				}
				m_fAdjustmentFactor = float.Parse(strVal) / 100;
				
				// Zero is accepted; "-3" stores -0.03 but marks it invalid.
				if(m_fAdjustmentFactor< 0)
				{
					m_bValidAdjFactor = false;
				}
				else
				{
					m_bValidAdjFactor = true;
				}
			}
			catch
			{
				// On a parse error m_fAdjustmentFactor keeps its previous value.
				m_bValidAdjFactor = false;
			}
		}

		private void txtAdjFactor_Validating(object sender, System.ComponentModel.CancelEventArgs e)
		{
			if(!m_bValidAdjFactor)
			{
				ZALDETIA.CommonLibrary.ZALDETIABox.Show(ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.PleaseEnterAValidAdjustmentFactorPercentage, ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.LineInformation, System.Windows.Forms.MessageBoxButtons.OK, System.Drawing.SystemIcons.Error);
				// Cancelling keeps focus in the field until the text is valid; Cancel skips this
				// because its CausesValidation is false.
				e.Cancel = true;
			}
		}

		/// <summary>
		/// Reformats the valid value with "P" under the guard. Example: 0.12345 displays as "12.35
		/// %", but m_fAdjustmentFactor stays 0.12345 because TextChanged ignores this write.
		/// </summary>
		private void txtAdjFactor_Validated(object sender, System.EventArgs e)
		{
			if(!m_bAdjFactorChange)
			{
				m_bAdjFactorChange = true;
				txtAdjustmentFactor.Text = m_fAdjustmentFactor.ToString("P");
				m_bAdjFactorChange = false;
			}
		}

		#endregion

        #region DISCOUNT CODE
        private void btnDeleteDiscount_Click(object sender, EventArgs e)
        {
            // The deletion goes to m_RDA right away, not at submit, and the list is then reloaded.
            if (this.lvDiscounts.SelectedItems.Count > 0)
            {
                if (ZALDETIA.CommonLibrary.ZALDETIABox.Show(AdministrativeUIresources.Strings.DoYouWantToDeleteThisDiscount,
                    AdministrativeUIresources.Strings.DeleteDiscount, MessageBoxButtons.YesNo) == DialogResult.Yes)
				{
					ClientDiscountInfo info = (ClientDiscountInfo)this.lvDiscounts.SelectedItems[0].Tag;
					this.m_RDA.DeleteClientShipAddrDiscount(this.m_gClientShipID, info.DiscountID);
					this.LoadDiscounts();
				}
            }
        }

        private void btnAddDiscount_Click(object sender, EventArgs e)
        {
			// The true flag with empty IDs and 0 opens the dialog for a new discount; the list
			// reloads whatever the dialog result.
			ZALDETIA.AdministrativeUI.Views.EditDiscountDialogView form = new ZALDETIA.AdministrativeUI.Views.EditDiscountDialogView(this.Icon, this.m_RDA, this.m_gClientID, this.m_gClientShipID, true, System.Guid.Empty, System.Guid.Empty, 0);
            form.ShowDialog();
            this.LoadDiscounts();
        }

        private void btnEditDiscount_Click(object sender, EventArgs e)
        {
            if (this.lvDiscounts.SelectedItems.Count > 0)
            {
				ClientDiscountInfo info = (ClientDiscountInfo)lvDiscounts.SelectedItems[0].Tag;
				// Discount holds the percent as shown (15 for 15%), so dividing by 100 passes
				// 0.15. Double-clicking a row also lands here.
				ZALDETIA.AdministrativeUI.Views.EditDiscountDialogView form = new ZALDETIA.AdministrativeUI.Views.EditDiscountDialogView(this.Icon, this.m_RDA, this.m_gClientID, this.m_gClientShipID, false, info.DiscountID, info.PresetID, (info.Discount / 100));
                form.ShowDialog();
                this.LoadDiscounts();
            }
        }

		private void LoadDiscounts()
		{
			// Rebuilds the discount rows from m_RDA. A row with a preset shows the preset name and
			// percent; otherwise the preset column is blank and the row's own DiscountPercent is
			// used. Stored fractions are shown times 100, e.g. 0.15 shows as "15".
			lvDiscounts.BeginUpdate();
			lvDiscounts.Items.Clear();

			System.Data.DataSet dsDiscounts = m_RDA.GetDiscountInfoForClientShipAddr(m_gClientShipID);
			if (dsDiscounts.Tables[0].Rows.Count > 0)
			{
				foreach (DataRow drRow in dsDiscounts.Tables[0].Rows)
				{
					ClientDiscountInfo oInfo = new ClientDiscountInfo();
					ListViewItem oItem = new ListViewItem((string)drRow["DiscountName"]);

					if(drRow["PresetDiscountID"] != System.DBNull.Value)
					{
						oItem.SubItems.Add(m_RDA.GetPresetName((System.Guid)drRow["PresetDiscountID"]));
						oItem.SubItems.Add((Convert.ToSingle(m_RDA.GetPresetPercent((System.Guid)drRow["PresetDiscountID"])) * 100).ToString());
						oInfo.PresetID = (System.Guid)drRow["PresetDiscountID"];
					}
					else
					{
						oItem.SubItems.Add("");
						oItem.SubItems.Add((Convert.ToSingle(drRow["DiscountPercent"]) * 100).ToString());
						oInfo.PresetID = System.Guid.Empty;
					}

					// The percent is read back from the displayed text of the third column, so it
					// is in percent units.
					oInfo.Discount = float.Parse(oItem.SubItems[2].Text);
					oInfo.DiscountID = (System.Guid)drRow["DiscountID"];
					oItem.Tag = oInfo;
					lvDiscounts.Items.Add(oItem);
				}
			}
            
			lvDiscounts.EndUpdate();
		}

        /// <summary>
        /// Tag object for each discount row; Discount is in percent units, PresetID is Guid.Empty
        /// when no preset applies.
        /// </summary>
        private class ClientDiscountInfo
        {
			public System.Guid DiscountID;
			public System.Guid PresetID;
            public float Discount;
        }
        #endregion

		#region EVENTS
		private void btnAddContact_Click(object sender, EventArgs e)
		{
			// The contact is added to the list only when the dialog returns OK; nothing is saved
			// until submit.
			ClientContact oContact = new ClientContact();
			FormEditClientContact oForm = new FormEditClientContact();
			oForm.Initialize(oContact, false);

			oForm.ShowDialog();
			if (oForm.DialogResult == System.Windows.Forms.DialogResult.OK)
			{
				ListViewItem oItem = new ListViewItem(oContact.Name);
				oItem.SubItems.Add(oContact.Role);
				oItem.Tag = oContact;
				lvContacts.Items.Add(oItem);
                this.ValidateClientContact(oContact);
			}
		}

		private void btnEditContact_Click(object sender, EventArgs e)
		{
			// Needs exactly one selected row; double-clicking a row also lands here.
			if (lvContacts.SelectedItems.Count == 1)
			{
				ClientContact oContact = (ClientContact)lvContacts.SelectedItems[0].Tag;
				FormEditClientContact oForm = new FormEditClientContact();
				oForm.Initialize(oContact, false);

				oForm.ShowDialog();
				if (oForm.DialogResult == System.Windows.Forms.DialogResult.OK)
				{
					ListViewItem oItem = lvContacts.SelectedItems[0];
					oItem.Text = oContact.Name;
					// The role sub-item is found through its column's index.
					oItem.SubItems[colContactRole.Index].Text = oContact.Role;
                    this.ValidateClientContact(oContact);
				}
			}
		}

		private void btnDeleteContact_Click(object sender, EventArgs e)
		{
			// Removes the row only; the removal is saved with the rest of the contacts at submit.
			if (lvContacts.SelectedItems.Count == 1)
			{
				lvContacts.Items.RemoveAt(lvContacts.SelectedIndices[0]);
			}
		}

		private void LoadClientContacts()
		{
			// Reads m_CurrentEditClient, so it runs only from SetAllInfo after that field is set.
			lvContacts.Items.Clear();

			foreach (ClientContact oContact in m_CurrentEditClient.ClientContacts)
			{
				ListViewItem oItem = new ListViewItem(oContact.Name);
				oItem.SubItems.Add(oContact.Role);
                oItem.Tag = oContact;
                lvContacts.Items.Add(oItem);
			}
		}

        /// <summary>
        /// Keeps at most one contact flagged for fax order acknowledgements: when the given contact
        /// is flagged, every other flagged contact in the list is cleared (compared by reference).
        /// Example: A is flagged, then B is saved flagged; A's flag is cleared.
        /// </summary>
        private void ValidateClientContact(WeltaRia.WebCommon.ClientContact oContact)
        {
            if (oContact.SendOrderAckToThisFax)
            {
                foreach (ListViewItem oItem in this.lvContacts.Items)
                {
                    ClientContact oTempContact = (ClientContact)oItem.Tag;
                    if (oTempContact.SendOrderAckToThisFax && oTempContact != oContact)
                    {
                        oTempContact.SendOrderAckToThisFax = false;
                    }
                }
            }
        }

		private void btnCopyAddress_Click(object sender, System.EventArgs e)
		{
			// Runs only with a parent client and after the user confirms overwriting the address.
			if (m_gParentClientID != System.Guid.Empty && ZALDETIA.CommonLibrary.ZALDETIABox.Show(ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.ThisWillOverwriteYourExistingAddressDataContinue,
                ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.Validation, System.Windows.Forms.MessageBoxButtons.YesNo, System.Drawing.SystemIcons.Warning) == System.Windows.Forms.DialogResult.Yes)
			{
				//Get address data from provided data access object.
				DataSet oDS = m_RDA.GetClientAddressList(m_gParentClientID);
                // The first row's ID is the fallback; a row with DefaultShipAddress true replaces
                // it and ends the search. Example: rows X (not default) and Y (default) give Y;
                // with no default X is used; an empty table changes nothing.
                System.Guid iAddID = System.Guid.Empty;
				foreach (DataRow oRow in oDS.Tables[0].Rows)
				{
					if (iAddID == System.Guid.Empty)
					{
						iAddID = new Guid(oRow["ID"].ToString());
					}
					//Use this address if it is the default shipping address.
					if (oRow["DefaultShipAddress"] != System.DBNull.Value && Convert.ToBoolean(oRow["DefaultShipAddress"]))
					{
						iAddID = new Guid(oRow["ID"].ToString());
						break;
					}
				}

				//Take above address data and write to form (as if data were loaded from database directly).
				if (iAddID != System.Guid.Empty)
				{
					// Only the address fields are overwritten.
					SetAddressInfo(m_RDA.GetClientShipData(iAddID));
				}
			}
		}

		#endregion

		private void cboShipBranch_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Zones may depend on the selected branch.
			this.FilterShippingZones();
		}

		private void FilterShippingZones()
		{
			// Starts from the full zone list; a programming point that returns true replaces it,
			// and a null list from it gives an empty combo.
			List<string> oShippingZoneList = this.m_lAllShippingZones;

			if (m_oProgrammingPoints != null)
			{
				Guid oShippingBranchID = (this.cboShipBranch.SelectedItem == null)
				? Guid.Empty : ((NameGUID)this.cboShipBranch.SelectedItem).ID;

				WeltaRia.ProgrammingPoints.CustomFilterShippingZonesParameters oParams = new CustomFilterShippingZonesParameters();
				oParams.ShippingBranchID = oShippingBranchID;
				oParams.SQLServerConnectionString = m_ConfigObject.SQLServerConnectionString;

				if (m_oProgrammingPoints.CustomFilterShippingZones(oParams))
				{
					oShippingZoneList = new List<string>();
					if (oParams.ShippingZoneList != null)
					{
						foreach (ZALDETIA.CommonLibrary.Scheduling.ShippingZone oShippingZone in (List<ShippingZone>)oParams.ShippingZoneList)
						{
							oShippingZoneList.Add(oShippingZone.Name);
						}
					}
				}
			}

			this.cboShipZone.Items.Clear();

			foreach (string strName in oShippingZoneList)
			{
				this.cboShipZone.Items.Add(strName);
			}

			// Clearing the items drops any selection, so only an edited record's zone is
			// reselected, matched by exact name; a new record or unmatched name leaves no zone
			// selected.
			if (this.m_CurrentEditClient != null)
			{
				foreach (string strName in this.cboShipZone.Items)
				{
					if (strName == this.m_CurrentEditClient.ShipZone)
					{
						this.cboShipZone.SelectedItem = strName;
						break;
					}
				}
			}
		}

		private void FilterShippingBranches()
		{
			// Starts from the full branch list; a programming point that returns true replaces it,
			// and a null list from it leaves the combo empty.
			ShippingBranchList oShippingBranchList = m_oAllShippingBranches;

			if (m_oProgrammingPoints != null)
			{
				CustomFilterShippingBranchesParameters oParams = new CustomFilterShippingBranchesParameters();
				oParams.RemoteDataAccess = this.m_RDA;
				oParams.ClientID = this.m_gClientID;
				oParams.SQLServerConnectionString = m_ConfigObject.SQLServerConnectionString;

				if (m_oProgrammingPoints.CustomFilterShippingBranches(oParams))
				{
					if (oParams.ShippingBranchList == null)
					{
						oShippingBranchList = new ShippingBranchList();
					}
					else
					{
						oShippingBranchList = oParams.ShippingBranchList;
					}
				}
			}
			
			this.cboShipBranch.Items.Clear();

			foreach (ShippingBranch oShippingBranch in (List<ShippingBranch>)oShippingBranchList)
			{
				NameGUID oNameGUID = new NameGUID();

				oNameGUID.Name = oShippingBranch.Name;
				oNameGUID.ID = oShippingBranch.ShippingBranchID;

				this.cboShipBranch.Items.Add(oNameGUID);

				// Each branch marked Default is selected as it is added, so with several defaults
				// the last one wins.
				if (oShippingBranch.Default)
				{
					this.cboShipBranch.SelectedItem = oNameGUID;
				}
			}

			// An edited record's branch overrides the default. Each selection change raises
			// cboShipBranch_SelectedIndexChanged and so refilters zones.
			if (this.m_CurrentEditClient != null)
			{
				foreach (NameGUID oNameGUID in this.cboShipBranch.Items)
				{
					if (oNameGUID.ID == this.m_CurrentEditClient.ShippingBranchID)
					{
						this.cboShipBranch.SelectedItem = oNameGUID;
						break;
					}
				}
			}
		}

		private void btnCopyFromBilling_Click(object sender, EventArgs e)
		{
			// Does nothing without a subscriber; otherwise asks before overwriting, then calls the
			// subscriber and copies the address fields of the record it returns.
			if (this.CopyBillAddress != null && 
				ZALDETIABox.Show(Strings.ThisWillOverwriteYourExistingAddressDataContinue,
				Strings.CopyFromBilling, MessageBoxButtons.YesNo, SystemIcons.Question) == DialogResult.Yes)
			{
				ClientShipData oClientData = this.CopyBillAddress();
                SetAddressInfo(oClientData);
			}
		}
	}
}
