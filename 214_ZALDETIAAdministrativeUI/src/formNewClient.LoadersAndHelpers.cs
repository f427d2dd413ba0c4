/*
 * Fills the client editing form's lookup controls and lists from the data-access object m_RDA, and
 * enables or disables dependent controls to match other fields. The combo reloads share one
 * pattern: remember the current selection by ID, clear, add a blank first entry, then reselect the
 * item whose ID matches. Security settings make a round trip through XML. ParseSecurityXML turns
 * an element-per-setting document into SecurityAttribute objects and, for users, keeps the
 * configurator fragments in fields that CreateSecurityXML later writes back unchanged. The
 * duplicate-client check runs on a pool thread while a modal wait dialog blocks the UI thread.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;
using ZALDETIA.QuotePreferences;
using ZALDETIA.AdministrativeUI.AdministrativeUIresources;

namespace ZALDETIA.AdministrativeUI
{
    public partial class formNewClient : Form
    {
        /// <summary>
        /// An empty result disables the combo and shows a message in its text instead of binding.
        /// After binding, SelectedIndex is set to -1 so that no currency starts out chosen.
        /// </summary>
        private void LoadCurrencies()
        {
            int iReturnedCount = 0;
            Dictionary<int, string> repVals = m_RDA.GetCurrencies(ref iReturnedCount);

            if (repVals.Count > 0)
            {
                // A BindingSource over a Dictionary lists its KeyValuePair entries, so "Value"
                // shows the name and "Key" yields the integer id.
                cmbCurrency.DataSource = new BindingSource(repVals, null);
                cmbCurrency.DisplayMember = "Value";
                cmbCurrency.ValueMember = "Key";
                cmbCurrency.SelectedIndex = -1;
            }
            else
            {
                cmbCurrency.Enabled = false;
                cmbCurrency.Text = Strings.NoCurrenciesCalnoVio;
            }
        }

        /// <summary>
        /// The selection is kept by ID across the reload. For example, if code 7 was selected and
        /// the new list still has 7, it is reselected. If the county filter drops 7, nothing ends
        /// up selected. The blank entry (ID 0) is never reselected, because Items.Clear resets the
        /// selection and only listed codes are compared.
        /// </summary>
        private void LoadClientTaxCodes()
        {
            int iCurrentID = 0;

            if (this.comboTaxCode.SelectedItem != null)
                iCurrentID = ((ClientTaxCode)comboTaxCode.SelectedItem).ID;

            comboTaxCode.BeginUpdate();
            comboTaxCode.Items.Clear();

            ClientTaxCode taxCode = new ClientTaxCode();
            taxCode.Name = "";
            taxCode.ID = 0;

            this.comboTaxCode.Items.Add(taxCode);

            ClientTaxCodeList taxList;

            // With the county limit on, the list reflects the trimmed bill county text at the
            // moment of the call.
            if (m_ConfigObject.LimitTaxCodesByCountyForManagement)
            {
                taxList = m_RDA.GetClientTaxCodes(this.textBillCounty.Text.Trim());
            }
            else
            {
                taxList = m_RDA.GetClientTaxCodes();
            }

            foreach (ClientTaxCode existingCode in taxList)
            {
                this.comboTaxCode.Items.Add(existingCode);

                if (existingCode.ID == iCurrentID)
                    this.comboTaxCode.SelectedItem = existingCode;
            }

            comboTaxCode.EndUpdate();
        }

        /// <summary>
        /// The tax code and the two manual tax boxes exclude each other. A code with ID above 0
        /// clears and locks both boxes. Otherwise, any non-blank tax text locks the combo and
        /// clears its selection. Everything is re-enabled first, so emptying both sides unlocks
        /// them again. The blank entry (ID 0) counts as no code.
        /// </summary>
        private void EnableDisableTaxes()
        {
            this.textTax1.Enabled = true;
            this.textTax2.Enabled = true;
            this.comboTaxCode.Enabled = true;

            if (this.comboTaxCode.SelectedItem != null && ((ClientTaxCode)this.comboTaxCode.SelectedItem).ID > 0)
            {
                this.textTax1.Enabled = false;
                this.textTax2.Enabled = false;

                this.textTax1.Text = "";
                this.textTax2.Text = "";
            }
            else if (this.textTax1.Text.Trim().Length > 0 || this.textTax2.Text.Trim().Length > 0)
            {
                this.comboTaxCode.Enabled = false;
                this.comboTaxCode.SelectedItem = null;
            }
        }

        /// <summary>
        /// Uses the same reload pattern as the tax codes, with a default-constructed SalesTerritory
        /// as the blank first entry. iCurrentID stays 0 when nothing was selected.
        /// </summary>
        private void LoadSalesTerritories()
        {
            int iCurrentID = 0;

            if (cboSalesTerritory.SelectedItem != null)
                iCurrentID = ((SalesTerritory)cboSalesTerritory.SelectedItem).ID;

            cboSalesTerritory.BeginUpdate();
            cboSalesTerritory.Items.Clear();

            SalesTerritory terr = new SalesTerritory();

            cboSalesTerritory.Items.Add(terr);

            foreach (SalesTerritory existingTerr in this.m_RDA.GetSalesTerritories())
            {
                cboSalesTerritory.Items.Add(existingTerr);

                if (existingTerr.ID == iCurrentID)
                    this.cboSalesTerritory.SelectedItem = existingTerr;
            }

            cboSalesTerritory.EndUpdate();
        }

        /// <summary>
        /// Reloads the reps returned for this client and restores the previous choice by
        /// SalesRepID. A default-constructed SalesRep is the blank first entry.
        /// </summary>
        private void LoadDefaultSalesReps()
        {
            Guid gCurrentDefaultRepID = Guid.Empty;

            if (cboDefaultSalesRep.SelectedItem != null)
                gCurrentDefaultRepID = ((SalesRep)cboDefaultSalesRep.SelectedItem).SalesRepID;

            cboDefaultSalesRep.BeginUpdate();
            cboDefaultSalesRep.Items.Clear();

            SalesRep rep = new SalesRep();

            cboDefaultSalesRep.Items.Add(rep);

            foreach (SalesRep existingRep in this.m_RDA.GetSalesPeople(m_gClientID))
            {
                // A rep whose Active value is null or empty is always listed. Any other value must
                // equal ActiveSalesRepCode in string form, or the rep is skipped.
                if (!string.IsNullOrEmpty(existingRep.Active))
                {
                    if (existingRep.Active != this.m_oAppObject.AppConfig.ActiveSalesRepCode.ToString())
                        continue;
                }

                cboDefaultSalesRep.Items.Add(existingRep);

                if (existingRep.SalesRepID == gCurrentDefaultRepID)
                    this.cboDefaultSalesRep.SelectedItem = existingRep;
            }

            cboDefaultSalesRep.EndUpdate();
        }

        /// <summary>
        /// The hold duration is editable only when the second entry (index 1) is selected. Any
        /// other index, including -1, disables the box and empties it so no stale duration remains.
        /// </summary>
        private void EnableDisableHoldDuration()
        {
            if (this.comboAutoOrderHold.SelectedIndex == 1)
            {
                this.textHoldDuration.Enabled = true;
            }
            else
            {
                this.textHoldDuration.Enabled = false;
                this.textHoldDuration.Text = string.Empty;
            }
        }

        /// <summary>
        /// Reads the first table of the returned DataSet. Each row's text is DiscountName, replaced
        /// by TranslatedName when that is non-null, non-empty and different. Sub-items hold the
        /// preset name and the percent. Stored fractions are scaled by 100 for display, so 0.15
        /// shows as 15.
        /// </summary>
        private void LoadClientDiscounts(Guid ClientID)
        {
            this.listDiscounts.BeginUpdate();
            this.listDiscounts.Items.Clear();

            DataSet dsDiscounts = m_RDA.GetDiscountInfoForClient(ClientID);
            if (dsDiscounts.Tables[0].Rows.Count > 0)
            {
                foreach (DataRow dr in dsDiscounts.Tables[0].Rows)
                {
                    ClientDiscountInfo info = new ClientDiscountInfo();
                    ListViewItem item = new ListViewItem((string)dr["DiscountName"]);

                    if (dr["TranslatedName"] != DBNull.Value)
                    {
                        string sTranslatedName = (string)dr["TranslatedName"];

                        if (!item.Text.Equals(sTranslatedName) && !string.IsNullOrEmpty(sTranslatedName))
                            item.Text = sTranslatedName;
                    }

                    // A preset discount takes its name and percent from preset lookups. A
                    // non-preset row gets an empty name column and uses its own DiscountPercent.
                    if (dr["PresetDiscountID"] != DBNull.Value)
                    {
                        item.SubItems.Add(m_RDA.GetPresetName((Guid)dr["PresetDiscountID"]));
                        item.SubItems.Add((Convert.ToSingle(m_RDA.GetPresetPercent((Guid)dr["PresetDiscountID"]))*100).ToString());
                        info.PresetID = (Guid)dr["PresetDiscountID"];
                    }
                    else
                    {
                        item.SubItems.Add("");
                        item.SubItems.Add((Convert.ToSingle(dr["DiscountPercent"]) * 100).ToString());
                        info.PresetID = Guid.Empty;
                    }


                    // Sub-item 2 is the percent column, because index 0 is the item text.
                    // info.Discount therefore holds the displayed percent scale (15, not 0.15).
                    info.Discount = float.Parse(item.SubItems[2].Text);
                    info.DiscountID = (Guid)dr["DiscountID"];

                    item.Tag = info;

                    this.listDiscounts.Items.Add(item);
                }
            }
            this.listDiscounts.EndUpdate();
        }

        /// <summary>
        /// Each address row becomes an item with the Name as its text, a "True"/"False"
        /// default-address column, and the address ID as its Tag.
        /// </summary>
        private void LoadClientShipping(Guid ClientID)
        {

            this.listViewShipping.Items.Clear();

            foreach (DataRow dr in this.m_RDA.GetClientAddressList(ClientID).Tables[0].Rows)
            {

                ListViewItem shipDatum = new ListViewItem();

                if (!dr.IsNull("Name"))
                    shipDatum.Text = (string)dr["Name"];

                if (!dr.IsNull("DefaultShipAddress"))
                {
                    bool bDefaultShip = Convert.ToBoolean(dr["DefaultShipAddress"]);

                    shipDatum.SubItems.Add(bDefaultShip.ToString());

                    // If several rows are flagged default, the last one wins. If none is flagged,
                    // m_gDefaultShipAddress keeps whatever value it had before.
                    if (bDefaultShip)
                        this.m_gDefaultShipAddress = (Guid)dr["ID"];

                }
                else
                {
                    shipDatum.SubItems.Add(false.ToString());
                }

                shipDatum.Tag = (Guid)dr["ID"];
                this.listViewShipping.Items.Add(shipDatum);

            }

            // The vendors control is refreshed only when it is shown, after the address list has
            // been rebuilt.
            if (m_bShowPKVendors)
            {
                ctlPKVendors.RefreshClientData();
            }
        }

        /// <summary>
        /// When the config allows editing, the label and box follow the checkbox, and unchecking
        /// resets the limit to "0". When the config disables editing, the checkbox and label are
        /// disabled and the box is made read-only, so its current value still shows.
        /// </summary>
        private void EnableCreditLimitInformation()
        {
            if (!m_ConfigObject.DisableCreditLimitFieldsInClientManagement)
            {
                lblCreditLimit.Enabled = chkHasCreditLimit.Checked;
                textCreditLimit.Enabled = chkHasCreditLimit.Checked;

                if (!chkHasCreditLimit.Checked)
                    textCreditLimit.Text = "0";
            }
            else
            {
                lblCreditLimit.Enabled = false;
                textCreditLimit.ReadOnly = true;
                chkHasCreditLimit.Enabled = false;
            }
        }

        /// <summary>
        /// Builds one row per contact of m_CurrentEditClient, with name, role and
        /// fax-acknowledgement flag columns. The contact itself goes in the Tag, which
        /// ValidateClientContact reads.
        /// </summary>
        private void LoadClientContacts()
        {
            this.listViewContacts.Items.Clear();
            foreach (ClientContact clientContact in this.m_CurrentEditClient.ClientContacts)
            {
                ListViewItem item = new ListViewItem(clientContact.Name);

                item.SubItems.Add(clientContact.Role);
                item.SubItems.Add(clientContact.SendOrderAckToThisFax.ToString());
                item.Tag = clientContact;

                this.listViewContacts.Items.Add(item);
            }

        }

        /// <summary>
        /// Keeps at most one contact flagged for order acknowledgement by fax. When the given
        /// contact is flagged, every other tagged contact in the list loses the flag. The (object)
        /// casts make this a reference comparison, so a different object with equal data still
        /// counts as another contact.
        /// </summary>
        private void ValidateClientContact(ClientContact oContact)
        {
            if (oContact.SendOrderAckToThisFax == true)
            {
                ClientContact otherContact;

                foreach (ListViewItem oItem in this.listViewContacts.Items)
                {
                    otherContact = (ClientContact)oItem.Tag;

                    if ((otherContact.SendOrderAckToThisFax == true) && ((object)otherContact != (object)oContact))
                    {
                        otherContact.SendOrderAckToThisFax = false;
                    }
                }
            }
        }

        /// <summary>
        /// "None" (key -1) is added and selected first, so it stays selected when no report matches
        /// the client's current report id. The report-type combo uses index 1 for the print-viewer
        /// version and index 0 otherwise.
        /// </summary>
        private void LoadShippingCompletionReports()
        {
            Dictionary<int, string> reports = m_RDA.GetAllMPShippingCompletionReports();

            bool bPrintViewerVersion;
            int currentRep = m_RDA.GetShippingCompletionReportForClient(m_gClientID, out bPrintViewerVersion);

            // add 'none' choice
            KeyValuePair<int, string> kvp = new KeyValuePair<int, string>(-1, "None");
            cbCompletionReport.Items.Clear();
            cbCompletionReport.Items.Add(kvp);
            cbCompletionReport.SelectedItem = kvp;

            // The items are KeyValuePair values, so these members make the combo show the report
            // name.
            cbCompletionReport.DisplayMember = "Value";
            cbCompletionReport.ValueMember = "Key";
            foreach (KeyValuePair<int, string> k in reports)
            {
                cbCompletionReport.Items.Add(k);
                if (k.Key == currentRep)
                    cbCompletionReport.SelectedItem = k;
            }

            cbCompReportType.SelectedIndex = bPrintViewerVersion ? 1 : 0;
        }

        //Check for duplicate client
        private void CheckForDuplicateClient(ClientData client)
        {
            // Stored before the work is queued, because the pool thread reads m_CurrentEditClient.
            this.m_CurrentEditClient = client;

            ZALDETIAThreadBox5 newDialog = new ZALDETIAThreadBox5("Checking for existing client...", "Verifying");
            // The dialog is passed as the callback state. ShowDialog then blocks this thread until
            // the worker terminates the dialog through RunDelegateOnThreadedUI.
            System.Threading.ThreadPool.QueueUserWorkItem(new System.Threading.WaitCallback(CheckForDuplicateClientThreaded), newDialog);
            newDialog.ShowDialog();

            newDialog.Dispose();
            newDialog = null;
        }

        // Runs on a pool thread: asks the server for existing clients that match m_CurrentEditClient, then closes
        // the waiting dialog passed as state.
        private void CheckForDuplicateClientThreaded(object o)
        {
            ZALDETIAThreadBox5 threadedDialog = (ZALDETIAThreadBox5)o;
            RunDelegateOnThreadedUI(threadedDialog, new ZALDETIAThreadBox4.NoParameterDelegate(threadedDialog.InitializeByDelegateOnly), null);
            // This assignment happens on the pool thread, before the dialog is terminated and
            // ShowDialog returns.
            this.m_oDuplicateClients = m_RDA.CheckForDuplicateClients(m_CurrentEditClient);
            RunDelegateOnThreadedUI(threadedDialog, new ZALDETIAThreadBox4.NoParameterDelegate(threadedDialog.TerminateByDelegateOnly), null);
        }

        /// <summary>
        /// Invoke runs the delegate synchronously on the dialog's thread, with options as arguments
        /// when they are non-null. If the dialog's UI isn't created yet or it was canceled, the
        /// call is dropped without any error.
        /// </summary>
        private void RunDelegateOnThreadedUI(ZALDETIAThreadBox5 threadedDialog, Delegate inputDelegate, object[] options)
        {
            if (threadedDialog.UICreated && !threadedDialog.Canceled)
            {
                if (options != null)
                    threadedDialog.Invoke(inputDelegate, options);
                else
                    threadedDialog.Invoke(inputDelegate);
            }
        }

        /// <summary>
        /// A null or empty string becomes an empty root element and yields an empty list. Every
        /// other child of the root becomes a SecurityAttribute whose Value is 1 or 0. For example,
        /// value="5" gives 1 and value="0" gives 0. Configurator elements never enter the list.
        /// </summary>
        private ArrayList ParseSecurityXML(string xml, bool IsUser)
        {
            // Cleared only for users, so that fragments from an earlier parse don't carry over
            // when this document lacks them.
            if (IsUser)
            {
                this.sConfiguratorXML = null;
                this.sConfiguratorNameValueXML = null;
            }

            if (xml == "" || xml == null)
                xml = "<ZALDETIASecurity />";

            ArrayList retList = new ArrayList();

            XmlDocument docSettings = new XmlDocument();
            docSettings.LoadXml(xml);

            foreach (XmlNode child in docSettings.DocumentElement)
            {
                ZALDETIA.User.SecurityAttribute oAttribute = new ZALDETIA.User.SecurityAttribute(child.Name, 0);
                oAttribute.Name = child.Name;
                switch (child.Name)
                {
                    case "Configurators":
                        if (IsUser)
                        {
                            this.sConfiguratorXML = child.OuterXml;
                        }
                        //Configurator security for clients is not set in this UI
                        break;
                    case "ConfiguratorNameValues":
                        if (IsUser)
                        {
                            this.sConfiguratorNameValueXML = child.OuterXml;
                        }
                        //Configurator security name/values for clients are not set in this UI
                        break;
                    default:
                        try
                        {
                            // The first attribute is read by position, whatever its name. Any
                            // exception, such as a missing or non-numeric attribute or a node
                            // without attributes, skips that child through continue.
                            oAttribute.Value = Convert.ToInt32(Convert.ToBoolean(Convert.ToInt16(child.Attributes[0].Value)));
                        }
                        catch
                        {
                            continue;
                        }
                        retList.Add(oAttribute);
                        break;
                }
            }

            return retList;
        }

        /// <summary>
        /// Writes a ZALDETIASecurity root with one element per attribute, each carrying its Value
        /// as an Int16 string in a "value" attribute. Any stored configurator fragments are then
        /// appended unchanged.
        /// </summary>
        private string CreateSecurityXML(ArrayList secList)
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("ZALDETIASecurity");

            //write all the attributes into the xml
            foreach (ZALDETIA.User.SecurityAttribute oAttr in secList)
            {
                writer.WriteStartElement(oAttr.Name, null);
                writer.WriteAttributeString("value", (Convert.ToInt16(oAttr.Value)).ToString());
                writer.WriteEndElement();
            }

            if (this.sConfiguratorXML != null)
            {
                writer.WriteRaw(this.sConfiguratorXML);
            }
            if (this.sConfiguratorNameValueXML != null)
            {
                writer.WriteRaw(this.sConfiguratorNameValueXML);
            }
            writer.WriteEndElement();

            // The writer buffers its output, so it is flushed and closed before the StringBuilder
            // is read.
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Copies the billing fields and the integration ID into a new ship address for the current
        /// client ID.
        /// </summary>
        private ClientShipData CopyClientBillAddress()
        {
            ClientShipData shipData = new ClientShipData();
            shipData.ClientID = m_gClientID;
            shipData.Address1 = textBillingAddress1.Text;
            shipData.Address2 = textBillingAddress2.Text;
            shipData.Address3 = textBillingAddress3.Text;
            shipData.City = textBillingCity.Text;
            shipData.Fax = textBillingFax.Text;
            shipData.Name = textBillingName.Text;
            shipData.Phone = textBillingPhone.Text;
            shipData.MobilePhone = textBillingMobilePhone.Text;
            shipData.State = textBillingState.Text;
            shipData.Zip = textBillingZip.Text;
            shipData.Country = textBillingCountry.Text;
            shipData.County = textBillCounty.Text;
            shipData.IntegrationID = textIntegrationID.Text;
            shipData.Email = txtEmail.Text;

            return shipData;
        }

        /// <summary>
        /// Yes continues only if SaveClient succeeds, No continues without saving, and Cancel
        /// leaves the form as it is. Before continuing, this form is closed and hidden, and the
        /// grouping dialog opens with this form as owner. The using block disposes the dialog after
        /// it returns.
        /// </summary>
        private void btnManageGroupings_Click(object sender, System.EventArgs e)
        {
            using (FormClientGroupingManagement CustomGroupManagement = new FormClientGroupingManagement(this.m_oAppObject, this.m_oProgrammingPoints))
            {
                DialogResult response = MessageBox.Show(Strings.EditClientSaveAndContinue, Strings.SaveClient, MessageBoxButtons.YesNoCancel);
                if (response == DialogResult.Yes)
                {
                    if (SaveClient())
                    {
                        CustomGroupManagement.Icon = this.Icon;
                        this.Close();
                        this.Visible = false;
                        CustomGroupManagement.ShowDialog(this);
                    }
                }
                else if (response == DialogResult.No)
                {
                    CustomGroupManagement.Icon = this.Icon;
                    this.Close();
                    this.Visible = false;
                    CustomGroupManagement.ShowDialog(this);
                }
            }
        }

        /// <summary>
        /// Groupings load the first time their tab is selected. The loaded flag is set only after
        /// the list is filled, so an exception leaves it false and the next selection tries again.
        /// The cursor is restored in finally either way. Rows are sorted by GroupType and show
        /// type, backend name and both integration IDs, with the grouping ID as the Tag.
        /// </summary>
        private void tabsClient_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (this.tabsClient.SelectedTab == this.tabGroupings && !this.m_bGroupingsLoaded)
            {
                Cursor.Current = Cursors.WaitCursor;

                try
                {
                    this.listViewGroupings.BeginUpdate();

                    this.listViewGroupings.Items.Clear();
                    ClientInfo newInfo = this.m_RDA.GetConfiguratorClientInfo(this.m_gClientID);
                    newInfo.Groupings.Sort(delegate (ClientGrouping lhs, ClientGrouping rhs) { return string.Compare(lhs.GroupType, rhs.GroupType); });

                    foreach (ClientGrouping grouping in newInfo.Groupings)
                    {
                        ListViewItem item = new ListViewItem(new string[] { grouping.GroupType, grouping.GroupBackendName, grouping.IntegrationID, grouping.IntegrationID2 });
                        item.Tag = grouping.ClientGroupingID;

                        this.listViewGroupings.Items.Add(item);
                    }

                    this.listViewGroupings.EndUpdate();
                    this.m_bGroupingsLoaded = true;
                }
                finally
                {
                    Cursor.Current = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Uses the same save prompt and outcomes as btnManageGroupings_Click, then closes this
        /// form and calls EditCustomGroup.
        /// </summary>
        private void listViewGroupings_DoubleClick(object sender, EventArgs e)
        {
            DialogResult response = MessageBox.Show(Strings.EditClientSaveAndContinue, Strings.SaveClient, MessageBoxButtons.YesNoCancel);
            if (response == DialogResult.Yes)
            {
                if (SaveClient())
                {
                    this.Close();
                    this.Visible = false;
                    EditCustomGroup();
                }
            }
            else if (response == DialogResult.No)
            {
                this.Close();
                this.Visible = false;
                EditCustomGroup();
            }
        }

        /// <summary>
        /// The report-type combo and its label are shown only when an actual report is chosen; the
        /// "None" entry (key -1) hides them.
        /// </summary>
        private void cbCompletionReport_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (((KeyValuePair<int, string>)cbCompletionReport.SelectedItem).Key == -1)
            {
                cbCompReportType.Visible = false;
                lblSendCompRptBy.Visible = false;
            }
            else
            {
                cbCompReportType.Visible = true;
                lblSendCompRptBy.Visible = true;
            }
        }

        /// <summary>
        /// Runs CancelForm on any close that leaves DialogResult at Cancel, whatever triggered the
        /// close.
        /// </summary>
        private void formNewClient_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            if (this.DialogResult == DialogResult.Cancel)
            {
                this.CancelForm();
            }
        }

        /// <summary>
        /// Every tab except Preferences is disabled. The Preferences tab stays enabled and only its
        /// PreferencesDisplay children are made read-only. Submit is disabled as well.
        /// </summary>
        private void MakeFormReadOnly()
        {
            foreach (TabPage p in this.tabsClient.TabPages)
            {
                if (p == tabPreferences)
                {
                    foreach (Control c in this.tabPreferences.Controls)
                    {
                        if (c is PreferencesDisplay)
                            ((PreferencesDisplay)c).MakeReadOnly();
                    }
                    continue;
                }
                p.Enabled = false;
            }
            btn_Submit.Enabled = false;
        }

        /// <summary>
        /// Detaches TaxLostFocus from both tax boxes before the designer components are disposed.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                this.textTax1.LostFocus -= new EventHandler(this.TaxLostFocus);
                this.textTax2.LostFocus -= new EventHandler(this.TaxLostFocus);

                if (this.components != null)
                    this.components.Dispose();
            }
            base.Dispose(disposing);
        }

    }
}
