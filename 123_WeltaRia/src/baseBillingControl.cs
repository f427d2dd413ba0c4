/*
 * Provides a WinForms user control that shows, edits and serializes the billing address of a
 * quotation. UpdateQuoteHeader fills it from a saved BillingAddress XML fragment, or from the
 * client's billing record in the data layer when no fragment exists. GenerateBillingXML writes the
 * fields back out and copies trimmed, length-capped values into the quote object. Configuration
 * entries and the user's security rights decide which panels are shown and editable, and the
 * address boxes stay locked until the modify check box is ticked. A loading flag and a
 * once-per-load dirty flag make edits raise QuoteSetDirty a single time and never while the
 * control fills itself. AppObject, UserObject, ClientID and Quote need to be set before a load.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;

using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration;
using WeltaRia;
using System.Xml;

namespace WeltaRia
{
	/// <summary>
	/// Billing address panel hosted inside a quote header; it owns the text boxes and reports
	/// changes back through its two events.
	/// </summary>
	internal class baseBillingControl : UserControl
	{
		#region Class Variables
        /// <summary>
        /// User whose ValidateSecurity("OverRideBillingAddress") result lets LoadDefaults show and
        /// enable the address-override controls; when null, those controls follow the configuration
        /// alone.
        /// </summary>
        private ZALDETIA.User.clsUser m_oUser;
        /// <summary>
        /// Client whose billing record LoadBillingAddress fetches; QuoteClosed resets it to
        /// Guid.Empty.
        /// </summary>
        private System.Guid m_gClientID;
        /// <summary>
        /// Error list handed out by Errors; both validation methods clear it before returning.
        /// </summary>
        private QuoteHeaderErrorList m_alErrors;
        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Integration identifier that has no text box; it is read from the XML or the client
        /// record, written back into the XML and the quote, and cleared to an empty string by
        /// QuoteClosed.
        /// </summary>
        private string m_sIntegrationID;
        /// <summary>
        /// True while UpdateQuoteHeader fills the fields, so TextChanged and CheckedChanged
        /// handlers neither raise QuoteSetDirty nor reload the client address.
        /// </summary>
        private bool m_bLoading;
        /// <summary>
        /// Set once QuoteSetDirty has been raised and reset at the start of each UpdateQuoteHeader,
        /// so the event fires at most once per loaded quote.
        /// </summary>
        private bool m_bAlreadyDirty;
        /// <summary>
        /// Quote object that GenerateBillingXML updates alongside the XML; cleared by QuoteClosed.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote;

        /// <summary>
        /// Name prefixes that SetDefaultsForCustomFields joins with a field number 1 to 3 to find
        /// pnlCustomN, lblCustomN and txtCustomN by control name.
        /// </summary>
        private const string CUSTOM_PANEL_NAME = "pnlCustom";
        private const string CUSTOM_LABEL_NAME = "lblCustom";
        private const string CUSTOM_TEXTBOX_NAME = "txtCustom";

        private System.ComponentModel.Container components;
        private TextBox textFax;
        private System.Windows.Forms.TextBox textPhone;
        private System.Windows.Forms.TextBox textZip;
        private System.Windows.Forms.TextBox textState;
        private System.Windows.Forms.TextBox textCity;
        private System.Windows.Forms.TextBox textAddr3;
        private System.Windows.Forms.TextBox textAddr2;
        private System.Windows.Forms.TextBox textAddr1;
        private System.Windows.Forms.TextBox textName;
        private System.Windows.Forms.Label lblFax;
        private System.Windows.Forms.Label lblPhone;
        private System.Windows.Forms.Label lblZip;
        private System.Windows.Forms.Label lblState;
        private System.Windows.Forms.Label lblCity;
        private System.Windows.Forms.Label lblAddress3;
        private System.Windows.Forms.Label lblAddress2;
        private System.Windows.Forms.Label lblAddress1;
        private System.Windows.Forms.Label lblName;
        private System.Windows.Forms.Label lblInstructions;
        private System.Windows.Forms.RichTextBox rtxtInstructions;
        private TextBox txtCountry;
        private Label lblCountry;
        private Panel pnlInstructions;
        private Panel pnlBilling;
        private Panel pnlCustom3;
        private TextBox txtCustom3;
        private Label lblCustom3;
        private Panel pnlCustom2;
        private TextBox txtCustom2;
        private Label lblCustom2;
        private Panel pnlCustom1;
        private Label lblCustom1;
        private TextBox txtCustom1;
        private TextBox txtCounty;
        private Label lblCounty;
        private Panel pnlChangeAddress;
        private Button btnLoadAddress;
        private CheckBox chkModify;
        private Button buttonCopyFromShipping;
        private TextBox txtEmail;
        private Label lblEmail;
        private TextBox txtMobile;
        private Label lblMobile;
        #endregion

        #region Events and Delegates
        /// <summary>
        /// Raised the first time the user changes anything after a load, through any of the
        /// handlers below.
        /// </summary>
        public delegate void OnQuoteSetDirtyHandler();

        /// <summary>
        /// Event for when the Quote is dirty
        /// </summary>
        public event OnQuoteSetDirtyHandler QuoteSetDirty;

        /// <summary>
        /// Raised by the copy-from-shipping button; the host supplies the shipping address, for
        /// example through populateBillingControl.
        /// </summary>
        public delegate void OnCopyFromShippingClick();

        /// <summary>
        /// Event for when copying from the shipping address is requested
        /// </summary>
        public event OnCopyFromShippingClick CopyFromShipping;

        #endregion

        #region Constructors

        /// <summary>
        /// Constructor
        /// </summary>
        public  baseBillingControl()
		{
			// This call is required by the Windows Form Designer.
			InitializeComponent();
            // The error list exists from construction, so Errors is never null even before a load.
            m_alErrors = new QuoteHeaderErrorList();

            m_bLoading = false;
            m_bAlreadyDirty = false;
		}
        #endregion

        #region Public Methods

        /// <summary>
        /// Write-only; LoadDefaults reads AppConfig and LoadBillingAddress reads DataAccess from
        /// this object.
        /// </summary>
        public clsApplicationObject AppObject
        {
            set { m_oAppObject = value; }
        }

        /// <summary>
        /// access to errors
        /// </summary>
        /// <returns></returns>
        public QuoteHeaderErrorList Errors
        {
            get { return m_alErrors; }
        }

        /// <summary>
        /// access to IntegrationID
        /// </summary>
        /// <returns></returns>
        public string IntegrationID
        {
            // Null until a load supplies it, and an empty string after QuoteClosed.
            get { return m_sIntegrationID; }
        }


        /// <summary>
        /// Clears earlier errors and reports success in every case; the line item list is not
        /// examined here.
        /// </summary>
        public bool ValidateSave( ArrayList LineItemMaster )
        {
            m_alErrors.Clear();
            return true;
        }


        /// <summary>
        /// Same behaviour as ValidateSave: errors are cleared and true is returned whatever the
        /// line items hold.
        /// </summary>
        public bool ValidateSubmit( ArrayList LineItemMaster )
        {
            m_alErrors.Clear();
            return true;
        }


        /// <summary>
        /// gets the addresss from xml
        /// </summary>
        /// <param name="BillingNode"></param>
        /// <returns></returns>
        public void UpdateQuoteHeader (XmlNode BillingNode)
        {
            // The loading flag has to be raised before LoadDefaults, because clearing the boxes
            // and unchecking chkModify fire their change handlers; without it a plain load would
            // mark the quote dirty and reload the client address.
            m_bLoading = true;
            m_bAlreadyDirty = false;

            // Defaults run first so that any field missing from the XML or the client record ends
            // up blank rather than keeping the previous quote's value.
            LoadDefaults();

            // A null node or a Billing node without children is treated as no saved billing, and
            // the client's record is used instead.
            if (BillingNode != null && BillingNode.ChildNodes.Count > 0)
            {
                // all the address nodes are in the Billing node.
                LoadBillingXML(BillingNode);
            }
            else
            {
                //	set the billing to match the client		
                LoadBillingAddress();
            }
            // Only after this point do user edits count as changes.
            m_bLoading = false;
        }

        
        /// <summary>
        /// Update the Quote Header (BaseBilling) xml on save
        /// </summary>
        /// <param name="myXmlTextWriter"></param>
        /// <returns></returns>
        public void GenerateBillingXML (XmlWriter myXmlTextWriter)
        {
            // Every child element stores its text in a single Value attribute; LoadBillingXML
            // reads that attribute by position, so the attribute order written here is part of the
            // format.
            myXmlTextWriter.WriteStartElement("BillingAddress");
            myXmlTextWriter.WriteStartElement("name", null);
            myXmlTextWriter.WriteAttributeString("Value", textName.Text);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("address1", null);
            myXmlTextWriter.WriteAttributeString("Value", textAddr1.Text);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("address2", null);
            myXmlTextWriter.WriteAttributeString("Value", textAddr2.Text);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("address3", null);
            myXmlTextWriter.WriteAttributeString("Value", textAddr3.Text);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("city", null);
            myXmlTextWriter.WriteAttributeString("Value", textCity.Text);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("state", null);
            myXmlTextWriter.WriteAttributeString("Value", textState.Text);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("zip", null);
            myXmlTextWriter.WriteAttributeString("Value", textZip.Text);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("county", null);
            myXmlTextWriter.WriteAttributeString("Value", txtCounty.Text);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("country", null);
            myXmlTextWriter.WriteAttributeString("Value", txtCountry.Text);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("phone", null);
            myXmlTextWriter.WriteAttributeString("Value", textPhone.Text);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("mobilephone", null);
            myXmlTextWriter.WriteAttributeString("Value", txtMobile.Text);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("email", null);
            myXmlTextWriter.WriteAttributeString("Value", txtEmail.Text);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("fax", null);
            myXmlTextWriter.WriteAttributeString("Value", textFax.Text);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("integrationid", null);
            myXmlTextWriter.WriteAttributeString("Value", m_sIntegrationID);
            myXmlTextWriter.WriteEndElement();
            // Custom fields write Name before Value, which is why LoadBillingXML reads them with
            // attribute index 1 and the plain fields with index 0.
            myXmlTextWriter.WriteStartElement("CustomField1", null);
            myXmlTextWriter.WriteAttributeString("Name", lblCustom1.Text);
            myXmlTextWriter.WriteAttributeString("Value", txtCustom1.Text);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("CustomField2", null);
            myXmlTextWriter.WriteAttributeString("Name", lblCustom2.Text);
            myXmlTextWriter.WriteAttributeString("Value", txtCustom2.Text);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("CustomField3", null);
            myXmlTextWriter.WriteAttributeString("Name", lblCustom3.Text);
            myXmlTextWriter.WriteAttributeString("Value", txtCustom3.Text);
            myXmlTextWriter.WriteEndElement();
            // Instructions are stored as element text, not as an attribute, so line breaks from
            // the rich text box survive and LoadBillingXML reads them back through InnerText.
            myXmlTextWriter.WriteStartElement("Instructions", null);
            myXmlTextWriter.WriteString(rtxtInstructions.Text);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ModifyAddress", null);
            // bool.ToString gives "True" or "False", which Boolean.Parse in LoadBillingXML accepts
            // on reload.
            myXmlTextWriter.WriteAttributeString("Value", chkModify.Checked.ToString());
            myXmlTextWriter.WriteEndElement();
            // Closes the BillingAddress element opened at the top of the method.
            myXmlTextWriter.WriteEndElement();


            if (m_oQuote != null)  // In rare instances this may be null
            {
                // Update the Billing Info in the quote object
                string sTemp = textName.Text.Trim();
                // Each value is trimmed first and then cut to the quote field's limit: 100
                // characters for name, address lines, custom fields and instructions, and 50 for
                // the rest. For example, a name of 120 characters after trimming keeps its first
                // 100, while a 40-character city is stored unchanged.
                m_oQuote.QuoteBillingInfo.Name = sTemp.Length > 100 ? sTemp.Substring(0, 100) : sTemp;
                sTemp = textAddr1.Text.Trim();
                m_oQuote.QuoteBillingInfo.Address1 = sTemp.Length > 100 ? sTemp.Substring(0, 100) : sTemp;
                sTemp = textAddr2.Text.Trim();
                m_oQuote.QuoteBillingInfo.Address2 = sTemp.Length > 100 ? sTemp.Substring(0, 100) : sTemp;
                sTemp = textAddr3.Text.Trim();
                m_oQuote.QuoteBillingInfo.Address3 = sTemp.Length > 100 ? sTemp.Substring(0, 100) : sTemp;
                sTemp = textCity.Text.Trim();
                m_oQuote.QuoteBillingInfo.City = sTemp.Length > 50 ? sTemp.Substring(0, 50) : sTemp;
                sTemp = txtCounty.Text.Trim();
                m_oQuote.QuoteBillingInfo.County = sTemp.Length > 50 ? sTemp.Substring(0, 50) : sTemp;
                sTemp = textState.Text.Trim();
                m_oQuote.QuoteBillingInfo.State = sTemp.Length > 50 ? sTemp.Substring(0, 50) : sTemp;
                sTemp = txtCountry.Text.Trim();
                m_oQuote.QuoteBillingInfo.Country = sTemp.Length > 50 ? sTemp.Substring(0, 50) : sTemp;
                sTemp = textZip.Text.Trim();
                m_oQuote.QuoteBillingInfo.PostalCode = sTemp.Length > 50 ? sTemp.Substring(0, 50) : sTemp;
                sTemp = textPhone.Text.Trim();
                m_oQuote.QuoteBillingInfo.Phone = sTemp.Length > 50 ? sTemp.Substring(0, 50) : sTemp;
                sTemp = txtMobile.Text.Trim();
                m_oQuote.QuoteBillingInfo.MobilePhone = sTemp.Length > 50 ? sTemp.Substring(0, 50) : sTemp;
                sTemp = txtEmail.Text.Trim();
                m_oQuote.QuoteBillingInfo.Email = sTemp.Length > 50 ? sTemp.Substring(0, 50) : sTemp;
                sTemp = textFax.Text.Trim();
                m_oQuote.QuoteBillingInfo.Fax = sTemp.Length > 50 ? sTemp.Substring(0, 50) : sTemp;
                sTemp = txtCustom1.Text.Trim();
                m_oQuote.QuoteBillingInfo.CustomField1 = sTemp.Length > 100 ? sTemp.Substring(0, 100) : sTemp;
                sTemp = txtCustom2.Text.Trim();
                m_oQuote.QuoteBillingInfo.CustomField2 = sTemp.Length > 100 ? sTemp.Substring(0, 100) : sTemp;
                sTemp = txtCustom3.Text.Trim();
                m_oQuote.QuoteBillingInfo.CustomField3 = sTemp.Length > 100 ? sTemp.Substring(0, 100) : sTemp;
                sTemp = rtxtInstructions.Text.Trim();
                // The quote keeps only the first 100 characters of the instructions, while the XML
                // above holds the full untrimmed text.
                m_oQuote.QuoteBillingInfo.Instructions = sTemp.Length > 100 ? sTemp.Substring(0, 100) : sTemp;


                // Guarded because the ID stays null until a load has supplied it.
                if (m_sIntegrationID != null)
                {
                    m_oQuote.QuoteBillingInfo.IntegrationID = m_sIntegrationID.Length > 100 ? m_sIntegrationID.Substring(0, 100) : m_sIntegrationID;
                }

                // Records whether the user overrode the client's billing address.
                m_oQuote.QuoteBillingInfo.AddressOverride = chkModify.Checked;
            }
        }


		public ZALDETIA.User.clsUser UserObject
		{
			set{m_oUser = value;}
		}

		public Guid ClientID
		{
			set{m_gClientID = value;}
		}

        public ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote
        {
            set { m_oQuote = value; }
        }

        /// <summary>
        /// Clears the per-quote state and blanks the form, leaving it ready for the next
        /// UpdateQuoteHeader.
        /// </summary>
        public void QuoteClosed()
        {
            m_gClientID = Guid.Empty;
            m_sIntegrationID = "";
            m_oQuote = null;

            LoadDefaults();
        }

        /// <summary>
        /// fills the billing fields from a temporary address
        /// </summary>
        /// <param name="oTempAddressObject"></param>
        public void populateBillingControl(TempAddressObject oTempAddressObject)
        {
            // A null object leaves every field as it is.
            if (oTempAddressObject != null)
            {
                // Each assignment fires TextChanged, so outside a load the first one that changes
                // a box marks the quote dirty.
                textName.Text = oTempAddressObject.Name;
                textAddr1.Text = oTempAddressObject.Address1;
                textAddr2.Text = oTempAddressObject.Address2;
                textAddr3.Text = oTempAddressObject.Address3;
                textCity.Text = oTempAddressObject.City;
                textState.Text = oTempAddressObject.State;
                textZip.Text = oTempAddressObject.Zip;
                txtCounty.Text = oTempAddressObject.County;
                txtCountry.Text = oTempAddressObject.Country;
                textPhone.Text = oTempAddressObject.Phone;
                txtMobile.Text = oTempAddressObject.MobilePhone;
                txtEmail.Text = oTempAddressObject.Email;
                textFax.Text = oTempAddressObject.Fax;
                // The custom fields are blanked rather than copied, and the instructions box is
                // left untouched.
                txtCustom1.Text = "";
                txtCustom2.Text = "";
                txtCustom3.Text = "";
            }
        }

        public void SetReadOnly(bool ReadOnly)
        {
            // Disabling the control disables every child control too, whatever SetBillingEnabled
            // or the configuration chose.
            this.Enabled = !ReadOnly;
        }

		#endregion

		#region Private Methods

        /// <summary>
        /// gets the addresss from the XML
        /// </summary>
        /// <param name="BillingNode"></param>
        /// <returns></returns>
        private void LoadBillingXML(XmlNode BillingNode)
        {
            //go to the first Element node
            XmlNode baseBillingNode = null;
            // The BillingAddress element is taken as the first element child, skipping whitespace,
            // comment or other non-element nodes that may come before it.
            foreach (XmlNode node in BillingNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    baseBillingNode = node;
                    break;
                }
            }

            XmlNode curNode;
            // set the company name
            curNode = baseBillingNode.SelectSingleNode("name");
            textName.Text = GetAttrValue(curNode, 0);

            // set the address1
            curNode = baseBillingNode.SelectSingleNode("address1");
            textAddr1.Text = GetAttrValue(curNode,0);

            // set the address2
            curNode = baseBillingNode.SelectSingleNode("address2");
            textAddr2.Text = GetAttrValue(curNode,0);

            //set the address3
            curNode = baseBillingNode.SelectSingleNode("address3");
            if (curNode != null)
            {
                textAddr3.Text = GetAttrValue(curNode, 0);
            }

            // set the city
            curNode = baseBillingNode.SelectSingleNode("city");
            textCity.Text = GetAttrValue(curNode,0);

            // set the state
            curNode = baseBillingNode.SelectSingleNode("state");
            textState.Text = GetAttrValue(curNode,0);

            // set the zip
            curNode = baseBillingNode.SelectSingleNode("zip");
            textZip.Text = GetAttrValue(curNode,0);

            // set the county
            curNode = baseBillingNode.SelectSingleNode("county");
            if (curNode != null)
            {
                txtCounty.Text = GetAttrValue(curNode,0);
            }

            // set the country
            curNode = baseBillingNode.SelectSingleNode("country");
            if (curNode != null)
            {
                txtCountry.Text = GetAttrValue(curNode,0);
            }

            // set the phone
            curNode = baseBillingNode.SelectSingleNode("phone");
            textPhone.Text = GetAttrValue(curNode,0);

            // set the mobile phone
            curNode = baseBillingNode.SelectSingleNode("mobilephone");
            if (curNode != null)
            {
                txtMobile.Text = GetAttrValue(curNode,0);
            }

            // set the email
            curNode = baseBillingNode.SelectSingleNode("email");
            if (curNode != null)
            {
                txtEmail.Text = GetAttrValue(curNode,0);
            }

            // set the fax
            curNode = baseBillingNode.SelectSingleNode("fax");
            textFax.Text = GetAttrValue(curNode,0);

           // set the integrationid
            curNode = baseBillingNode.SelectSingleNode("integrationid");
            m_sIntegrationID = GetAttrValue(curNode,0);

            // set the CustomField1
            curNode = baseBillingNode.SelectSingleNode("CustomField1");
            if (curNode != null)
            {
                // Index 1 is the Value attribute because GenerateBillingXML writes Name first.
                txtCustom1.Text = GetAttrValue(curNode,1);
            }
 
            // set the CustomField2
            curNode = baseBillingNode.SelectSingleNode("CustomField2");
            if (curNode != null)
            {
                txtCustom2.Text = GetAttrValue(curNode,1);
            }
 
            // set the CustomField3
            curNode = baseBillingNode.SelectSingleNode("CustomField3");
            if (curNode != null)
            {
                txtCustom3.Text = GetAttrValue(curNode,1);
            }
 
            // set the Instructions
            curNode = baseBillingNode.SelectSingleNode("Instructions");
            if (curNode != null)
            {
                rtxtInstructions.Text = curNode.InnerText;
            }
            // set the ModifyAddress
            curNode = baseBillingNode.SelectSingleNode("ModifyAddress");
            if (curNode != null)
            {
                // Parses "True" or "False" as written by GenerateBillingXML. During a load the
                // resulting CheckedChanged only toggles whether the boxes are editable, since the
                // loading flag blocks the reload and the dirty event.
                chkModify.Checked = Boolean.Parse(GetAttrValue(curNode, 0));
            }

        }

		private void LoadBillingAddress()
		{
			// Uses the current ClientID, so it must be set before any path that reaches this
			// method.
			DataSet dsClientBillingInfo = m_oAppObject.DataAccess.GetClientBilling2(m_gClientID);
			DisplayBillingAddress( dsClientBillingInfo );
        }
		
		/// <summary>
		/// display address
		/// </summary>
		/// <param name="dsData"></param>
		/// <returns></returns>
		private void DisplayBillingAddress (DataSet dsData)
		{
			// get the name out of the dataset
			if (dsData.Tables[0].Rows.Count > 0)
			{
				// Only the first row of the first table is used; when the table has no rows
				// nothing is written and the fields keep whatever the caller cleared them to. Each
				// column is copied only when not DBNull.
				if (dsData.Tables[0].Rows[0].IsNull("BillName") == false)
				{
					this.textName.Text = (string)dsData.Tables[0].Rows[0]["BillName"];
				}
				// get the 1st address out of the dataset
				if (dsData.Tables[0].Rows[0].IsNull("BillAddress1") == false)
				{
					this.textAddr1.Text = (string)dsData.Tables[0].Rows[0]["BillAddress1"];
				}
                // get the 2nd address out of the dataset
				if (dsData.Tables[0].Rows[0].IsNull("BillAddress2") == false)
				{
					this.textAddr2.Text = (string)dsData.Tables[0].Rows[0]["BillAddress2"];
				}
                // get the 3rd address out of the dataset
				if (dsData.Tables[0].Rows[0].IsNull("BillAddress3") == false)
				{
					this.textAddr3.Text = (string)dsData.Tables[0].Rows[0]["BillAddress3"];
				}
                // get the city out of the dataset
				if (dsData.Tables[0].Rows[0].IsNull("BillCity") == false)
				{
					this.textCity.Text = (string)dsData.Tables[0].Rows[0]["BillCity"];
				}

                // get the State (Or County) out of the dataset
				if (dsData.Tables[0].Rows[0].IsNull("BillState") == false)
				{
					this.textState.Text = (string)dsData.Tables[0].Rows[0]["BillState"];
				}

                // get the postal code (or zip) out of the dataset
				if (dsData.Tables[0].Rows[0].IsNull("BillZip") == false)
				{
					this.textZip.Text = (string)dsData.Tables[0].Rows[0]["BillZip"];
				}

                // get the county out of the dataset
                if (dsData.Tables[0].Rows[0].IsNull("BillCounty") == false)
                {
                    // County and country are converted with ToString rather than cast, so a
                    // non-string column type does not fail here.
                    this.txtCounty.Text = dsData.Tables[0].Rows[0]["BillCounty"].ToString();
                }


                // get the country out of the dataset
                if (dsData.Tables[0].Rows[0].IsNull("BillCountry") == false)
                {
                    this.txtCountry.Text = dsData.Tables[0].Rows[0]["BillCountry"].ToString();
                }


                // get the phone out of the dataset
                // a 10 digit number is formatted as (xxx)xxx-xxxx, anything else is shown as stored
               if (dsData.Tables[0].Rows[0].IsNull("BillPhone") == false)
               {
                   string formattedPhone = (string)dsData.Tables[0].Rows[0]["BillPhone"];
                   // Exactly ten characters are split 3-3-4, so "1234567890" shows as
                   // "(123)456-7890"; a nine-character value or one that is already formatted is
                   // shown unchanged.
                   if (formattedPhone.Length == 10)
                   {
                       this.textPhone.Text = "(" + formattedPhone.Substring(0, 3) + ")" + formattedPhone.Substring(3, 3) + "-" + formattedPhone.Substring(6, 4);
                   }
                   else
                       this.textPhone.Text = formattedPhone;
               }

                // get the mobile phone out of the dataset
                // a 10 digit number is formatted as (xxx)xxx-xxxx, anything else is shown as stored
               if (dsData.Tables[0].Rows[0].IsNull("BillMobilePhone") == false)
               {
                   string formattedPhone = (string)dsData.Tables[0].Rows[0]["BillMobilePhone"];
                   if (formattedPhone.Length == 10)
                   {
                       txtMobile.Text = string.Format("({0}){1}-{2}", formattedPhone.Substring(0, 3), formattedPhone.Substring(3, 3), formattedPhone.Substring(6, 4));
                   }
                   else
                       this.txtMobile.Text = formattedPhone;
               }

                // get the email out of the dataset
                if (dsData.Tables[0].Rows[0].IsNull("Email") == false)
                {
                    this.txtEmail.Text = (string)dsData.Tables[0].Rows[0]["Email"];
                }

                // get the fax out of the dataset
                // a 10 digit number is formatted as (xxx)xxx-xxxx, anything else is shown as stored
                if (dsData.Tables[0].Rows[0].IsNull("BillFax") == false)
                {
                    string formattedFax = (string)dsData.Tables[0].Rows[0]["BillFax"];
                    if (formattedFax.Length == 10)
                    {
                        this.textFax.Text = "(" + formattedFax.Substring(0, 3) + ")" + formattedFax.Substring(3, 3) + "-" + formattedFax.Substring(6, 4);
                    }
                    else
                        this.textFax.Text = formattedFax;
                }

   			   // get the IntegrationID out of the dataset
				if (dsData.Tables[0].Rows[0].IsNull("IntegrationID") == false)
				{
					// Left unchanged when the column is DBNull, so an ID from an earlier load
					// would remain.
					m_sIntegrationID = (string)dsData.Tables[0].Rows[0]["IntegrationID"];
				}

                try
                {
                    // The text box's Tag holds the database column name set by
                    // SetDefaultsForCustomFields; with no Tag or an empty one the field is
                    // skipped.
                    if (txtCustom1.Tag != null && txtCustom1.Tag.ToString().Length > 0 &&
                        dsData.Tables[0].Rows[0].IsNull(txtCustom1.Tag.ToString()) == false)
                    {
                        txtCustom1.Text = dsData.Tables[0].Rows[0][txtCustom1.Tag.ToString()].ToString();
                    }
                }
                catch{} //errors for invalid field name

                try
                {
                    if (txtCustom2.Tag != null && txtCustom2.Tag.ToString().Length > 0 &&
                        dsData.Tables[0].Rows[0].IsNull(txtCustom2.Tag.ToString()) == false)
                    {
                        txtCustom2.Text = dsData.Tables[0].Rows[0][txtCustom2.Tag.ToString()].ToString();
                    }
                }
                catch { } //errors for invalid field name

                try
                {
                    if (txtCustom3.Tag != null && txtCustom3.Tag.ToString().Length > 0 &&
                    dsData.Tables[0].Rows[0].IsNull(txtCustom3.Tag.ToString()) == false)
                    {
                        txtCustom3.Text = dsData.Tables[0].Rows[0][txtCustom3.Tag.ToString()].ToString();
                    }
                }
                catch { } //errors for invalid field name
			}
		}

        private string GetAttrValue(XmlNode node, int Count)
        {
            // Reads the attribute by position, not by name, so the attribute order must match what
            // GenerateBillingXML writes; a node with fewer attributes than the index throws.
            return node.Attributes.Item(Count).Value;
        }

        private void LoadDefaults()
        {
            // Passing true also clears the custom fields and instructions, so nothing from the
            // previous quote carries over.
            ClearBillingData(true);
            // Locks the address boxes; they are unlocked again only by ticking chkModify.
            SetBillingEnabled(false);
            // Visibility comes from configuration here, while being enabled depends on the
            // security check below, which runs after SetBillingEnabled has disabled the button.
            buttonCopyFromShipping.Visible = m_oAppObject.AppConfig.AllowCopyBillingInfoFromShippingInfo;

            // Runs before the security check, so a user with the override right gets the
            // change-address panel shown and enabled even when the ModifyBillingFields entry hides
            // it.
            SetDefaultsFromConfig();

            // Unchecking fires CheckedChanged, which locks the boxes and, if no load is in
            // progress, reloads the client address.
            chkModify.Checked = false;

            //allow changing billing info
            if (m_oUser != null && m_oUser.ValidateSecurity("OverRideBillingAddress"))
            {
                pnlChangeAddress.Visible = true;
                chkModify.Visible = true;
                chkModify.Enabled = true;
                btnLoadAddress.Visible = true;
                btnLoadAddress.Enabled = true;
                buttonCopyFromShipping.Enabled = true;
            }
            else
            {
                buttonCopyFromShipping.Enabled = false;
            }
        }

        /// <summary>
        /// Passing false keeps the custom fields and instructions, which is how the address reload
        /// paths preserve them.
        /// </summary>
        private void ClearBillingData(bool bIncludeCustomData)
        {
            textName.Clear();
            textAddr1.Clear();
            textAddr2.Clear();
            textAddr3.Clear();			
            textCity.Clear();
            textState.Clear();
            textZip.Clear();
            textPhone.Clear();
            txtMobile.Clear();
            txtEmail.Clear();
            textFax.Clear();
            txtCounty.Clear();
            txtCountry.Clear();
            if (bIncludeCustomData)
            {
                txtCustom1.Clear();
                txtCustom2.Clear();
                txtCustom3.Clear();
                rtxtInstructions.Clear();
            }
        }

        private void SetBillingEnabled(bool bEnabled)
        {
            textName.Enabled=bEnabled;
            textAddr1.Enabled=bEnabled;
            textAddr2.Enabled=bEnabled;
            textAddr3.Enabled=bEnabled;			
            textCity.Enabled=bEnabled;
            textState.Enabled=bEnabled;
            textZip.Enabled=bEnabled;
            txtCounty.Enabled = bEnabled;
            txtCountry.Enabled = bEnabled;
            textPhone.Enabled=bEnabled;
            txtEmail.Enabled = bEnabled;
            txtMobile.Enabled = bEnabled;
            textFax.Enabled=bEnabled;
            // The copy button follows the address boxes, so it is enabled only while they are
            // editable, unless LoadDefaults enables it later for a user with the override right.
            buttonCopyFromShipping.Enabled = bEnabled;

        }

        private void SetDefaultsFromConfig()
        {
            // Without an application object nothing is configured and every control keeps its
            // designer settings.
            if (m_oAppObject != null)
            {
                BaseQuoteHeaderField oConfigVar = null;

                //Billing Instructions is the rich text box because we need to have it do more than one line.
                //Don't move to SetDefaultsForCustomFields
                if (m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues
                    .TryGetValue("BillingInstructions", out oConfigVar))
                {
                    // && binds tighter than ||, so the section shows when VisibleToAllUsers is
                    // true, or when Visible is true and the user is a manufacturer user. For
                    // example, Visible true, a non-manufacturer user and VisibleToAllUsers false
                    // hides it.
                    if (oConfigVar.Visible && m_oAppObject.User.Manufacturer || oConfigVar.VisibleToAllUsers)
                    {
                        this.pnlInstructions.Visible = true;
                        this.lblInstructions.Visible = true;
                        this.rtxtInstructions.Visible = true;
                    }
                    else
                    {
                        this.pnlInstructions.Visible = false;
                        this.lblInstructions.Visible = false;
                        this.rtxtInstructions.Visible = false;
                    }

                    // Read-only applies to everyone when ReadOnly is set, and only to
                    // non-manufacturer users when ReadOnlyExternal is set.
                    if (oConfigVar.ReadOnly || ((oConfigVar.ReadOnlyExternal == true) && 
                        (m_oAppObject.User.Manufacturer == false)))
                    {
                        this.rtxtInstructions.Enabled = false;
                    }
                    else
                    {
                        this.rtxtInstructions.Enabled = true;
                    }

                    // An empty configured name keeps the label text from the designer resources.
                    if (oConfigVar.Name.Length > 0)
                    {
                        lblInstructions.Text = oConfigVar.Name;
                    }
                 }

                // Each TryGetValue overwrites oConfigVar, and a failed lookup leaves it null,
                // which SetDefaultsForCustomFields would not receive anyway because the call is
                // skipped.
                oConfigVar = null;
                if (m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues
                    .TryGetValue("BillingCustomField1", out oConfigVar))
                {
                    SetDefaultsForCustomFields(oConfigVar, 1);
                }

                if (m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues
                    .TryGetValue("BillingCustomField2", out oConfigVar))
                {
                    SetDefaultsForCustomFields(oConfigVar, 2);
                }

                if (m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues
                    .TryGetValue("BillingCustomField3", out oConfigVar))
                {
                    SetDefaultsForCustomFields(oConfigVar, 3);
                }

                oConfigVar = null;
                if (m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues
                    .TryGetValue("ModifyBillingFields", out oConfigVar))
                {
                    // Uses the same visibility rule as the instructions; this only sets the
                    // starting state, since LoadDefaults can still show and enable these controls
                    // for a user with the override right.
                    if (oConfigVar.Visible && m_oAppObject.User.Manufacturer || oConfigVar.VisibleToAllUsers)
                    {
                        this.pnlChangeAddress.Visible = true;
                        this.chkModify.Visible = true;
                        this.btnLoadAddress.Visible = true;
                        this.chkModify.Enabled = true;
                        this.btnLoadAddress.Enabled = true;
                    }
                    else
                    {
                        this.pnlChangeAddress.Visible = false;
                        this.chkModify.Visible = false;
                        this.btnLoadAddress.Visible = false;
                        this.chkModify.Enabled = false;
                        this.btnLoadAddress.Enabled = false;
                    }

                    // Only disables and never re-enables, so a read-only entry overrides the
                    // enabling just above.
                    if ((oConfigVar.ReadOnly == true) || ((oConfigVar.ReadOnlyExternal == true) && 
                        (m_oAppObject.User.Manufacturer == false)))
                    {
                        this.chkModify.Enabled = false;
                        this.btnLoadAddress.Enabled = false;
                    }

                    if (oConfigVar.Name.Length > 0)
                    {
                        chkModify.Text = oConfigVar.Name;
                    }
                }

                //State can be named Province
                if (m_oAppObject.AppConfig.SystemNameStateName != "")
                {
                    lblState.Text = m_oAppObject.AppConfig.SystemNameStateName + ":";
                }

                //Zip can be named PostalCode
                if (m_oAppObject.AppConfig.SystemNameZipName != "")
                {
                    lblZip.Text = m_oAppObject.AppConfig.SystemNameZipName + ":";
                }
            }
        }

        private void SetDefaultsForCustomFields(BaseQuoteHeaderField oCustomField, int iFieldNumber)
        {
            if (oCustomField != null)
            {
                // The panels are direct children of this control while the label and text box sit
                // inside their panel, so the lookups go through this.Controls and then
                // pnlCustom.Controls by name, for example "pnlCustom2" and then "txtCustom2".
                Panel pnlCustom = (Panel)this.Controls[CUSTOM_PANEL_NAME + iFieldNumber.ToString()];
                Label lblCustom = (Label)pnlCustom.Controls[CUSTOM_LABEL_NAME + iFieldNumber.ToString()];
                TextBox txtCustom = (TextBox)pnlCustom.Controls[CUSTOM_TEXTBOX_NAME + iFieldNumber.ToString()];

                // Visibility is decided for the whole panel, so the label and text box show or
                // hide together.
                if (oCustomField.Visible && m_oAppObject.User.Manufacturer || oCustomField.VisibleToAllUsers)
                {
                    pnlCustom.Visible = true;
                }
                else
                {
                    pnlCustom.Visible = false;
                }

                    if (oCustomField.ReadOnly || ((oCustomField.ReadOnlyExternal == true) && 
                        (m_oAppObject.User.Manufacturer == false)))
                {
                    txtCustom.Enabled = false;
                }
                else
                {
                    txtCustom.Enabled = true;
                }

                 if (oCustomField.Name.Length > 0)
                {
                    lblCustom.Text = oCustomField.Name;
                }

                // Storing the column name in Tag is what lets DisplayBillingAddress fill this
                // field from the client record; with an empty name the Tag keeps its previous
                // value.
                if (oCustomField.DatabaseFieldName.Length > 0)
                {
                    txtCustom.Tag = oCustomField.DatabaseFieldName;
                }
            }
        }

		#endregion

		#region Event Handlers

        /// <summary>
        /// Reloads the client's address over the address fields while keeping the custom fields and
        /// instructions, then marks the quote dirty once.
        /// </summary>
        private void btnLoadAddress_Click(object sender, System.EventArgs e)
        {
            ClearBillingData(false);
            LoadBillingAddress();
            if (QuoteSetDirty != null && !m_bAlreadyDirty)
            {
                QuoteSetDirty();
                m_bAlreadyDirty = true;
            }
        }

        /// <summary>
        /// Ticking unlocks the address boxes only if the check box is enabled; unticking locks them
        /// again and, outside a load, discards manual edits by reloading the client address.
        /// </summary>
        private void chkModify_CheckedChanged(object sender, System.EventArgs e)
        {
            if (chkModify.Checked && chkModify.Enabled)
            {
                SetBillingEnabled(true);
            }
            else
            {
                SetBillingEnabled(false);

                if (!m_bLoading)
                {
                    ClearBillingData(false);
                    LoadBillingAddress();
                }
            }

            // Raised both when ticking and unticking, because each changes what is saved.
            if (!m_bLoading && !m_bAlreadyDirty)
            {
                QuoteSetDirty();
                m_bAlreadyDirty = true;
            }
        }

        /// <summary>
        /// Shared TextChanged handler for the address, custom and instructions boxes; changes made
        /// during a load or after the first dirty event are ignored.
        /// </summary>
        private void AnyTextBox_TextChanged(object sender, System.EventArgs e)
        {
            if (!m_bLoading && !m_bAlreadyDirty)
            {
                QuoteSetDirty();
                m_bAlreadyDirty = true;
            }
        }

        /// <summary>
        /// The control only forwards the request; the host decides what to copy and where from.
        /// </summary>
        private void buttonCopyFromShipping_Click(object sender, EventArgs e)
        {
            if (CopyFromShipping != null)
            {
                CopyFromShipping();
            }
        }
		#endregion

        /// <summary>
        /// Disposes the designer component container when it exists, then the base control and its
        /// child controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer-generated layout: sizes, positions and texts come from the resource file, and
        /// the TextChanged wiring here decides which boxes can raise QuoteSetDirty. The custom
        /// panels are added straight to this.Controls, which the name lookups in
        /// SetDefaultsForCustomFields rely on.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(baseBillingControl));
            this.textFax = new System.Windows.Forms.TextBox();
            this.textPhone = new System.Windows.Forms.TextBox();
            this.textZip = new System.Windows.Forms.TextBox();
            this.textState = new System.Windows.Forms.TextBox();
            this.textCity = new System.Windows.Forms.TextBox();
            this.textAddr3 = new System.Windows.Forms.TextBox();
            this.textAddr2 = new System.Windows.Forms.TextBox();
            this.textAddr1 = new System.Windows.Forms.TextBox();
            this.textName = new System.Windows.Forms.TextBox();
            this.lblFax = new System.Windows.Forms.Label();
            this.lblPhone = new System.Windows.Forms.Label();
            this.lblZip = new System.Windows.Forms.Label();
            this.lblState = new System.Windows.Forms.Label();
            this.lblCity = new System.Windows.Forms.Label();
            this.lblAddress3 = new System.Windows.Forms.Label();
            this.lblAddress2 = new System.Windows.Forms.Label();
            this.lblAddress1 = new System.Windows.Forms.Label();
            this.lblName = new System.Windows.Forms.Label();
            this.lblInstructions = new System.Windows.Forms.Label();
            this.rtxtInstructions = new System.Windows.Forms.RichTextBox();
            this.txtCountry = new System.Windows.Forms.TextBox();
            this.lblCountry = new System.Windows.Forms.Label();
            this.pnlInstructions = new System.Windows.Forms.Panel();
            this.pnlBilling = new System.Windows.Forms.Panel();
            this.txtEmail = new System.Windows.Forms.TextBox();
            this.lblEmail = new System.Windows.Forms.Label();
            this.txtMobile = new System.Windows.Forms.TextBox();
            this.lblMobile = new System.Windows.Forms.Label();
            this.txtCounty = new System.Windows.Forms.TextBox();
            this.lblCounty = new System.Windows.Forms.Label();
            this.pnlCustom3 = new System.Windows.Forms.Panel();
            this.txtCustom3 = new System.Windows.Forms.TextBox();
            this.lblCustom3 = new System.Windows.Forms.Label();
            this.pnlCustom2 = new System.Windows.Forms.Panel();
            this.txtCustom2 = new System.Windows.Forms.TextBox();
            this.lblCustom2 = new System.Windows.Forms.Label();
            this.pnlCustom1 = new System.Windows.Forms.Panel();
            this.lblCustom1 = new System.Windows.Forms.Label();
            this.txtCustom1 = new System.Windows.Forms.TextBox();
            this.pnlChangeAddress = new System.Windows.Forms.Panel();
            this.buttonCopyFromShipping = new System.Windows.Forms.Button();
            this.btnLoadAddress = new System.Windows.Forms.Button();
            this.chkModify = new System.Windows.Forms.CheckBox();
            this.pnlInstructions.SuspendLayout();
            this.pnlBilling.SuspendLayout();
            this.pnlCustom3.SuspendLayout();
            this.pnlCustom2.SuspendLayout();
            this.pnlCustom1.SuspendLayout();
            this.pnlChangeAddress.SuspendLayout();
            this.SuspendLayout();
            // 
            // textFax
            // 
            resources.ApplyResources(this.textFax, "textFax");
            this.textFax.Name = "textFax";
            this.textFax.TextChanged += new System.EventHandler(this.AnyTextBox_TextChanged);
            // 
            // textPhone
            // 
            resources.ApplyResources(this.textPhone, "textPhone");
            this.textPhone.Name = "textPhone";
            this.textPhone.TextChanged += new System.EventHandler(this.AnyTextBox_TextChanged);
            // 
            // textZip
            // 
            resources.ApplyResources(this.textZip, "textZip");
            this.textZip.Name = "textZip";
            this.textZip.TextChanged += new System.EventHandler(this.AnyTextBox_TextChanged);
            // 
            // textState
            // 
            resources.ApplyResources(this.textState, "textState");
            this.textState.Name = "textState";
            this.textState.TextChanged += new System.EventHandler(this.AnyTextBox_TextChanged);
            // 
            // textCity
            // 
            resources.ApplyResources(this.textCity, "textCity");
            this.textCity.Name = "textCity";
            this.textCity.TextChanged += new System.EventHandler(this.AnyTextBox_TextChanged);
            // 
            // textAddr3
            // 
            resources.ApplyResources(this.textAddr3, "textAddr3");
            this.textAddr3.Name = "textAddr3";
            this.textAddr3.TextChanged += new System.EventHandler(this.AnyTextBox_TextChanged);
            // 
            // textAddr2
            // 
            resources.ApplyResources(this.textAddr2, "textAddr2");
            this.textAddr2.Name = "textAddr2";
            this.textAddr2.TextChanged += new System.EventHandler(this.AnyTextBox_TextChanged);
            // 
            // textAddr1
            // 
            resources.ApplyResources(this.textAddr1, "textAddr1");
            this.textAddr1.Name = "textAddr1";
            this.textAddr1.TextChanged += new System.EventHandler(this.AnyTextBox_TextChanged);
            // 
            // textName
            // 
            resources.ApplyResources(this.textName, "textName");
            this.textName.Name = "textName";
            this.textName.TextChanged += new System.EventHandler(this.AnyTextBox_TextChanged);
            // 
            // lblFax
            // 
            resources.ApplyResources(this.lblFax, "lblFax");
            this.lblFax.Name = "lblFax";
            // 
            // lblPhone
            // 
            resources.ApplyResources(this.lblPhone, "lblPhone");
            this.lblPhone.Name = "lblPhone";
            // 
            // lblZip
            // 
            resources.ApplyResources(this.lblZip, "lblZip");
            this.lblZip.Name = "lblZip";
            // 
            // lblState
            // 
            resources.ApplyResources(this.lblState, "lblState");
            this.lblState.Name = "lblState";
            // 
            // lblCity
            // 
            resources.ApplyResources(this.lblCity, "lblCity");
            this.lblCity.Name = "lblCity";
            // 
            // lblAddress3
            // 
            resources.ApplyResources(this.lblAddress3, "lblAddress3");
            this.lblAddress3.Name = "lblAddress3";
            // 
            // lblAddress2
            // 
            resources.ApplyResources(this.lblAddress2, "lblAddress2");
            this.lblAddress2.Name = "lblAddress2";
            // 
            // lblAddress1
            // 
            resources.ApplyResources(this.lblAddress1, "lblAddress1");
            this.lblAddress1.Name = "lblAddress1";
            // 
            // lblName
            // 
            resources.ApplyResources(this.lblName, "lblName");
            this.lblName.Name = "lblName";
            // 
            // lblInstructions
            // 
            resources.ApplyResources(this.lblInstructions, "lblInstructions");
            this.lblInstructions.Name = "lblInstructions";
            // 
            // rtxtInstructions
            // 
            resources.ApplyResources(this.rtxtInstructions, "rtxtInstructions");
            this.rtxtInstructions.Name = "rtxtInstructions";
            this.rtxtInstructions.TextChanged += new System.EventHandler(this.AnyTextBox_TextChanged);
            // 
            // txtCountry
            // 
            resources.ApplyResources(this.txtCountry, "txtCountry");
            this.txtCountry.Name = "txtCountry";
            this.txtCountry.TextChanged += new System.EventHandler(this.AnyTextBox_TextChanged);
            // 
            // lblCountry
            // 
            resources.ApplyResources(this.lblCountry, "lblCountry");
            this.lblCountry.Name = "lblCountry";
            // 
            // pnlInstructions
            // 
            this.pnlInstructions.Controls.Add(this.lblInstructions);
            this.pnlInstructions.Controls.Add(this.rtxtInstructions);
            resources.ApplyResources(this.pnlInstructions, "pnlInstructions");
            this.pnlInstructions.Name = "pnlInstructions";
            // 
            // pnlBilling
            // 
            this.pnlBilling.Controls.Add(this.txtEmail);
            this.pnlBilling.Controls.Add(this.lblEmail);
            this.pnlBilling.Controls.Add(this.txtMobile);
            this.pnlBilling.Controls.Add(this.lblMobile);
            this.pnlBilling.Controls.Add(this.txtCounty);
            this.pnlBilling.Controls.Add(this.lblCounty);
            this.pnlBilling.Controls.Add(this.txtCountry);
            this.pnlBilling.Controls.Add(this.lblName);
            this.pnlBilling.Controls.Add(this.lblCountry);
            this.pnlBilling.Controls.Add(this.lblAddress1);
            this.pnlBilling.Controls.Add(this.textFax);
            this.pnlBilling.Controls.Add(this.lblAddress2);
            this.pnlBilling.Controls.Add(this.lblAddress3);
            this.pnlBilling.Controls.Add(this.textPhone);
            this.pnlBilling.Controls.Add(this.lblCity);
            this.pnlBilling.Controls.Add(this.textZip);
            this.pnlBilling.Controls.Add(this.lblState);
            this.pnlBilling.Controls.Add(this.textState);
            this.pnlBilling.Controls.Add(this.lblZip);
            this.pnlBilling.Controls.Add(this.textCity);
            this.pnlBilling.Controls.Add(this.lblPhone);
            this.pnlBilling.Controls.Add(this.textAddr2);
            this.pnlBilling.Controls.Add(this.textAddr3);
            this.pnlBilling.Controls.Add(this.lblFax);
            this.pnlBilling.Controls.Add(this.textAddr1);
            this.pnlBilling.Controls.Add(this.textName);
            resources.ApplyResources(this.pnlBilling, "pnlBilling");
            this.pnlBilling.Name = "pnlBilling";
            // 
            // txtEmail
            // 
            resources.ApplyResources(this.txtEmail, "txtEmail");
            this.txtEmail.Name = "txtEmail";
            // 
            // lblEmail
            // 
            resources.ApplyResources(this.lblEmail, "lblEmail");
            this.lblEmail.Name = "lblEmail";
            // 
            // txtMobile
            // 
            resources.ApplyResources(this.txtMobile, "txtMobile");
            this.txtMobile.Name = "txtMobile";
            // 
            // lblMobile
            // 
            resources.ApplyResources(this.lblMobile, "lblMobile");
            this.lblMobile.Name = "lblMobile";
            // 
            // txtCounty
            // 
            resources.ApplyResources(this.txtCounty, "txtCounty");
            this.txtCounty.Name = "txtCounty";
            this.txtCounty.TextChanged += new System.EventHandler(this.AnyTextBox_TextChanged);
            // 
            // lblCounty
            // 
            resources.ApplyResources(this.lblCounty, "lblCounty");
            this.lblCounty.Name = "lblCounty";
            // 
            // pnlCustom3
            // 
            this.pnlCustom3.Controls.Add(this.txtCustom3);
            this.pnlCustom3.Controls.Add(this.lblCustom3);
            resources.ApplyResources(this.pnlCustom3, "pnlCustom3");
            this.pnlCustom3.Name = "pnlCustom3";
            // 
            // txtCustom3
            // 
            resources.ApplyResources(this.txtCustom3, "txtCustom3");
            this.txtCustom3.Name = "txtCustom3";
            this.txtCustom3.TextChanged += new System.EventHandler(this.AnyTextBox_TextChanged);
            // 
            // lblCustom3
            // 
            resources.ApplyResources(this.lblCustom3, "lblCustom3");
            this.lblCustom3.Name = "lblCustom3";
            // 
            // pnlCustom2
            // 
            this.pnlCustom2.Controls.Add(this.txtCustom2);
            this.pnlCustom2.Controls.Add(this.lblCustom2);
            resources.ApplyResources(this.pnlCustom2, "pnlCustom2");
            this.pnlCustom2.Name = "pnlCustom2";
            // 
            // txtCustom2
            // 
            resources.ApplyResources(this.txtCustom2, "txtCustom2");
            this.txtCustom2.Name = "txtCustom2";
            this.txtCustom2.TextChanged += new System.EventHandler(this.AnyTextBox_TextChanged);
            // 
            // lblCustom2
            // 
            resources.ApplyResources(this.lblCustom2, "lblCustom2");
            this.lblCustom2.Name = "lblCustom2";
            // 
            // pnlCustom1
            // 
            this.pnlCustom1.Controls.Add(this.lblCustom1);
            this.pnlCustom1.Controls.Add(this.txtCustom1);
            resources.ApplyResources(this.pnlCustom1, "pnlCustom1");
            this.pnlCustom1.Name = "pnlCustom1";
            // 
            // lblCustom1
            // 
            resources.ApplyResources(this.lblCustom1, "lblCustom1");
            this.lblCustom1.Name = "lblCustom1";
            // 
            // txtCustom1
            // 
            resources.ApplyResources(this.txtCustom1, "txtCustom1");
            this.txtCustom1.Name = "txtCustom1";
            this.txtCustom1.TextChanged += new System.EventHandler(this.AnyTextBox_TextChanged);
            // 
            // pnlChangeAddress
            // 
            this.pnlChangeAddress.Controls.Add(this.buttonCopyFromShipping);
            this.pnlChangeAddress.Controls.Add(this.btnLoadAddress);
            this.pnlChangeAddress.Controls.Add(this.chkModify);
            resources.ApplyResources(this.pnlChangeAddress, "pnlChangeAddress");
            this.pnlChangeAddress.Name = "pnlChangeAddress";
            // 
            // buttonCopyFromShipping
            // 
            resources.ApplyResources(this.buttonCopyFromShipping, "buttonCopyFromShipping");
            this.buttonCopyFromShipping.Name = "buttonCopyFromShipping";
            this.buttonCopyFromShipping.Click += new System.EventHandler(this.buttonCopyFromShipping_Click);
            // 
            // btnLoadAddress
            // 
            resources.ApplyResources(this.btnLoadAddress, "btnLoadAddress");
            this.btnLoadAddress.Name = "btnLoadAddress";
            this.btnLoadAddress.Click += new System.EventHandler(this.btnLoadAddress_Click);
            // 
            // chkModify
            // 
            resources.ApplyResources(this.chkModify, "chkModify");
            this.chkModify.Name = "chkModify";
            this.chkModify.CheckedChanged += new System.EventHandler(this.chkModify_CheckedChanged);
            // 
            // baseBillingControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlChangeAddress);
            this.Controls.Add(this.pnlInstructions);
            this.Controls.Add(this.pnlCustom3);
            this.Controls.Add(this.pnlCustom2);
            this.Controls.Add(this.pnlCustom1);
            this.Controls.Add(this.pnlBilling);
            this.Name = "baseBillingControl";
            this.pnlInstructions.ResumeLayout(false);
            this.pnlBilling.ResumeLayout(false);
            this.pnlBilling.PerformLayout();
            this.pnlCustom3.ResumeLayout(false);
            this.pnlCustom3.PerformLayout();
            this.pnlCustom2.ResumeLayout(false);
            this.pnlCustom2.PerformLayout();
            this.pnlCustom1.ResumeLayout(false);
            this.pnlCustom1.PerformLayout();
            this.pnlChangeAddress.ResumeLayout(false);
            this.ResumeLayout(false);

        }
    }
}
