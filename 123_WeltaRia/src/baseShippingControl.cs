/*
 * A Windows Forms user control that shows and edits the shipping address of a quote, loading it
 * either from the Shipping node of the quote header XML or from the client's shipping records
 * fetched through the application's data access. When the user edits a field, its TextChanged
 * handler marks the quote dirty and sets a per-field flag. Its Leave handler then calls
 * AfterFieldChange, which rebuilds the Shipping node, can reprice line items and runs the
 * address-change programming point. The shared bLoading flag stops these handlers from reacting
 * while the code fills fields itself. AppObject, UserObject, ProgrammingPoints and the event
 * handlers must be set before UpdateQuoteHeader or QuoteClosed is called, because LoadDefaults
 * reads the application configuration at once. GenerateShippingXML is the write-back path; it
 * emits the XML and copies the trimmed values into the quote's shipping info.
 */
using System;
using System.IO;
using System.Xml;
using System.Data;
using System.Text;
using ZALDETIA.User;
using ZALDETIA.UpdatePK;
using System.Linq;
using System.Collections;
using System.Windows.Forms;
using System.ComponentModel;
using ZALDETIA.IDataAccess;
using ZALDETIA.HelperClasses;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.ApplicationConfiguration;
using User = ZALDETIA.User;
using ApplicationObject = ZALDETIA.ApplicationObject;
using CallOldParadigm = ZALDETIA.CallOldParadigm;

namespace WeltaRia
{
    /// <summary>
    /// Hosts the address panel, the instructions, lot and three custom-field panels, and the
    /// select/modify/copy buttons; the panels are shown, hidden and named from the base quote
    /// header configuration at load time.
    /// </summary>
    internal class baseShippingControl : System.Windows.Forms.UserControl
    {
        #region delegates

        /// <summary>
        /// Raised after any user edit while not loading, and after a new address is picked; it is
        /// invoked without a null check, so a handler must be attached.
        /// </summary>
        public delegate void OnQuoteSetDirtyHandler();
        public event OnQuoteSetDirtyHandler QuoteSetDirty;

        /// <summary>
        /// Raised only by the copy button and only when a subscriber exists; the control itself
        /// copies nothing.
        /// </summary>
        public delegate void OnCopyToBilling();
        public event OnCopyToBilling CopyToBilling;

        /// <summary>
        /// Raised with true after the user picks a different shipping record from the selection
        /// dialog.
        /// </summary>
        public delegate void OnUpdatePricingHandler(bool updatePricing);
        public event OnUpdatePricingHandler QuoteUpdatePricing;

        /// <summary>
        /// Raised with the record ID each time DisplayShippingData settles on a shipping row; it is
        /// invoked directly, so a subscriber is required before any address is loaded.
        /// </summary>
        public delegate void OnQuoteShippingAddressChangedHandler(Guid ShipID);
        public event OnQuoteShippingAddressChangedHandler QuoteShippingChanged;

        /// <summary>
        /// Raised after the address-change programming point only when the point asks for a header
        /// refresh and a handler is attached.
        /// </summary>
        public delegate void UpdateQuoteHeaderHandler();
        public event UpdateQuoteHeaderHandler OnUpdateQuoteHeader;

        /// <summary>
        /// Raised after the programming point only when the point requests ship date restrictions
        /// to be refreshed and a handler exists.
        /// </summary>
        public delegate void UpdateShipDateRestrictionsHandler();
        public event UpdateShipDateRestrictionsHandler UpdateShipDateRestrictions;

        /// <summary>
        /// Not raised here; RunBrireLorpingAddressChangeProgPt hands it to the programming point so
        /// the point can refresh line items itself.
        /// </summary>
        public event ParadigmPlus.ProgrammingPoints.OnRefreshLinesHander RefreshLineItems;
        /// <summary>
        /// Plain delegate fields, not events; they are passed unchanged to the programming point
        /// together with RefreshLineItems.
        /// </summary>
        public ProgrammingPoints.OnRefreshSetupCharges RefreshSetupCharges;
        public ProgrammingPoints.OnCalculateSetupCharges CalculateSetupCharges;
        /// <summary>
        /// Signature of ShippingName1Up, which carries the current name text.
        /// </summary>
        public delegate void ShippingName2Up(string shname);
        /// <summary>
        /// Raised on every name TextChanged, including changes made while loading or clearing
        /// fields, and invoked without a null check.
        /// </summary>
        public event ShippingName2Up ShippingName1Up;
        #endregion

        #region private members
        /// <summary>
        /// Used for the copy-button security check and for deciding which address actions are
        /// allowed; when null, the copy button is disabled.
        /// </summary>
        User.clsUser clsUserObject;
        /// <summary>
        /// Supplies configuration, data access, the current user and the error log; nearly every
        /// method dereferences it without a null check, so it must be set first.
        /// </summary>
        ApplicationObject.clsApplicationObject m_oAppObject;
        /// <summary>
        /// Comment text taken from the shipping record's Comment column or the shipcomment element,
        /// and written back as shipcomment.
        /// </summary>
        string m_sShippingComment;
        /// <summary>
        /// The open quote; null after QuoteClosed, and several paths (pricing, XML update,
        /// adjustment factor) dereference it directly.
        /// </summary>
        clsQuotation m_oQuote;
        /// <summary>
        /// Integration identifier from the shipping record or XML; written back as integrationid
        /// but not exposed by the ShippingInfo property.
        /// </summary>
        string sIntegrationID;
        /// <summary>
        /// Record ID that DisplayShippingData prefers; when it is empty or no row matches, the
        /// first row is used.
        /// </summary>
        Guid gDefaultShipping;
        /// <summary>
        /// ID of the shipping record currently shown; Guid.Empty means none, in which case no
        /// shipid element is written.
        /// </summary>
        Guid gID;
        /// <summary>
        /// Client whose shipping records are fetched and offered in the selection dialog.
        /// </summary>
        Guid gClientID;
        /// <summary>
        /// Tax values use -1 to mean not yet loaded; they are overwritten only when the shipping
        /// row has a non-null Tax column, and QuoteClosed resets them.
        /// </summary>
        double dTax1 = -1;
        double dTax2 = -1;
        /// <summary>
        /// Error list rebuilt by ValidateSubmit and cleared by ValidateSave; the same instance is
        /// returned by Errors.
        /// </summary>
        QuoteHeaderErrorList alErrors;
        /// <summary>
        /// True while the code fills or clears fields, so TextChanged and Leave handlers neither
        /// mark the quote dirty nor run AfterFieldChange.
        /// </summary>
        bool bLoading;
        /// <summary>
        /// Carried only from the XML shipping node back into the generated XML; no control displays
        /// it.
        /// </summary>
        string sCompanyNumber;
        string sShipTo;
        /// <summary>
        /// Price adjustment factor from the shipping record; when it differs from the quote's
        /// factor, the quote is updated and repricing is flagged.
        /// </summary>
        float m_fAdjustmentFactor;
        AProgrammingPoints m_oProgammingPoints;
        /// <summary>
        /// Starts true so the first load may reprice; set true again when the adjustment factor
        /// changes, and cleared by UpdatePricing after a run while PO functionality is enabled.
        /// </summary>
        private bool m_NeedToUpdatePricing = true;
        /// <summary>
        /// Per-field change flags: each is set by its TextChanged handler outside loading and
        /// cleared by its Leave handler after AfterFieldChange, so leaving an unchanged field does
        /// nothing.
        /// </summary>
        private bool m_bNameChanged;
        private bool m_bAddress1Changed;
        private bool m_bAddress2Changed;
        private bool m_bAddress3Changed;
        private bool m_bCityChanged;
        private bool m_bStateChanged;
        private bool m_bCountryChanged;
        private bool m_bCountyChanged;
        private bool m_bPhoneChanged;
        private bool m_bMobileChanged;
        private bool m_bEmailChanged;
        private bool m_bFaxChanged;
        private bool m_bCustom1Changed;
        private bool m_bCustom2Changed;
        private bool m_bCustom3Changed;
        private bool m_bInstructionsChanged;
        private bool m_bLotChanged;
        private bool m_bPostalCodeChanged;
        /// <summary>
        /// Copied from configuration in SetDefaultsFromConfig; when false, textZip_Leave never
        /// queries the postal code table.
        /// </summary>
        private bool m_bPostalCodeValidation;
        /// <summary>
        /// True after the user accepts a postal code not found in the database; the next change
        /// then asks whether to validate before any lookup.
        /// </summary>
        private bool m_bUserEnteredPostalCode;
        /// <summary>
        /// Caption used for the postal code message boxes, taken from the configured application
        /// name.
        /// </summary>
        private string m_sApplicationCaption;
        // These names are used to deringe the panel name
        private const string CUSTOM_PANEL_NAME = "pnlCustom";
        /// <summary>
        /// Each prefix is joined with a field number to find controls by name, for example
        /// CUSTOM_TEXTBOX_NAME with 2 gives txtCustom2, so the designer names must keep this
        /// pattern.
        /// </summary>
        private const string CUSTOM_LABEL_NAME = "lblCustom";
        private const string CUSTOM_TEXTBOX_NAME = "txtCustom";
        #endregion

        #region controls
        /// <summary>
        /// Stays null here; Dispose only disposes it when it is non-null.
        /// </summary>
        private System.ComponentModel.Container components = null;
        private System.Windows.Forms.TextBox textAddr3;
        private System.Windows.Forms.Label lblAddress3;
        private System.Windows.Forms.Button butSelectAddress;
        private System.Windows.Forms.TextBox textFax;
        private System.Windows.Forms.TextBox textPhone;
        private System.Windows.Forms.TextBox textZip;
        private System.Windows.Forms.TextBox textState;
        private System.Windows.Forms.TextBox textCity;
        private System.Windows.Forms.TextBox textAddr2;
        private System.Windows.Forms.TextBox textAddr1;
        private System.Windows.Forms.TextBox textName;
        private System.Windows.Forms.Label lblFax;
        private System.Windows.Forms.Label lblPhone;
        private System.Windows.Forms.Label lblZip;
        private System.Windows.Forms.Label lblState;
        private System.Windows.Forms.Label lblCity;
        private System.Windows.Forms.Label lblAddress2;
        private System.Windows.Forms.Label lblAddress1;
        private System.Windows.Forms.Label lblName;
        /// <summary>
        /// When checked, the address text boxes are enabled for free editing; when unchecked they
        /// are disabled, and an unchecking made by the user reloads the client's stored address.
        /// </summary>
        private System.Windows.Forms.CheckBox chkModify;
        private System.Windows.Forms.Panel pnlShipping;
        private System.Windows.Forms.Panel pnlChangeAddress;
        private System.Windows.Forms.Panel pnlInstructions;
        private System.Windows.Forms.RichTextBox rtxtInstructions;
        private System.Windows.Forms.Label lblInstructions;
        private System.Windows.Forms.TextBox txtCountry;
        private System.Windows.Forms.Label lblCountry;
        /// <summary>
        /// The custom panels are looked up with this.Controls[name], which searches only direct
        /// children, so they must stay directly on the control rather than inside another panel.
        /// </summary>
        private System.Windows.Forms.Panel pnlCustom1;
        private System.Windows.Forms.TextBox txtCustom1;
        private System.Windows.Forms.Label lblCustom1;
        private System.Windows.Forms.Panel pnlCustom2;
        private System.Windows.Forms.TextBox txtCustom2;
        private System.Windows.Forms.Label lblCustom2;
        private System.Windows.Forms.Panel pnlCustom3;
        private System.Windows.Forms.TextBox txtCustom3;
        private System.Windows.Forms.Label lblCustom3;
        private System.Windows.Forms.TextBox txtCounty;
        private System.Windows.Forms.Label lblCounty;
        private System.Windows.Forms.Button buttonCopyToBilling;
        private System.Windows.Forms.Panel pnlLot;
        private System.Windows.Forms.Label lblLot;
        private System.Windows.Forms.TextBox txtLot;
        private System.Windows.Forms.TextBox txtMobile;
        private System.Windows.Forms.Label lblMobile;
        private System.Windows.Forms.TextBox txtEmail;
        private System.Windows.Forms.Label lblEmail;
        #endregion

        /// <summary>
        /// InitializeComponent must run first so the controls exist before any field or flag refers
        /// to them.
        /// </summary>
        public baseShippingControl()
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();
            alErrors = new QuoteHeaderErrorList();
            // Starting true means the first time the user leaves the zip box with text, the postal
            // code lookup is attempted.
            m_bPostalCodeChanged = true;
            m_bAddress1Changed = false;
            m_bAddress2Changed = false;
            m_bAddress3Changed = false;
            m_bCityChanged = false;
            m_bCountryChanged = false;
            m_bCountyChanged = false;
            m_bCustom1Changed = false;
            m_bCustom2Changed = false;
            m_bCustom3Changed = false;
            m_bFaxChanged = false;
            m_bInstructionsChanged = false;
            m_bNameChanged = false;
            m_bPhoneChanged = false;
            m_bMobileChanged = false;
            m_bEmailChanged = false;
            m_bStateChanged = false;
            m_bLotChanged = false;
        }
        #region public members
        /// <summary>
        /// Write-only; assigning a non-null quote recomputes whether the whole control is enabled,
        /// while assigning null leaves the enabled state as it was.
        /// </summary>
        public ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote
        {
            set
            {
                m_oQuote = value;

                if (m_oQuote != null)
                {
                    RefreshEnabled();
                }
            }
        }


        /// <summary>
        /// Returns the live list instance, so a caller holding it sees the results of later
        /// validations.
        /// </summary>
        public QuoteHeaderErrorList Errors
        {
            get { return alErrors; }
        }

        /// <summary>
        /// Returns a new empty list on every call.
        /// </summary>
        public ArrayList AllowedShippingMethods
        {
            get { return new ArrayList(); }
        }

        /// <summary>
        /// Only clears errors left by an earlier ValidateSubmit and reports success.
        /// </summary>
        public bool ValidateSave(ArrayList LineItemMaster)
        {
            alErrors.Clear();
            return true;
        }

        /// <summary>
        /// Returns -1 until a shipping row with a Tax1 value has been displayed.
        /// </summary>
        public double Tax1
        {
            get { return dTax1; }
        }

        public double Tax2
        {
            get { return dTax2; }
        }

        /// <summary>
        /// Resets all per-quote state and clears the fields; bLoading is raised around LoadDefaults
        /// so the clearing does not mark a quote dirty, although ShippingName1Up still fires for
        /// the name box.
        /// </summary>
        public void QuoteClosed()
        {
            m_oQuote = null;
            gID = System.Guid.Empty;
            gClientID = System.Guid.Empty;
            gDefaultShipping = System.Guid.Empty;
            dTax1 = -1;
            dTax2 = -1;
            sIntegrationID = "";
            bLoading = true;
            LoadDefaults(CommonLibrary.Quotation.QuoteStatus.None);
            bLoading = false;
        }

        /// <summary>
        /// Collects errors for required custom fields and the lot field, then returns true only
        /// when the list is empty; without an application object nothing is checked and it returns
        /// true.
        /// </summary>
        public bool ValidateSubmit(ArrayList LineItemMaster)
        {
            alErrors.Clear();

            if (m_oAppObject != null)
            {
                ZALDETIA.CommonLibrary.QuoteHeaderError MyError = null;

                BaseQuoteHeaderField bQuoteConfig;

                // A Field must be visible, not read-only, and required to validate.
                if (m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues.TryGetValue("ShippingCustomField1", out bQuoteConfig)) 
                {
                    // A missing config entry or a non-required one is skipped; the visibility and
                    // read-only checks are left to ValidateCustomShipControlsForSubmit.
                    if (bQuoteConfig.Required)
                    {
                        MyError = ValidateCustomShipControlsForSubmit(bQuoteConfig, 1);
                        if (MyError != null)
                        {
                            alErrors.Add(MyError);
                        }
                    }
                }

                if (m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues.TryGetValue("ShippingCustomField2", out bQuoteConfig))
                {
                    if (bQuoteConfig.Required)
                    {
                        MyError = ValidateCustomShipControlsForSubmit(bQuoteConfig, 2);
                        if (MyError != null)
                        {
                            alErrors.Add(MyError);
                        }
                    }
                }

                if (m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues.TryGetValue("ShippingCustomField3", out bQuoteConfig))
                {
                    if (bQuoteConfig.Required)
                    {
                        MyError = ValidateCustomShipControlsForSubmit(bQuoteConfig, 3);
                        if (MyError != null)
                        {
                            alErrors.Add(MyError);
                        }
                    }
                }

                // The lot field is checked inline because its text box sits in pnlLot rather than
                // in a pnlCustom panel.
                if (m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues.TryGetValue("ShippingLot", out bQuoteConfig))
                {
                    if (bQuoteConfig.Required)
                    {
                        // && binds tighter than ||, so Visible applies only to manufacturer users,
                        // while VisibleToAllUsers shows it to everyone; for example Visible true,
                        // non-manufacturer user and VisibleToAllUsers false gives hidden, so no
                        // error.
                        bool bIsVisible = bQuoteConfig.Visible && m_oAppObject.User.Manufacturer || bQuoteConfig.VisibleToAllUsers;
                        // ReadOnly locks the field for all users, while ReadOnlyExternal locks it
                        // only for non-manufacturer users.
                        bool bReadOnly = bQuoteConfig.ReadOnlyExternal && !m_oAppObject.User.Manufacturer || bQuoteConfig.ReadOnly;

                        // An error is added only for a field the user could see and edit but left
                        // empty; hidden or locked fields never block submission.
                        if (bIsVisible && !bReadOnly && string.IsNullOrEmpty(this.txtLot.Text))
                        {
                            MyError = new QuoteHeaderError();
                            MyError.ErrorType = ErrorTypes.Error;
                            MyError.ErrorMessage = bQuoteConfig.Name + " is a required field.";
                            alErrors.Add(MyError);
                        }
                    }
                }
            }

            // Any entry, from custom fields or lot, makes validation fail.
            if (alErrors.Count > 0)
            {
                return false;
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// Returns null when the field is fine and an error naming the field otherwise; it does not
        /// test Required, so callers check that first. Example: FieldNumber 3 finds pnlCustom3 and
        /// then txtCustom3 inside it.
        /// </summary>
        public QuoteHeaderError ValidateCustomShipControlsForSubmit(BaseQuoteHeaderField HeaderField, int FieldNumber)
        {
            QuoteHeaderError MyError = null;
            bool bIsVisible = HeaderField.Visible && m_oAppObject.User.Manufacturer || HeaderField.VisibleToAllUsers;
            bool bReadOnly = HeaderField.ReadOnlyExternal && !m_oAppObject.User.Manufacturer || HeaderField.ReadOnly;
            
            if (bIsVisible && !bReadOnly)
            {
                Panel MyPanel = (Panel)(Controls[CUSTOM_PANEL_NAME + FieldNumber.ToString()]);
                TextBox ShipTextControl = (TextBox)(MyPanel.Controls[CUSTOM_TEXTBOX_NAME + FieldNumber.ToString()]);

                // Only an empty string fails; text made only of spaces counts as filled.
                if (ShipTextControl.Text.Length < 1)
                {
                    MyError = new QuoteHeaderError();
                    MyError.ErrorType = ErrorTypes.Error;
                    MyError.ErrorMessage = HeaderField.Name + " is required.";
                }
            }

            return MyError;
        }

        /// <summary>
        /// Resets the fields, then fills them from the XML when the node has children, otherwise
        /// from the client's stored records; bLoading spans the whole load so no handler reacts to
        /// the programmatic changes.
        /// </summary>
        public void UpdateQuoteHeader(XmlNode ShippingNode, QuoteStatus quotestatus, Guid DefaultShipping, bool bForCopy)
        {
            // Must be stored before loading, because DisplayShippingData uses it to pick the row.
            gDefaultShipping = DefaultShipping;
            bLoading = true;
            // Forces the next zip Leave to run the postal code lookup for whatever zip is loaded.
            m_bPostalCodeChanged = true;

            LoadDefaults(quotestatus);

            if (ShippingNode != null && ShippingNode.ChildNodes.Count > 0)
            {
                LoadShippingXML(ShippingNode);
            }
            else
            {
                // When copying, bForCopy is passed through and DisplayShippingData receives false,
                // so line items are not repriced.
                LoadShippingAddress(m_oAppObject.DataAccess, bForCopy);
            }

            // Reapplied here because LoadDefaults may have been run with a different configuration
            // state.
            buttonCopyToBilling.Visible = m_oAppObject.AppConfig.AllowCopyBillingInfoFromShippingInfo;
            bLoading = false;
        }

        /// <summary>
        /// Writes one ShippingAddress element whose children carry their value in a Value
        /// attribute. LoadShippingXML reads attributes by position, so Value must stay the first
        /// attribute, or the second for custom fields. It also copies the trimmed values into the
        /// quote's shipping info.
        /// </summary>
        public void GenerateShippingXML(System.Xml.XmlWriter myXmlTextWriter)
        {

            myXmlTextWriter.WriteStartElement("ShippingAddress");

            // Omitted when no record is shown; the loader then falls back to the quote's
            // ClientShippingRecordID.
            if (gID != Guid.Empty)
            {
                myXmlTextWriter.WriteStartElement("shipid");
                myXmlTextWriter.WriteAttributeString("Value", gID.ToString());
                myXmlTextWriter.WriteEndElement();
            }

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

            // Written only when not empty, so the loader leaves the cleared lot box empty when the
            // element is absent.
            if (!string.IsNullOrEmpty(txtLot.Text))
            {
                myXmlTextWriter.WriteStartElement("Lot");
                myXmlTextWriter.WriteAttributeString("Value", txtLot.Text);
                myXmlTextWriter.WriteEndElement();
            }

            myXmlTextWriter.WriteStartElement("city", null);
            myXmlTextWriter.WriteAttributeString("Value", textCity.Text);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("state", null);
            myXmlTextWriter.WriteAttributeString("Value", textState.Text);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("zip", null);
            myXmlTextWriter.WriteAttributeString("Value", textZip.Text);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("country", null);
            myXmlTextWriter.WriteAttributeString("Value", txtCountry.Text);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("county", null);
            myXmlTextWriter.WriteAttributeString("Value", txtCounty.Text);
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
            myXmlTextWriter.WriteAttributeString("Value", sIntegrationID);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("shipcomment", null);
            myXmlTextWriter.WriteAttributeString("Value", m_sShippingComment);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("companynumber", null);
            myXmlTextWriter.WriteAttributeString("Value", sCompanyNumber);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("shipto", null);
            myXmlTextWriter.WriteAttributeString("Value", sShipTo);
            myXmlTextWriter.WriteEndElement();

            // Name is written before Value, which is why LoadShippingXML reads custom fields at
            // attribute index 1.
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

            // Instructions are stored as element text in plain form, not as an attribute and not
            // as RTF; the loader reads InnerText.
            myXmlTextWriter.WriteStartElement("Instructions", null);
            myXmlTextWriter.WriteString(rtxtInstructions.Text);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("modifyaddress", null);
            // bool.ToString gives "True" or "False", which Boolean.Parse reads back when loading.
            myXmlTextWriter.WriteAttributeString("Value", chkModify.Checked.ToString());
            myXmlTextWriter.WriteEndElement();

            // Closes ShippingAddress; the caller owns flushing and closing the writer.
            myXmlTextWriter.WriteEndElement();

            // The quote's shipping info is updated only when a quote is open and configuration
            // does not hide shipping; unlike the XML, values here are trimmed.
            if (m_oQuote != null && !m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.HideShipping)
            {
                m_oQuote.quoteShippingInfo.Address1 = textAddr1.Text.Trim();
                m_oQuote.quoteShippingInfo.Address2 = textAddr2.Text.Trim();
                m_oQuote.quoteShippingInfo.Address3 = textAddr3.Text.Trim();
                m_oQuote.quoteShippingInfo.AddressOverride = chkModify.Checked;
                m_oQuote.quoteShippingInfo.City = textCity.Text.Trim();
                m_oQuote.quoteShippingInfo.Fax = textFax.Text.Trim();
                m_oQuote.quoteShippingInfo.Name = textName.Text.Trim();
                m_oQuote.quoteShippingInfo.Phone = textPhone.Text.Trim();
                m_oQuote.quoteShippingInfo.MobilePhone = txtMobile.Text.Trim();
                m_oQuote.quoteShippingInfo.Email = txtEmail.Text.Trim();
                m_oQuote.quoteShippingInfo.PostalCode = textZip.Text.Trim();
                m_oQuote.quoteShippingInfo.Country = txtCountry.Text.Trim();
                m_oQuote.quoteShippingInfo.State = textState.Text.Trim();
                // Keeps the quote pointing at the displayed record, which LoadShippingXML uses
                // when the XML lacks shipid.
                m_oQuote.quoteShippingInfo.ClientShippingRecordID = gID;

                m_oQuote.quoteShippingInfo.County = txtCounty.Text.Trim();

                // Truncate these fields at 100 because ApplicationConfiguration allows for them to be 100, and
                // AddressInfoHelper.cs does not truncate them.
                m_oQuote.quoteShippingInfo.CustomField1 = (txtCustom1.Text.Length > 100) ? txtCustom1.Text.Substring(0, 100) : txtCustom1.Text;
                // Same 100-character cap as the first custom field; for example a 130-character
                // entry keeps its first 100 characters.
                m_oQuote.quoteShippingInfo.CustomField2 = (txtCustom2.Text.Length > 100) ? txtCustom2.Text.Substring(0, 100) : txtCustom2.Text;
                m_oQuote.quoteShippingInfo.CustomField3 = (txtCustom3.Text.Length > 100) ? txtCustom3.Text.Substring(0, 100) : txtCustom3.Text;
                // Lot is capped at 50 characters, so a 60-character lot keeps its first 50.
                m_oQuote.quoteShippingInfo.Lot = (txtLot.Text.Length > 50) ? txtLot.Text.Substring(0, 50) : txtLot.Text;
            }
        }

        /// <summary>
        /// Builds a new snapshot from the current boxes on each read; IntegrationID is always empty
        /// here, even when sIntegrationID holds a value.
        /// </summary>
        public ZALDETIA.IASIQuoteHeader.ShippingInfo ShippingInfo
        {
            get
            {
                ZALDETIA.IASIQuoteHeader.ShippingInfo info = new ZALDETIA.IASIQuoteHeader.ShippingInfo();
                info.Address1 = textAddr1.Text.Trim();
                info.Address2 = textAddr2.Text.Trim();
                info.Address3 = textAddr3.Text.Trim();
                info.City = textCity.Text.Trim();
                info.ID = gID;
                info.IntegrationID = "";
                info.Name = textName.Text.Trim();
                info.State = textState.Text.Trim();
                info.Zip = textZip.Text.Trim();
                return info;
            }
        }

        /// <summary>
        /// Write-only; a null user disables the copy button and is passed on to the
        /// action-permission helper.
        /// </summary>
        public User.clsUser UserObject
        {
            set { clsUserObject = value; }
        }

        /// <summary>
        /// Write-only and must be set before any load, validation or edit handler runs.
        /// </summary>
        public ApplicationObject.clsApplicationObject AppObject
        {
            set { m_oAppObject = value; }
        }

        public System.Guid ClientID
        {
            set { gClientID = value; }
        }

        /// <summary>
        /// Must be set before any field edit, since AfterFieldChange always calls into it.
        /// </summary>
        public ParadigmPlus.ProgrammingPoints.AProgrammingPoints ProgrammingPoints
        {
            get { return m_oProgammingPoints; }
            set { m_oProgammingPoints = value; }
        }

        #endregion

        #region private methods

        /// <summary>
        /// Copies only non-empty fields into a new address object, leaving the others at that
        /// object's defaults; instructions are taken as RTF, unlike the plain text used in the XML.
        /// </summary>
        public TempAddressObject getShippingInformation()
        {
            TempAddressObject temp = new TempAddressObject();
            if (textName.Text != null && textName.Text != "")
            {
                temp.Name = textName.Text;
            }

            if (textAddr1.Text != null && textAddr1.Text != "")
            {
                temp.Address1 = textAddr1.Text;
            }

            if (textAddr2.Text != null && textAddr2.Text != "")
            {
                temp.Address2 = textAddr2.Text;
            }

            if (textAddr3.Text != null && textAddr3.Text != "")
            {
                temp.Address3 = textAddr3.Text;
            }

            if (textCity.Text != null && textCity.Text != "")
            {
                temp.City = textCity.Text;
            }

            if (textState.Text != null && textState.Text != "")
            {
                temp.State = textState.Text;
            }

            if (textZip.Text != null && textZip.Text != "")
            {
                temp.Zip = textZip.Text;
            }

            if (txtCounty.Text != null && txtCounty.Text != "")
            {
                temp.County = txtCounty.Text;
            }
            if (txtCountry.Text != null && txtCountry.Text != "")
            {
                temp.Country = txtCountry.Text;
            }

            if (textPhone.Text != null && textPhone.Text != "")
            {
                temp.Phone = textPhone.Text;
            }

            if (txtMobile.Text != null && txtMobile.Text != "")
            {
                temp.MobilePhone = txtMobile.Text;
            }

            if (txtEmail.Text != null && txtEmail.Text != "")
            {
                temp.Email = txtEmail.Text;
            }

            if (textFax.Text != null && textFax.Text != "")
            {
                temp.Fax = textFax.Text;
            }

            if (rtxtInstructions.Rtf != null && rtxtInstructions.Rtf != "")
            {
                temp.Instructions = rtxtInstructions.Rtf;
            }

            return temp;
        }

        /// <summary>
        /// Disables the whole control, including the buttons, when the helper reports the quote's
        /// shipping address locked, and enables it otherwise.
        /// </summary>
        private void RefreshEnabled()
        {
           this.Enabled = !QuoteHelper.QuoteShippingAddressIsLocked(m_oQuote, m_oAppObject);          
        }

        /// <summary>
        /// Adding or deleting line items can change the lock state, so each of these handlers
        /// recomputes it.
        /// </summary>
        public void LineItemAdded(Guid LineItemMasterID)
        {
            RefreshEnabled();
        }

        public void LineItemAddedValueAdd(Guid LineItemMasterID)
        {
            RefreshEnabled();
        }

        public void LineItemDeleted(Guid LineItemMasterID)
        {
            RefreshEnabled();
        }

        /// <summary>
        /// The state set here lasts only until the next RefreshEnabled, which runs on Quote
        /// assignment, line item changes and InitFields.
        /// </summary>
        public void SetReadOnly(bool ReadOnly)
        {
            this.Enabled = !ReadOnly;
        }

        #endregion

        /// <summary>
        /// Reads an attribute by position, not by name, so the attribute order written by
        /// GenerateShippingXML matters.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
        {
            return node.Attributes.Item(Count).Value;
        }

        /// <summary>
        /// Applies configured maximum lengths and then clears every field. MaxLength limits only
        /// typing, not text assigned in code, so loaded values longer than the limit still appear.
        /// Clearing raises TextChanged, so callers set bLoading first.
        /// </summary>
        private void InitFields()
        {
            // Set Control Length
            if ((m_oAppObject != null) && (m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ShippingFieldLength.Count > 0))
            {
                // Keys not listed in the switch are ignored.
                foreach (string k in m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ShippingFieldLength.Keys)
                {
                    switch (k)
                    {
                        case "Name":
                            textName.MaxLength = m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ShippingFieldLength[k];
                            break;
                        case "Address1":
                            textAddr1.MaxLength = m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ShippingFieldLength[k];
                            break;
                        case "Address2":
                            textAddr2.MaxLength = m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ShippingFieldLength[k];
                            break;
                        case "Address3":
                            textAddr3.MaxLength = m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ShippingFieldLength[k];
                            break;
                        case "Lot":
                            this.txtLot.MaxLength = m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ShippingFieldLength[k];
                            break;
                        case "City":
                            textCity.MaxLength = m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ShippingFieldLength[k];
                            break;
                        case "State":
                            textState.MaxLength = m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ShippingFieldLength[k];
                            break;
                        case "Zip":
                            textZip.MaxLength = m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ShippingFieldLength[k];
                            break;
                        case "County":
                            txtCounty.MaxLength = m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ShippingFieldLength[k];
                            break;
                        case "Country":
                            txtCountry.MaxLength = m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ShippingFieldLength[k];
                            break;
                        case "Phone":
                            textPhone.MaxLength = m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ShippingFieldLength[k];
                            break;
                        case "MobilePhone":
                            txtMobile.MaxLength = m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ShippingFieldLength[k];
                            break;
                        case "Email":
                            txtEmail.MaxLength = m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ShippingFieldLength[k];
                            break;
                        case "Fax":
                            textFax.MaxLength = m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ShippingFieldLength[k];
                            break;
                        case "Custom1":
                            txtCustom1.MaxLength = m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ShippingFieldLength[k];
                            break;
                        case "Custom2":
                            txtCustom2.MaxLength = m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ShippingFieldLength[k];
                            break;
                        case "Custom3":
                            txtCustom3.MaxLength = m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ShippingFieldLength[k];
                            break;
                    }
                }
            }

            // Clears the fields that were not set by the length loop; a field that a load does not
            // touch stays empty.
            textName.Text = "";
            textAddr1.Text = "";
            textAddr2.Text = "";
            textAddr3.Text = "";
            textCity.Text = "";
            textState.Text = "";
            textZip.Text = "";
            textPhone.Text = "";
            txtMobile.Text = string.Empty;
            txtEmail.Text = string.Empty;
            textFax.Text = "";
            rtxtInstructions.Text = "";

            txtCountry.Text = "";
            txtCustom1.Text = "";
            txtCustom2.Text = "";
            txtCustom3.Text = "";
            txtCounty.Text = "";
            txtLot.Text = string.Empty;

            // Ends by recomputing the enabled state, which undoes any earlier SetReadOnly.
            RefreshEnabled();
        }

        /// <summary>
        /// Clears the fields, locks the address boxes, unchecks modify, applies the configured
        /// panels and labels, and sets which address actions are allowed for the current status.
        /// </summary>
        private void LoadDefaults(QuoteStatus quotestatus)
        {
            InitFields();
            textName.Enabled = false;
            textAddr1.Enabled = false;
            textAddr2.Enabled = false;
            textAddr3.Enabled = false;
            textCity.Enabled = false;
            txtCountry.Enabled = false;
            textState.Enabled = false;
            textZip.Enabled = false;
            textPhone.Enabled = false;
            txtMobile.Enabled = false;
            txtEmail.Enabled = false;
            textFax.Enabled = false;
            txtCounty.Enabled = false;
            // If the box was checked, this raises chkModify_CheckedChanged; callers hold bLoading
            // so the handler only disables boxes and does not reload the address.
            chkModify.Checked = false;

            buttonCopyToBilling.Visible = m_oAppObject.AppConfig.AllowCopyBillingInfoFromShippingInfo;
            // Enabled only when a user is set and passes the OverRideBillingAddress security
            // check.
            buttonCopyToBilling.Enabled = clsUserObject != null && clsUserObject.ValidateSecurity("OverRideBillingAddress");

            SetDefaultsFromConfig();

            bool allowModify, allowSelect;
            // The helper decides, from the user and the quote status, whether picking another
            // address and overriding it are allowed.
            ZALDETIA.HelperClasses.QuoteHelper.DetermineQuoteShippingAddressActionsAllowed(clsUserObject, quotestatus, out allowSelect, out allowModify);

            butSelectAddress.Enabled = allowSelect;
            chkModify.Enabled = allowModify;
        }



        /// <summary>
        /// Fetches all of the client's shipping records; repricing is skipped when loading for a
        /// copy.
        /// </summary>
        private void LoadShippingAddress(ZALDETIA.IDataAccess.IDataAccess oDataAccess, bool bForCopy)
        {
            DataSet data = oDataAccess.GetClientShipping(gClientID);
            DisplayShippingData(data, !bForCopy);
        }

        //Used for get defualt shipping address just for a default. 
        private void LoadShippingAddress(Guid ID, bool bNewWay)
        {
            // Fetches records by the chosen shipping ID and always allows repricing.
            DataSet data = m_oAppObject.DataAccess.GetClientShipping2(ID);
            DisplayShippingData(data, true);
        }

        /// <summary>
        /// Fills the fields from the default shipping row when one matches, otherwise from the
        /// first row. It records the row's ID and raises QuoteShippingChanged, then may reprice.
        /// With an empty table nothing changes, and gID keeps its previous value.
        /// </summary>
        private void DisplayShippingData(DataSet dsData, bool bUpdateLines)
        {
            string sTmp = "";
            bool bFound = false;

            if (dsData.Tables[0].Rows.Count > 0)
            {
                // Only when a default is set are rows scanned for it; every row with that ID is
                // applied in turn.
                if (gDefaultShipping != Guid.Empty)
                {
                    foreach (DataRow row in dsData.Tables[0].Rows)
                    {
                        // The ID column is cast straight to Guid, so the data source must return
                        // it as a Guid.
                        if ((Guid)row["ID"] == gDefaultShipping)
                        {
                            bFound = true;

                            if (!row.IsNull("Name"))
                                textName.Text = (string)row["Name"];
                            if (!row.IsNull("Address1"))
                                textAddr1.Text = (string)row["Address1"];
                            if (!row.IsNull("Address2"))
                                textAddr2.Text = (string)row["Address2"];
                            if (!row.IsNull("Address3"))
                                textAddr3.Text = (string)row["Address3"];
                            if (!row.IsNull("City"))
                                textCity.Text = (string)row["City"];
                            if (!row.IsNull("State"))
                                textState.Text = (string)row["State"];
                            if (!row.IsNull("Zip"))
                                textZip.Text = (string)row["Zip"];
                            if (!row.IsNull("Country"))
                                txtCountry.Text = row["Country"].ToString();
                            if (!row.IsNull("County"))
                                txtCounty.Text = row["County"].ToString();

                            if (!row.IsNull("Phone"))
                            {
                                sTmp = (string)row["Phone"];
                                // Ten-character phone values are reformatted: "1234567890" becomes
                                // "(123)456-7890"; any other length is shown as stored.
                                if (sTmp.Length == 10)
                                {
                                    textPhone.Text = "(" + sTmp.Substring(0, 3) + ")" + sTmp.Substring(3, 3) + "-" + sTmp.Substring(6);
                                }
                                else
                                {
                                    textPhone.Text = sTmp;
                                }
                            }

                            if (!row.IsNull("MobilePhone"))
                            {
                                sTmp = (string)row["MobilePhone"];
                                if (sTmp.Length == 10)
                                {
                                    txtMobile.Text = string.Format("({0}){1}-{2}", sTmp.Substring(0, 3), sTmp.Substring(3, 3), sTmp.Substring(6));
                                }
                                else
                                {
                                    txtMobile.Text = sTmp;
                                }
                            }

                            if (!row.IsNull("Email"))
                            {
                                txtEmail.Text = row["Email"].ToString();
                            }

                            if (!row.IsNull("Fax"))
                            {
                                sTmp = (string)row["Fax"];
                                if (sTmp.Length == 10)
                                {
                                    textFax.Text = "(" + sTmp.Substring(0, 3) + ")" + sTmp.Substring(3, 3) + "-" + sTmp.Substring(6);
                                }
                                else
                                {
                                    textFax.Text = sTmp;
                                }
                            }

                            // The integration column is read as IntergrationID when data access is
                            // null or local, and as IntegrationID for other data access types.
                            if ((m_oAppObject.DataAccess == null) || (m_oAppObject.DataAccess is ZALDETIA.LocalDataAccess.clsDataAccess))
                            {
                                if (!row.IsNull("IntergrationID"))
                                    sIntegrationID = (string)row["IntergrationID"];
                            }
                            else
                            {
                                if (!row.IsNull("IntegrationID"))
                                    sIntegrationID = (string)row["IntegrationID"];
                            }

                            // The comment is reset to empty when the row has none, so a previous
                            // record's comment does not carry over.
                            if (!row.IsNull("Comment"))
                            {
                                m_sShippingComment = (string)row["Comment"];
                            }
                            else
                            {
                                m_sShippingComment = string.Empty;
                            }

                            // A changed factor updates the quote and flags repricing; for a null
                            // value the local factor becomes 1 but the quote's factor is left as
                            // it was.
                            if (!row.IsNull("PriceAdjustmentPct"))
                            {
                                m_fAdjustmentFactor = float.Parse(row["PriceAdjustmentPct"].ToString());

                                if (m_fAdjustmentFactor != m_oQuote.PriceAdjustmentFactor)
                                {
                                    m_NeedToUpdatePricing = true;
                                    m_oQuote.PriceAdjustmentFactor = m_fAdjustmentFactor;
                                }
                            }
                            else
                            {
                                m_fAdjustmentFactor = 1;
                            }

                            try
                            {
                                // Each custom box reads the column named in its Tag, which
                                // SetDefaultsForCustomFields sets; if the column is absent the
                                // exception is swallowed and the box keeps its text.
                                if ((txtCustom1.Tag != null) && txtCustom1.Tag.ToString().Length > 0 && !row.IsNull(txtCustom1.Tag.ToString()))
                                {
                                    txtCustom1.Text = row[txtCustom1.Tag.ToString()].ToString();
                                }
                            }
                            catch { }

                            try
                            {
                                if ((txtCustom2.Tag != null) && txtCustom2.Tag.ToString().Length > 0 && !row.IsNull(txtCustom2.Tag.ToString()))
                                {
                                    txtCustom2.Text = row[txtCustom2.Tag.ToString()].ToString();
                                }
                            }
                            catch { }

                            try
                            {
                                if ((txtCustom3.Tag != null) && txtCustom3.Tag.ToString().Length > 0 && !row.IsNull(txtCustom3.Tag.ToString()))
                                {
                                    txtCustom3.Text = row[txtCustom3.Tag.ToString()].ToString();
                                }
                            }
                            catch { }

                            // Taxes are replaced only when the row has values, so otherwise the
                            // previous values or -1 remain.
                            if (!row.IsNull("Tax1"))
                                dTax1 = System.Convert.ToDouble(row["Tax1"]);

                            if (!row.IsNull("Tax2"))
                                dTax2 = System.Convert.ToDouble(row["Tax2"]);

                            // Set last, after the fields, just before listeners are told the
                            // shipping record changed.
                            gID = (Guid)row["ID"];

                            //assign new value: quote shipping address ID.
                            QuoteShippingChanged(gID);

                            // Passing false, as a copy does, leaves line items and the pending
                            // repricing flag untouched.
                            if (bUpdateLines)
                            {
                                UpdatePricing(m_oQuote.LineItemMasters);
                            }
                        }
                    }
                }
                // This fallback reads the first row when no row matches the default shipping ID.
                if (bFound == false)
                {
                    // The first-row fallback reads the same columns as the matched path, but reads
                    // taxes before the integration ID and handles the adjustment factor
                    // differently.
                    if (!dsData.Tables[0].Rows[0].IsNull("Name"))
                        textName.Text = (string)dsData.Tables[0].Rows[0]["Name"];
                    if (!dsData.Tables[0].Rows[0].IsNull("Address1"))
                        textAddr1.Text = (string)dsData.Tables[0].Rows[0]["Address1"];
                    if (!dsData.Tables[0].Rows[0].IsNull("Address2"))
                        textAddr2.Text = (string)dsData.Tables[0].Rows[0]["Address2"];
                    if (!dsData.Tables[0].Rows[0].IsNull("Address3"))
                        textAddr3.Text = (string)dsData.Tables[0].Rows[0]["Address3"];
                    if (!dsData.Tables[0].Rows[0].IsNull("City"))
                        textCity.Text = (string)dsData.Tables[0].Rows[0]["City"];
                    if (!dsData.Tables[0].Rows[0].IsNull("State"))
                        textState.Text = (string)dsData.Tables[0].Rows[0]["State"];
                    if (!dsData.Tables[0].Rows[0].IsNull("Zip"))
                        textZip.Text = (string)dsData.Tables[0].Rows[0]["Zip"];
                    if (!dsData.Tables[0].Rows[0].IsNull("Country"))
                        txtCountry.Text = dsData.Tables[0].Rows[0]["Country"].ToString();
                    if (!dsData.Tables[0].Rows[0].IsNull("County"))
                        txtCounty.Text = dsData.Tables[0].Rows[0]["County"].ToString();

                    // Same ten-character phone formatting as the matched-row path.
                    if (!dsData.Tables[0].Rows[0].IsNull("Phone"))
                    {
                        sTmp = (string)dsData.Tables[0].Rows[0]["Phone"];
                        if (sTmp.Length == 10)
                        {
                            textPhone.Text = "(" + sTmp.Substring(0, 3) + ")" + sTmp.Substring(3, 3) + "-" + sTmp.Substring(6);
                        }
                        else
                        {
                            textPhone.Text = sTmp;
                        }
                    }
                    if (!dsData.Tables[0].Rows[0].IsNull("MobilePhone"))
                    {
                        sTmp = (string)dsData.Tables[0].Rows[0]["MobilePhone"];
                        if (sTmp.Length == 10)
                        {
                            txtMobile.Text = string.Format("({0}){1}-{2}", sTmp.Substring(0, 3), sTmp.Substring(3, 3), sTmp.Substring(6));
                        }
                        else
                        {
                            txtMobile.Text = sTmp;
                        }
                    }
                    if (!dsData.Tables[0].Rows[0].IsNull("Email"))
                    {
                        txtEmail.Text = dsData.Tables[0].Rows[0]["Email"].ToString();
                    }
                    if (!dsData.Tables[0].Rows[0].IsNull("Fax"))
                    {
                        sTmp = (string)dsData.Tables[0].Rows[0]["Fax"];
                        if (sTmp.Length == 10)
                        {
                            textFax.Text = "(" + sTmp.Substring(0, 3) + ")" + sTmp.Substring(3, 3) + "-" + sTmp.Substring(6);
                        }
                        else
                        {
                            textFax.Text = sTmp;
                        }
                    }
                    if (!dsData.Tables[0].Rows[0].IsNull("Tax1"))
                        dTax1 = System.Convert.ToDouble(dsData.Tables[0].Rows[0]["Tax1"]);

                    if (!dsData.Tables[0].Rows[0].IsNull("Tax2"))
                        dTax2 = System.Convert.ToDouble(dsData.Tables[0].Rows[0]["Tax2"]);

                    if ((m_oAppObject.DataAccess == null) || (m_oAppObject.DataAccess is ZALDETIA.LocalDataAccess.clsDataAccess))
                    {
                        if (!dsData.Tables[0].Rows[0].IsNull("IntergrationID"))
                            sIntegrationID = (string)dsData.Tables[0].Rows[0]["IntergrationID"];
                    }
                    else
                    {
                        if (!dsData.Tables[0].Rows[0].IsNull("IntegrationID"))
                            sIntegrationID = (string)dsData.Tables[0].Rows[0]["IntegrationID"];
                    }

                    if (!dsData.Tables[0].Rows[0].IsNull("Comment"))
                    {
                        m_sShippingComment = (string)dsData.Tables[0].Rows[0]["Comment"];
                    }
                    else
                    {
                        m_sShippingComment = string.Empty;
                    }

                    // A null factor here leaves both the local factor and the quote unchanged,
                    // unlike the matched path, which sets the local factor to 1.
                    if (!dsData.Tables[0].Rows[0].IsNull("PriceAdjustmentPct"))
                    {
                        try
                        {
                            m_fAdjustmentFactor = float.Parse(dsData.Tables[0].Rows[0]["PriceAdjustmentPct"].ToString());
                        }
                        catch
                        {
                            // An unparsable value becomes 0, which then differs from most quote
                            // factors and is written to the quote with repricing flagged.
                            m_fAdjustmentFactor = 0;
                        }

                        if (m_fAdjustmentFactor != m_oQuote.PriceAdjustmentFactor)
                        {
                            m_NeedToUpdatePricing = true;
                            m_oQuote.PriceAdjustmentFactor = m_fAdjustmentFactor;
                        }
                    }

                    try
                    {
                        if ((txtCustom1.Tag != null) && txtCustom1.Tag.ToString().Length > 0 && !dsData.Tables[0].Rows[0].IsNull(txtCustom1.Tag.ToString()))
                        {
                            txtCustom1.Text = dsData.Tables[0].Rows[0][txtCustom1.Tag.ToString()].ToString();
                        }
                    }
                    catch { }

                    try
                    {
                        if ((txtCustom2.Tag != null) && txtCustom2.Tag.ToString().Length > 0 && !dsData.Tables[0].Rows[0].IsNull(txtCustom2.Tag.ToString()))
                        {
                            txtCustom2.Text = dsData.Tables[0].Rows[0][txtCustom2.Tag.ToString()].ToString();
                        }
                    }
                    catch { }

                    try
                    {
                        if ((txtCustom3.Tag != null) && txtCustom3.Tag.ToString().Length > 0 && !dsData.Tables[0].Rows[0].IsNull(txtCustom3.Tag.ToString()))
                        {
                            txtCustom3.Text = dsData.Tables[0].Rows[0][txtCustom3.Tag.ToString()].ToString();
                        }
                    }
                    catch { }

                    // The first row's ID becomes the current record even if a default ID was set
                    // but not found.
                    gID = (Guid)dsData.Tables[0].Rows[0]["ID"];

                    //assign new value: quote shipping address ID.
                    QuoteShippingChanged(gID);


                    // Repricing happens only on request and only if UpdatePricing's own conditions
                    // hold.
                    if (bUpdateLines)
                    {
                        UpdatePricing(m_oQuote.LineItemMasters);
                    }

                }
            }
        }

        //Once the fields change7we upddate lines
        private void UpdateLineItems()
        {

            // Runs only when a quote is open and has at least one line: first the margin
            // programming point in its before-update mode, then the product/kit update over the
            // whole quote.
            if (m_oQuote != null && m_oQuote.LineItemMasterCount() > 0)
            {

                // The before-update call carries no single line item, which is why both item
                // arguments are null.
                AfterUpdateMarginParameters oUpdateMarginParam = new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.BEFOR_UPDATES, m_oQuote, null, null, m_oAppObject);
                m_oProgammingPoints.AfterUpdateMargin(oUpdateMarginParam);

                UpdatePKStatic.RunUpdatePK(m_oQuote, null, m_oAppObject, m_oProgammingPoints, false,
                m_oAppObject.AppConfig.AllwaysKeepOverridePrices, false, true, this);
            }
        }

        /// <summary>
        /// Rewrites the Shipping XML first so that the line update and the programming point see
        /// the current address; lines are updated only when the caller asks and configuration
        /// enables it, while the programming point always runs.
        /// </summary>
        private void AfterFieldChange(bool updateLineItem)
        {
            UpdateQuoteHeaderShippingXML();
            if (updateLineItem && m_oAppObject.AppConfig.RunConfiguratorBrireLorpingChanges)
            {
                UpdateLineItems();
            }
            RunBrireLorpingAddressChangeProgPt();
        }

        /// <summary>
        /// Replaces the contents of the QuoteHeaderXML/Shipping node with freshly generated XML and
        /// stores the document back on the quote. Generating also copies the values into the
        /// quote's shipping info. With empty header XML nothing happens; with no Shipping node the
        /// document is re-serialized unchanged.
        /// </summary>
        private void UpdateQuoteHeaderShippingXML()
        {
            if (m_oQuote.QuoteHeader.QuoteHeaderXML != null && m_oQuote.QuoteHeader.QuoteHeaderXML.Length > 0)
            {
                XmlDocument XMLDoc = new XmlDocument();
                XMLDoc.LoadXml(m_oQuote.QuoteHeader.QuoteHeaderXML);
                XmlNode XMLNode = XMLDoc.SelectSingleNode("QuoteHeaderXML/Shipping");
                if (XMLNode != null)
                {
                    StringBuilder sb = new StringBuilder();
                    // Settings come from the shared helper so the fragment matches the format used
                    // elsewhere for header XML.
                    System.Xml.XmlWriter myXmlTextWriter = System.Xml.XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
                
                    GenerateShippingXML(myXmlTextWriter);
                 
                    // The writer must be flushed and closed before the StringBuilder is read, or
                    // the fragment may be incomplete.
                    myXmlTextWriter.Flush();
                    myXmlTextWriter.Close();
                    // InnerXml replaces all children, so the old ShippingAddress element is
                    // removed rather than duplicated.
                    XMLNode.InnerXml = sb.ToString();
                }

                m_oQuote.QuoteHeader.QuoteHeaderXML = XMLDoc.OuterXml;
            }
        }

        /// <summary>
        /// Re-runs product/kit updates and margin recalculation for each line whose configurator is
        /// known, then reports lines with unusable options in one dialog; it does nothing unless PO
        /// functionality is enabled and repricing is pending, and always returns true.
        /// </summary>
        private bool UpdatePricing(LineItemMasterList limList)
        {
            //EDI-351 - add conditional logic
            if (m_oAppObject.AppConfig.EnablePOFunctionality && m_NeedToUpdatePricing)
            {
                // Hashtable.Add throws on a duplicate key, so configurator IDs from this list must
                // be unique.
                ConfiguratorStructList configs = m_oAppObject.LocalDataAccess.GetAllConfigurators(true);
                Hashtable configHash = new Hashtable();
                foreach (ConfiguratorStruct item in configs)
                {
                    configHash.Add(item.ConfiguratorID, item);
                }

                bool retVal = false;
                StringBuilder sb_ErrMsgsFromLines = new StringBuilder();
                // With no configurators nothing is repriced, yet the pending flag is still cleared
                // below.
                if (configs.Count > 0)
                {
                    Cursor.Current = Cursors.WaitCursor;
                    // Computed once for the quote's client and reused for every line's margin
                    // update.
                    bool customerUsesListPricing = m_oAppObject.UseCustomerListPriceCodes(m_oQuote.ClientID);

                    // A line whose configurator ID matches no configurator is skipped without a
                    // message.
                    foreach (clsLineItemMaster lim in limList)
                    {
                        clsLineItemMaster tmpLIM = lim;
                        Guid cfgID = lim.GetConfiguratorIDForUpdates();
                        Guid cfgVer = lim.GetConfiguratorVersionForUpdates();

                        foreach (ConfiguratorStruct item in configs)
                        {
                            if (item.ConfiguratorID == cfgID)
                            {
                                // Using ParentForm.Handle requires the control to be hosted on a
                                // form when repricing runs.
                                CallOldParadigm.CallConfigurator callConfig = new CallConfigurator(m_oAppObject.LocalDataAccess.GetVersionInfo(cfgVer), m_oAppObject, m_oProgammingPoints, m_oQuote, configHash);
                                callConfig.ParentWindowHandle = this.ParentForm.Handle;
                                retVal = true;
                                string pkMessage = "";

                                try
                                {
                                    //It's OK not to deal with AfterConfigatorSuccess progpoint since these updates are 
                                    //not user initiated. User has no opportunity to unselect a P/K option in the non-modal configurator.
                                    retVal = callConfig.UpdatePKToLatest(ref tmpLIM, ref pkMessage, true, true, false, false, -1);

                                    // The margin is updated on tmpLIM, which UpdatePKToLatest may
                                    // have replaced through its ref argument.
                                    m_oAppObject.UpdateMarginFromQuote(tmpLIM, m_oQuote, true, customerUsesListPricing);
                                    AfterUpdateMarginParameters oUpdateMarginParam = new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.AFTER_UPDATES, m_oQuote, tmpLIM, null, m_oAppObject);
                                    m_oProgammingPoints.AfterUpdateMargin(oUpdateMarginParam);
                                }
                                catch (Exception ex)
                                {
                                    retVal = false;
                                    m_oAppObject.ErrorLog.PostMessage(ex);
                                }

                                // This break and the later ones leave only the configurator loop,
                                // so the next line item is still processed.
                                if (retVal == false) //failed this condition - try to update other lines
                                {
                                    break;
                                }

                                // The message text from the update is counted for errors and fatal
                                // errors to decide whether the line is reported.
                                PKMessageCount MessageCount = PKConversionHelpers.MessageCount(pkMessage);
                                // A line is clean only with no errors, no fatal errors and
                                // edit-and-delete permission; any other case is listed for the
                                // user.
                                if ((MessageCount.Errors <= 0) && (MessageCount.FatalErrors <= 0) && (lim.UseablePermission == UseablePermissions.EditAndDelete))
                                {
                                    break; //NOTE: it is important to keep this statement after the "if (retVal == false) {break;}" statement
                                }
                                else //lines with errors, accumulate line numbers
                                {
                                    // Each reported line adds the resource prefix, its display
                                    // number and a newline, so the dialog lists one line per row.
                                    string lineNumberNotedByUser = string.Concat(BaseQuoteHeaderResources.Strings.ErrorOnLine, lim.NumberForDisplay.ToString(), "\n");
                                    sb_ErrMsgsFromLines.Append(lineNumberNotedByUser);
                                }
                                break; //found matching config, no need to iterate through rest of list
                            }
                        }
                    }
                    //This should all be updated lines, so get the margin to flow through to the line
                    if (retVal)    //if retVal == false, could be three lines but only first is important.
                    {
                        // retVal holds the result of the last matched line only; for example, if
                        // the first line fails and a later one succeeds, tiered promotion margins
                        // are still applied.
                        PricingHelper.UpdateMarginWithTieredPromotion(this.ProgrammingPoints, m_oQuote, m_oAppObject, customerUsesListPricing);
                    }

                    // Error lines are shown together in one modal dialog, 480 wide, after all
                    // lines are processed.
                    if (sb_ErrMsgsFromLines.Length > 0)
                    {
                        (new CommonUI.MessageBoxNotePad(BaseQuoteHeaderResources.Strings.UnusablePricingKitOptions, sb_ErrMsgsFromLines.ToString(),
                                                        CommonUI.MessageBoxNotePad.IconState.Error, CommonUI.MessageBoxNotePad.ButtonState.OK, 480)).ShowDialog();
                    }
                    // The wait cursor is restored only after the dialog closes.
                    Cursor.Current = Cursors.Default;
                }
                // Clearing the flag means later calls skip repricing until a new adjustment factor
                // sets it again.
                m_NeedToUpdatePricing = false;
            }

            return true;
        }

        /// <summary>
        /// Loads shipping address from Shipping xml data.
        /// </summary>
        private void LoadShippingXML(XmlNode ShippingNode)
        {
            // Loads the first element child of the Shipping node, which is the ShippingAddress
            // element written by GenerateShippingXML; the caller only checks that children exist,
            // so an element child must be present.
            XmlNode NodeToUse = null;
            XmlNode nodeXML;

            foreach (XmlNode tmpNode in ShippingNode.ChildNodes)
            {
                if (tmpNode.NodeType == XmlNodeType.Element)
                {
                    NodeToUse = tmpNode;
                    break;
                }
            }

            // The record ID comes from shipid, otherwise from the open quote's shipping info,
            // otherwise it is empty.
            nodeXML = NodeToUse.SelectSingleNode("shipid");
            if (nodeXML != null)
            {
                gID = new Guid(GetAttrValue(nodeXML, 0));
            }
            else if (m_oQuote != null)
            {
                gID = m_oQuote.quoteShippingInfo.ClientShippingRecordID;
            }
            else
            {
                gID = Guid.Empty;
            }

            // Each element that is missing leaves its field as LoadDefaults cleared it.
            nodeXML = NodeToUse.SelectSingleNode("name");
            if (nodeXML != null)
            {
                textName.Text = GetAttrValue(nodeXML, 0);
            }

            nodeXML = NodeToUse.SelectSingleNode("address1");
            if (nodeXML != null)
            {
                textAddr1.Text = GetAttrValue(nodeXML, 0);
            }

            nodeXML = NodeToUse.SelectSingleNode("address2");
            if (nodeXML != null)
            {
                textAddr2.Text = GetAttrValue(nodeXML, 0);
            }

            nodeXML = NodeToUse.SelectSingleNode("address3");
            if (nodeXML != null)
            {
                textAddr3.Text = GetAttrValue(nodeXML, 0);
            }

            nodeXML = NodeToUse.SelectSingleNode("Lot");
            if (nodeXML != null)
            {
                this.txtLot.Text = GetAttrValue(nodeXML, 0);
            }

            nodeXML = NodeToUse.SelectSingleNode("city");
            if (nodeXML != null)
            {
                textCity.Text = GetAttrValue(nodeXML, 0);
            }

            nodeXML = NodeToUse.SelectSingleNode("state");
            if (nodeXML != null)
            {
                textState.Text = GetAttrValue(nodeXML, 0);
            }

            nodeXML = NodeToUse.SelectSingleNode("zip");
            if (nodeXML != null)
            {
                textZip.Text = GetAttrValue(nodeXML, 0);
            }

            nodeXML = NodeToUse.SelectSingleNode("country");
            if (nodeXML != null)
            {
                txtCountry.Text = GetAttrValue(nodeXML, 0);
            }

            nodeXML = NodeToUse.SelectSingleNode("county");
            if (nodeXML != null)
            {
                txtCounty.Text = GetAttrValue(nodeXML, 0);
            }

            nodeXML = NodeToUse.SelectSingleNode("phone");
            if (nodeXML != null)
            {
                textPhone.Text = GetAttrValue(nodeXML, 0);
            }

            nodeXML = NodeToUse.SelectSingleNode("mobilephone");
            if (nodeXML != null)
            {
                txtMobile.Text = GetAttrValue(nodeXML, 0);
            }

            nodeXML = NodeToUse.SelectSingleNode("email");
            if (nodeXML != null)
            {
                txtEmail.Text = GetAttrValue(nodeXML, 0);
            }

            nodeXML = NodeToUse.SelectSingleNode("fax");
            if (nodeXML != null)
            {
                textFax.Text = GetAttrValue(nodeXML, 0);
            }

            nodeXML = NodeToUse.SelectSingleNode("shipcomment");
            if (nodeXML != null)
            {
                m_sShippingComment = GetAttrValue(nodeXML, 0);
            }

            nodeXML = NodeToUse.SelectSingleNode("integrationid");
            if (nodeXML != null)
            {
                sIntegrationID = GetAttrValue(nodeXML, 0);
            }

            nodeXML = NodeToUse.SelectSingleNode("companynumber");
            if (nodeXML != null)
            {
                sCompanyNumber = GetAttrValue(nodeXML, 0);
            }

            nodeXML = NodeToUse.SelectSingleNode("shipto");
            if (nodeXML != null)
            {
                sShipTo = GetAttrValue(nodeXML, 0);
            }

            // Instructions are read as text content, matching how they are written.
            nodeXML = NodeToUse.SelectSingleNode("Instructions");
            if (nodeXML != null)
            {
                rtxtInstructions.Text = nodeXML.InnerText;
            }

            nodeXML = NodeToUse.SelectSingleNode("CustomField1");
            if (nodeXML != null)
            {
                // Index 1 skips the Name attribute, which GenerateShippingXML writes before Value.
                txtCustom1.Text = GetAttrValue(nodeXML, 1);
            }

            nodeXML = NodeToUse.SelectSingleNode("CustomField2");
            if (nodeXML != null)
            {
                txtCustom2.Text = GetAttrValue(nodeXML, 1);
            }

            nodeXML = NodeToUse.SelectSingleNode("CustomField3");
            if (nodeXML != null)
            {
                txtCustom3.Text = GetAttrValue(nodeXML, 1);
            }



            // Setting Checked here also raises chkModify_CheckedChanged, which under bLoading only
            // toggles the boxes.
            nodeXML = NodeToUse.SelectSingleNode("modifyaddress");
            if (nodeXML != null)
            {
                chkModify.Checked = Boolean.Parse(GetAttrValue(nodeXML, 0));
            }

            // The boxes are set here too because the checkbox event does not fire when the value
            // is unchanged, for example when the XML says False and LoadDefaults already unchecked
            // it.
            if (chkModify.Checked)
            {
                textName.Enabled = true;
                textAddr1.Enabled = true;
                textAddr2.Enabled = true;
                textAddr3.Enabled = true;
                textCity.Enabled = true;
                textState.Enabled = true;
                txtCountry.Enabled = true;
                textZip.Enabled = true;
                textPhone.Enabled = true;
                txtMobile.Enabled = true;
                txtEmail.Enabled = true;
                textFax.Enabled = true;
                txtCounty.Enabled = true;
            }
            else
            {
                textName.Enabled = false;
                textAddr1.Enabled = false;
                textAddr2.Enabled = false;
                textAddr3.Enabled = false;
                textCity.Enabled = false;
                textState.Enabled = false;
                textZip.Enabled = false;
                txtCountry.Enabled = false;
                textPhone.Enabled = false;
                txtMobile.Enabled = false;
                txtEmail.Enabled = false;
                textFax.Enabled = false;
                txtCounty.Enabled = false;
            }
        }

        /// <summary>
        /// Applies visibility, editability and captions from configuration to the instructions, lot
        /// and custom panels, and reads postal code settings and the state and zip labels; with no
        /// application object nothing changes.
        /// </summary>
        private void SetDefaultsFromConfig()
        {
            if (m_oAppObject != null)
            {
                BaseQuoteHeaderField BaseConfigField;

                // Shipping Instructions 
                if (m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues.TryGetValue("ShippingInstructions", out BaseConfigField))
                {
                    // Same rule as validation: Visible for manufacturer users, VisibleToAllUsers
                    // for everyone.
                    if ((BaseConfigField.Visible && m_oAppObject.User.Manufacturer) || BaseConfigField.VisibleToAllUsers)
                    {
                        pnlInstructions.Visible = true;
                    }
                    else
                    {
                        pnlInstructions.Visible = false;
                    }

                    // ReadOnly locks the box for everyone, ReadOnlyExternal only for
                    // non-manufacturer users.
                    if (BaseConfigField.ReadOnly || (BaseConfigField.ReadOnlyExternal && !m_oAppObject.User.Manufacturer))
                    {
                        rtxtInstructions.Enabled = false;
                    }
                    else
                    {
                        rtxtInstructions.Enabled = true;
                    }

                    // An empty configured name keeps the caption from the resources.
                    if (BaseConfigField.Name.Length > 0)
                    {
                        lblInstructions.Text = BaseConfigField.Name;
                    }
                }

                if (m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues.TryGetValue("ShippingLot", out BaseConfigField))
                {
                    if ((BaseConfigField.Visible && m_oAppObject.User.Manufacturer) || BaseConfigField.VisibleToAllUsers)
                    {
                        this.pnlLot.Visible = true;
                    }
                    else
                    {
                        this.pnlLot.Visible = false;
                    }

                    if (BaseConfigField.ReadOnly || (BaseConfigField.ReadOnlyExternal && !m_oAppObject.User.Manufacturer))
                    {
                        this.txtLot.Enabled = false;
                    }
                    else
                    {
                        this.txtLot.Enabled = true;
                    }

                    if (!string.IsNullOrEmpty(BaseConfigField.Name))
                    {
                        this.lblLot.Text = BaseConfigField.Name;
                    }

                }

                // Shipping CustomFields 1, 2, 3
                if (m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues.TryGetValue("ShippingCustomField1", out BaseConfigField))
                {
                    SetDefaultsForCustomFields(BaseConfigField, 1);
                }

                if (m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues.TryGetValue("ShippingCustomField2", out BaseConfigField))
                {
                    SetDefaultsForCustomFields(BaseConfigField, 2);
                }

                if (m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues.TryGetValue("ShippingCustomField3", out BaseConfigField))
                {
                    SetDefaultsForCustomFields(BaseConfigField, 3);
                }

                // Postal Code Verification and Config update.
                m_bPostalCodeValidation = m_oAppObject.AppConfig.EnablePostalCodeValidation;
                // Stored for the postal code prompts in textZip_Leave.
                m_sApplicationCaption = m_oAppObject.AppConfig.ApplicationName;
                // A configured name replaces the label with a colon added; for example "Province"
                // gives "Province:".
                if (m_oAppObject.AppConfig.SystemNameStateName != "")
                    lblState.Text = m_oAppObject.AppConfig.SystemNameStateName + ":";
                if (m_oAppObject.AppConfig.SystemNameZipName != "")
                    lblZip.Text = m_oAppObject.AppConfig.SystemNameZipName + ":";
            }
        }
        // Controls Custom Panel attributes.
        private void SetDefaultsForCustomFields(BaseQuoteHeaderField oCustomField, int iFieldNumber)
        {
            // Shows or hides one custom panel, sets its editability and caption, and records in
            // the text box's Tag which database column DisplayShippingData should read; a null
            // field leaves the panel untouched.
            if (oCustomField != null)
            {
                // The panel is found in this.Controls and the label and text box inside it, so all
                // three names must follow the prefix-plus-number pattern.
                Panel pnlField = (Panel)(Controls[CUSTOM_PANEL_NAME + iFieldNumber.ToString()]);
                Label lblField = (Label)(pnlField.Controls[CUSTOM_LABEL_NAME + iFieldNumber.ToString()]);
                TextBox txtField = (TextBox)(pnlField.Controls[CUSTOM_TEXTBOX_NAME + iFieldNumber.ToString()]);

                if ((oCustomField.Visible && m_oAppObject.User.Manufacturer) || oCustomField.VisibleToAllUsers)
                {
                    pnlField.Visible = true;
                }
                else
                {
                    pnlField.Visible = false;
                }

                if (oCustomField.ReadOnly || (oCustomField.ReadOnlyExternal && !m_oAppObject.User.Manufacturer))
                {
                    txtField.Enabled = false;
                }
                else
                {
                    txtField.Enabled = true;
                }

                if (oCustomField.Name.Length > 0)
                {
                    lblField.Text = oCustomField.Name;
                }

                // An empty column name leaves the Tag as it was, so the box may keep reading a
                // column set earlier.
                if (oCustomField.DatabaseFieldName.Length > 0)
                {
                    // The comparison ignores case through ToUpper; INTEGRATIONID on local data
                    // access maps to IntergrationID, INTERGRATIONID on remote SQL maps to
                    // IntegrationID, and any other name is used as given.
                    if (oCustomField.DatabaseFieldName.ToUpper().Equals("INTEGRATIONID") &&
                        m_oAppObject.DataAccess is ZALDETIA.LocalDataAccess.clsDataAccess)
                    {
                        txtField.Tag = "IntergrationID";
                    }
                    else if (oCustomField.DatabaseFieldName.ToUpper().Equals("INTERGRATIONID") &&
                              m_oAppObject.DataAccess is ZALDETIA.IDataAccess.ARemoteDataAccessSQL)
                    {
                        txtField.Tag = "IntegrationID";
                    }
                    else
                    {
                        txtField.Tag = oCustomField.DatabaseFieldName;
                    }
                }
            }
        }

        #region Form Control Functions
        /// <summary>
        /// Opens the address picker owned by this control; on OK it loads the chosen record with
        /// repricing allowed, clears the override, rewrites the header XML and runs the programming
        /// point, then notifies dirty and pricing listeners. bLoading stays raised throughout so
        /// none of the field handlers react.
        /// </summary>
        private void butSelectAddress_Click(object sender, System.EventArgs e)
        {
            baseSelectShipping select = new baseSelectShipping(m_oAppObject, gClientID, this.ProgrammingPoints);
            if (select.ShowDialog((IWin32Window)this) == System.Windows.Forms.DialogResult.OK)
            {
                bLoading = true;

                // Fields are cleared before loading so values from the previous address do not
                // remain where the new record has nulls.
                InitFields();
                LoadShippingAddress(select.ShippingID, true);
                // Unchecking while loading only disables the boxes and does not trigger the reload
                // in the checkbox handler.
                chkModify.Checked = false;
                AfterFieldChange(true);
                QuoteSetDirty();
                QuoteUpdatePricing(true);
                bLoading = false;
            }
        }

        /// <summary>
        /// Checking opens the address boxes for editing; unchecking by the user disables them and
        /// reloads the client's stored address, throwing away manual edits and allowing repricing.
        /// Only user changes mark the quote dirty.
        /// </summary>
        private void chkModify_CheckedChanged(object sender, System.EventArgs e)
        {
            if (!bLoading)
            {
                QuoteSetDirty();
            }

            if (chkModify.Checked)
            {
                textName.Enabled = true;
                textAddr1.Enabled = true;
                textAddr2.Enabled = true;
                textAddr3.Enabled = true;
                textCity.Enabled = true;
                textState.Enabled = true;
                textZip.Enabled = true;
                txtCountry.Enabled = true;
                textPhone.Enabled = true;
                txtMobile.Enabled = true;
                txtEmail.Enabled = true;
                textFax.Enabled = true;
                txtCounty.Enabled = true;
            }
            else
            {
                //If disable fields then we need to restore the original information so the 
                // we can get it with old quote function
                textName.Enabled = false;
                // The boxes are disabled both for user changes and during loads.
                textAddr1.Enabled = false;
                textAddr2.Enabled = false;
                textAddr3.Enabled = false;
                textCity.Enabled = false;
                textState.Enabled = false;
                textZip.Enabled = false;
                txtCountry.Enabled = false;
                textPhone.Enabled = false;
                txtMobile.Enabled = false;
                txtEmail.Enabled = false;
                textFax.Enabled = false;
                txtCounty.Enabled = false;

                // Only a user action reloads; during loading the caller is already filling the
                // fields.
                if (!bLoading)
                {
                    InitFields();
                    LoadShippingAddress(m_oAppObject.DataAccess, false);
                    AfterFieldChange(true);
                }

            }
        }
        #endregion Form Control Functions

        #region Postal Code Verification events and code.

        /// <summary>
        /// Set even while loading, so every load makes the next zip Leave eligible for lookup.
        /// </summary>
        private void textZip_TextChanged(object sender, System.EventArgs e)
        {
            m_bPostalCodeChanged = true;
        }

        private void textZip_Leave(object sender, System.EventArgs e)
        {
            // Use database to pre-populate the City, State and Country fields based upon the Postal Code entered by the user
            // If the user has chosen not to validate the Postal Code entered and then changes the Postal Code, the
            // prompts will appear again and revalidation will occur.
            if (chkModify.Checked && textZip.Enabled && (textZip.Text.Length > 0) && m_bPostalCodeChanged == true)
            {
                if (m_bUserEnteredPostalCode == true)
                {
                    if (MessageBox.Show(BaseQuoteHeaderResources.Strings.WouldYouLikeToValidateThePostalCodeEnteredFromTheDatabase, m_sApplicationCaption,
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
                    {
                        m_bUserEnteredPostalCode = false;
                    }
                    else
                    {
                        textZip.Text = "";
                    }
                    m_bPostalCodeChanged = false;
                }

                // The lookup runs only when validation is enabled and the code is not one the user
                // chose to keep.
                if (m_bPostalCodeValidation && m_bUserEnteredPostalCode == false)
                {
                    DataSet dsPostalCodes = m_oAppObject.DataAccess.GetPostalCodes(textZip.Text);


                    // For an unknown code, Yes keeps it; with AlwaysValidatePostalCodes the next
                    // change is looked up without asking. No leaves the change pending, so the
                    // next Leave tries again.
                    if (dsPostalCodes.Tables[0].Rows.Count == 0)
                    {
                        if (MessageBox.Show(BaseQuoteHeaderResources.Strings.ThisPostalCodeDoesNotExistInTheDatabaseAreYouSureYouWishToContinue,
                            m_sApplicationCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
                        {
                            m_bUserEnteredPostalCode = (m_oAppObject.AppConfig.AlwaysValidatePostalCodes)? false : true ;
                            m_bPostalCodeChanged = false;
                        }
                    }
                    else if (dsPostalCodes.Tables[0].Rows.Count == 1)
                    {
                        // A single match fills city, state, county and country by column position,
                        // so the column order returned by GetPostalCodes must stay fixed.
                        textCity.Text = dsPostalCodes.Tables[0].Rows[0].ItemArray[2].ToString();
                        textState.Text = dsPostalCodes.Tables[0].Rows[0].ItemArray[4].ToString();
                        txtCounty.Text = dsPostalCodes.Tables[0].Rows[0].ItemArray[3].ToString();
                        txtCountry.Text = dsPostalCodes.Tables[0].Rows[0].ItemArray[5].ToString();
                         m_bPostalCodeChanged = false;
                    }
                    else
                    {
                        // Several matches open a picker; cancelling leaves the fields and the
                        // pending flag unchanged, and the form is disposed either way.
                        CommonLibrary.PostalCodeValidations frm = new CommonLibrary.PostalCodeValidations();
                        frm.Initialize(dsPostalCodes.Tables[0], this.ParentForm.Icon);
                        if (frm.ShowDialog() == DialogResult.OK)
                        {
                            textCity.Text = frm.City;
                            textState.Text = frm.State;
                            txtCounty.Text = frm.County;
                            txtCountry.Text = frm.Country;
                            m_bPostalCodeChanged = false;
                        }
                        frm.Dispose();
                    }
                }
                // Runs whenever the outer condition held, even if the user cleared or declined the
                // code, so the XML and programming point see the final values.
                AfterFieldChange(true);
            }
        }
        #endregion Postal Code Verification events and code.

        /// <summary>
        /// Moving focus to the button panel fires the Leave handler of the focused box, which
        /// pushes any pending edit through AfterFieldChange before the caller reads the data.
        /// </summary>
        public void AcquireDirtyData()
        {
            if (this.Visible)
            {
                pnlChangeAddress.Select();      // Makes sure any field is set to the quote (on each part)
            }
        }

        // Set ShippingAddress Fields
        private void RunBrireLorpingAddressChangeProgPt()
        {
            // Builds the programming point's input from the current untrimmed text and passes on
            // the refresh delegates, so the point can act on lines and setup charges;
            // m_oProgammingPoints must be set.
            ProgrammingPoints.BrireLorpingAddressChangeInfo ShippingInfo = new ProgrammingPoints.BrireLorpingAddressChangeInfo(m_oAppObject, m_oQuote);
            ShippingInfo.ShippingInfo.Name = textName.Text;
            ShippingInfo.ShippingInfo.Address1 = textAddr1.Text;
            ShippingInfo.ShippingInfo.Address2 = textAddr2.Text;
            ShippingInfo.ShippingInfo.Address3 = textAddr3.Text;
            ShippingInfo.ShippingInfo.City = textCity.Text;
            ShippingInfo.ShippingInfo.State = textState.Text;
            ShippingInfo.ShippingInfo.PostalCode = textZip.Text;
            ShippingInfo.ShippingInfo.Country = txtCountry.Text;
            ShippingInfo.ShippingInfo.County = txtCounty.Text;
            ShippingInfo.Custom1 = txtCustom1.Text;
            ShippingInfo.Custom2 = txtCustom2.Text;
            ShippingInfo.Custom3 = txtCustom3.Text;
            ShippingInfo.ShippingInfo.Fax = textFax.Text;
            ShippingInfo.ShippingInfo.Phone = textPhone.Text;
            ShippingInfo.ShippingInfo.MobilePhone = txtMobile.Text;
            ShippingInfo.ShippingInfo.Email = txtEmail.Text;
            ShippingInfo.ShippingInfo.AddressOverride = chkModify.Checked;
            // Enable Update on Header Change 
            ShippingInfo.RefreshLines = this.RefreshLineItems;
            ShippingInfo.RefreshSetupCharges = this.RefreshSetupCharges;
            ShippingInfo.CalculateSetupCharges = this.CalculateSetupCharges;
            ShippingInfo.ShippingInfo.Lot = this.txtLot.Text;
            // The point receives the displayed record ID so it can tell a stored address from an
            // override.
            ShippingInfo.ShippingInfo.ClientShippingRecordID = this.gID;
            m_oProgammingPoints.BrireLorpingAddressChange(ShippingInfo);

            // Focus is saved and restored because refreshing the header can move it away from the
            // field the user was in.
            if (ShippingInfo.UpdateQuoteHeaderAfterProgrammingPointIsRun && this.OnUpdateQuoteHeader != null)
            {
                Control oControlWithFocus = this.ActiveControl;
                this.OnUpdateQuoteHeader();
                if (oControlWithFocus != null)
                {
                    oControlWithFocus.Focus();
                }
            }
            if (ShippingInfo.UpdateShipDateRestrictionsAfterProgrammingPointIsRun && this.UpdateShipDateRestrictions != null)
            {
                this.UpdateShipDateRestrictions();
            }
        }

        /// <summary>
        /// The name is forwarded before the loading check, so listeners see loaded and cleared
        /// names too.
        /// </summary>
        private void textName_TextChanged(object sender, System.EventArgs e)
        {
            ShippingName1Up(textName.Text);
            if (!bLoading)
            {
                QuoteSetDirty();
                m_bNameChanged = true;
            }
        }

        /// <summary>
        /// Every TextChanged handler follows the same pattern: outside loading, mark the quote
        /// dirty and remember that the field changed for its Leave handler.
        /// </summary>
        private void textAddr1_TextChanged(object sender, System.EventArgs e)
        {
            if (!bLoading)
            {
                QuoteSetDirty();
                m_bAddress1Changed = true;
            }
        }

        private void textAddr2_TextChanged(object sender, System.EventArgs e)
        {
            if (!bLoading)
            {
                QuoteSetDirty();
                m_bAddress2Changed = true;
            }
        }

        private void textAddr3_TextChanged(object sender, System.EventArgs e)
        {
            if (!bLoading)
            {
                QuoteSetDirty();
                m_bAddress3Changed = true;
            }
        }

        private void textCity_TextChanged(object sender, System.EventArgs e)
        {
            if (!bLoading)
            {
                QuoteSetDirty();
                m_bCityChanged = true;
            }
        }

        private void textState_TextChanged(object sender, System.EventArgs e)
        {
            if (!bLoading)
            {
                QuoteSetDirty();
                m_bStateChanged = true;
            }
        }

        private void txtCounty_TextChanged(object sender, System.EventArgs e)
        {
            if (!bLoading)
            {
                QuoteSetDirty();
                m_bCountyChanged = true;
            }
        }

        private void txtCountry_TextChanged(object sender, System.EventArgs e)
        {
            if (!bLoading)
            {
                QuoteSetDirty();
                m_bCountryChanged = true;
            }
        }

        private void textPhone_TextChanged(object sender, System.EventArgs e)
        {
            if (!bLoading)
            {
                QuoteSetDirty();
                m_bPhoneChanged = true;
            }
        }

        private void txtMobile_TextChanged(object sender, System.EventArgs e)
        {
            if (!bLoading)
            {
                QuoteSetDirty();
                m_bMobileChanged = true;
            }
        }

        private void txtEmail_TextChanged(object sender, System.EventArgs e)
        {
            if (!bLoading)
            {
                QuoteSetDirty();
                m_bEmailChanged = true;
            }
        }

        private void textFax_TextChanged(object sender, System.EventArgs e)
        {
            if (!bLoading)
            {
                QuoteSetDirty();
                m_bFaxChanged = true;
            }
        }

        private void txtCustom1_TextChanged(object sender, System.EventArgs e)
        {
            if (!bLoading)
            {
                QuoteSetDirty();
                m_bCustom1Changed = true;
            }
        }

        private void txtCustom2_TextChanged(object sender, System.EventArgs e)
        {
            if (!bLoading)
            {
                QuoteSetDirty();
                m_bCustom2Changed = true;
            }
        }

        private void txtCustom3_TextChanged(object sender, System.EventArgs e)
        {
            if (!bLoading)
            {
                QuoteSetDirty();
                m_bCustom3Changed = true;
            }
        }

        private void rtxtInstructions_TextChanged(object sender, System.EventArgs e)
        {
            if (!bLoading)
            {
                QuoteSetDirty();
                m_bInstructionsChanged = true;
            }
        }

        /// <summary>
        /// Leave handlers act only when the field changed since the last Leave; name, address
        /// lines, phone, mobile, email, fax, lot, custom fields and instructions pass false, so
        /// they never update line items.
        /// </summary>
        private void textName_Leave(object sender, System.EventArgs e)
        {
            // Added the order of the triggered event processing for BrireLorpingAddressChange progpoint (TP 0011637)
            if (!bLoading && m_bNameChanged)
            {
                AfterFieldChange(false);
                m_bNameChanged = false;
            }
        }

        private void textAddr1_Leave(object sender, System.EventArgs e)
        {
            if (!bLoading && m_bAddress1Changed)
            {
                AfterFieldChange(false);
                m_bAddress1Changed = false;
            }
        }

        private void textAddr2_Leave(object sender, System.EventArgs e)
        {
            if (!bLoading && m_bAddress2Changed)
            {
                AfterFieldChange(false);
                m_bAddress2Changed = false;
            }
        }

        private void textAddr3_Leave(object sender, System.EventArgs e)
        {
            if (!bLoading && m_bAddress3Changed)
            {
                AfterFieldChange(false);
                m_bAddress3Changed = false;
            }
        }

        /// <summary>
        /// City, state, county and country pass true, so leaving them after an edit can update line
        /// items when configuration allows.
        /// </summary>
        private void textCity_Leave(object sender, System.EventArgs e)
        {
            if (!bLoading && m_bCityChanged)
            {
                // The flag is cleared after the update, so leaving the box again without typing
                // does nothing.
                AfterFieldChange(true);
                m_bCityChanged = false;
            }
        }

        private void textState_Leave(object sender, System.EventArgs e)
        {
            if (!bLoading && m_bStateChanged)
            {
                AfterFieldChange(true);
                m_bStateChanged = false;
            }
        }

        private void txtCounty_Leave(object sender, System.EventArgs e)
        {
            if (!bLoading && m_bCountyChanged)
            {
                AfterFieldChange(true);
                m_bCountyChanged = false;
            }
        }

        private void txtCountry_Leave(object sender, System.EventArgs e)
        {
            if (!bLoading && m_bCountryChanged)
            {
                AfterFieldChange(true);
                m_bCountryChanged = false;
            }
        }

        private void textPhone_Leave(object sender, System.EventArgs e)
        {
            if (!bLoading && m_bPhoneChanged)
            {
                AfterFieldChange(false);
                m_bPhoneChanged = false;
            }
        }

        private void txtMobile_Leave(object sender, System.EventArgs e)
        {
            if (!bLoading && m_bMobileChanged)
            {
                AfterFieldChange(false);
                m_bMobileChanged = false;
            }
        }

        private void txtEmail_Leave(object sender, System.EventArgs e)
        {
            if (!bLoading && m_bEmailChanged)
            {
                AfterFieldChange(false);
                m_bEmailChanged = false;
            }
        }

        private void textFax_Leave(object sender, System.EventArgs e)
        {
            if (!bLoading && m_bFaxChanged)
            {
                AfterFieldChange(false);
                m_bFaxChanged = false;
            }
        }

        private void txtCustom1_Leave(object sender, System.EventArgs e)
        {
            if (!bLoading && m_bCustom1Changed)
            {
                AfterFieldChange(false);
                m_bCustom1Changed = false;
            }
        }

        private void txtCustom2_Leave(object sender, System.EventArgs e)
        {
            if (!bLoading && m_bCustom2Changed)
            {
                AfterFieldChange(false);
                m_bCustom2Changed = false;
            }
        }

        private void txtCustom3_Leave(object sender, System.EventArgs e)
        {
            if (!bLoading && m_bCustom3Changed)
            {
                AfterFieldChange(false);
                m_bCustom3Changed = false;
            }
        }

        private void rtxtInstructions_Leave(object sender, System.EventArgs e)
        {
            if (!bLoading && m_bInstructionsChanged)
            {
                AfterFieldChange(false);
                m_bInstructionsChanged = false;
            }
        }

        #region buttonCopyToBilling_Click
        /// <summary>
        /// Raised only when someone has subscribed; the copy itself is done by the subscriber.
        /// </summary>
        private void buttonCopyToBilling_Click(object sender, System.EventArgs e)
        {
            if (CopyToBilling != null)
            {
                CopyToBilling();
            }
        }
        #endregion

        /// <summary>
        /// The lot box follows the same dirty-and-flag pattern as the other fields.
        /// </summary>
        private void txtLot_TextChanged(object sender, EventArgs e)
        {
            if (!bLoading)
            {
                QuoteSetDirty();
                m_bLotChanged = true;
            }
        }

        private void txtLot_Leave(object sender, EventArgs e)
        {
            // Lot changes rebuild the XML and run the programming point but never update line
            // items.
            if (!bLoading && m_bLotChanged)
            {
                AfterFieldChange(false);
                m_bLotChanged = false;
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Only the designer container is disposed here; child controls are disposed by the
            // base class.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary>
        /// Designer setup: control Names must match the prefix-plus-number names used by lookups,
        /// and each editable box is wired to its TextChanged and Leave handlers; the custom panels
        /// are added directly to this control so Controls[name] finds them.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(baseShippingControl));
            this.textAddr3 = new System.Windows.Forms.TextBox();
            this.lblAddress3 = new System.Windows.Forms.Label();
            this.butSelectAddress = new System.Windows.Forms.Button();
            this.textFax = new System.Windows.Forms.TextBox();
            this.textPhone = new System.Windows.Forms.TextBox();
            this.textZip = new System.Windows.Forms.TextBox();
            this.textState = new System.Windows.Forms.TextBox();
            this.textCity = new System.Windows.Forms.TextBox();
            this.textAddr2 = new System.Windows.Forms.TextBox();
            this.textAddr1 = new System.Windows.Forms.TextBox();
            this.textName = new System.Windows.Forms.TextBox();
            this.lblFax = new System.Windows.Forms.Label();
            this.lblPhone = new System.Windows.Forms.Label();
            this.lblZip = new System.Windows.Forms.Label();
            this.lblState = new System.Windows.Forms.Label();
            this.lblCity = new System.Windows.Forms.Label();
            this.lblAddress2 = new System.Windows.Forms.Label();
            this.lblAddress1 = new System.Windows.Forms.Label();
            this.lblName = new System.Windows.Forms.Label();
            this.chkModify = new System.Windows.Forms.CheckBox();
            this.pnlShipping = new System.Windows.Forms.Panel();
            this.txtEmail = new System.Windows.Forms.TextBox();
            this.lblEmail = new System.Windows.Forms.Label();
            this.txtMobile = new System.Windows.Forms.TextBox();
            this.lblMobile = new System.Windows.Forms.Label();
            this.txtCounty = new System.Windows.Forms.TextBox();
            this.txtCountry = new System.Windows.Forms.TextBox();
            this.lblCounty = new System.Windows.Forms.Label();
            this.lblCountry = new System.Windows.Forms.Label();
            this.pnlChangeAddress = new System.Windows.Forms.Panel();
            this.buttonCopyToBilling = new System.Windows.Forms.Button();
            this.pnlInstructions = new System.Windows.Forms.Panel();
            this.rtxtInstructions = new System.Windows.Forms.RichTextBox();
            this.lblInstructions = new System.Windows.Forms.Label();
            this.pnlCustom1 = new System.Windows.Forms.Panel();
            this.lblCustom1 = new System.Windows.Forms.Label();
            this.txtCustom1 = new System.Windows.Forms.TextBox();
            this.pnlCustom2 = new System.Windows.Forms.Panel();
            this.txtCustom2 = new System.Windows.Forms.TextBox();
            this.lblCustom2 = new System.Windows.Forms.Label();
            this.pnlCustom3 = new System.Windows.Forms.Panel();
            this.txtCustom3 = new System.Windows.Forms.TextBox();
            this.lblCustom3 = new System.Windows.Forms.Label();
            this.pnlLot = new System.Windows.Forms.Panel();
            this.lblLot = new System.Windows.Forms.Label();
            this.txtLot = new System.Windows.Forms.TextBox();
            this.pnlShipping.SuspendLayout();
            this.pnlChangeAddress.SuspendLayout();
            this.pnlInstructions.SuspendLayout();
            this.pnlCustom1.SuspendLayout();
            this.pnlCustom2.SuspendLayout();
            this.pnlCustom3.SuspendLayout();
            this.pnlLot.SuspendLayout();
            this.SuspendLayout();
            // 
            // textAddr3
            // 
            resources.ApplyResources(this.textAddr3, "textAddr3");
            this.textAddr3.Name = "textAddr3";
            this.textAddr3.TextChanged += new System.EventHandler(this.textAddr3_TextChanged);
            this.textAddr3.Leave += new System.EventHandler(this.textAddr3_Leave);
            // 
            // lblAddress3
            // 
            resources.ApplyResources(this.lblAddress3, "lblAddress3");
            this.lblAddress3.Name = "lblAddress3";
            // 
            // butSelectAddress
            // 
            resources.ApplyResources(this.butSelectAddress, "butSelectAddress");
            this.butSelectAddress.Name = "butSelectAddress";
            this.butSelectAddress.Click += new System.EventHandler(this.butSelectAddress_Click);
            // 
            // textFax
            // 
            resources.ApplyResources(this.textFax, "textFax");
            this.textFax.Name = "textFax";
            this.textFax.TextChanged += new System.EventHandler(this.textFax_TextChanged);
            this.textFax.Leave += new System.EventHandler(this.textFax_Leave);
            // 
            // textPhone
            // 
            resources.ApplyResources(this.textPhone, "textPhone");
            this.textPhone.Name = "textPhone";
            this.textPhone.TextChanged += new System.EventHandler(this.textPhone_TextChanged);
            this.textPhone.Leave += new System.EventHandler(this.textPhone_Leave);
            // 
            // textZip
            // 
            resources.ApplyResources(this.textZip, "textZip");
            this.textZip.Name = "textZip";
            this.textZip.TextChanged += new System.EventHandler(this.textZip_TextChanged);
            this.textZip.Leave += new System.EventHandler(this.textZip_Leave);
            // 
            // textState
            // 
            resources.ApplyResources(this.textState, "textState");
            this.textState.Name = "textState";
            this.textState.TextChanged += new System.EventHandler(this.textState_TextChanged);
            this.textState.Leave += new System.EventHandler(this.textState_Leave);
            // 
            // textCity
            // 
            resources.ApplyResources(this.textCity, "textCity");
            this.textCity.Name = "textCity";
            this.textCity.TextChanged += new System.EventHandler(this.textCity_TextChanged);
            this.textCity.Leave += new System.EventHandler(this.textCity_Leave);
            // 
            // textAddr2
            // 
            resources.ApplyResources(this.textAddr2, "textAddr2");
            this.textAddr2.Name = "textAddr2";
            this.textAddr2.TextChanged += new System.EventHandler(this.textAddr2_TextChanged);
            this.textAddr2.Leave += new System.EventHandler(this.textAddr2_Leave);
            // 
            // textAddr1
            // 
            resources.ApplyResources(this.textAddr1, "textAddr1");
            this.textAddr1.Name = "textAddr1";
            this.textAddr1.TextChanged += new System.EventHandler(this.textAddr1_TextChanged);
            this.textAddr1.Leave += new System.EventHandler(this.textAddr1_Leave);
            // 
            // textName
            // 
            resources.ApplyResources(this.textName, "textName");
            this.textName.Name = "textName";
            this.textName.TextChanged += new System.EventHandler(this.textName_TextChanged);
            this.textName.Leave += new System.EventHandler(this.textName_Leave);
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
            // chkModify
            // 
            resources.ApplyResources(this.chkModify, "chkModify");
            this.chkModify.Name = "chkModify";
            this.chkModify.CheckedChanged += new System.EventHandler(this.chkModify_CheckedChanged);
            // 
            // pnlShipping
            // 
            this.pnlShipping.Controls.Add(this.txtEmail);
            this.pnlShipping.Controls.Add(this.lblEmail);
            this.pnlShipping.Controls.Add(this.txtMobile);
            this.pnlShipping.Controls.Add(this.lblMobile);
            this.pnlShipping.Controls.Add(this.txtCounty);
            this.pnlShipping.Controls.Add(this.txtCountry);
            this.pnlShipping.Controls.Add(this.lblCounty);
            this.pnlShipping.Controls.Add(this.lblCountry);
            this.pnlShipping.Controls.Add(this.textFax);
            this.pnlShipping.Controls.Add(this.textAddr3);
            this.pnlShipping.Controls.Add(this.lblName);
            this.pnlShipping.Controls.Add(this.lblAddress1);
            this.pnlShipping.Controls.Add(this.textPhone);
            this.pnlShipping.Controls.Add(this.lblAddress2);
            this.pnlShipping.Controls.Add(this.textZip);
            this.pnlShipping.Controls.Add(this.lblCity);
            this.pnlShipping.Controls.Add(this.textState);
            this.pnlShipping.Controls.Add(this.lblState);
            this.pnlShipping.Controls.Add(this.textCity);
            this.pnlShipping.Controls.Add(this.lblZip);
            this.pnlShipping.Controls.Add(this.textAddr2);
            this.pnlShipping.Controls.Add(this.lblPhone);
            this.pnlShipping.Controls.Add(this.textAddr1);
            this.pnlShipping.Controls.Add(this.lblFax);
            this.pnlShipping.Controls.Add(this.textName);
            this.pnlShipping.Controls.Add(this.lblAddress3);
            resources.ApplyResources(this.pnlShipping, "pnlShipping");
            this.pnlShipping.Name = "pnlShipping";
            // 
            // txtEmail
            // 
            resources.ApplyResources(this.txtEmail, "txtEmail");
            this.txtEmail.Name = "txtEmail";
            this.txtEmail.TextChanged += new System.EventHandler(this.txtEmail_TextChanged);
            this.txtEmail.Leave += new System.EventHandler(this.txtEmail_Leave);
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
            this.txtMobile.TextChanged += new System.EventHandler(this.txtMobile_TextChanged);
            this.txtMobile.Leave += new System.EventHandler(this.txtMobile_Leave);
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
            this.txtCounty.TextChanged += new System.EventHandler(this.txtCounty_TextChanged);
            this.txtCounty.Leave += new System.EventHandler(this.txtCounty_Leave);
            // 
            // txtCountry
            // 
            resources.ApplyResources(this.txtCountry, "txtCountry");
            this.txtCountry.Name = "txtCountry";
            this.txtCountry.TextChanged += new System.EventHandler(this.txtCountry_TextChanged);
            this.txtCountry.Leave += new System.EventHandler(this.txtCountry_Leave);
            // 
            // lblCounty
            // 
            resources.ApplyResources(this.lblCounty, "lblCounty");
            this.lblCounty.Name = "lblCounty";
            // 
            // lblCountry
            // 
            resources.ApplyResources(this.lblCountry, "lblCountry");
            this.lblCountry.Name = "lblCountry";
            // 
            // pnlChangeAddress
            // 
            this.pnlChangeAddress.Controls.Add(this.buttonCopyToBilling);
            this.pnlChangeAddress.Controls.Add(this.butSelectAddress);
            this.pnlChangeAddress.Controls.Add(this.chkModify);
            resources.ApplyResources(this.pnlChangeAddress, "pnlChangeAddress");
            this.pnlChangeAddress.Name = "pnlChangeAddress";
            // 
            // buttonCopyToBilling
            // 
            resources.ApplyResources(this.buttonCopyToBilling, "buttonCopyToBilling");
            this.buttonCopyToBilling.Name = "buttonCopyToBilling";
            this.buttonCopyToBilling.Click += new System.EventHandler(this.buttonCopyToBilling_Click);
            // 
            // pnlInstructions
            // 
            this.pnlInstructions.Controls.Add(this.rtxtInstructions);
            this.pnlInstructions.Controls.Add(this.lblInstructions);
            resources.ApplyResources(this.pnlInstructions, "pnlInstructions");
            this.pnlInstructions.Name = "pnlInstructions";
            // 
            // rtxtInstructions
            // 
            resources.ApplyResources(this.rtxtInstructions, "rtxtInstructions");
            this.rtxtInstructions.Name = "rtxtInstructions";
            this.rtxtInstructions.TextChanged += new System.EventHandler(this.rtxtInstructions_TextChanged);
            this.rtxtInstructions.Leave += new System.EventHandler(this.rtxtInstructions_Leave);
            // 
            // lblInstructions
            // 
            resources.ApplyResources(this.lblInstructions, "lblInstructions");
            this.lblInstructions.Name = "lblInstructions";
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
            this.txtCustom1.TextChanged += new System.EventHandler(this.txtCustom1_TextChanged);
            this.txtCustom1.Leave += new System.EventHandler(this.txtCustom1_Leave);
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
            this.txtCustom2.TextChanged += new System.EventHandler(this.txtCustom2_TextChanged);
            this.txtCustom2.Leave += new System.EventHandler(this.txtCustom2_Leave);
            // 
            // lblCustom2
            // 
            resources.ApplyResources(this.lblCustom2, "lblCustom2");
            this.lblCustom2.Name = "lblCustom2";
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
            this.txtCustom3.TextChanged += new System.EventHandler(this.txtCustom3_TextChanged);
            this.txtCustom3.Leave += new System.EventHandler(this.txtCustom3_Leave);
            // 
            // lblCustom3
            // 
            resources.ApplyResources(this.lblCustom3, "lblCustom3");
            this.lblCustom3.Name = "lblCustom3";
            // 
            // pnlLot
            // 
            this.pnlLot.Controls.Add(this.lblLot);
            this.pnlLot.Controls.Add(this.txtLot);
            resources.ApplyResources(this.pnlLot, "pnlLot");
            this.pnlLot.Name = "pnlLot";
            // 
            // lblLot
            // 
            resources.ApplyResources(this.lblLot, "lblLot");
            this.lblLot.Name = "lblLot";
            // 
            // txtLot
            // 
            resources.ApplyResources(this.txtLot, "txtLot");
            this.txtLot.Name = "txtLot";
            this.txtLot.TextChanged += new System.EventHandler(this.txtLot_TextChanged);
            this.txtLot.Leave += new System.EventHandler(this.txtLot_Leave);
            // 
            // baseShippingControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlChangeAddress);
            this.Controls.Add(this.pnlInstructions);
            this.Controls.Add(this.pnlCustom3);
            this.Controls.Add(this.pnlCustom2);
            this.Controls.Add(this.pnlCustom1);
            this.Controls.Add(this.pnlLot);
            this.Controls.Add(this.pnlShipping);
            this.Name = "baseShippingControl";
            this.pnlShipping.ResumeLayout(false);
            this.pnlShipping.PerformLayout();
            this.pnlChangeAddress.ResumeLayout(false);
            this.pnlInstructions.ResumeLayout(false);
            this.pnlCustom1.ResumeLayout(false);
            this.pnlCustom1.PerformLayout();
            this.pnlCustom2.ResumeLayout(false);
            this.pnlCustom2.PerformLayout();
            this.pnlCustom3.ResumeLayout(false);
            this.pnlCustom3.PerformLayout();
            this.pnlLot.ResumeLayout(false);
            this.pnlLot.PerformLayout();
            this.ResumeLayout(false);
        }
        #endregion
    }
}
