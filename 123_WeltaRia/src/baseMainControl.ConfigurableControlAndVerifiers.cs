/*
 * Builds the quote header's user-configured fields at run time and checks the header's fixed
 * fields before the quote is processed. SetConfigurableControl creates a WinForms control for each
 * configured field, wires its change handlers, registers it in m_dctConfigurableFieldControls
 * under the field's internal name and seeds m_oCurrentConfigurableFieldValues with the field's
 * default answer. Currency boxes are normalised by ConfigurableCurrency_Validate, which keeps the
 * last accepted value in the box's Tag. The Verify methods append QuoteHeaderError entries to the
 * shared alErrors list and report a pass flag or a result code. ConfigValues lazily clones the
 * field settings from appConfig, and client billing and shipping rows are cached per client or
 * ship ID.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;

using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using DorroTo.ZALDETIACalendarControl;
using ZALDETIA.HelperClasses;
using ZALDETIA.IDataAccess;
using ZALDETIA.IASIQuoteHeader;
using ZALDETIA.User;
using ApplicationConfiguration = ZALDETIA.ApplicationConfiguration;
using Strings = BaseQuoteHeaderResources.Strings;

namespace WeltaRia
{
    public partial class baseMainControl : UserControl
    {

        /// <summary>
        /// Picks the control type from ControlType, sizes it like an existing fixed control where
        /// one exists, and adds it to both panelMain and m_dctConfigurableFieldControls.
        /// Dictionary.Add throws on a repeated InternalName, so each configured field can be set up
        /// only once. A ControlType outside these cases creates no control but still records the
        /// default answer at the end.
        /// </summary>
        private void SetConfigurableControl(BaseQuoteHeaderField oBaseField)
        {
            switch (oBaseField.ControlType)
            {
                case BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.Text:
                    {
                        TextBox txt = new TextBox();
                        txt.Name = oBaseField.Name;
                        // Copying the purchase order box's size keeps configured text fields the
                        // same width as the fixed fields.
                        txt.Size = txtPurchaseOrder.Size;
                        txt.Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
                        // A default is applied only when the field is not marked DefaultUnanswered
                        // and the default has text; otherwise the box starts empty.
                        if (!oBaseField.DefaultUnanswered && !String.IsNullOrEmpty(oBaseField.DefaultAnswer))
                        {
                            txt.Text = oBaseField.DefaultAnswer;
                        }
                        // A MaxLength of zero or less leaves the TextBox at its own default limit.
                        if (oBaseField.MaxLength > 0)
                        {
                            txt.MaxLength = oBaseField.MaxLength;
                        }

                        // OnConfigurableDataChanged is attached before ControlIsDirty, so for
                        // fields flagged RunProgrammingPoint it runs first on each change;
                        // ControlIsDirty is attached for every text field.
                        if (oBaseField.RunProgrammingPoint)
                        {
                            txt.TextChanged += OnConfigurableDataChanged;
                        }
                        txt.TextChanged += ControlIsDirty;

                        m_dctConfigurableFieldControls.Add(oBaseField.InternalName, txt);
                        panelMain.Controls.Add(txt);           
                    }
                    break;
                case BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.ComboBox:
                    {
                        ComboBox comb = new ComboBox();
                        comb.Name = oBaseField.Name;
                        comb.Size = comboFOB.Size;
                        // DropDownList lets the user pick only listed items, with no free typing.
                        comb.DropDownStyle = ComboBoxStyle.DropDownList;
                        comb.Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);

                        // ConfigurableList is comma separated and each piece is trimmed, so "Red,
                        // Green ,Blue" gives the items "Red", "Green" and "Blue"; a list with no
                        // commas gives a single item.
                        string[] SplitedItems = oBaseField.ConfigurableList.Split(new Char[] { ',' });
                        foreach (string spItem in SplitedItems)
                        {
                            comb.Items.Add(spItem.Trim());
                        }

                        SetComboBoxDefaultAnswer(comb, oBaseField.DefaultAnswer);

                        // Contains compares against the trimmed items, so a default answer that
                        // has surrounding spaces or is not in the list is not selected here.
                        if (!oBaseField.DefaultUnanswered && !String.IsNullOrEmpty(oBaseField.DefaultAnswer) && comb.Items.Contains(oBaseField.DefaultAnswer))
                        {
                            comb.SelectedItem = oBaseField.DefaultAnswer;
                        }

                        if (oBaseField.RunProgrammingPoint)
                        {
                            comb.SelectedIndexChanged += OnConfigurableDataChanged;
                        }
                        comb.SelectedIndexChanged += ControlIsDirty;

                        m_dctConfigurableFieldControls.Add(oBaseField.InternalName, comb);
                        panelMain.Controls.Add(comb);
                    }
                    break;
                case BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.DatePicker:
                    {
                        DatePicker dt = new DatePicker();
                        dt.Name = oBaseField.Name;
                        dt.Size = dtShipDate.Size;
                        dt.Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);

                        dt.LockExcludedDays = true;

                        // Only optional dates get a None button, which lets the user clear the
                        // value; required dates do not.
                        if (!oBaseField.Required)
                        {
                            dt.EnableNoneButton(true);
                        }

                        if (oBaseField.RunProgrammingPoint)
                        {
                            dt.DateChanged += OnConfigurableDataChanged;
                        }

                        dt.EnableTodayButton(true);

                        // When DefaultAnswer is empty or not a date, TryParse leaves parsedDate at
                        // DateTime.MinValue, which the verifiers below treat as no date entered.
                        DateTime parsedDate = DateTime.MinValue;
                        DateTime.TryParse(oBaseField.DefaultAnswer, out parsedDate);
                        // The parsed date, or MinValue, is assigned only when DefaultUnanswered is
                        // false.
                        if (oBaseField == null || !oBaseField.DefaultUnanswered)
                        {
                            dt.Value = parsedDate;
                        }

                        dt.DateChanged += ControlIsDirty;

                        m_dctConfigurableFieldControls.Add(oBaseField.InternalName, dt);
                        panelMain.Controls.Add(dt);
                    }
                    break;
                case BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.Currency:
                    {
                        TextBox txt = new TextBox();
                        txt.Name = oBaseField.Name;
                        txt.Size = txtPurchaseOrder.Size;
                        txt.Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);

                        if (!oBaseField.DefaultUnanswered && !String.IsNullOrEmpty(oBaseField.DefaultAnswer))
                        {
                            txt.Text = oBaseField.DefaultAnswer;
                        }

                        if (oBaseField.MaxLength > 0)
                        {
                            txt.MaxLength = oBaseField.MaxLength;
                        }

                        if (oBaseField.RunProgrammingPoint)
                        {
                            txt.TextChanged += OnConfigurableDataChanged;
                        }
                        // Tag holds the last accepted formatted amount, with empty meaning none;
                        // ConfigurableCurrency_Validate restores it after a bad entry. The default
                        // answer above is not copied into Tag, so an invalid first edit reverts to
                        // empty.
                        txt.Tag = string.Empty;

                        // KeyDown and Leave share one handler, which ignores every key except
                        // Return and Tab.
                        txt.KeyDown += ConfigurableCurrency_Validate;
                        txt.Leave += ConfigurableCurrency_Validate;

                        txt.TextChanged += ControlIsDirty;

                        m_dctConfigurableFieldControls.Add(oBaseField.InternalName, txt);
                        panelMain.Controls.Add(txt);
                    }
                    break;
                case BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.Checkbox:
                    {
                        CheckBox check = new CheckBox();
                        check.Name = oBaseField.Name;
                        check.Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
                        // There is no fixed checkbox to copy a size from, so a fixed 189 by 20
                        // size is used.
                        check.Size = new System.Drawing.Size(189, 20);

                        if (!oBaseField.DefaultUnanswered && !String.IsNullOrEmpty(oBaseField.DefaultAnswer))
                        {
                            // bool.Parse accepts "True" or "False" in any letter case; any other
                            // default text throws FormatException here.
                            check.Checked = bool.Parse(oBaseField.DefaultAnswer);
                        }

                        if (oBaseField.RunProgrammingPoint)
                        {
                            check.CheckedChanged += OnConfigurableDataChanged;
                        }
                        check.CheckedChanged += ControlIsDirty;

                        m_dctConfigurableFieldControls.Add(oBaseField.InternalName, check);
                        panelMain.Controls.Add(check);
                    }
                    break;
                case BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.Button:
                    {
                        Button btn = new Button();
                        btn.Name = oBaseField.Name;
                        // The button's caption is the field's Name.
                        btn.Text = oBaseField.Name;
                        btn.Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
                        btn.Size = new System.Drawing.Size(189, 20);

                        if (oBaseField.RunProgrammingPoint)
                        {
                            // For a button the click itself counts as the data change that
                            // triggers OnConfigurableDataChanged.
                            btn.Click += OnConfigurableDataChanged;
                        }

                        btn.Click += ControlIsDirty;

                        m_dctConfigurableFieldControls.Add(oBaseField.InternalName, btn);
                        panelMain.Controls.Add(btn);
                        
                    }
                    break;
            }

            // Runs for every field, buttons and unknown types included, and stores the raw
            // DefaultAnswer even when DefaultUnanswered is true and the control was left empty.
            m_oCurrentConfigurableFieldValues.Add(oBaseField.InternalName, oBaseField.DefaultAnswer);    

        }

        /// <summary>
        /// Normalises a configurable currency box. An empty box is accepted and clears Tag; a
        /// non-negative amount is rewritten in the current culture's currency format and saved in
        /// Tag; anything else shows a warning naming the field and reverts to Tag. In an en-US
        /// culture "1234.5" becomes "$1,234.50", while "-3" is rejected.
        /// </summary>
        private void ConfigurableCurrency_Validate(object sender, EventArgs e)
        {
            TextBoxBase txt = (TextBoxBase)sender;

            // Leave passes a plain EventArgs and so always falls through to validation; KeyDown
            // continues only for Return or Tab.
            if (e is KeyEventArgs)
            {
                if (((KeyEventArgs)e).KeyCode != Keys.Return && ((KeyEventArgs)e).KeyCode != Keys.Tab)
                {
                    return;
                }
            }

            if (string.IsNullOrEmpty(txt.Text))
            {
                txt.Tag = string.Empty;
                return;
            }

            // NumberStyles.Currency accepts currency symbols, group separators and parentheses for
            // negatives, so "($5)" parses to -5 and is then rejected by the non-negative test.
            double currency = -1;

            if (double.TryParse(txt.Text, System.Globalization.NumberStyles.Currency, CultureInfo.CurrentCulture, out currency) && currency >= 0)
            {
                txt.Text = currency.ToString("C");
                txt.Tag = txt.Text;
            }
            else
            {
                // Reverses the control dictionary to find the internal name this box was
                // registered under, which is the key of its label in m_dctConfigurableFieldLabels.
                string labelKey = m_dctConfigurableFieldControls.ToDictionary(kvp => kvp.Value, kvp => kvp.Key)[(Control)sender];

                if (!string.IsNullOrEmpty(labelKey))
                {
                    MessageBox.Show(Strings.TheValueFor + m_dctConfigurableFieldLabels[labelKey].Text + Strings.IsInvalid, Strings.InvalidMonetaryValue, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    // Tag always holds a string here, either empty or the last formatted amount.
                    txt.Text = txt.Tag.ToString();
                }
            }
        }

        /// <summary>
        /// Write-only; the stored user is later asked for permissions such as OverRideShipDate in
        /// VerifyRequestDate.
        /// </summary>
        public ZALDETIA.User.clsUser UserObject
        {
           set { clsUserObject = value; }
        }

        /// <summary>
        /// appConfig is assigned before ConfigValues is read, because ConfigValues clones its
        /// fields from appConfig. When the held item delivery method field exists and is visible,
        /// the control start X is moved right; both values are scaled from 96 DPI, so at 96 DPI the
        /// start becomes 128 + 24 = 152 and at 144 DPI it becomes 192 + 36 = 228.
        /// </summary>
        public ApplicationConfiguration.clsApplicationConfiguration ApplicationConfigurationObject
        {
            set
            {
                appConfig = value;
                SetInitFields();

                if (ConfigValues.ContainsKey(REQUIRED_DATA_FIELD_HELDITEMDELIVERYMETHOD))
                {
                    if (((BaseQuoteHeaderField)ConfigValues[REQUIRED_DATA_FIELD_HELDITEMDELIVERYMETHOD]).Visible)
                    {
                        // CreateGraphics gives access to the display DPI, and the using block
                        // disposes the Graphics afterwards.
                        using (Graphics graph = CreateGraphics())
                        {
                            cControlStartX = Convert.ToInt32((128f * graph.DpiX) / 96f);
                            cHeldItemsXAdjustment = Convert.ToInt32((24f * graph.DpiX) / 96f);
                            m_bUseHeldItemsXAdjustment = true;
                            cControlStartX += cHeldItemsXAdjustment;
                        }
                    }
                }
            }
        }

        public ZALDETIA.IASIQuoteHeader.IASIQuoteHeader ParentQuoteHeader
        {
            set { oParentQuoteHeader = value; }
        }

        /// <summary>
        /// Forwarded only when a custom interface exists; otherwise the value is ignored.
        /// </summary>
        public Guid ClientID
        {
            set
            {
                if (quoteHeaderCustomInterface != null)
                {
                    quoteHeaderCustomInterface.ClientID = value;
                }
            }
        }

        /// <summary>
        /// Returns the discount percentage from the discount combo, or -1 when no discount field is
        /// configured, nothing is selected or the custom text does not parse. A price code with
        /// fDiscount 0.15 yields 15; when the field's Multiplier flag is set that becomes 100 - 15
        /// = 85.
        /// </summary>
        public float CustomerDiscount
        {
            get
            {
                float disc = -1;

                BaseQuoteHeaderFieldWriteable @field;

                if (ConfigValues.TryGetValue(REQUIRED_DATA_FIELD_DISCOUNT, out @field))
                {
                    if (comboDiscount.SelectedItem != null)
                    {
                        if (((PriceCode)comboDiscount.SelectedItem).bCustom == true)
                        {
                            try
                            {
                                // float.Parse uses the current culture, and any parse failure is
                                // swallowed so disc stays -1.
                                disc = float.Parse(textCustomDiscount.Text);
                            }
                            catch { }
                        }
                        else
                        {
                            disc = ((PriceCode)comboDiscount.SelectedItem).fDiscount * 100;
                        }
                    }

                    // The sentinel -1 is left as is, so the Multiplier conversion never turns it
                    // into 101.
                    if (disc != -1)
                    {
                        if (((BaseQuoteHeaderField)@field).Multiplier)
                        {
                            disc = 100 - disc;
                        }
                    }
                }

                return disc;
            }
        }

        /// <summary>
        /// Copies the client's default sales person, shipping zone and lead source onto their
        /// combos by exact text match; an empty default or an item with no match leaves the current
        /// selection unchanged.
        /// </summary>
        public void ContactChanged()
        {
            if (oQuote.clientinfo != null)
            {
                //Set Sales Person
                if (!string.IsNullOrEmpty(oQuote.clientinfo.GenSalesPerson))
                {
                    foreach (ZALDETIA.CommonLibrary.SalesRep r in comboSalesPerson.Items)
                    {
                        if(r.RepName == oQuote.clientinfo.GenSalesPerson)
                        {
                            comboSalesPerson.SelectedItem = r;
                            break;
                        }
                    }
                }

                // Set Shipping Zone
                if (!string.IsNullOrEmpty(oQuote.clientinfo.GenShippingZone))
                {
                    foreach (ZALDETIA.CommonLibrary.Scheduling.ShippingZone s in comboShippingZone.Items)
                    {
                        if(s.Name == oQuote.clientinfo.GenShippingZone)
                        {
                            comboShippingZone.SelectedItem = s;
                            break;
                        }
                    }
                }

                // Set Lead Source
                if (!string.IsNullOrEmpty(oQuote.clientinfo.GenLeadSource))
                {
                    // The lead source is matched against the item's Value alone, unlike the QHE
                    // case in SetRequiredDataValue, which matches "Value - Description".
                    foreach (ZALDETIA.CommonLibrary.QuoteHeaderExpandableField q in comboBoxQuoteHeaderExpandableField.Items)
                    {
                        if(q.Value == oQuote.clientinfo.GenLeadSource)
                        {
                            comboBoxQuoteHeaderExpandableField.SelectedItem = q;
                            break;
                        }
                    }
                }

            }
        }

        /// <summary>
        /// Selects the combo item whose text equals Value for the given field. A null or empty
        /// Value does nothing, and an unmatched Value or an unhandled FieldName leaves the
        /// selection as it was.
        /// </summary>
        public void SetRequiredDataValue(RequiredDataFieldName FieldName, string Value)
        {
            if (string.IsNullOrEmpty(Value))
            {
                return;
            }

            switch (FieldName)
            {
                case RequiredDataFieldName.SalesRep:
                    {
                        foreach (ZALDETIA.CommonLibrary.SalesRep r in comboSalesPerson.Items)
                        {
                            if (r.RepName == Value)
                            {
                                comboSalesPerson.SelectedItem = r;
                                break;
                            }
                        }
                    }
                    break;
                case RequiredDataFieldName.ShippingZone:
                    {
                        //Set Shipping Zone
                        foreach (ZALDETIA.CommonLibrary.Scheduling.ShippingZone s in comboShippingZone.Items)
                        {
                            if (s.Name == Value)
                            {
                                comboShippingZone.SelectedItem = s;
                                break;
                            }
                        }
                    }
                    break;
                case RequiredDataFieldName.QHE:
                    {
                        foreach (ZALDETIA.CommonLibrary.QuoteHeaderExpandableField q in comboBoxQuoteHeaderExpandableField.Items)
                        {
                            // An item with Value "WEB" and Description "Website" matches only the
                            // exact string "WEB - Website".
                            if((q.Value + @" - " + q.Description) == Value)
                            {
                                comboBoxQuoteHeaderExpandableField.SelectedItem = q;
                                break;
                            }
                        }
                    }
                    break;
                case RequiredDataFieldName.BusinessSegment:
                    {
                        foreach (ZALDETIA.CommonLibrary.BusinessSegment b in comboBusinessSegment.Items)
                        {
                            if (b.Name == Value)
                            {
                                comboBusinessSegment.SelectedItem = b;
                                break;
                            }
                        }
                    }
                    break;
            }
        }

        #region Helpers
        /// <summary>
        /// Disabling the user control also disables every child control in it, configurable fields
        /// included.
        /// </summary>
        public void SetReadOnly(bool ReadOnly)
        {
            Enabled = !ReadOnly;
        }

        #endregion

        /// <summary>
        /// The clone is made on first access only and the same dictionary is returned after that,
        /// so appConfig must be set before any member that reads ConfigValues runs.
        /// </summary>
        private Dictionary<string, BaseQuoteHeaderFieldWriteable> ConfigValues
        {
            get
            {
                if (m_oConfigValues == null)
                {
                    m_oConfigValues = appConfig.baseQuoteHeaderConfiguration.CloneFields();
                }

                return m_oConfigValues;
            }
        }

        /// <summary>
        /// With gClientShipID empty, GetClientShippingDS returns null, so shipping lookups yield
        /// DBNull.Value until a new ship ID is set; the cached data set itself is kept.
        /// </summary>
        private void ClearControlVariables()
        {
            gClientShipID = Guid.Empty;
        }

        /// <summary>
        /// Returns the named column from the first billing row for the quote's client, or
        /// DBNull.Value when there is no quote, client or application object, or no row. Billing
        /// data is fetched again only when ClientID differs from the cached ID, so repeated calls
        /// for one client reuse the cached DataSet.
        /// </summary>
        private object GetClientBillingField(string sFieldName)
        {
            if (oQuote != null && oQuote.ClientID != Guid.Empty && appObject !=null)
            {
                if (oQuote.ClientID != m_gClientBillCacheID)
                {
                    m_gClientBillCacheID = oQuote.ClientID;
                    m_ClientBillCache = appObject.DataAccess.GetClientBilling2(m_gClientBillCacheID);
                }

                if (m_ClientBillCache != null && m_ClientBillCache.Tables.Count > 0 && m_ClientBillCache.Tables[0].Rows.Count > 0)
                {
                    return m_ClientBillCache.Tables[0].Rows[0][sFieldName];
                }
            }
            return DBNull.Value;
        }

        /// <summary>
        /// Reads through m_ClientShipCache, which is the same DataSet that GetClientShippingDS just
        /// returned.
        /// </summary>
        private object GetClientShippingField(string sFieldName)
        {
            DataSet ds = GetClientShippingDS();

            if (ds != null && ds.Tables.Count > 0 && ds.Tables[0].Rows.Count > 0)
            {
                return m_ClientShipCache.Tables[0].Rows[0][sFieldName];
            }

            return DBNull.Value;
        }

        /// <summary>
        /// Fetches shipping data only when the ship ID changes and otherwise returns the cached
        /// set, which may itself be null if the data access call returned null.
        /// </summary>
        private DataSet GetClientShippingDS()
        {
            if (appObject != null && gClientShipID != Guid.Empty)
            {
                if (gClientShipID != m_gClientShipCacheID)
                {
                    m_gClientShipCacheID = gClientShipID;
                    m_ClientShipCache = appObject.DataAccess.GetClientShipping2(m_gClientShipCacheID);
                }

                return m_ClientShipCache;
            }

            return null;
        }

        /// <summary>
        /// Checks the ship date in three stages, each run only if the earlier ones passed: a shown,
        /// required date must be set and must not be locked; with ship date restrictions on, the
        /// date must not fall on an excluded day; then managed accessory ship dates are checked by
        /// SubmitOrderHelper.
        /// </summary>
        private bool VerifyShipDate()
        {
            bool result = true;

            if (ConfigValues.ContainsKey(REQUIRED_DATA_FIELD_SHIPDATE))
            {
                if (ConfigValues[REQUIRED_DATA_FIELD_SHIPDATE].ShowControlToUser)
                {
                    if (((BaseQuoteHeaderField)ConfigValues[REQUIRED_DATA_FIELD_SHIPDATE]).Required)
                    {
                        if (dtShipDate.Value == DateTime.MinValue)
                        {
                            QuoteHeaderError qhError = new QuoteHeaderError();
                            qhError.ErrorMessage = Strings.ErrorMessageA + " " + m_sShipDateName.ToLower() + " " + Strings.ErrorMessageIsRequired;
                            qhError.ErrorType = ErrorTypes.StopProcess;

                            alErrors.Add(qhError);

                            result = false;
                        }
                        if (oQuote.ShipDateLocked == true)
                        {
                            QuoteHeaderError qhError = new QuoteHeaderError();
                            qhError.ErrorMessage = Strings.LeadTimeNeedsToBeRunOnThisQuote;
                            qhError.ErrorType = ErrorTypes.StopProcess;

                            alErrors.Add(qhError);

                            result = false;
                        }
                    }
                }
            }

            if (result)
            {
                if (ConfigValues.ContainsKey(REQUIRED_DATA_FIELD_SHIPDATE))
                {
                    // Do not check ship dates if we're not currently in the quote ship date control...
                    if (appObject.AppConfig.UseShipDateRestrictions && ConfigValues[REQUIRED_DATA_FIELD_SHIPDATE].ShowControlToUser)
                    {
                        // Equivalent to "required, or a date is set", so an empty optional ship
                        // date is never tested against excluded days.
                        if (m_bShipDateRequired || (!m_bShipDateRequired && dtShipDate.Value != DateTime.MinValue))
                        {
                            if (dtShipDate.ExcludedDays.InExcludedDay(dtShipDate.Value))
                            {
                                // An ordered quote whose lines are all in production may keep an
                                // excluded ship date; the short circuit means
                                // HasLinesNotInProduction is called only for ordered quotes.
                                if (oQuote.Status != ZALDETIA.CommonLibrary.Quotation.QuoteStatus.Ordered // Check if its ordered before checking if it has lines in prod
                                  || oQuote.HasLinesNotInProduction() )
                                {
                                    QuoteHeaderError qhError = new QuoteHeaderError();
                                    qhError.ErrorMessage = "The quote's " + m_sShipDateName.ToLower() + " is set to a restricted date.";
                                    qhError.ErrorType = ErrorTypes.StopProcess;

                                    alErrors.Add(qhError);

                                    result = false;
                                }

                            }
                        }
                    }
                }
            }

            if (result)
            {
                alErrors.AddRange(SubmitOrderHelper.ValidateSubmit_ManagedAccessoryShipDates(appObject, oQuote));
                // The result is recomputed from the whole alErrors list, so errors or warnings
                // added earlier by other verifiers also make this method return false.
                result = alErrors.Count == 0;
            }

            return result;
        }

        /// <summary>
        /// Collects every failure instead of stopping at the first, so one call can add several
        /// errors. CheckValidCalenderOnly skips the available-shipping-day comparison, and
        /// DoRequiredCheck controls the empty-date check.
        /// </summary>
        private bool VerifyRequestDate(bool CheckValidCalenderOnly, bool DoRequiredCheck)
        {
            bool result = true;

            if (ConfigValues.ContainsKey(REQUIRED_DATA_FIELD_DATEREQUESTED))
            {
                if (ConfigValues[REQUIRED_DATA_FIELD_DATEREQUESTED].ShowControlToUser)
                {

                    // bDateError and sDateErrorReason are not set in this method; the stored
                    // reason is reported unchanged.
                    if (bDateError)
                    {
                        QuoteHeaderError qhError = new QuoteHeaderError();
                        qhError.ErrorMessage = sDateErrorReason;
                        qhError.ErrorType = ErrorTypes.StopProcess;

                        alErrors.Add(qhError);

                        result = false;
                    }


                    // GetAvailDate differs from the selected value when that day is not a shipping
                    // day. Users with OverRideShipDate get a warning instead of a stop, but result
                    // is still false.
                    if (!CheckValidCalenderOnly && (dtNeededBy.GetAvailDate() != dtNeededBy.Value))
                    {
                        QuoteHeaderError qhError = new QuoteHeaderError();
                        qhError.ErrorMessage = lblDateRequested.Text + " is not a valid shipping day";

                        if (clsUserObject.ValidateSecurity("OverRideShipDate"))
                        {
                            qhError.ErrorType = ErrorTypes.Warning;
                        }
                        else
                        {
                            qhError.ErrorType = ErrorTypes.StopProcess;
                        }

                        alErrors.Add(qhError);

                        result = false;

                    }

                    // Users with AllowAnyRequestedDate, and an empty date, skip the lower-bound
                    // checks below.
                    if (!appObject.User.ValidateSecurity("AllowAnyRequestedDate") && dtNeededBy.Value != DateTime.MinValue)
                    {
                        switch (oQuote.Status)
                        {
                            // For these statuses the date must be today or later; if today is the
                            // 10th, choosing the 9th fails. Statuses not listed here get no lower
                            // bound.
                            case ZALDETIA.CommonLibrary.Quotation.QuoteStatus.None:
                            case ZALDETIA.CommonLibrary.Quotation.QuoteStatus.Submitted:
                            case ZALDETIA.CommonLibrary.Quotation.QuoteStatus.VoidedStruckOff:
                            case ZALDETIA.CommonLibrary.Quotation.QuoteStatus.Voided:
                            case ZALDETIA.CommonLibrary.Quotation.QuoteStatus.Purged:
                            case ZALDETIA.CommonLibrary.Quotation.QuoteStatus.Orphaned:
                                {
                                    if (dtNeededBy.Value < DateTime.Today)
                                    {
                                        QuoteHeaderError qhError = new QuoteHeaderError();
                                        qhError.ErrorMessage = "A " + lblDateRequested.Text.ToLower() + " isn't a valid date. Please select a different date. It must be equal or greater than " + DateTime.Today.ToShortDateString();
                                        qhError.ErrorType = ErrorTypes.StopProcess;

                                        alErrors.Add(qhError);

                                        result = false;
                                    }
                                }
                                break;
                            // The bound is the date part of the first order date, so with a first
                            // order at 14:00 on the 5th, a requested date of the 5th passes.
                            case ZALDETIA.CommonLibrary.Quotation.QuoteStatus.Ordered:
                                // No 'firstOrdered', keep on valid:
                                if (oQuote.FirstOrderDate != DateTime.MinValue)
                                {
                                    // If new date < 1st Ordered date, flop:
                                    if (dtNeededBy.Value < oQuote.FirstOrderDate.Date)
                                    {
                                        QuoteHeaderError qhError = new QuoteHeaderError();
                                        qhError.ErrorMessage = "A " + lblDateRequested.Text.ToLower() + " isn't a valid date. Please select a different date. It must be equal or greater than " + oQuote.FirstOrderDate.ToShortDateString();
                                        qhError.ErrorType = ErrorTypes.StopProcess;

                                        alErrors.Add(qhError);

                                        result = false;
                                    }                                    
                                }
                                break;
                        }

                        
                    }
                }
            }

            // These checks run even when CheckValidCalenderOnly is true.
            if (ConfigValues.ContainsKey(REQUIRED_DATA_FIELD_DATEREQUESTED) && ConfigValues[REQUIRED_DATA_FIELD_DATEREQUESTED].ShowControlToUser)
            {
                if (InExcludedDates(dtNeededBy.Value))
                {
                    QuoteHeaderError qhError = new QuoteHeaderError();
                    qhError.ErrorMessage = "A " + lblDateRequested.Text.ToLower() + " isn't valid date. Please select a different date.";
                    qhError.ErrorType = ErrorTypes.StopProcess;

                    alErrors.Add(qhError);

                    result = false;
                }

                if (DoRequiredCheck && ((BaseQuoteHeaderField)ConfigValues[REQUIRED_DATA_FIELD_DATEREQUESTED]).Required && dtNeededBy.Value == DateTime.MinValue)
                {
                    QuoteHeaderError qhError = new QuoteHeaderError();
                    qhError.ErrorMessage = "A " + lblDateRequested.Text.ToLower() + " is required.";
                    qhError.ErrorType = ErrorTypes.StopProcess;

                    alErrors.Add(qhError);

                    result = false;
                }
            }

            return result;
        }

        private PONumberValidationResults VerifyPONumber()
        {
            return this.VerifyPONumber(false, true);
        }

        /// <summary>
        /// Returns Valid, EmptyAndRequired, Duplicate or RegExFailure. With generateErrors false
        /// the empty and duplicate checks add no errors, but a failed pattern check still adds one.
        /// </summary>
        public PONumberValidationResults VerifyPONumber(bool store, bool generateErrors)
        {            
            PONumberValidationResults result = PONumberValidationResults.Valid;

            BaseQuoteHeaderFieldWriteable field;

            // field stays null when the purchase order field is not configured; then an empty
            // number is accepted, no duplicate check runs and the pattern check is skipped.
            ConfigValues.TryGetValue(REQUIRED_DATA_FIELD_PURCHASEORDER, out field);

            bool bDoValidations = true;

            if (appConfig.UseClientPOValidation)
            {
                // A client PORequired value of "0" turns off the required and duplicate checks,
                // but not the pattern check further down.
                string POrequired = appObject.DataAccess.GetClientFieldAsString(oQuote.ClientID, "PORequired");

                if (POrequired != null && POrequired.Length > 0 && POrequired == "0")
                {
                    bDoValidations = false;
                }
            }

            if (bDoValidations)
            {
                if (txtPurchaseOrder.Text.Length < 1)
                {
                    if (field != null && ((BaseQuoteHeaderField)field).Required)
                    {
                        // Either the application setting or the user's permission allows an empty
                        // number on a required field.
                        if (!appConfig.AllowNullPONumbersEvenWhenRequired && !appObject.User.ValidateSecurity("AllowNullPONumbersEvenWhenRequired"))
                        {
                            if (generateErrors)
                            {
                                QuoteHeaderError qhError = new QuoteHeaderError();
                                qhError.ErrorMessage = "A purchase order number is required";
                                qhError.ErrorType = ErrorTypes.StopProcess;

                                alErrors.Add(qhError);
                            }
                            result = PONumberValidationResults.EmptyAndRequired;
                        }
                    }
                }
                else
                {
                    if (field != null)
                    {
                        if (((BaseQuoteHeaderField)field).CheckForDuplicate)
                        {
                            // Ordered quotes whose purchase order field is LockIfOrdered skip the
                            // duplicate check.
                            if ((oQuote.Status != ZALDETIA.CommonLibrary.Quotation.QuoteStatus.Ordered || !((BaseQuoteHeaderField)field).LockIfOrdered))
                            {
                                bool bDuplicate = false;
                                // The two calls differ only in the quote number argument, which
                                // gets the suffix "#CHECK#" when store is false.
                                if (store)
                                {
                                    bDuplicate = remoteDataAccess.DuplicatePONumberClass(txtPurchaseOrder.Text, oQuote.ClientID, oQuote.UserQuoteNumber);
                                }
                                else
                                {
                                    bDuplicate = remoteDataAccess.DuplicatePONumberClass(txtPurchaseOrder.Text, oQuote.ClientID, oQuote.UserQuoteNumber + "#CHECK#");
                                }

                                if (bDuplicate)
                                {
                                    if (generateErrors)
                                    {
                                        QuoteHeaderError qhError = new QuoteHeaderError();
                                        qhError.ErrorMessage = "Purchase order " + txtPurchaseOrder.Text + " has already been used for this client";
                                        // The field's DuplicateCheckIsHardStop setting decides
                                        // whether a duplicate blocks processing or only warns.
                                        qhError.ErrorType = ((BaseQuoteHeaderField)field).DuplicateCheckIsHardStop ? ErrorTypes.StopProcess : ErrorTypes.Warning;

                                        alErrors.Add(qhError);
                                    }
                                    result = PONumberValidationResults.Duplicate;
                                }
                            }
                        }
                    }
                }
            }

            if (field != null)
            {
                // The pattern check runs when errors are wanted or nothing has failed yet, so a
                // Duplicate result without error generation is returned before the pattern is
                // tried. A pattern failure replaces any earlier result.
                if (generateErrors || result == PONumberValidationResults.Valid)
                {
                    if (txtPurchaseOrder.Text.Length > 0)
                    {
                        if (!string.IsNullOrEmpty(((BaseQuoteHeaderField)field).ValidationRegEx))
                        {
                            if (!Regex.IsMatch(txtPurchaseOrder.Text, ((BaseQuoteHeaderField)field).ValidationRegEx))
                            {
                                QuoteHeaderError qhError = new QuoteHeaderError();
                                qhError.ErrorMessage = ((BaseQuoteHeaderField)field).ValidationRegExErrorMessage;

                                // A message "PO {0} is not valid" with the text "A12" becomes "PO
                                // A12 is not valid".
                                if (qhError.ErrorMessage.Contains("{0}"))
                                {
                                    qhError.ErrorMessage = string.Format(qhError.ErrorMessage, txtPurchaseOrder.Text);
                                }

                                qhError.ErrorType = ErrorTypes.StopProcess;

                                alErrors.Add(qhError);
                                result = PONumberValidationResults.RegExFailure;
                            }
                        }
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// Fails only when the sales terms combo is visible, enabled, has items, has nothing
        /// selected and the field is configured as required. The error uses the field's Name, or
        /// "Sales Terms" when that is empty.
        /// </summary>
        private bool VerifySalesTerms()
        {
            BaseQuoteHeaderFieldWriteable field;
            if (comboSalesTerms.Visible && comboSalesTerms.Enabled && comboSalesTerms.SelectedItem == null && comboSalesTerms.Items.Count > 0 && ConfigValues.TryGetValue(REQUIRED_DATA_FIELD_SALESTERMS, out field) && ((BaseQuoteHeaderField)field).Required)
            {
                string sLabel = "Sales Terms";
                if (((BaseQuoteHeaderField)field).Name.Length > 0)
                {
                    sLabel = ((BaseQuoteHeaderField)field).Name;
                }

                QuoteHeaderError qhError = new QuoteHeaderError();
                qhError.ErrorMessage = sLabel + " is a required field";
                qhError.ErrorType = ErrorTypes.StopProcess;

                alErrors.Add(qhError);

                return false;
            }

            return true;
        }

        /// <summary>
        /// A missing tax code shows as a null Tag on txtTaxCode while the tax code button is
        /// enabled; the label falls back to "Tax Code" when the field has no Name.
        /// </summary>
        private bool VerifyClientTaxCode()
        {
            ZALDETIA.ApplicationConfiguration.BaseQuoteHeaderFieldWriteable field;
            if (this.txtTaxCode.Tag == null && this.btnTaxCode.Enabled == true && ConfigValues.TryGetValue(REQUIRED_DATA_FIELD_CLIENTTAXCODE, out field) && ((BaseQuoteHeaderField)field).Required)
            {
                string sLabel = "Tax Code";
                if (((BaseQuoteHeaderField)field).Name.Length > 0)
                {
                    sLabel = ((BaseQuoteHeaderField)field).Name;
                }

                QuoteHeaderError qhError = new QuoteHeaderError();
                qhError.ErrorMessage = sLabel + " is a required field";
                qhError.ErrorType = ErrorTypes.StopProcess;

                alErrors.Add(qhError);

                return false;
            }

            return true;
        }
    }
}
