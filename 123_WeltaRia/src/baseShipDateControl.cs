/*
 * A WinForms user control that lists a quote's ship-dated lines with their ship date, quantity,
 * description and lead-time state, and lets the user apply a date from the picker to the selected
 * rows. AppObject must be assigned before Quote, because assigning a quote rebuilds the list and
 * that rebuild reads AppObject.AppConfig. Selecting rows recomputes the picker's allowed range in
 * two passes: first the general restrictions, then the line-level ones. Picking or double-clicking
 * a date writes it to each unlocked selected line through LineItemHelper and raises QuoteSetDirty.
 * The default ship date is saved to and reloaded from a ShipDateControl XML element.
 * m_lMasterExclusionDates is filled by the general pass and read both by the lead-time counting
 * and by the exclusion messages dialog.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using DorroTo.ZALDETIACalendarControl;
using WeltaRia.ProgrammingPoints;
using System.Drawing;
using HelperClasses = ZALDETIA.HelperClasses;


namespace WeltaRia
{
    public class baseShipDateControl : UserControl
    {
        /// <summary>
        /// Quote whose lines are shown. It is null until the Quote setter runs and again after
        /// QuoteClosed. Most handlers dereference it without a check.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote = null;
        /// <summary>
        /// Default ship date for lines that have none. DateTime.MinValue means there is no default;
        /// this is the value written to and read from the XML.
        /// </summary>
        private DateTime dtDefaultShipDate = DateTime.MinValue;
        private ZALDETIA.User.clsUser clsUserObject = null;
        private Guid gClientID = Guid.Empty;
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
        /// <summary>
        /// Set while the code assigns the picker's value, so that dtShipDatePicker_DateChanged
        /// ignores the change instead of writing it to the selected lines.
        /// </summary>
        private bool m_bNoDateTimeChange;
        /// <summary>
        /// Filled by ValidateSubmit and exposed through Errors; it stays null until the first
        /// validation.
        /// </summary>
        private ZALDETIA.CommonLibrary.QuoteHeaderErrorList alErrors;
        /// <summary>
        /// Taken from the "ShipDate" header configuration in the AppObject setter.
        /// </summary>
        private bool m_bShipDateRequired;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.ListView listLines;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.ColumnHeader columnHeader4;
        /// <summary>
        /// Its ExcludedDays holds the min and max date, the single excluded dates and the excluded
        /// weekdays. SetGeneralShipDateRestrictions rebuilds all of them on each selection change.
        /// </summary>
        private DorroTo.ZALDETIACalendarControl.DatePicker dtShipDatePicker;
        /// <summary>
        /// Visibility is decided in the AppObject setter; enabled state is decided by
        /// SetGeneralShipDateRestrictions.
        /// </summary>
        private System.Windows.Forms.Button btnShipDateExclusionMessages;
        private System.Windows.Forms.ColumnHeader colLeadTime;
        /// <summary>
        /// Shows the instructions for setting ship dates; LoadLines fills it when empty and may
        /// shorten it.
        /// </summary>
        private System.Windows.Forms.Label lblLeadTime;

        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Handler takes no arguments, so subscribers learn only that something changed, not which
        /// line.
        /// </summary>
        public delegate void OnQuoteSetDirtyHandler();

        /// <summary>
        /// an event that fires if the quote is dirty
        /// </summary>
        public event OnQuoteSetDirtyHandler QuoteSetDirty;

        /// <summary>
        /// Optional extension hook. When set, it can veto a picker date change before any line is
        /// touched.
        /// </summary>
        public AProgrammingPoints ProgrammingPoints { get; set; }

        /// <summary>
        /// Starts as the resource text and is replaced by the configured "ShipDate" name when the
        /// AppObject setter finds one.
        /// </summary>
        private string m_sShipDateName = BaseQuoteHeaderResources.Strings.ShipDate;
        /// <summary>
        /// List of dates which are customer specific or global applications
        /// </summary>
        private List<DateTime> m_lMasterExclusionDates = new List<DateTime>();
        /// <summary>
        /// Guid.Empty means the client's default shipping calendar is used instead of a specific
        /// calendar.
        /// </summary>
        private Guid m_gClientShipID = Guid.Empty;
        /// <summary>
        /// The picker starts on today, with the None button hidden and the Today button shown;
        /// LoadLines may later turn the Today button off.
        /// </summary>
        public baseShipDateControl()
        {
            InitializeComponent();
            dtShipDatePicker.EnableNoneButton(false);
            dtShipDatePicker.EnableTodayButton(true);
            dtShipDatePicker.Value = DateTime.Today;
        }

        protected override void Dispose(bool disposing)
        {
            if(disposing && (components != null)) components.Dispose();
            base.Dispose(disposing);
        }
        #region Public Settings Functions

        //set the ship date value 
        public void SetDefaultShipDate(DateTime dtShipDate)
        {
            // Only stores the value; it does not touch the picker or any line until LoadLines or
            // SetShipDate uses it.
            dtDefaultShipDate = dtShipDate;
        }

        /// <summary>
        /// Pushes one date to the picker and to every eligible line, keeping the list cells in step
        /// with what the helper actually stored.
        /// </summary>
        public void SetShipDate(DateTime dtShipDate, Guid ShippingBranchID)
        {
            bool QuoteChanged = false;
            SetDefaultShipDate(dtShipDate);
            
            //disable the quote dirty flag from being toggled.
            m_bNoDateTimeChange = true;
            // Guarded by the flag so that this programmatic set is not treated as a user edit of
            // the selected rows.
            dtShipDatePicker.Value = dtShipDate;
            m_bNoDateTimeChange = false;

            foreach (ListViewItem oItem in listLines.Items)
            {
                LineItemTag oTag =(LineItemTag)oItem.Tag;

                // Lines locked by production are skipped silently here, unlike the interactive
                // handlers, which report them.
                if (oTag.status == ZALDETIA.CommonLibrary.Quotation.ProductionStatus.InProduction)
                    continue;
                // With the shipping calendar on, only lines made at the passed shipping branch
                // take the date.
                if (AppObject.AppConfig.UseShippingCalendar && oTag.ManufacturingBranchID != ShippingBranchID)
                    continue;

                // The helper returns whether the line's date was set; the cell and the change flag
                // are updated only in that case.
                if (HelperClasses.LineItemHelper.SetLineItemShipDate(oQuote, AppObject, oTag.LineItemID, dtShipDate))
                {
                    if (dtShipDate != DateTime.MinValue)
                        oItem.SubItems[1].Text = dtShipDate.ToShortDateString();
                    else
                        oItem.SubItems[1].Text = "None";

                    QuoteChanged = true;
                }
            }

            // Raised once however many lines changed, and not at all when none did.
            if (QuoteChanged)
                QuoteSetDirty();

            // reset the status of the settings
            if (AppObject.User.Manufacturer)
                dtShipDatePicker.Enabled = true;
            else
                dtShipDatePicker.Enabled = !AppObject.User.ValidateSecurity("LineItemShipDateReadOnly");
        }

        /// <summary>
        /// set the client shipping calendar id to be used to restrict this quote
        /// </summary>
        /// <param name="gShipID"></param>
        public void SetClientShipID(Guid gShipID)
        {
            m_gClientShipID = gShipID;
        }

        /// <summary>
        /// Getter and setter share m_gClientShipID; the next SetGeneralShipDateRestrictions call
        /// picks up the new value.
        /// </summary>
        public Guid ClientShipID
        {
            get { return m_gClientShipID; }
            set { SetClientShipID(value); }
        }
        
        // when a line gets addded we need to update the list with this new line 
        public void LineItemAdded(Guid LineItemMasterID)
        { LoadLines(); }

        /// <summary>
        /// Like every line notification here, the ID is ignored and the whole list is rebuilt,
        /// which also moves the selection back to the first row.
        /// </summary>
        public void LineItemAddedValueAdd(Guid LineItemMasterID)
        { LoadLines(); }

        // when a line gets deleted we must remove it from the list
        public void LineItemDeleted(Guid LineItemMasterID)
        { LoadLines(); }

        public void LineItemQtyChanged(Guid LineItemMasterID)
        { LoadLines(); }

        public void LineItemEdited(Guid LineItemMasterID)
        { LoadLines(); }

        // disable or enable controls in this control
        public void SetReadOnly(bool bReadOnly)
        {
            // Disables only the picker and the list; SetReadOnlyDisplay disables the whole control
            // instead.
            dtShipDatePicker.Enabled = !bReadOnly;
            listLines.Enabled = !bReadOnly;
        }

        
        #endregion

        #region Public Settings Properties

        // store the user object reference for security
        public ZALDETIA.User.clsUser UserObject
        {
            // Write-only; the class never reads clsUserObject back, and security checks go through
            // AppObject.User.
            set { clsUserObject = value; }
        }

        // store the ClientID for to setup the customer defaults
        public Guid ClientID
        {
            // Write-only; QuoteClosed resets it to Guid.Empty.
            set { gClientID = value; }
        }

        // set a reference to the quote.
        public ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote
        {
            // A non-null quote triggers LoadLines at once. Assigning null clears the reference but
            // leaves the old rows in the list.
            set
            {
                oQuote = value;
                if (oQuote != null)
                    LoadLines();
            }
        }

        //save the default ship date to the xml 
        public void GenerateShipDatesXML(XmlWriter myXmlTextWriter)
        {
           // Writes the date in yyyy-MM-dd form with the invariant culture, matching the
           // ParseExact in LoadXML. A MinValue default is written as year one and reads back as
           // MinValue.
           myXmlTextWriter.WriteStartElement("ShipDateControl");
            myXmlTextWriter.WriteAttributeString("DefaultShipDate", dtDefaultShipDate.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture));
           myXmlTextWriter.WriteEndElement();
        }
        #endregion

        #region Private Methods
        // req's quote to be cleared and a new one loaded.
        public void QuoteClosed()
        {
            // Clears the quote and the client. LoadDefaults then resets the default date, and
            // LoadLines empties the list because oQuote is null.
            oQuote = null;
            gClientID = Guid.Empty;
            LoadDefaults(ZALDETIA.CommonLibrary.Quotation.QuoteStatus.Maintenance);
        }

        /// <summary>
        /// Requires oQuote to be set, since its Status is read. The current default survives the
        /// reload and is then replaced by whatever the XML holds.
        /// </summary>
        public void UpdateQuoteHeader(XmlNode ShipDatesNode, bool ForCopy)
        {
            LoadDefaults(oQuote.Status, true);

            if(ShipDatesNode != null)
            {
                bool SkipDefaultShipDate = false;
                // When copying a quote under ResetShipDateOnCopyOrAlternate, the stored default is
                // dropped instead of being carried over.
                if(ForCopy && AppObject.AppConfig.ResetShipDateOnCopyOrAlternate)
                    SkipDefaultShipDate = true;

                LoadXML(ShipDatesNode, SkipDefaultShipDate, ForCopy);
            }
        }

        //load default ship date from xml
        private void LoadXML(XmlNode ShipDatesNode, bool SkipDefaultShipDate, bool ForCopy)
        {
            // Uses the first element child only; whitespace and comment nodes before it are passed
            // over.
            XmlNode ChildNode = null;

            foreach(XmlNode childNode in ShipDatesNode.ChildNodes)
            {
                if(childNode.NodeType == XmlNodeType.Element)
                {
                    ChildNode = childNode;
                    break;
                }
            }

            // If there is no element or it has no attributes, the current default and the picker
            // are left as they are.
            if(ChildNode != null && ChildNode.Attributes.Count > 0)
            {
                System.IFormatProvider cultureInfo = System.Globalization.CultureInfo.InvariantCulture;

                if(SkipDefaultShipDate)
                    dtDefaultShipDate = DateTime.MinValue;
                else
                {
                    // An optional CultureInfo attribute replaces the invariant culture as the
                    // parse provider.
                    XmlNode temp = ChildNode.Attributes.GetNamedItem("CultureInfo");
                    if(temp != null)
                        cultureInfo = new System.Globalization.CultureInfo(temp.Value, true);

                    temp = ChildNode.Attributes.GetNamedItem("DefaultShipDate");
                    // ParseExact throws a FormatException when the value does not match
                    // yyyy-MM-dd.
                    if(temp != null)
                        dtDefaultShipDate = System.DateTime.ParseExact(temp.Value , "yyyy-MM-dd", cultureInfo);
                }

                // A MinValue default leaves the picker unchanged.
                if(dtDefaultShipDate != DateTime.MinValue)
                {
                    dtShipDatePicker.Value = dtDefaultShipDate;

                    // On a copy the default is also applied to the lines, limited to the quote's
                    // shipping branch when the shipping calendar is on.
                    if(oQuote != null && ForCopy)
                        SetShipDate(dtDefaultShipDate, oQuote.ShippingBranchID);
                }   
            }
        }

        /// <summary>
        /// Reads an attribute by position. It throws when the index is past the node's attribute
        /// count.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
        {
            return node.Attributes.Item(Count).Value;
        }
        #region Load XML Methods
        /// <summary>
        /// This overload always clears the default ship date.
        /// </summary>
        private void LoadDefaults(ZALDETIA.CommonLibrary.Quotation.QuoteStatus status)
        { LoadDefaults(status, false); }

        // loads the quote header based on the passed in quotes status
        private void LoadDefaults(ZALDETIA.CommonLibrary.Quotation.QuoteStatus status, bool SkipDefaultShipDate)
        {
            // Passing true keeps the current default, so lines still without a date can receive it
            // during LoadLines.
            if (!SkipDefaultShipDate)
                dtDefaultShipDate = System.DateTime.MinValue;

            dtShipDatePicker.Visible = true;            
            listLines.Visible = true;
            LoadLines();
        }
        #endregion

        // refresh the lines from the quote object
        private void LoadLines()
        {
            // Combined instructions are filled in only when the label is empty, so any text
            // already set is kept.
            if (String.IsNullOrEmpty(lblLeadTime.Text))
            {
                //these are the default instructions that if non set from config, the default is used.  If there is no configured value the original is overridden, so don't do that!
                lblLeadTime.Text = BaseQuoteHeaderResources.Strings.SetShipDateInstructions + BaseQuoteHeaderResources.Strings.SetMultipleLineShipDateInstructions;
            }

            // The restrictions run before the rows are rebuilt, so the general pass sees the
            // previous selection. The first-row selection at the end normally raises
            // SelectedIndexChanged, which runs the restrictions again for the new rows.
            if (AppObject.AppConfig.UseShipDateRestrictions)
            {
                // always run the general restrictions, needs to check special rush overrides first
                SetGeneralShipDateRestrictions();

                //the following checks if the server / security rights don't allow the rush override on shipdates and this quote is rush, then the rush wins and does not apply these restrictions
                if ((AppObject.AppConfig.RushOverridesShipDateRestrictions || AppObject.User.ValidateSecurity("RushOverridesShipDateRestrictions")) && oQuote != null && oQuote.Rush)
                {
                }
                else
                {
                    // Under active restrictions, today may not be an allowed date, so the Today
                    // shortcut is removed.
                    dtShipDatePicker.EnableTodayButton(false);

                    // With inventory, capacity or calendar restrictions, rows must be dated one at
                    // a time, so multi-select is turned off and the multi-line part of the
                    // instructions is dropped.
                    if (AppObject.AppConfig.ShipDateRestrictionOnInsufficientInventory || AppObject.AppConfig.ShipDateRestrictionOnExceededProductionCapacity || AppObject.AppConfig.UseShippingCalendar)
                    {
                        listLines.MultiSelect = false;
                        lblLeadTime.Text = BaseQuoteHeaderResources.Strings.SetShipDateInstructions;
                    }
                }
            }
            

            // Suspends repainting so the row-by-row rebuild does not flicker.
            listLines.BeginUpdate();   // freeze the screen while we repopulate the list
            
            listLines.Items.Clear();

            if (oQuote != null)
            {
                foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLineItemMaster in oQuote.LineItemMasters)
                {
                    foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem oLineItem in oLineItemMaster.LineItems)
                    {
                        // Only lines for which the helper says a ship date applies get a row.
                        if (HelperClasses.LineItemHelper.UseShipDateForLine(m_oAppObject, oLineItem))
                        {
                            ListViewItem oItem = new ListViewItem();
                            // The tag carries the line ID, production status and manufacturing
                            // branch that the later handlers need. These are copied at load time
                            // and are refreshed only by the next LoadLines.
                            LineItemTag oTag = new LineItemTag();
                            oTag.LineItemID = oLineItem.LineItemID;
                            oTag.status = oLineItem.productionStatus;
                            oTag.ManufacturingBranchID = oLineItem.ManufacturingBranchID;
                            oItem.Tag = oTag;

                            string oLenTime;

                            oItem.Text = oLineItemMaster.NumberForDisplay.ToString() + "-" + oLineItem.Number.ToString();

                            // Lines without a date are offered the default through the helper. The
                            // date is checked again afterwards because the helper may still leave
                            // it at MinValue.
                            if (oLineItem.ShipDate == DateTime.MinValue)
                                HelperClasses.LineItemHelper.SetDefaultLineItemShipDate(oQuote, oLineItem, AppObject, dtDefaultShipDate);

                            if (oLineItem.ShipDate != DateTime.MinValue)
                                oItem.SubItems.Add(oLineItem.ShipDate.ToShortDateString());
                            else
                                oItem.SubItems.Add("None");
                            
                            // Column order is: 0 number, 1 ship date, 2 quantity, 3 description, 4
                            // lead-time state. Other handlers read cells by these indexes.
                            oItem.SubItems.Add(oLineItem.Quantity.ToString());
                            // Full newline sequences are removed outright, and any stray \n or \r
                            // left over becomes a space. For example, with Environment.NewLine
                            // being \r\n, "A\r\nB" becomes "AB" and "A\nB" becomes "A B".
                            oLenTime = oLineItem.Description.Replace(System.Environment.NewLine.ToString(), "");
                            oLenTime = oLenTime.Replace("\n", " ");
                            oLenTime = oLenTime.Replace("\r", " ");
                            oItem.SubItems.Add(oLenTime);

                            // The RunLeadTime text in column 4 is what the DateChanged and Click
                            // handlers compare against to block dating that line. Otherwise the
                            // cell shows NotRequired, or the configured LeadTimeCalculatedText
                            // when one is set.
                            if (HelperClasses.SubmitOrderHelper.NeedRunLeadTimeForShipDate(AppObject, oQuote, oLineItem))
                                oLenTime = BaseQuoteHeaderResources.Strings.RunLeadTime;
                            else
                            {
                                oLenTime = BaseQuoteHeaderResources.Strings.NotRequired;

                                if(!String.IsNullOrEmpty(m_oAppObject.AppConfig.LeadTimeCalculatedText))
                                    oLenTime = m_oAppObject.AppConfig.LeadTimeCalculatedText;
                            }

                            oItem.SubItems.Add(oLenTime);

                            listLines.Items.Add(oItem);
                        }
                    }
                }
            }

            listLines.EndUpdate();

            // Selecting the first row makes the picker reflect that row after the restrictions are
            // recomputed.
            if (listLines.Items.Count > 0)
                listLines.Items[0].Selected = true;
        }



        // event handler to store control property changes 
        private void dtShipDatePicker_DateChanged(object sender, EventArgs e)
        {
            // Does nothing for programmatic changes made under m_bNoDateTimeChange, or when no row
            // is selected.
            if (!m_bNoDateTimeChange && listLines.SelectedItems.Count > 0)
            {
                if (this.ProgrammingPoints != null)
                {
                    BrireLorDateControlDateChangedParameters parms = new BrireLorDateControlDateChangedParameters(m_oAppObject, oQuote, dtShipDatePicker.Value);
                    // A vetoed change shows the hook's message and returns before any line or cell
                    // is changed.
                    if (!this.ProgrammingPoints.BrireLorDateControlDateChanged(parms))
                    {
                        FormViewQuoteHeaderError frm = new FormViewQuoteHeaderError(this.ParentForm.Icon, parms.ErrorMessage);
                        frm.ShowDialog();
                        return;
                    }
                }

                StringBuilder sErrors = new StringBuilder();
                LineItemTag oTag;

                foreach (ListViewItem oItem in listLines.SelectedItems)
                {
                    oTag = (LineItemTag)oItem.Tag;

                    // Rows whose lead time must still be run are skipped silently; OnShipDateClick
                    // is what warns the user about them.
                    if (oItem.SubItems[4].Text == BaseQuoteHeaderResources.Strings.RunLeadTime)
                        continue;

                    // Lines in production are not changed; each one adds a message to the error
                    // list instead.
                    if (oTag.status != ZALDETIA.CommonLibrary.Quotation.ProductionStatus.InProduction)
                    {
                        if (dtShipDatePicker.Value == DateTime.MinValue)
                            oItem.SubItems[1].Text = "None";
                        else
                            oItem.SubItems[1].Text = dtShipDatePicker.Value.ToShortDateString();

                        Guid LineItemID = oTag.LineItemID;

                        // make sure we update the line
                        HelperClasses.LineItemHelper.SetLineItemShipDate(oQuote, AppObject, LineItemID, dtShipDatePicker.Value);
                        // Raised once per updated line rather than once per change.
                        QuoteSetDirty();
                    }
                    else
                    {
                        sErrors.Append("Line " + oItem.Text + " has been locked by the scheduling system.  This date must be changed from inside the scheduling system.");
                        sErrors.Append(Environment.NewLine);
                    }
                }

                // All locked lines are reported together in a single dialog after the loop.
                if (sErrors.Length > 0)
                {
                    FormViewQuoteHeaderError frm = new FormViewQuoteHeaderError(this.ParentForm.Icon, sErrors.ToString());
                    frm.ShowDialog();
                }
            }
        }

        /// <summary>
        /// When a user selects a new line, adjust the ship date control accordingly.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void listLines_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Rebuilds the general restrictions, then, unless a rush override applies, narrows
            // them for the rows now selected. This path reads oQuote.Rush and so needs a quote.
            if (AppObject.AppConfig.UseShipDateRestrictions)
            {
                SetGeneralShipDateRestrictions();

                //the following checks if the server / security rights don't allow the rush override on shipdates and this quote is rush, then the rush wins and does not apply these restrictions
                if ((AppObject.AppConfig.RushOverridesShipDateRestrictions || AppObject.User.ValidateSecurity("RushOverridesShipDateRestrictions")) && oQuote.Rush && AppObject.AppConfig.UseShipDateRestrictions)
                {
                }
                else
                {
                    if (listLines.SelectedItems != null && listLines.SelectedItems.Count > 0)
                    {
                        if (AppObject.AppConfig.ShipDateRestrictionOnLeadTimes || AppObject.AppConfig.ShipDateRestrictionOnExceededProductionCapacity || AppObject.AppConfig.ShipDateRestrictionOnInsufficientInventory || AppObject.AppConfig.UseShippingCalendar)
                        {
                            // Collects the IDs of every selected row, so the lead time and
                            // exclusions are combined across all of them.
                            List<Guid> oLineItemIDs = new List<Guid>();
                            foreach (ListViewItem oItem in listLines.SelectedItems)
                            {
                                LineItemTag oTag = (LineItemTag)oItem.Tag;
                                oLineItemIDs.Add(oTag.LineItemID);
                            }

                            SetLineLevelShipDateRestrictions(oLineItemIDs);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Update the date for the given lines
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ListLines_DoubleClick(object sender, EventArgs e)
        {
            // Applies the picker date only when restrictions are effectively off. That is the case
            // when restrictions are disabled, when lead time, capacity, inventory and shipping
            // calendar are all off, or when the rush override holds for a rush quote. Because &&
            // binds tighter than ||, the four negated flags form one group.
            if (!AppObject.AppConfig.UseShipDateRestrictions ||
                (
                    !AppObject.AppConfig.ShipDateRestrictionOnLeadTimes && 
                    !AppObject.AppConfig.ShipDateRestrictionOnExceededProductionCapacity && 
                    !AppObject.AppConfig.ShipDateRestrictionOnInsufficientInventory &&
                    !m_oAppObject.AppConfig.UseShippingCalendar || 
                    ( AppObject.AppConfig.RushOverridesShipDateRestrictions || AppObject.User.ValidateSecurity("RushOverridesShipDateRestrictions") ) && oQuote.Rush 
                )
               )
            {
                if (listLines.SelectedItems.Count > 0)
                {
                    StringBuilder sErrors = new StringBuilder();
                    LineItemTag oTag;

                    foreach (ListViewItem oItem in listLines.SelectedItems)
                    {
                        oTag = (LineItemTag)oItem.Tag;
                        if (oTag.status != ZALDETIA.CommonLibrary.Quotation.ProductionStatus.InProduction)
                        {
                            // The cell is updated only when the helper reports the date was set,
                            // but QuoteSetDirty is raised for every unlocked line either way.
                            if (HelperClasses.LineItemHelper.SetLineItemShipDate(oQuote, AppObject, oTag.LineItemID, dtShipDatePicker.Value))
                            {
                                if (dtShipDatePicker.Value == DateTime.MinValue)
                                    oItem.SubItems[1].Text = "None";
                                else
                                    oItem.SubItems[1].Text = dtShipDatePicker.Value.ToShortDateString();
                            }

                            QuoteSetDirty();
                        }
                        else
                        {
                            sErrors.Append("Line " + oItem.Text + " has been locked by the scheduling system.  This date must be changed from inside the scheduling system.");
                            sErrors.Append(Environment.NewLine);
                        }
                    }

                    if (sErrors.Length > 0)
                    {
                        FormViewQuoteHeaderError frm = new FormViewQuoteHeaderError(this.ParentForm.Icon, sErrors.ToString());
                        frm.ShowDialog();
                    }
                }
            }
        }
        #endregion

        #region Properties
        public ZALDETIA.ApplicationObject.clsApplicationObject AppObject
        {
            get { return m_oAppObject; }
            set
            {
                m_oAppObject = value;
                // When a configured "ShipDate" entry exists, it supplies the displayed name and
                // the required flag.
                if (AppObject != null && AppObject.AppConfig != null)
                {
                    if (AppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey("ShipDate"))
                    {
                        m_sShipDateName = AppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues["ShipDate"].Name.ToString().Trim();
                        m_bShipDateRequired = AppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues["ShipDate"].Required;
                    }
                }
                // The exclusion messages button is visible only when restrictions are on and the
                // user holds MayViewShipDateExclusionMessages.
                if(m_oAppObject != null && m_oAppObject.AppConfig != null && m_oAppObject.User != null)
                    btnShipDateExclusionMessages.Visible = m_oAppObject.AppConfig.UseShipDateRestrictions && m_oAppObject.User.ValidateSecurity("MayViewShipDateExclusionMessages");
            }
        }
        #endregion

        #region In progress
        /// <summary>
        /// Do general determinations on Ship Date restrictions
        /// </summary>
        public void SetGeneralShipDateRestrictions()
        {
            // first clear the excluded dates and days
            dtShipDatePicker.ExcludedDays.Clear();
            // Every exclusion, both dates and weekdays, is cleared before the restrictions are
            // rebuilt, so nothing from an earlier selection or an earlier quote remains.
            dtShipDatePicker.ExcludedDays.ExcludedDayList.Clear();
            dtShipDatePicker.ExcludedDays.ExcludedDaysoftheWeek.Clear();

            //init the min and max date
            dtShipDatePicker.ExcludedDays.MinDate = DateTime.MinValue;
            // The range starts fully open and is narrowed below only when restrictions apply to
            // this quote.
            dtShipDatePicker.ExcludedDays.MaxDate = DateTime.MaxValue;

            //clear our local list of global exludes
            m_lMasterExclusionDates.Clear();

            // skip if user and server settings state this rush quote should override the restriction
            if (oQuote != null && (!(AppObject.AppConfig.RushOverridesShipDateRestrictions || AppObject.User.ValidateSecurity("RushOverridesShipDateRestrictions")) || !oQuote.Rush))
            {
                // This branch runs when a quote is loaded and it is not a rush quote covered by
                // the override (by config or by user right).
                btnShipDateExclusionMessages.Enabled = true;
                
                // Bounds are relative to today; for example, with 2 and 90 configured, dates from
                // today+2 through today+90 are allowed.
                dtShipDatePicker.ExcludedDays.MinDate = DateTime.Today.AddDays(AppObject.AppConfig.ShipDateRestrictionMinShipDateFromTodayDays);

                dtShipDatePicker.ExcludedDays.MaxDate = DateTime.Today.AddDays(AppObject.AppConfig.ShipDateRestrictionMaxShipDateFromTodayDays);
                
                // restrict from excluded dates
                if (AppObject.AppConfig.ShipDateRestrictionOnExclusionDates)
                {
                    // Global exclusion dates from today up to the max date are applied to the
                    // picker. They are also kept in m_lMasterExclusionDates for the lead-time
                    // counting and the messages dialog.
                    var dates = (from r in AppObject.DataAccess.GetAllExcludedDates()
                                 where r.ExcludedDay >= DateTime.Today &&
                                        r.ExcludedDay <= dtShipDatePicker.ExcludedDays.MaxDate
                                 select r);

                    foreach (ZALDETIA.CommonLibrary.ExcludedDates oEx in dates)
                    {
                        dtShipDatePicker.ExcludedDays.Add(oEx.ExcludedDay);
                        m_lMasterExclusionDates.Add(oEx.ExcludedDay);
                    }
                }

                if (AppObject.AppConfig.ShipDateRestrictionOnClientShippingCalendar)
                {
                    // A specific client ship calendar is used when one was set; otherwise the
                    // client's default calendar is used.
                    ParadigmPlus.WebCommon.ClientShipCalenderData ShipCalenderData = new ParadigmPlus.WebCommon.ClientShipCalenderData();

                    if (m_gClientShipID == Guid.Empty)
                        ShipCalenderData = AppObject.DataAccess.GetClientDefaultShipCalendarData(oQuote.ClientID);
                    else
                        ShipCalenderData = AppObject.DataAccess.GetClientShipCalendarData(m_gClientShipID);

                    // A calendar with no shipping day flagged at all is ignored, so it does not
                    // exclude every weekday.
                    if (ShipCalenderData.ShipSunday || ShipCalenderData.ShipMonday || ShipCalenderData.ShipTuesday || ShipCalenderData.ShipWenesday || ShipCalenderData.ShipThursday || ShipCalenderData.ShipFriday || ShipCalenderData.ShipSaturday)
                    {
                        // Each weekday not flagged is excluded; for example, a Monday-to-Friday
                        // calendar excludes Saturday and Sunday.
                        if (!ShipCalenderData.ShipSunday)
                            dtShipDatePicker.ExcludedDays.ExcludedDaysoftheWeek.Add(DayOfWeek.Sunday);

                        if (!ShipCalenderData.ShipMonday)
                            dtShipDatePicker.ExcludedDays.ExcludedDaysoftheWeek.Add(DayOfWeek.Monday);

                        if (!ShipCalenderData.ShipTuesday)
                            dtShipDatePicker.ExcludedDays.ExcludedDaysoftheWeek.Add(DayOfWeek.Tuesday);

                        if (!ShipCalenderData.ShipWenesday)
                            dtShipDatePicker.ExcludedDays.ExcludedDaysoftheWeek.Add(DayOfWeek.Wednesday);

                        if (!ShipCalenderData.ShipThursday)
                            dtShipDatePicker.ExcludedDays.ExcludedDaysoftheWeek.Add(DayOfWeek.Thursday);

                        if (!ShipCalenderData.ShipFriday)
                            dtShipDatePicker.ExcludedDays.ExcludedDaysoftheWeek.Add(DayOfWeek.Friday);

                        if (!ShipCalenderData.ShipSaturday)
                            dtShipDatePicker.ExcludedDays.ExcludedDaysoftheWeek.Add(DayOfWeek.Saturday);
                    }
                }
            }
            else
            {
                // With no quote, or under the rush override, the messages button is disabled and
                // only past days are blocked; the max date stays MaxValue.
                btnShipDateExclusionMessages.Enabled = false;
                dtShipDatePicker.ExcludedDays.MinDate = DateTime.Today;
            }

            // show the date of the first selected line, otherwise the next available date
            if (listLines.SelectedItems.Count > 0)
            {
                // The picker shows the first selected row's date, parsed from its displayed text
                // with the current culture; "None" or unparsable text gives MinValue. With no
                // selection it jumps to the picker's next available date.
                ListViewItem oSelectedItem = listLines.SelectedItems[0];
                DateTime dtSelectedShipDate;

                if (oSelectedItem.SubItems[1].Text == "None")
                    dtShipDatePicker.Value = DateTime.MinValue;
                else if (DateTime.TryParse(oSelectedItem.SubItems[1].Text, out dtSelectedShipDate))
                    dtShipDatePicker.Value = dtSelectedShipDate;
                else
                    dtShipDatePicker.Value = DateTime.MinValue;
            }
            else
                dtShipDatePicker.Value = dtShipDatePicker.NextAvailDate();
        }

        /// <summary>
        /// Runs after SetGeneralShipDateRestrictions and only tightens what that pass set. It
        /// raises the min date for lead time and adds per-line exclusion dates.
        /// </summary>
        public void SetLineLevelShipDateRestrictions(List<Guid> oLineItemIDs)
        {
            if (m_oAppObject.AppConfig.ShipDateRestrictionOnLeadTimes)
            {
                
                // Filled by GetLeadTimeDaysToLineItem and keyed by lead-time days, so the last key
                // is the largest lead time among the selected lines.
                SortedList<int, List<Guid>> oLineIDLeadTimeWithLineMasterLeadTimes = new SortedList<int, List<Guid>>();
                foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLineItemMaster in oQuote.LineItemMasters)
                {
                    // A null list means a selected line has incomplete lead time, so the remaining
                    // masters are not examined.
                    if (oLineIDLeadTimeWithLineMasterLeadTimes == null)
                        break;

                    foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem oLineItem in oLineItemMaster.LineItems)
                    {
                        if (oLineItemIDs.Contains(oLineItem.LineItemID))
                        {
                            if (oLineItem.LeadTimeComplete())
                                ZALDETIA.CommonLibrary.ShipDateExclusionsStatic.GetLeadTimeDaysToLineItem(oLineItem, oLineIDLeadTimeWithLineMasterLeadTimes);
                            else
                            {
                                // Nulling the list marks the selection as unshippable; the inner
                                // break plus the outer null check end both loops.
                                oLineIDLeadTimeWithLineMasterLeadTimes = null;
                                break;
                            }
                        }
                    }
                }

                // A min date after the max date leaves no selectable day until the lead time is
                // complete.
                if (oLineIDLeadTimeWithLineMasterLeadTimes == null)
                {
                    // staying here, we can't ship it yet
                    dtShipDatePicker.ExcludedDays.MinDate = DateTime.Today.AddDays(1);
                    dtShipDatePicker.ExcludedDays.MaxDate = DateTime.Today;
                }
                else if (oLineIDLeadTimeWithLineMasterLeadTimes.Count > 0)
                {
                    // Only the largest lead time counts, because it bounds every selected line; a
                    // key of -1 skips the adjustment.
                    int numDaysToAdd = oLineIDLeadTimeWithLineMasterLeadTimes.Keys[oLineIDLeadTimeWithLineMasterLeadTimes.Count - 1];

                    if (numDaysToAdd != -1)
                    {
                        //start with today's date
                        DateTime oMinDate = DateTime.Today;

                        //add lead time days, if it should respect the exclusion dates, figure out the longest times lead time and use that
                        if (m_oAppObject.AppConfig.ShipDateRespectsExcludedDatesWithLeadTimes && numDaysToAdd > 0)
                        {
                            // BinarySearch below needs the list sorted.
                            m_lMasterExclusionDates.Sort();

                            // Counts working days starting with today and skipping master
                            // exclusion dates, capped at the max date. Example: needing 2 days
                            // with tomorrow excluded goes today (1 left), tomorrow (excluded,
                            // still 1), today+2 (0 left), and ends with today+3. Without this
                            // option the result would be today+2.
                            for (oMinDate = DateTime.Today;
                                 oMinDate < dtShipDatePicker.ExcludedDays.MaxDate && numDaysToAdd > 0;
                                 oMinDate = oMinDate.AddDays(1))
                            {
                                if (m_lMasterExclusionDates.BinarySearch(oMinDate) < 0)
                                    numDaysToAdd--;
                            }
                        }
                        else
                            oMinDate = oMinDate.AddDays(numDaysToAdd);

                        //if the calculated (or currently allowed) min date is greater, use it!
                        if (oMinDate > dtShipDatePicker.ExcludedDays.MinDate)
                            dtShipDatePicker.ExcludedDays.MinDate = oMinDate;
                    }
                }
            }

            if (m_oAppObject.AppConfig.ShipDateRestrictionOnExceededProductionCapacity || m_oAppObject.AppConfig.ShipDateRestrictionOnInsufficientInventory || m_oAppObject.AppConfig.UseShippingCalendar)
            {
                // Quote exclusions are keyed by date. A date is excluded when any of its messages
                // names any selected line.
                foreach (var oExclusion in oQuote.ShipDateExclusions)
                {
                    foreach (var oMessage in oExclusion.Value)
                    {
                        if (oMessage.LineItemIDs != null)
                        {
                            foreach (Guid lineItemID in oLineItemIDs)
                            {
                                if (oMessage.LineItemIDs.Contains(lineItemID))
                                {
                                    // The break stops a second add for the same message, though
                                    // another message may add the same date again.
                                    dtShipDatePicker.ExcludedDays.ExcludedDayList.Add(oExclusion.Key);
                                    break;
                                }
                            }
                        }
                    }
                }
            }
        }

        #endregion


        public ZALDETIA.CommonLibrary.QuoteHeaderErrorList Errors
        {
            get { return alErrors; }
        }

        /// <summary>
        /// Perform validation to see if the quote is ready to submit.
        /// </summary>
        /// <returns></returns>
        public bool ValidateSubmit()
        {
            // get list of errors
            alErrors = HelperClasses.SubmitOrderHelper.ValidateSubmit_LineShipDates(AppObject, oQuote);

            // True only when the helper finds no line ship-date errors; the list stays in Errors
            // for the caller to show.
            if (alErrors.Count == 0)
                return true;

            return false;
        }

        #region Designer generated Windows Form code

        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(baseShipDateControl));
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.panel2 = new System.Windows.Forms.Panel();
            this.panel4 = new System.Windows.Forms.Panel();
            this.listLines = new System.Windows.Forms.ListView();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
            this.colLeadTime = new System.Windows.Forms.ColumnHeader();
            this.panel3 = new System.Windows.Forms.Panel();
            this.panel1 = new System.Windows.Forms.Panel();
            this.lblLeadTime = new System.Windows.Forms.Label();
            this.dtShipDatePicker = new DorroTo.ZALDETIACalendarControl.DatePicker();
            this.btnShipDateExclusionMessages = new System.Windows.Forms.Button();
            this.panel2.SuspendLayout();
            this.panel4.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
            // 
            // columnHeader2
            // 
            resources.ApplyResources(this.columnHeader2, "columnHeader2");
            // 
            // panel2
            // 
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Controls.Add(this.panel4);
            this.panel2.Controls.Add(this.panel3);
            this.panel2.Name = "panel2";
            // 
            // panel4
            // 
            this.panel4.Controls.Add(this.listLines);
            resources.ApplyResources(this.panel4, "panel4");
            this.panel4.Name = "panel4";
            // 
            // listLines
            // 
            this.listLines.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader4,
            this.colLeadTime});
            resources.ApplyResources(this.listLines, "listLines");
            this.listLines.FullRowSelect = true;
            this.listLines.HideSelection = false;
            this.listLines.Name = "listLines";
            this.listLines.UseCompatibleStateImageBehavior = false;
            this.listLines.View = System.Windows.Forms.View.Details;
            this.listLines.SelectedIndexChanged += new System.EventHandler(this.listLines_SelectedIndexChanged);
            this.listLines.DoubleClick += new System.EventHandler(this.ListLines_DoubleClick);
            // 
            // columnHeader3
            // 
            resources.ApplyResources(this.columnHeader3, "columnHeader3");
            // 
            // columnHeader4
            // 
            resources.ApplyResources(this.columnHeader4, "columnHeader4");
            // 
            // colLeadTime
            // 
            resources.ApplyResources(this.colLeadTime, "colLeadTime");
            // 
            // panel3
            // 
            resources.ApplyResources(this.panel3, "panel3");
            this.panel3.Name = "panel3";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.dtShipDatePicker);
            this.panel1.Controls.Add(this.lblLeadTime);
            this.panel1.Controls.Add(this.btnShipDateExclusionMessages);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // lblLeadTime
            // 
            resources.ApplyResources(this.lblLeadTime, "lblLeadTime");
            this.lblLeadTime.Name = "lblLeadTime";
            // 
            // dtShipDatePicker
            // 
            resources.ApplyResources(this.dtShipDatePicker, "dtShipDatePicker");
            this.dtShipDatePicker.LockExcludedDays = true;
            this.dtShipDatePicker.Name = "dtShipDatePicker";
            this.dtShipDatePicker.Value = new System.DateTime(((long)(0)));
            this.dtShipDatePicker.DateChanged += new System.EventHandler(this.dtShipDatePicker_DateChanged);
            this.dtShipDatePicker.Click += new System.EventHandler(this.OnShipDateClick);
            // 
            // btnShipDateExclusionMessages
            // 
            resources.ApplyResources(this.btnShipDateExclusionMessages, "btnShipDateExclusionMessages");
            this.btnShipDateExclusionMessages.Name = "btnShipDateExclusionMessages";
            this.btnShipDateExclusionMessages.UseVisualStyleBackColor = true;
            this.btnShipDateExclusionMessages.Click += new System.EventHandler(this.btnShipDateExclusionMessages_Click);
            // 
            // baseShipDateControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "baseShipDateControl";
            this.panel2.ResumeLayout(false);
            this.panel4.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Only warns when a selected row still needs its lead time run; it does not block the
        /// click. The DateChanged handler is what skips such rows.
        /// </summary>
        private void OnShipDateClick(object sender, EventArgs e)
        {
            if (listLines.SelectedItems.Count > 0)
            {
                bool bLineNeedsLeadTime = false;

                foreach (ListViewItem oItem in listLines.SelectedItems)
                {
                    if (oItem.SubItems[4].Text == BaseQuoteHeaderResources.Strings.RunLeadTime)
                    {
                        bLineNeedsLeadTime = true;
                        break;
                    }
                }

                if (bLineNeedsLeadTime)
                {
                    MessageBox.Show(this, BaseQuoteHeaderResources.Strings.LeadTimeMustBeRunForShipDateMessage, BaseQuoteHeaderResources.Strings.ShipDateLocked, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }            
        }
        #endregion
        #endregion

        private void btnShipDateExclusionMessages_Click(object sender, EventArgs e)
        {
            // The lead time is gathered for all lines of the quote, not just the selected rows.
            // The dialog also gets the exclusion dates and weekdays from the last restriction run,
            // plus the picker's current value.
            var oLineIDLeadTimeWithLineMasterLeadTimes = new SortedList<int, List<Guid>>();
            if (m_oAppObject.AppConfig.ShipDateRestrictionOnLeadTimes)
            {
                foreach (var oLineItemMaster in oQuote.LineItemMasters)
                {
                    ZALDETIA.CommonLibrary.ShipDateExclusionsStatic.GetLeadTimeDaysToLineItems((CommonLibrary.Quotation.clsLineItemMaster)oLineItemMaster, oLineIDLeadTimeWithLineMasterLeadTimes);
                }
            }

            // The using block disposes the modal form once it closes.
            using (FormShipDateExclusionMessages oForm = new FormShipDateExclusionMessages())
            {
                oForm.Initialize(oQuote, oLineIDLeadTimeWithLineMasterLeadTimes, m_lMasterExclusionDates, dtShipDatePicker.ExcludedDays.ExcludedDaysoftheWeek, m_oAppObject, dtShipDatePicker.Value);
                oForm.ShowDialog();
            }
        }

        public void SetReadOnlyDisplay(bool ReadOnly)
        {
            // Disables the whole control, including the exclusion messages button, unlike
            // SetReadOnly.
            this.Enabled = !ReadOnly;
        }

        #region LineItemTag class
        /// <summary>
        /// a very simple class to store information stored with a Listview item
        /// </summary>
        private class LineItemTag
        {
            /// <summary>
            /// Line ID used to find the line again in the quote through LineItemHelper.
            /// </summary>
            public Guid LineItemID;
            /// <summary>
            /// Production status copied at load time; InProduction rows are refused by every
            /// date-setting path.
            /// </summary>
            public ZALDETIA.CommonLibrary.Quotation.ProductionStatus status;
            /// <summary>
            /// Compared with the shipping branch in SetShipDate when the shipping calendar is in
            /// use.
            /// </summary>
            public Guid ManufacturingBranchID;
        }
        #endregion

    }
}
