/*
 * Saves the client edit form and handles its buttons. SaveClient validates through EditFields, can
 * serialize quoting preferences, and copies the control values into a ClientData. It then checks
 * for duplicate clients, writes the record through m_RDA and updates the linked invoice and
 * completion reports. btn_Submit_Click runs SaveClient only while this form holds the client lock,
 * and releases the lock afterwards. Many sub-dialog handlers write shipping addresses and
 * discounts straight to the store and then reload their lists. The comment, terms, credit card and
 * default ship address are only kept in fields until SaveClient reads them. CancelForm removes
 * child records written for a new client that is cancelled, and releases the lock held on an
 * existing client.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.UserManagement;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Preferences;	// added for USE_CLIENT_PREFERENCES
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.AdministrativeUI
{
	/// <summary>
	/// Provides a form to modify client information.
	/// </summary>
	public partial class formNewClient : Form
	{
		/// <summary>
		/// Runs only the cleanup; it does not close the form. The first block applies only when the
		/// form is for a new client and DialogResult is Cancel. It removes the pay terms, sales
		/// reps, notes, reports, discounts and shipping addresses that the tab handlers may already
		/// have written under m_gClientID.
		/// </summary>
		private void CancelForm()
		{
			if (m_IsNewClient && DialogResult == DialogResult.Cancel) {

				// One empty list is reused for the pay-term, sales-rep and ship-method saves, so
				// each of those associations is saved as empty.
				NameGUIDList list = new NameGUIDList();

				m_RDA.SaveClientToPayTerms(m_gClientID, list);
				m_RDA.SaveClientToSalesRep(m_gClientID, list);
				m_RDA.DeleteClientNotes(m_gClientID);
				ClassLibrary.CreateDataAccess(m_ConfigObject, m_User).SetReportsForClient(m_gClientID, new WeltaRia.WebCommon.ReportList());

				// Each discount row keeps its ClientDiscountInfo in Tag, and each discount is
				// deleted by its DiscountID.
				foreach (ListViewItem item in listDiscounts.Items) {
					ClientDiscountInfo discount = (ClientDiscountInfo)item.Tag;
					m_RDA.DeleteClientDiscount(m_gClientID, discount.DiscountID);
				}

				// Each shipping row keeps its address Guid in Tag. The address's discounts and
				// ship-method links are cleared before the address itself is deleted.
				foreach (ListViewItem item in listViewShipping.Items) {

					Guid shipId = (Guid)item.Tag;

					m_RDA.DeleteClientShipAddrDiscounts(shipId);
					m_RDA.SaveClientAddrToShipMethods(shipId, list);
					m_RDA.DeleteClientShipping(shipId);
				}
			}

			// A new client's lock is never released here, only an existing client's lock, and only
			// while _lockObtained is still set.
			if (_lockObtained && !m_IsNewClient)
			{
				m_RDA.ReleaseClientLock(m_gClientID, m_User.UserID);
			}
		}

		/// <summary>
		/// Returns true only when the client record is written. It returns false if the user
		/// declines the PK key warning, EditFields fails, the preferences are invalid, or the
		/// duplicate dialog ends with OK, Cancel, Retry or Abort.
		/// </summary>
		private bool SaveClient()
		{

			// if NEW client (id empty) and PK user key invalid, confirm save
			if ((this.m_User.PKUserKey == 0) && (m_gClientID == Guid.Empty))
			{
				// Asks only for a new client (empty id) when the user's PKUserKey is 0. Answering
				// No abandons the save before any validation.
				if (MessageBox.Show(this, AdministrativeUIresources.Strings.WarningNoPKUserKey, AdministrativeUIresources.Strings.UserPKKeyNotSpecified, MessageBoxButtons.YesNo)
					== DialogResult.No)
						return false;
			}

			// Validate all of the data.

			PricingProfile oPricingProfile = null;
			// isOk stays false until the duplicate check is reached, so every early return reports
			// failure.
			bool isOk = false;

			// If EditFields returns false, nothing is built or saved and the method returns false.
			if (EditFields())
			{

				// create object to save the data in
				ClientData clientData = new ClientData();

				// Quoting preferences are validated and stored only when client preferences are
				// enabled in the configuration.
				if (m_ConfigObject.UseClientPreferences == true)
				{
					QuotingPreferences preferences = new QuotingPreferences();
					string strMessage = string.Empty;
					bool updated;
					// Only the pricing-profile overload fills oPricingProfile; otherwise it stays
					// null.
					if (ctlPreferences.IsPricingProfile())
					{
						updated = ctlPreferences.GetUpdatedPreferences(ref preferences, ref strMessage, out oPricingProfile);
					}
					else
					{
						updated = ctlPreferences.GetUpdatedPreferences(ref preferences, ref strMessage);
					}

					// On invalid preferences, the preferences tab is brought forward and the
					// message the control produced is shown before returning false.
					if (!updated)
					{
						this.tabsClient.SelectedTab = this.tabPreferences;
						ZALDETIABox.Show(strMessage, AdministrativeUIresources.Strings.InvalidData);
						return isOk; // exit if the data is not valid
					}
					else
					{
						// The preferences are saved as their serialized string on the client
						// record.
						clientData.SerializedQuotingPreferences = preferences.GetSerialization();
					}
				}

				// Take data and put it into the ClientData object.
				clientData.ClientID = m_gClientID;
				clientData.BillAddress1 = textBillingAddress1.Text;
				clientData.BillAddress2 = textBillingAddress2.Text;
				clientData.BillAddress3 = textBillingAddress3.Text;
				clientData.BillCity = textBillingCity.Text;
				clientData.BillFax = textBillingFax.Text;
				clientData.BillName = textBillingName.Text;
				clientData.BillTo = textBillingTo.Text;
				clientData.BillPhone = textBillingPhone.Text;
				clientData.BillMobilePhone = textBillingMobilePhone.Text;
				clientData.BillState = textBillingState.Text;
				clientData.BillZip = textBillingZip.Text;
				clientData.BillCountry = textBillingCountry.Text;
				clientData.ClientName = textClientName.Text;
				clientData.IntegrationID = textIntegrationID.Text;
				clientData.Email = txtEmail.Text;
				clientData.BillCounty = textBillCounty.Text;
				clientData.ExtraData = m_sExtraData;
				clientData.BillMobilePhone = textBillingMobilePhone.Text;

				// Copies a fixed 25 slots, so m_sExtraFields must hold at least 25 entries.
				// btnExtraFields_Click edits them in a separate dialog.
				for (int i = 0; i < 25; i++)	// the extra fields have been moved to their own tab
				{
				    clientData.ExtraFields[i] = m_sExtraFields[i];
				}

				// translate CC info into clientDAta
				clientData.CreditCardNumber = m_oCreditCardInfo.CardNumber;
				clientData.CreditCardExpirationDate = m_oCreditCardInfo.ExpirationDate;
				clientData.CreditCardType = (int)m_oCreditCardInfo.CardType;
				clientData.CreditCardNameOnCard = m_oCreditCardInfo.NameOnCard;
				clientData.CreditCardStreetAddress = m_oCreditCardInfo.StreetAddress;
				clientData.CreditCardZipCode = m_oCreditCardInfo.ZipCode;

				// Comment and terms come from fields set by butComment_Click and butTerms_Click,
				// not from controls on the form.
				clientData.Comment = m_sComment;
				clientData.ClientTerms = m_sTerms;

				// These combo items are unboxed straight to int, so each of these combos needs a
				// selected item here.
				clientData.Status = (int)this.comboStatus.SelectedItem;
				clientData.OrderAckType = (int)this.comboOrderAck.SelectedItem;
				clientData.UseShipToFax = this.chkShipToFax.Checked;
				clientData.InvoiceMethod = (int)this.cbbInvoiceMethod.SelectedItem;

				// A blank priority is stored as -1. Otherwise int.Parse is used, which throws on
				// text that is not a whole number.
				if (this.textProductionPriority.Text.Length > 0)
				{
					clientData.ProductionPriority = int.Parse(this.textProductionPriority.Text);
				}
				else
				{
					clientData.ProductionPriority = -1;
				}

				clientData.ClientHasCreditLimit = this.chkHasCreditLimit.Checked;

				// A credit limit is kept only when the checkbox is ticked and the text is not
				// blank; every other case stores 0.
				if (clientData.ClientHasCreditLimit && this.textCreditLimit.Text.Length > 0)
				{
					clientData.CreditLimit = double.Parse(this.textCreditLimit.Text);
				}
				else
				{
					clientData.CreditLimit = 0;
				}

				// For the yes/no combos, index 0 means false and any other index means true.
				if (comboCreditHold.SelectedIndex == 0)
				{
					clientData.CreditHold = false;
				}
				else
				{
					clientData.CreditHold = true;
				}

				clientData.NeedsAttention = this.chkNeedsAttention.Checked;
				clientData.UsedForTesting = this.chkUsedForTesting.Checked;
				// The combo shows readable text, which is converted back to the dealer client type
				// and stored as an int.
				clientData.DealerClientType = (int) ZALDETIA.CommonLibrary.DealerClientTypeStatic.ConvertFromReadableString(comboClientType.SelectedItem.ToString());

				if (comboAutoOrderHold.SelectedIndex == 0)
				{
					clientData.AutomaticOrderHold = false;
				}
				else
				{
					clientData.AutomaticOrderHold = true;
				}

				// The hold duration defaults to -1, and parse failures are swallowed. For example,
				// "abc" or a blank box both store -1.
				int iTemp = -1;

				if (textHoldDuration.Text.Length != 0)
				{
					try
					{
						iTemp = int.Parse(textHoldDuration.Text);
					}
					catch
					{
					}
				}

				clientData.AutomaticOrderHoldDuration = iTemp;

				if (comboPrepay.SelectedIndex == 0)
				{
					clientData.PrepayStatus = false;
				}
				else
				{
					clientData.PrepayStatus = true;
				}

				clientData.UseCustomerListPriceCodes = this.chkUseCustomerListPriceCodes.Checked;
				// The cache on the application object is cleared on every save that reaches this
				// point, whether or not the flag changed.
				m_oAppObject.UseCustomerListPriceCodesCache.Clear();

				double iMarkup = 0;
				// TryParse leaves 0 on failure, so blank or invalid markup text stores 0.
				double.TryParse(this.textQuoteClientMarkupSC.Text, out iMarkup);
				clientData.QuoteClientMarkupSetupCharge = iMarkup;

				// Blank tax boxes leave Tax1 and Tax2 at whatever ClientData starts with.
				if (textTax1.Text.Length > 0)
				{
					clientData.Tax1 = double.Parse(textTax1.Text);
				}

				if (textTax2.Text.Length > 0)
				{
					clientData.Tax2 = double.Parse(textTax2.Text);
				}

				// With no tax code selected, the ID is stored as 0.
				if (this.comboTaxCode.SelectedItem != null)
				{
					clientData.ClientTaxCodeID = ((ClientTaxCode)this.comboTaxCode.SelectedItem).ID;
				}
				else
				{
					clientData.ClientTaxCodeID = 0;
				}

				if (textMaxMarkupAmt.Text.Length > 0)
				{
					clientData.MaxMarkupAmt = float.Parse(textMaxMarkupAmt.Text);
				}

				// Percentages are typed as whole numbers and divided by 100; for example, "15"
				// becomes 0.15.
				if (textMaxMarkupPct.Text.Length > 0)
				{
					float temp = float.Parse(textMaxMarkupPct.Text);
					temp = temp / 100;

					clientData.MaxMarkupPct = temp;
				}

				if (textMinMarkupAmt.Text.Length > 0)
				{
					clientData.MinMarkupAmt = float.Parse(textMinMarkupAmt.Text);
				}

				if (textMinMarkupPct.Text.Length > 0)
				{
					float temp = float.Parse(textMinMarkupPct.Text);
					temp = temp / 100;

					clientData.MinMarkupPct = temp;
				}

				if (radioMarkup.Checked)
				{
					clientData.MarkupType = (int)ZALDETIA.CommonLibrary.Quotation.MarkupTypes.Markup;
				}
				else
				{
					clientData.MarkupType = (int)ZALDETIA.CommonLibrary.Quotation.MarkupTypes.Discount;
				}

				// The default ship address is only written when one was chosen. The store's
				// default is reset and set again only for a new client or when the choice differs
				// from the loaded one. This happens before the client record itself is saved.
				if (m_gDefaultShipAddress != Guid.Empty)
				{
					if (m_CurrentEditClient == null || m_CurrentEditClient.DefaultShipAddressID != m_gDefaultShipAddress)
					{
						m_RDA.ResetClientShippingDefault(m_gClientID);
						m_RDA.SetClientShippingDefault(m_gDefaultShipAddress, true);
					}
					clientData.DefaultShipAddressID = m_gDefaultShipAddress;
				}

				if (cmbContractAdjustments.SelectedIndex == 0)
					clientData.ContractAdjustments = false;
				else
					clientData.ContractAdjustments = true;

				if (cmbPORequired.SelectedIndex == 0)
					clientData.PORequired = false;
				else
					clientData.PORequired = true;

				// Here only index 1 means true; index 0 and no selection (-1) both store false.
				if (cmbInstallation.SelectedIndex == 1)
					clientData.Installation = true;
				else
					clientData.Installation = false;


				// The mapping is index 0 to 0 and 1 to 1. Any other index, including -1 for no
				// selection, stores 3.
				int iReleaseScreensOption = this.cmbReleaseScreensOption.SelectedIndex;

				switch (iReleaseScreensOption)
				{
					case 0:
						clientData.ReleaseScreensOption = 0;
						break;
					case 1:
						clientData.ReleaseScreensOption = 1;
						break;
					default: // case 2:
						clientData.ReleaseScreensOption = 3;
						break;
				}

				// Blank text stores 0; any other text goes through Convert.ToSingle, which throws
				// on non-numeric input.
				if (this.txtCustomUpcharge.Text.Length > 0)
				{
					clientData.CustomUpcharge = System.Convert.ToSingle(this.txtCustomUpcharge.Text);
				}
				else
				{
					clientData.CustomUpcharge = 0f;
				}

				// Verification is only set when the queue is enabled. Index 0 means verification
				// is required.
				if (m_ConfigObject.EnableQuoteVerificationQueue)
				{
					if (this.cmbReqQuoteVerification.SelectedIndex == 0)
					{
						clientData.RequireQuoteVerification = true;
					}
					else
					{
						clientData.RequireQuoteVerification = false;
					}
				}

				// CurrencyID is left unset when no currency is selected.
				if (this.cmbCurrency.SelectedValue != null)
				{
					clientData.CurrencyID = System.Convert.ToInt32(this.cmbCurrency.SelectedValue);
				}

				// sales territory
				if (cboSalesTerritory.SelectedItem != null && ((SalesTerritory)cboSalesTerritory.SelectedItem).Name.Length > 0)
					clientData.SalesTerritoryID = ((SalesTerritory)cboSalesTerritory.SelectedItem).ID;

				// sales rep
				if (this.cboDefaultSalesRep.SelectedItem != null)
				{
					// The sales rep is written only when an item is selected, and an empty rep id
					// is stored as Guid.Empty.
					if (((SalesRep)this.cboDefaultSalesRep.SelectedItem).SalesRepID != Guid.Empty)
					{
						clientData.SalesRepID = ((SalesRep)this.cboDefaultSalesRep.SelectedItem).SalesRepID;
					}
					else
					{
						clientData.SalesRepID = Guid.Empty;
					}
				}

				clientData.BrandIDs = this.ctlBrandAssociations.AssociatedBrands;
				clientData.AutoAddNewBrands = this.ctlBrandAssociations.AutoAddNewBrands;

				clientData.WarrantyIDs = this.ctlWarrantyAssociation.AssociatedWarranties;

				// Security Rules
				if( m_CurrentEditClient != null )
				{
					// The value saved is the one built from alSecurity on the next line, which
					// replaces whatever was copied here.
					clientData.clientSecurityXML = m_CurrentEditClient.clientSecurityXML;
				}
				clientData.clientSecurityXML = CreateSecurityXML(alSecurity);

				if (this.cboIntegrationGroup.SelectedItem != null)
				{
					clientData.IntegrationGroup = this.cboIntegrationGroup.SelectedItem.ToString();
				}
				else
				{
					clientData.IntegrationGroup = string.Empty;
				}

				// Contacts
				foreach (ListViewItem item in this.listViewContacts.Items)
				{
					// Each contacts row carries its ClientContact in Tag, and all rows are added.
					clientData.ClientContacts.Add((ClientContact)item.Tag);
				}

				// Companies
				clientData.Company.AddRange(this._companies);

				if (m_ConfigObject.EnableRetentionAndHeldItems)
				{
					// The selected index becomes a bool: 0 is false and any other index is true.
					clientData.RequiresRetention = Convert.ToBoolean(this.cmbRequiresRetention.SelectedIndex);

					if (txtDefaultRetentionPct.Text.Length > 0)
					{
						// Worked value: "12.3456789" is rounded to 12.3457 and then divided by
						// 100, giving 0.123457.
						float retnPct = float.Parse(txtDefaultRetentionPct.Text);
						// round the decimal to 4 decimal places (to convert from '12.3456789%' to '12.3457%')
						retnPct = (float)Math.Round((double)retnPct, 4);

						// Divide it by 100 to convert to decimal.
						retnPct = retnPct / 100;
						clientData.DefaultRetentionPct = retnPct;
					}
					else
					{
						clientData.DefaultRetentionPct = 0;
					}

					clientData.DefaultHeldItemDeliveryMethod = (int)this.cmbDefaultDeliveryMethod.SelectedItem;
					clientData.RetentionBillDateTimespan = (int)this.nudRetentionBillDate.Value;
				}

				// EDI invoice settings are kept only for the EDIInvoice method, and the path only
				// when it is not blank. Any other method clears all three to null.
				if (cbbInvoiceMethod.SelectedItem != null && (FaxEmailMethods)(cbbInvoiceMethod.SelectedItem) == ZALDETIA.CommonLibrary.FaxEmailMethods.EDIInvoice)
				{
					clientData.InvoiceEDIAssembly = this.txtInvoiceEDIAssembly.Text.Trim();
					clientData.InvoiceEDIClass = this.txtInvoiceEDIClass.Text.Trim();

					if (this.txtInvoiceEDIPath.Text.Trim() != string.Empty)
					{
						clientData.InvoiceEDIPath = this.txtInvoiceEDIPath.Text.Trim();
					}
				}
				else
				{
					clientData.InvoiceEDIAssembly = null;
					clientData.InvoiceEDIClass = null;
					clientData.InvoiceEDIPath = null;
				}

				// save EDI info
				if (comboOrderAck.SelectedItem != null && (OrderAcknowledgementTypes)(comboOrderAck.SelectedItem) == OrderAcknowledgementTypes.EDI)
				{
					// Order acknowledgement EDI settings are kept only for the EDI type; otherwise
					// they are nulled, matching the cleared text boxes in
					// comboOrderAck_SelectedIndexChanged.
					clientData.OrderAckEDIAssembly = txtOrderAckEDIAssembly.Text;
					clientData.OrderAckEDIClass = txtOrderAckEDIClass.Text;
					clientData.OrderAckEDIDirectory = txtOrderAckEDIPath.Text;
				}
				else
				{
					clientData.OrderAckEDIAssembly = null;
					clientData.OrderAckEDIClass = null;
					clientData.OrderAckEDIDirectory = null;
				}

				// integrate order controls into client object
				clientData.OrderIntegrationAssembly = txtOrderIntegrationAssembly.Text;
				clientData.OrderIntegrationCaption = txtOrderIntegrationCaption.Text;
				clientData.OrderIntegrationClass = txtOrderIntegrationClass.Text;

				// integrate client relationship controls into client object
				clientData.TwoStep = this.ctlClientRelationships.TwoStep;
				clientData.ParentID = this.ctlClientRelationships.ParentID;

				clientData.AutoInvoice = this.chkAutoInvoice.Checked;
				clientData.AutoSendInvoice = this.chkAutoSendInvoice.Checked;

				clientData.AllowTwoStepCompanyDiscounts = this.chkAllowTwoStepCompanyDiscounts.Checked;

				// Duplicate Clients
				isOk = true;
				bool modifyClient = true;

				// CheckForDuplicateClient fills m_oDuplicateClients, which is read immediately
				// below.
				CheckForDuplicateClient(clientData);
				if (this.m_oDuplicateClients.Count > 0)
				{
					FormDuplicateClient oFormDuplicateClient = new FormDuplicateClient();
					oFormDuplicateClient.Initialize(this.m_oDuplicateClients);
					DialogResult oDialogResult = oFormDuplicateClient.ShowDialog();
					// OK opens the matched client, by JumpToClientID, in a second modal
					// formNewClient and skips this save. Ignore saves anyway. Cancel, Retry and
					// Abort skip the save. Any other result leaves modifyClient true, so the save
					// goes ahead.
					switch (oDialogResult)
					{
						case DialogResult.OK:
							formNewClient oFormNewClient = new formNewClient(false, m_ConfigObject, m_User, m_RDA, this.Icon,
								this.m_oAppObject, this.m_oProgrammingPoints);
							ClientData oClientData = m_RDA.GetClientData(oFormDuplicateClient.JumpToClientID);
							oFormNewClient.SetAllInfo(oClientData);
							oFormNewClient.ShowDialog();
							modifyClient = false;
							isOk = false;
							break;
						case DialogResult.Cancel:
							modifyClient = false;
							isOk = false;
							break;
						case DialogResult.Ignore:
							modifyClient = true;
							isOk = true;
							break;
						case DialogResult.Retry:
							modifyClient = false;
							isOk = false;
							break;
						case DialogResult.Abort:
							modifyClient = false;
							isOk = true;
							break;
						default:
							break;
					}
				}

				if (modifyClient)
				{
					// PK vendors are saved through their own control before the client record is
					// written.
					this.ctlPKVendors.SavePKVendors();

					// The update event is published only when it has subscribers, and it is
					// published before SaveClient writes the record.
					if(m_oCustomRegion != null && m_oCustomRegion.RegionEventAggregator != null && 
						m_oCustomRegion.RegionEventAggregator.GetEvent<CustomUI.UpdateClientDataEvent>().HasSubscribers)
						{

						CustomUI.UpdateClientDataEventArgs e = new CustomUI.UpdateClientDataEventArgs();
						m_oCustomRegion.RegionEventAggregator.GetEvent<CustomUI.UpdateClientDataEvent>().Publish(e);
					}
					m_RDA.SaveClient(clientData, Guid.Empty);
					//Remove User To Two Step Company Associations for any deleted companies
					if (m_ConfigObject.ManageUsersToTwoStepCompanies && this._deletedCompanyIDs != null && this._deletedCompanyIDs.Count > 0)
						foreach (Guid id in this._deletedCompanyIDs)
							m_RDA.RemoveTwoStepCompanyAssociationsForCompany(id);

					// m_gClientID is read back from clientData after the save, so later calls use
					// the id the saved object carries.
					this.m_gClientID = ((ClientData)clientData).ClientID;

					// The invoice report link is written only when a report is selected, and it
					// uses the refreshed m_gClientID.
					if (this.cmbInvoiceReport.SelectedValue != null)
					{
						m_RDA.UpdateClientToMPInvoiceReport(this.m_gClientID, this.cmbInvoiceReport.SelectedValue.ToString());
					}
				}

				// This block runs whether or not the client was saved. The selected item is
				// unboxed to KeyValuePair<int, string>, so a report must be selected. Type index 1
				// passes true.
				if (m_ConfigObject.EnableShipmentCompletionReportSetup)
				{
					var selectedReport = (KeyValuePair<int, string>)cbCompletionReport.SelectedItem;
					this.m_RDA.UpdateClientsToMPShippingCompletionReport(this.m_gClientID,
						selectedReport.Key, cbCompReportType.SelectedIndex == 1);
				}
				// The result always equals modifyClient, so the true set for Abort above ends as
				// false.
				isOk = modifyClient;
			}

			return isOk;
		}

		/// <summary>
		/// Does nothing unless this form holds the lock. Existing clients re-check the lock on the
		/// server; new clients skip that check. A successful save releases the lock and sets
		/// DialogResult OK, which closes a modal form.
		/// </summary>
		private void btn_Submit_Click(object sender, EventArgs e)
		{

			// make sure we have the lock
			if (this._lockObtained)
			{
				//Check if the clientID is added before checking for the lock.
				if (this.m_IsNewClient == true || m_RDA.CheckClientLock(this.ClientID, m_User.UserID))
				{
					if (SaveClient())
					{
						if (m_RDA.ReleaseClientLock(this.ClientID, m_User.UserID))
						{
							// The flag is cleared only when the release succeeds, so CancelForm
							// does not try to release the lock again.
							this._lockObtained = false;
						}

						this.DialogResult = DialogResult.OK;
					}
				}
				else
				{
					MessageBox.Show(AdministrativeUIresources.Strings.TheLockForThisClientHasBeenLost);

					// When the lock has been lost, the form turns read-only and the flag is
					// cleared, so no later release is attempted.
					this.MakeFormReadOnly();

					this._lockObtained = false;
				}
			}
		}

		private void butDelete_Click(object sender, EventArgs e)
		{
			// Acts only on exactly one selected row, after a Yes answer. The address is deleted in
			// the store at once, and the list is reloaded from there.
			if (listViewShipping.SelectedItems.Count == 1
				&& MessageBox.Show(this, AdministrativeUIresources.Strings.DeleteThisShippingAddress, AdministrativeUIresources.Strings.Delete, MessageBoxButtons.YesNo) == DialogResult.Yes)
			{
				ListViewItem item = listViewShipping.SelectedItems[0];
				Guid shipAddressId = (Guid)item.Tag;

				m_RDA.DeleteClientShipping(shipAddressId);

				LoadClientShipping(m_gClientID);
			}
		}

		private void butAdd_Click(object sender, EventArgs e)
		{
			// A true flag with null data opens the editor for a new address.
			EditShippingAddress(true, null);
		}

		private void listViewShipping_DoubleClick(object sender, EventArgs e)
		{
			if (listViewShipping.SelectedItems.Count == 1)
			{
				// The row's Tag Guid is used to fetch fresh ship data before editing.
				EditShippingAddress(false, m_RDA.GetClientShipData((Guid)listViewShipping.SelectedItems[0].Tag));
			}
		}

		private void butEdit_Click(object sender, EventArgs e)
		{
			if (listViewShipping.SelectedItems.Count == 1)
			{
				EditShippingAddress(false, m_RDA.GetClientShipData((Guid)listViewShipping.SelectedItems[0].Tag));
			}
		}

		private void butDeleteDiscount_Click(object sender, EventArgs e)
		{
			// Any selection count above zero passes, but only the first selected discount is
			// deleted.
			if (listDiscounts.SelectedItems.Count > 0 &&
				MessageBox.Show(this, AdministrativeUIresources.Strings.DoYouWantToDeleteThisDiscount, AdministrativeUIresources.Strings.Delete, MessageBoxButtons.YesNo) == DialogResult.Yes)
			{
				ClientDiscountInfo discountInfo = (ClientDiscountInfo)listDiscounts.SelectedItems[0].Tag;

				m_RDA.DeleteClientDiscount(m_gClientID, discountInfo.DiscountID);

				LoadClientDiscounts(m_gClientID);
			}
		}

		private void butAddDiscount_Click(object sender, EventArgs e)
		{
			// Opens the WPF discount dialog in add mode with empty ids and a zero discount. The
			// list is reloaded whatever the dialog returns.
			var edv = new ZALDETIA.AdministrativeUI.Views.EditDiscountDialogView(Icon, m_RDA, m_gClientID, true, Guid.Empty, Guid.Empty, 0);

			edv.WindowStartupLocation = System.Windows.WindowStartupLocation.CenterScreen;
			edv.ShowDialog();

			LoadClientDiscounts(m_gClientID);
		}

		private void butEditDiscount_Click(object sender, EventArgs e)
		{
			if (listDiscounts.SelectedItems.Count > 0)
			{
				ClientDiscountInfo discountInfo = (ClientDiscountInfo)listDiscounts.SelectedItems[0].Tag;
				// Edit mode passes the stored discount divided by 100. Unlike the add path, this
				// window's startup location is not set here.
				var edv = new ZALDETIA.AdministrativeUI.Views.EditDiscountDialogView(Icon, m_RDA, m_gClientID, false,
					discountInfo.DiscountID, discountInfo.PresetID, discountInfo.Discount / 100);

				edv.ShowDialog();

				LoadClientDiscounts(m_gClientID);
			}
		}

		private void butComment_Click(object sender, EventArgs e)
		{
			// The comment changes only in m_sComment when OK is pressed; SaveClient writes it
			// later.
			FormEditText form = new FormEditText(m_sComment, "Comment", this.Icon);

			if (form.ShowDialog(this) == DialogResult.OK)
			{
				m_sComment = form.EditedText;
			}
		}

		private void butTerms_Click(object sender, EventArgs e)
		{
			// Terms follow the same pattern as the comment: they are kept in m_sTerms until
			// SaveClient.
			FormEditText form = new FormEditText(m_sTerms, "Terms", this.Icon);

			if (form.ShowDialog(this) == DialogResult.OK)
			{
				m_sTerms = form.EditedText;
			}
		}

		private void butPriceBooks_Click(object sender, EventArgs e)
		{
			// The price book form is disposed after it closes.
			FormClientPriceBooks form = new FormClientPriceBooks(m_RDA, m_gClientID, this.Icon);
			form.ShowDialog(this);
			form.Dispose();
		}

		private void butPayTerms_Click(object sender, EventArgs e)
		{
			formClientPayTerms form = new formClientPayTerms(m_RDA, m_gClientID, this.Icon);
			form.ShowDialog(this);
		}

		private void butSalesPeople_Click(object sender, EventArgs e)
		{
			// After the sales rep dialog closes, the default rep combo is rebuilt and
			// m_gSalesRepID is selected again if it is still listed.
			formClientSalesRep form = new formClientSalesRep(m_RDA, m_gClientID, this.Icon, m_oAppObject.AppConfig.ActiveSalesRepCode);
			form.ShowDialog(this);

			// allow choosing default sales rep
			if (m_oAppObject.AppConfig.ShowDefaultSalesRepForClient)
			{
				LoadDefaultSalesReps();
				foreach (SalesRep item in this.cboDefaultSalesRep.Items)
				{
					if (item.SalesRepID == this.m_gSalesRepID)
					{
						this.cboDefaultSalesRep.SelectedItem = item;
						break;
					}
				}
			}
		}

		/// <summary>
		/// This handler and radioDiscount_CheckedChanged set the same labels for the same state.
		/// Either one keeps the labels and the preferences markup type in step.
		/// </summary>
		private void radioMarkup_CheckedChanged(object sender, EventArgs e)
		{
			if (radioMarkup.Checked)
			{
				this.lblMaxMarkupAmt.Text = AdministrativeUIresources.Strings.MaxMarkupAmount;
				this.lblMaxMarkupPct.Text = AdministrativeUIresources.Strings.MaxMarkupPercent;
				this.lblMinMarkupAmt.Text = AdministrativeUIresources.Strings.MinMarkupAmount;
				this.lblMinMarkupPct.Text = AdministrativeUIresources.Strings.MinMarkupPercent;
			}
			else
			{
				this.lblMaxMarkupAmt.Text = AdministrativeUIresources.Strings.MaxDiscountAmount;
				this.lblMaxMarkupPct.Text = AdministrativeUIresources.Strings.MaxDiscountPercent;
				this.lblMinMarkupAmt.Text = AdministrativeUIresources.Strings.MinDiscountAmount;
				this.lblMinMarkupPct.Text = AdministrativeUIresources.Strings.MinDiscountPercent;
			}

			if (m_ConfigObject.UseClientPreferences == true)
			{
				this.ctlPreferences.SetMarkupType(radioMarkup.Checked ? MarkupTypes.Markup : MarkupTypes.Discount);
			}
		}

		private void radioDiscount_CheckedChanged(object sender, EventArgs e)
		{
			if (radioDiscount.Checked)
			{
				this.lblMaxMarkupAmt.Text = AdministrativeUIresources.Strings.MaxDiscountAmount;
				this.lblMaxMarkupPct.Text = AdministrativeUIresources.Strings.MaxDiscountPercent;
				this.lblMinMarkupAmt.Text = AdministrativeUIresources.Strings.MinDiscountAmount;
				this.lblMinMarkupPct.Text = AdministrativeUIresources.Strings.MinDiscountPercent;
			}
			else
			{
				this.lblMaxMarkupAmt.Text = AdministrativeUIresources.Strings.MaxMarkupAmount;
				this.lblMaxMarkupPct.Text = AdministrativeUIresources.Strings.MaxMarkupPercent;
				this.lblMinMarkupAmt.Text = AdministrativeUIresources.Strings.MinMarkupAmount;
				this.lblMinMarkupPct.Text = AdministrativeUIresources.Strings.MinMarkupPercent;
			}

			if (m_ConfigObject.UseClientPreferences == true)
			{
				this.ctlPreferences.SetMarkupType(radioDiscount.Checked ? MarkupTypes.Discount : MarkupTypes.Markup);
			}
		}

		/// <summary>
		/// Marks the default only in the list and in m_gDefaultShipAddress; SaveClient writes the
		/// change to the store.
		/// </summary>
		private void butDefault_Click(object sender, EventArgs e)
		{
			if (listViewShipping.SelectedItems.Count == 1)
			{
				foreach (ListViewItem item in listViewShipping.Items)
				{
					// Every row's Default column is reset to bool.ToString() text before the
					// selected row is marked.
					item.SubItems[(int)ShippingColumns.Default
					].Text = false.ToString();
				}

				m_gDefaultShipAddress = (Guid)listViewShipping.SelectedItems[0].Tag;
				listViewShipping.SelectedItems[0].SubItems[(int)ShippingColumns.Default].Text = true.ToString();
			}
		}

		private void butNotes_Click(object sender, EventArgs e)
		{

			FormClientNoteList form = new FormClientNoteList(m_RDA, this.Icon, this.m_gClientID, this.m_ConfigObject);

			form.ShowDialog(this);
		}

		private void menuItemReports_Click(object sender, EventArgs e)
		{
			ZALDETIA.UserManagement.ClientsReports form = new ZALDETIA.UserManagement.ClientsReports(m_ConfigObject, m_User);

			// The reports form receives the current client id and m_ClientList.
			form.Initialize(this.m_gClientID, this.m_ClientList);

			form.ShowDialog();
			form.Close();
			form.Dispose();
		}

		private void comboOrderAck_SelectedIndexChanged(object sender, EventArgs e)
		{
			OrderAcknowledgementTypes oType = (OrderAcknowledgementTypes)comboOrderAck.SelectedItem;

			// The fax checkbox is shown only when the type's name contains "fax", ignoring case.
			// Otherwise it is hidden and unchecked, so UseShipToFax saves false.
			if (oType.ToString().ToLower().IndexOf("fax") >= 0)
			{
				this.chkShipToFax.Enabled = true;
				this.chkShipToFax.Visible = true;
			}
			else
			{
				this.chkShipToFax.Enabled = false;
				this.chkShipToFax.Visible = false;
				this.chkShipToFax.Checked = false;
			}

			// save EDI info
			if (oType == OrderAcknowledgementTypes.EDI)
			{
				// EDI fields are editable only for the EDI type; for any other type they are
				// disabled and emptied.
				this.txtOrderAckEDIAssembly.Enabled = true;
				this.txtOrderAckEDIClass.Enabled = true;
				this.txtOrderAckEDIPath.Enabled = true;
				this.btnOrderAckEDIPath.Enabled = true;
			}
			else
			{
				this.txtOrderAckEDIAssembly.Enabled = false;
				this.txtOrderAckEDIClass.Enabled = false;
				this.txtOrderAckEDIPath.Enabled = false;
				this.btnOrderAckEDIPath.Enabled = false;
				this.txtOrderAckEDIAssembly.Text = "";
				this.txtOrderAckEDIClass.Text = "";
				this.txtOrderAckEDIPath.Text = "";
			}

		}

		private void comboTaxCode_SelectedIndexChanged(object sender, EventArgs e)
		{
			EnableDisableTaxes();
			// On dealer systems, the selected tax code, or null, is passed to the preferences
			// control.
			if( m_ConfigObject.DealerSystem )
			{
				this.ctlPreferences.SetTaxes( comboTaxCode.SelectedItem == null ? null : (ClientTaxCode)comboTaxCode.SelectedItem );
			}
		}

		private void TaxLostFocus(object sender, EventArgs e)
		{
			EnableDisableTaxes();
		}

		private void btnLockup_Click_1(object sender, System.EventArgs e)
		{
			FormClientsLockup oLockupForm = new FormClientsLockup(m_RDA, m_ConfigObject, this.Icon, this.m_gClientID);
			oLockupForm.ShowDialog(this);
		}

		private void chkHasCreditLimit_CheckedChanged(object sender, System.EventArgs e)
		{
			this.EnableCreditLimitInformation();
		}

		private void butCreditCard_Click(object sender, System.EventArgs e)
		{
			// Viewing card numbers depends on the ViewCreditCardNumbers right, while charging is
			// always allowed. The card info is replaced only when the dialog returns OK.
			bool allowViewCC = this.m_User.ValidateSecurity("ViewCreditCardNumbers");
			bool allowChargeCC = true;

			ZALDETIA.GeneralUI.formCreditCardEntry oForm = new ZALDETIA.GeneralUI.formCreditCardEntry(
				true, false, false, allowChargeCC, allowViewCC, m_oAppObject.AppConfig.UseCreditCardNameOnCard,
				m_oAppObject.AppConfig.CreditCardScannerEnabled, m_oAppObject.AppConfig.UseCreditCardAddressInfo);

			oForm.CardInfo = m_oCreditCardInfo;
			oForm.StartPosition = FormStartPosition.CenterParent;
			if (oForm.ShowDialog() == DialogResult.OK)
			{
				m_oCreditCardInfo = oForm.CardInfo;
			}
		}

		private void btnExtraFields_Click(object sender, System.EventArgs e)
		{
			// m_sExtraFields is passed in and nothing is read back, so SaveClient sees only what
			// the dialog changes within that array.
			FormClientExtraData form = new FormClientExtraData(this.m_ConfigObject, this.Icon, this.m_sExtraFields);
			form.ShowDialog(this);
			form.Dispose();
		}

		/// <summary>
		/// With client preferences enabled, empty preferences are loaded when none are loaded yet.
		/// Margins, markup type and, on dealer systems, taxes are then synced. m_bPreferencesLoaded
		/// is set to true in every case.
		/// </summary>
		private void formNewClient_Load(object sender, EventArgs e)
		{
			// if user specified client preferences, copy the targeted preferences from DEFAULT
			if (m_ConfigObject.UseClientPreferences == true)
			{
				//	Client Preference new client load up.
				if (m_bPreferencesLoaded == false)
				{
					LoadClientPreferences(new ZALDETIA.CommonLibrary.Preferences.QuotingPreferences(), null);
				}

				UpdateMarginsForPreferences();
				this.ctlPreferences.SetMarkupType(radioDiscount.Checked ? MarkupTypes.Discount : MarkupTypes.Markup);
				if( m_ConfigObject.DealerSystem )
				{
					this.ctlPreferences.SetTaxes( comboTaxCode.SelectedItem == null ? null : (ClientTaxCode)comboTaxCode.SelectedItem );
				}
			}
			m_bPreferencesLoaded = true;
		}
	}
}
