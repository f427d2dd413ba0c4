using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Windows;
using System.Windows.Forms;
using System.Linq;
using ZALDETIA.AdministrativeUI.AdministrativeUIresources;
using ZALDETIA.AdministrativeUI.CustomUI;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CustomUIFramework;
using ZALDETIA.CustomUIFramework.Events;
using WeltaRia;
using WeltaRia.WebCommon;
using ZALDETIA.UserManagement;
using ResourceStrings = ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings;

namespace ZALDETIA.AdministrativeUI
{
	/// <summary>
	/// Summary description for formNewClient.
	/// </summary>
	public partial class formNewClient : System.Windows.Forms.Form
	{

		private void btnAddContact_Click(object sender, System.EventArgs e)
		{
			// Create a new client contact and initialize the add/edit form.		
			ClientContact oContact = new ClientContact();
			FormEditClientContact addForm = new FormEditClientContact();
			addForm.Initialize(oContact, true);
			addForm.ShowDialog();

			// If the user completed the add dialog, add it to the list view.
			if (addForm.DialogResult == DialogResult.OK)
			{

				// Create a ListView Item
				ListViewItem oListItem = new ListViewItem(oContact.Name);
				oListItem.SubItems.Add(oContact.Role);
				oListItem.SubItems.Add(oContact.SendOrderAckToThisFax.ToString());

				oListItem.Tag = oContact;
				listViewContacts.Items.Add(oListItem);

				// Validate the contact before continuing.
				ValidateClientContact(oContact);
			}
		}

		private void btnEditContact_Click(object sender, System.EventArgs e)
		{
			// Was there an item selected?
			if (listViewContacts.SelectedItems.Count == 1)
			{
				ClientContact oContact = (ClientContact)listViewContacts.SelectedItems[0].Tag;

				// Create and initialize the contacts edit form.
				FormEditClientContact editForm = new FormEditClientContact();
				editForm.Initialize(oContact, true);
				editForm.ShowDialog();

				// Update the list view item to reflect any changes.
				if (editForm.DialogResult == DialogResult.OK)
				{
					ListViewItem contactListItem = listViewContacts.SelectedItems[0];
					contactListItem.Text = oContact.Name;
					contactListItem.SubItems[colHeadContactRole.Index].Text = oContact.Role;
					contactListItem.SubItems[colSendOrderAck.Index].Text = oContact.SendOrderAckToThisFax.ToString();

					// Validate the contact before continuing.
					ValidateClientContact(oContact);
				}
			}
		}

		private void btnDeleteContact_Click(object sender, System.EventArgs e)
		{
			if (listViewContacts.SelectedItems.Count == 1)
				listViewContacts.Items.RemoveAt(listViewContacts.SelectedIndices[0]);
		}

		private void cboDefaultSalesRep_SelectedIndexChange(object sender, System.EventArgs e)
		{
			if (cboDefaultSalesRep.SelectedItem != null)
			{
				m_gSalesRepID = ((SalesRep)(cboDefaultSalesRep.SelectedItem)).SalesRepID;
			}
		}

		private void cbbInvoiceMethod_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (cbbInvoiceMethod != null && FaxEmailMethods.EDIInvoice != (FaxEmailMethods)cbbInvoiceMethod.SelectedItem)
			{
				txtInvoiceEDIAssembly.Text = String.Empty;
				txtInvoiceEDIClass.Text = String.Empty;
				txtInvoiceEDIAssembly.Enabled = false;
				txtInvoiceEDIClass.Enabled = false;
				txtInvoiceEDIPath.Text = String.Empty;
				txtInvoiceEDIPath.Enabled = false;
				btnChooseInvoiceEDIPath.Enabled = false;
			}
			else
			{
				txtInvoiceEDIAssembly.Enabled = true;
				txtInvoiceEDIClass.Enabled = true;
				txtInvoiceEDIPath.Enabled = true;
				btnChooseInvoiceEDIPath.Enabled = true;
			}
		}

		private void btnChooseInvoiceEDIPath_Click(object sender, EventArgs e)
		{
			if (folderBrowserDialog1.ShowDialog() == DialogResult.OK)
			{
				txtInvoiceEDIPath.Text = folderBrowserDialog1.SelectedPath;
			}
		}

		private void btnOrderAckEDIPath_Click(object sender, EventArgs e)
		{
			if (folderBrowserDialog1.ShowDialog() == DialogResult.OK)
			{
				txtOrderAckEDIPath.Text = folderBrowserDialog1.SelectedPath;
			}
		}

		#region Client Relationship

		private void ctlClientRelationships_ParentRelationshipChanged(Guid ParentID)
		{
			btnCopyAddress.Visible = (ParentID != Guid.Empty);
		}

		private void btnCopyAddress_Click(object sender, EventArgs e)
		{
			Guid parentID = ctlClientRelationships.ParentID;
			if (parentID != Guid.Empty &&
				ZALDETIABox.Show(ResourceStrings.ThisWillOverwriteYourExistingAddressDataContinue, ResourceStrings.Validation, MessageBoxButtons.YesNo, SystemIcons.Warning) == DialogResult.Yes)
			{
				ClientData cd = (ClientData)m_RDA.GetClientData(parentID);
				SetAddressInfo(cd);
			}
		}

		#endregion

		private void butConfiguratorNameValues_Click(object sender, System.EventArgs e)
		{
			FormNameValueContainer f = new FormNameValueContainer(sConfiguratorNameValueXML, true);
			DialogResult dr = f.ShowDialog(this);
			if (dr == DialogResult.OK)
			{
				sConfiguratorNameValueXML = f.GetConfiguratorNameValueXML();
			}
		}

		private void butTreeTagNameValues_Click(object sender, System.EventArgs e)
		{
			FormNameValueContainer f = new FormNameValueContainer(sConfiguratorXML, false);
			DialogResult dr = f.ShowDialog(this);
			if (dr == DialogResult.OK)
			{
				sConfiguratorXML = f.GetTreeTagsXML();
			}
		}

		private void butAddCompany_Click(object sender, System.EventArgs e)
		{
			TwoStepCompanyData cd = new TwoStepCompanyData();
			cd.CompanyID = System.Guid.NewGuid();
			cd.ClientID = m_gClientID;

			if ((m_CurrentEditClient != null) && m_CurrentEditClient.AllowTwoStepCompanyDiscounts && (m_lCurrentClientDiscounts == null))
			{
				IUserManagementDataAccess UMda = ClassLibrary.CreateDataAccess(m_ConfigObject, m_User);
				m_lCurrentClientDiscounts = UMda.GetDiscountsForClientLimitedInfo(m_CurrentEditClient.ClientID);
			}

			CompanyInfo ci = new CompanyInfo(this.Icon, ref cd, m_oAppObject, m_lCurrentClientDiscounts, _companies, m_oProgrammingPoints);
			DialogResult dr = ci.ShowDialog(this);
			if (dr == DialogResult.OK)
			{
				_companies.Add(cd);
				listCompanies.Items.Add(cd);
			}
		}

		private void butEditCompanies_Click(object sender, System.EventArgs e)
		{
			if (listCompanies.SelectedItem != null)
			{
				TwoStepCompanyData cd = (TwoStepCompanyData)listCompanies.SelectedItem;

				if ((m_CurrentEditClient != null) && m_CurrentEditClient.AllowTwoStepCompanyDiscounts && (m_lCurrentClientDiscounts == null))
				{
					IUserManagementDataAccess UMda = ClassLibrary.CreateDataAccess(m_ConfigObject, m_User);
					m_lCurrentClientDiscounts = UMda.GetDiscountsForClientLimitedInfo(m_CurrentEditClient.ClientID);
				}

				CompanyInfo ci = new CompanyInfo(Icon, ref cd, m_oAppObject, m_lCurrentClientDiscounts, _companies, m_oProgrammingPoints);
				DialogResult dr = ci.ShowDialog(this);
				if (dr == DialogResult.OK)
				{
					listCompanies.Items.Remove(cd);

					int x = 0;
					// If this client has no value for the sales rep but its 'Parent' client does have one,
					// that means that nothing was selected for Sales Rep in the CompanyInfo form.
					if ((cd.SalesRepID == new Guid()) && (m_CurrentEditClient != null) && (m_CurrentEditClient.SalesRepID != new Guid()))
					{
						x = listCompanies.Items.Add(new ChildCompanyData(cd, m_CurrentEditClient.SalesRepID));
					}
					else
					{
						x = listCompanies.Items.Add(cd);
					}

					listCompanies.SelectedIndex = x;
				}
			}
		}

		private void butDelCompany_Click(object sender, EventArgs e)
		{
			if (
					(listCompanies.SelectedItem != null) &&
					(System.Windows.Forms.MessageBox.Show(this, ResourceStrings.DeleteCompany, ResourceStrings.Delete, MessageBoxButtons.YesNo) == DialogResult.Yes)
					)
			{
				TwoStepCompanyData cd = (TwoStepCompanyData)listCompanies.SelectedItem;
				cd.WasDeleted = true;
				_deletedCompanyIDs.Add(cd.CompanyID);

				listCompanies.Items.Remove(listCompanies.SelectedItem);
			}
		}

		private void listCompanies_DoubleClick(object sender, System.EventArgs e)
		{
			if (listCompanies.SelectedItems.Count == 1)
			{
				butEditCompanies_Click(sender, e);
			}
		}

		private void LoadCompanies(ClientData Client)
		{
			listCompanies.Items.Clear();
			_companies.Clear();

			foreach (TwoStepCompanyData d in Client.Company)
			{
				listCompanies.Items.Add(d);
				_companies.Add(d);
			}
		}

		private void LoadCustomTab()
		{

			// load custom.
			if (m_oProgrammingPoints != null)
			{
				ABootstrapper customUIFrameworkInstance = m_oProgrammingPoints.GetCustomUIFrameworkInstance();
				if (customUIFrameworkInstance != null)
				{
					// Create a custom master detail tab
					TabPage customTab = new TabPage();
					customTab.Name = "Custom";
					customTab.Text = Strings.CustomerSpecificFieldsTabName;
					customTab.UseVisualStyleBackColor = true;

					CustomClientParameters customClientParameters = new CustomClientParameters(m_oAppObject);
					m_oCustomRegion = customUIFrameworkInstance.LoadCustomRegion(customTab, "CustomClientModule", customClientParameters);

					if (m_oCustomRegion != null)
					{
						if (!String.IsNullOrEmpty(customClientParameters.TabPageDisplayName))
						{
							customTab.Text = customClientParameters.TabPageDisplayName;
						}

						foreach (Control c in customTab.Controls)
						{
							if (c is ZALDETIA.CustomUIFramework.Views.IView)
							{
								c.Dock = DockStyle.Fill;
							}
						}
					}

					if (customTab.Controls.Count > 0)
					{
						tabsClient.TabPages.Add(customTab);
					}
				}
			}
		}

		private void EditCustomGroup()
		{
			if (listViewGroupings.SelectedItems.Count > 0)
			{
				if (listViewGroupings.SelectedItems[0].Tag != null) //If clients grouping was added not to database, do not edit it
				{
					// Get the Custom Grouping GUID from the selected ListViewItem - this is used to populate
					// the edit form.
					Guid groupID = (Guid)listViewGroupings.SelectedItems[0].Tag;

					LaunchEditForm(groupID, CtrlClientGroupingManagement.FormActions.Edit,
							   string.Format(Strings.EditClientGrouping,
											 m_oAppObject.AppConfig.SystemNameClientSingular));
				}
			}
		}

		private void LaunchEditForm(Guid groupID, CtrlClientGroupingManagement.FormActions action, string title)
		{
			FormEditClientGrouping editForm = new FormEditClientGrouping(m_oAppObject, groupID, action, false, null, null, null, null, false, m_oProgrammingPoints);
			editForm.Icon = this.Icon;
			editForm.Text = title;
			editForm.ShowDialog(this);
		}

		private void SetAddressInfo(ClientData Client)
		{
			if (Client != null)
			{
				textBillingAddress1.Text = Client.BillAddress1;
				textBillingAddress2.Text = Client.BillAddress2;
				textBillingAddress3.Text = Client.BillAddress3;
				textBillingCity.Text = Client.BillCity;
				textBillingFax.Text = Client.BillFax;
				textBillingTo.Text = Client.BillTo;
				textBillingName.Text = Client.BillName;
				textBillingPhone.Text = Client.BillPhone;
				textBillingMobilePhone.Text = Client.BillMobilePhone;
				textBillingState.Text = Client.BillState;
				textBillingZip.Text = Client.BillZip;
				textBillingCountry.Text = Client.BillCountry;
				textBillCounty.Text = Client.BillCounty;
				txtEmail.Text = Client.Email;
			}
		}

		private void EditShippingAddress(bool isNewAddress, ClientShipData shipData)
		{
			// New as of 4.8
			// Retrieve the client's parent from the Client Relationships control if the tab exists (if visible).
			Guid parentID = Guid.Empty;
			bool isTwoStep = false;
			if (tabsClient.TabPages.Contains(tabRelationships))
			{
				parentID = ctlClientRelationships.ParentID;
				isTwoStep = ctlClientRelationships.TwoStep;
			}

			using (var editShippingAddressForm = new FormAddNewClientShipping(isNewAddress, m_ConfigObject, m_User, m_RDA, m_gClientID, Icon, parentID, isTwoStep, m_oProgrammingPoints))
			{
				editShippingAddressForm.CopyBillAddress += CopyClientBillAddress;

				//If we are editing the record instead of adding a new one - set the data
				if (!isNewAddress && shipData != null)
				{
					editShippingAddressForm.SetAllInfo(shipData);
				}

				var dr = editShippingAddressForm.ShowDialog(this);
				if (dr == DialogResult.OK)
				{
					//Refresh ClientShipping List:
					LoadClientShipping(m_gClientID);

					//Select the one we just added
					foreach (ListViewItem lvi in listViewShipping.Items)
					{
						if ((Guid)lvi.Tag == editShippingAddressForm.ID)
						{
							lvi.Selected = true;
							break;
						}
					}
				}
			}
		}

		private void UpdateMarginsForPreferences()
		{
			if (m_ConfigObject.UseClientPreferences)
			{

				float minPct = float.MinValue;
				float maxPct = float.MinValue;
				float minAmt = float.MinValue;
				float maxAmt = float.MinValue;

				if (textMinMarkupAmt.Text.Length > 0 && !float.TryParse(textMinMarkupAmt.Text, out minAmt))
				{
					minAmt = float.MinValue;
				}
				if (textMaxMarkupAmt.Text.Length > 0 && !float.TryParse(textMaxMarkupAmt.Text, out maxAmt))
				{
					maxAmt = float.MinValue;
				}

				if (textMinMarkupPct.Text.Length > 0 && !float.TryParse(textMinMarkupPct.Text, out minPct))
				{
					minPct = float.MinValue;
				}
				if (textMaxMarkupPct.Text.Length > 0 && !float.TryParse(textMaxMarkupPct.Text, out maxPct))
				{
					maxPct = float.MinValue;
				}

				ctlPreferences.SetMargins(minAmt, maxAmt, minPct, maxPct);
			}
		}

		private void LoadClientPreferences(QuotingPreferences oPreferences, ClientData Client)
		{
			ZALDETIA.CommonLibrary.ConfiguratorStruct oConfigurator = m_oAppObject.LocalDataAccess.GetNewestVersion(
				m_oAppObject.LocalDataAccess.GetConfiguratorID(ConfiguratorTypes.WindowAndDoor));

			Guid quoteID = Client == null ? Guid.Empty : Client.ClientID;
			bool useCustomerListPriceCodes = Client != null && Client.UseCustomerListPriceCodes;
			CommonLibrary.NameValue.DiscountCodeList codes = m_RDA.GetAllDiscountCodes();
			List<int> brandsAllowed = m_RDA.GetBrandsAllowed(m_oAppObject.AppConfig.BrandFilter, m_oAppObject.User.UserID, quoteID, true);

			ctlPreferences.Initialize(m_oAppObject, oConfigurator,
				PreferenceTypes.Client, null, useCustomerListPriceCodes, oPreferences, codes, quoteID, brandsAllowed, m_oProgrammingPoints);
		}

		private bool EditFields()
		{
			#region Error checking

			if (textIntegrationID.Text == string.Empty)
			{
				tabsClient.SelectedTab = tabGeneral;
				ZALDETIABox.Show(ResourceStrings.IntegrationIDIsRequiredField, ResourceStrings.InvalidData);
				return false;
			}

			if (textBillingName.Text == string.Empty && !m_oAppObject.AppConfig.ClientBillNameNotRequired)
			{
				tabsClient.SelectedTab = tabAddresses;
				ZALDETIABox.Show(ResourceStrings.BillingNameIsRequiredField, ResourceStrings.InvalidData);
				return false;
			}

			string str = m_ConfigObject.SystemNameClientSingular;

			if (str == null || str.Length == 0)
			{
				str = ResourceStrings.Client;
			}

			if (textClientName.Text == string.Empty)
			{
				tabsClient.SelectedTab = tabGeneral;
				ZALDETIABox.Show(str + ResourceStrings.NameIsRequiredField, ResourceStrings.InvalidData);
				return false;
			}

			if (m_ConfigObject.UseDealerClientType && comboClientType.SelectedIndex == 0)
			{
				tabsClient.SelectedTab = tabGeneral;
				ZALDETIABox.Show(str + ResourceStrings.TypeIsRequiredField, ResourceStrings.InvalidData);
				return false;
			}

			try
			{
				if (textMinMarkupPct.Text.Length > 0)
					float.Parse(textMinMarkupPct.Text);
			}
			catch
			{
				tabsClient.SelectedTab = tabPricing;
				ZALDETIABox.Show(ResourceStrings.MinimumMarkupPercentageIsInvalid, ResourceStrings.InvalidData);
				return false;
			}

			try
			{
				if (textMaxMarkupPct.Text.Length > 0)
					float.Parse(textMaxMarkupPct.Text);
			}
			catch
			{
				tabsClient.SelectedTab = tabPricing;
				ZALDETIABox.Show(ResourceStrings.MaximumMarkupPercentageIsInvalid, ResourceStrings.InvalidData);
				return false;
			}

			try
			{
				if (textMinMarkupAmt.Text.Length > 0)
					float.Parse(textMinMarkupAmt.Text);
			}
			catch
			{
				tabsClient.SelectedTab = tabPricing;
				ZALDETIABox.Show(ResourceStrings.MinimumMarkupAmountIsInvalid, ResourceStrings.InvalidData);
				return false;
			}

			try
			{
				if (textMaxMarkupAmt.Text.Length > 0)
					float.Parse(textMaxMarkupAmt.Text);
			}
			catch
			{
				tabsClient.SelectedTab = tabPricing;
				ZALDETIABox.Show(ResourceStrings.MaximumMarkupAmountIsInvalid, ResourceStrings.InvalidData);
				return false;
			}

			try
			{
				if (textTax1.Text.Length > 0)
					Double.Parse(textTax1.Text);
			}
			catch
			{
				tabsClient.SelectedTab = tabPricing;
				ZALDETIABox.Show(ResourceStrings.Tax1IsInvalid, ResourceStrings.InvalidData);
				return false;
			}

			try
			{
				if (textTax2.Text.Length > 0)
					Double.Parse(textTax2.Text);
			}
			catch
			{
				tabsClient.SelectedTab = tabPricing;
				ZALDETIABox.Show(ResourceStrings.Tax2IsInvalid, ResourceStrings.InvalidData);
				return false;
			}

			try
			{
				if (textCreditLimit.Text.Length > 0)
					Double.Parse(textCreditLimit.Text);
			}
			catch
			{
				tabsClient.SelectedTab = tabPricing;
				ZALDETIABox.Show(ResourceStrings.CreditLimitIsInvalid, ResourceStrings.InvalidData);
				return false;
			}

			try
			{
				if (textProductionPriority.Text.Length > 0)
					Int32.Parse(textProductionPriority.Text);
			}
			catch
			{
				tabsClient.SelectedTab = tabGeneral;
				ZALDETIABox.Show(ResourceStrings.ProductionPriorityIsInvalid, ResourceStrings.InvalidData);
				return false;
			}

			if (m_ConfigObject.ForceShipAddressForNewClient && listViewShipping.Items.Count < 1)
			{
				tabsClient.SelectedTab = tabAddresses;
				ZALDETIABox.Show(ResourceStrings.AtLeastOneShippingAddressIsRequired, ResourceStrings.InvalidData);
				return false;
			}

			if (textHoldDuration.Text.Length != 0)
			{
				try
				{
					int holdDuration = Int32.Parse(textHoldDuration.Text);
					if (holdDuration < 0)
					{
						ZALDETIABox.Show(ResourceStrings.TheAutomaticOrderHoldDurationMayNotBeNegative, ResourceStrings.InvalidData);
						return false;
					}
				}
				catch
				{
					tabsClient.SelectedTab = tabGeneral;
					ZALDETIABox.Show(ResourceStrings.AutomaticOrderHoldDurationIsInvalid, ResourceStrings.InvalidData);
					return false;
				}
			}

			if (!string.IsNullOrEmpty(this.txtCustomUpcharge.Text))
			{
				double value = 0;
				if (!Double.TryParse(this.txtCustomUpcharge.Text, out value))
				{
					tabsClient.SelectedTab = tabCustom;
					ZALDETIABox.Show(m_ConfigObject.CustomUpchargeText + ResourceStrings.MustBeANumericValue, ResourceStrings.Error);
					this.txtCustomUpcharge.Focus();
					this.txtCustomUpcharge.SelectAll();
					return false;
				}
			}

			//[PGPLUS-4855] Validate that no screens are granted lockup access if Release Screens Separately feature has been disabled
			if (m_IsCalnovioEnvironment && m_ConfigObject.ReleaseScreensSeparatelyEnabled && cmbReleaseScreensOption.SelectedIndex == 0) //0 means No
			{
				var clientsLockup = m_RDA.GetClientsLockup(m_gClientID);

				//Lockup use was detected
				if (clientsLockup != null && clientsLockup.Lockup != Lockup.None)
				{
					tabsClient.SelectedTab = tabCustom;
					ZALDETIABox.Show(ResourceStrings.LockupIsUsedAndThisRequiresDelayingReleasingTheScreens, ResourceStrings.InvalidData);
					this.cmbReleaseScreensOption.Focus();
					return false;
				}
			}

			if (m_ConfigObject.EnableRetentionAndHeldItems && !string.IsNullOrEmpty(this.txtDefaultRetentionPct.Text))
			{
				float percent = 0f;
				if (!float.TryParse(this.txtDefaultRetentionPct.Text, out percent))
				{
					tabsClient.SelectedTab = tabCustom;
					ZALDETIABox.Show(ResourceStrings.TheDefaultRetentionMustBeANumericValue, ResourceStrings.InvalidData);
					this.txtDefaultRetentionPct.Focus();
					this.txtDefaultRetentionPct.SelectAll();
					return false;
				}
				if (percent > 100f || percent < 0f)
				{
					tabsClient.SelectedTab = tabCustom;
					ZALDETIABox.Show(ResourceStrings.TheDefaultRetentionMustBeBetween0And100Percent, ResourceStrings.InvalidData);
					this.txtDefaultRetentionPct.Focus();
					this.txtDefaultRetentionPct.SelectAll();
					return false;
				}
			}

			//Validate to ensure proper info in EDI assembly when there is one.
			if (cbbInvoiceMethod.SelectedItem != null)
			{
				switch ((FaxEmailMethods)cbbInvoiceMethod.SelectedItem)
				{
					case FaxEmailMethods.EDIInvoice:
						bool ClassBlank = txtInvoiceEDIClass.Text.Trim() == String.Empty;
						bool AssemblyBlank = txtInvoiceEDIAssembly.Text.Trim() == String.Empty;
						if (ClassBlank || AssemblyBlank)
						{
							ZALDETIABox.Show(ResourceStrings.TheInvoiceEDIClassAndAssemblyFieldsCannotBeBlankWhenTheInvoiceMethodIsEDI, ResourceStrings.InvalidData);
							tabsClient.SelectedTab = tabPricing;
							if (AssemblyBlank)
							{
								txtInvoiceEDIAssembly.Focus();
							}
							else if (ClassBlank)
							{
								txtInvoiceEDIClass.Focus();
							}
							return false;
						}
						break;
					case FaxEmailMethods.Fax:
						if (textBillingFax.Text.Trim() == String.Empty)
						{
							ZALDETIABox.Show(ResourceStrings.TheBillFaxCannotBeBlankWhenTheInvoiceMethodIsFax, ResourceStrings.InvalidData);
							tabsClient.SelectedTab = tabAddresses;
							textBillingFax.Focus();
							return false;
						}
						break;
					case FaxEmailMethods.Email:
						if (txtEmail.Text.Trim() == String.Empty)
						{
							ZALDETIABox.Show(ResourceStrings.TheBillEmailCannotBeBlankWhenTheInvoiceMethodIsEmail, ResourceStrings.InvalidData);
							tabsClient.SelectedTab = tabAddresses;
							txtEmail.Focus();
							return false;
						}
						break;
				}
			}

			if (
				//Validate EDI assembly settings for Order Acknowledgement... only if all were entered
				(comboOrderAck.SelectedItem != null) &&
				(OrderAcknowledgementTypes.EDI == (OrderAcknowledgementTypes)comboOrderAck.SelectedItem)
				)
			{
				if ((txtOrderAckEDIAssembly.Text.Trim() == String.Empty)
					|| (txtOrderAckEDIClass.Text.Trim() == String.Empty))
				{
					ZALDETIABox.Show(ResourceStrings.TheOrderAcknowledgementEDIClassAndAssemblyFieldsMustNotBeBlank, ResourceStrings.Client);
					return false;
				}
			}

			// New as of 4.8.
			// Validate the relationship data.
			string message;
			if (!ctlClientRelationships.ValidateData(out message))
			{
				tabsClient.SelectedTab = tabRelationships;
				ZALDETIABox.Show(message, ResourceStrings.RelationshipValidation);
				return false;
			}

			// Validate the parent data (which cannot be the client itself, or a child of another client).
			Guid parentID = ctlClientRelationships.ParentID;
			if (parentID != Guid.Empty && parentID == m_gClientID)
			{
				tabsClient.SelectedTab = tabRelationships;
				ZALDETIABox.Show(ResourceStrings.TheSelectedParentCannotBeTheSameAsTheClientBeingEdited, ResourceStrings.RelationshipValidation);
				return false;
			}
			if (parentID != Guid.Empty &&
				m_RDA.ClientRelationshipExists(parentID, true, false))
			{
				tabsClient.SelectedTab = tabRelationships;
				ZALDETIABox.Show(ResourceStrings.TheSelectedParentIsInvalidBecauseItIsTheChildOfAnotherClient, ResourceStrings.RelationshipValidation);
				return false;
			}

			if (m_oAppObject.AppConfig.RequireSalesTerritoryForClient)
			{
				if (cboSalesTerritory.SelectedItem == null || ((SalesTerritory)cboSalesTerritory.SelectedItem).ID == 0)
				{
					tabsClient.SelectedTab = tabGeneral;
					ZALDETIABox.Show(ResourceStrings.SalesTerritoryIsRequiredField, ResourceStrings.InvalidData);
					cboSalesTerritory.Focus();
					return false;
				}
			}

			bool continueSave = true;
			if (m_oCustomRegion != null && m_oCustomRegion.RegionEventAggregator != null &&
				m_oCustomRegion.RegionEventAggregator.GetEvent<ValidateClientDataEvent>().HasSubscribers)
			{
				ValidateClientDataEventArgs e = new ValidateClientDataEventArgs();
				e.ContinueSave = continueSave;
				m_oCustomRegion.RegionEventAggregator.GetEvent<ValidateClientDataEvent>().Publish(e);
				continueSave = e.ContinueSave;
			}

			if (!continueSave)
			{
				return continueSave;
			}

			#endregion

			return true;
		}

		private void SetInstallationVisible(bool VisibleValue)
		{
			pnlInstallationDefault.Visible = VisibleValue;
		}

		private void SetContractAdjusmentVisible(bool VisibleValue)
		{
			pnlContractAdjustments.Visible = VisibleValue;
		}

		private void SetPORequiredVisible(bool VisibleValue)
		{
			pnlPORequired.Visible = VisibleValue;
		}
		#region Document Styles Tab

		/// <summary>
		/// Loads the client's invoice report if the client property is checked.
		/// </summary>
		/// <param name="ClientID">The client ID.</param>
		private void LoadClientInvoiceReport(Guid ClientID)
		{
			string selected = "";
			var reports = m_RDA.GetInvoiceReports(ref selected);
			if (reports.Count > 0)
			{
				//widen the drop-down for CRM menu items
				foreach (KeyValuePair<string, string> kvp in reports)
				{
					if (kvp.Key.Contains("_MOSES_"))
					{
						cmbInvoiceReport.DropDownWidth = 212;
						break;
					}
				}
				cmbInvoiceReport.DataSource = new BindingSource(reports, null);
				cmbInvoiceReport.DisplayMember = "Value";
				cmbInvoiceReport.ValueMember = "Key";
				string reportKey = m_RDA.GetClientToMPInvoiceReport(ClientID);
				cmbInvoiceReport.SelectedValue = reportKey;
			}
		}
		#endregion
	}
}
