/*
 * Explains why a chosen ship date is restricted for a quote, listing the reasons in a grid and the
 * affected line item numbers beside it. The caller constructs the form, calls Initialize with the
 * quote, lead times, exclusion dates and settings, and then shows it. The Load handler marks
 * blocked and out-of-range days on the date picker, creates the grid columns and fills the
 * messages for the current date. Changing the date rebuilds the messages. Changing the grid
 * selection refills the line item list from the selected message's LineItemIDs. The lead-time map,
 * the exclusion lists and the all-line-item list are state shared by these steps.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using DorroTo.ZALDETIACalendarControl;
using TenTec.Windows.iGridLib;

namespace WeltaRia
{
    public class FormShipDateExclusionMessages : Form
    {
        private HelpProvider hpHelpProvider;
        private const String HELP_FILE_NAME = "CenterPoint.chm";
        private const String HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        /// <summary>
        /// The Load handler and LoadMessagesForShipDate use this without a null check, so
        /// Initialize must set it before the form is shown.
        /// </summary>
        private clsQuotation m_oQuote;
        private clsApplicationObject m_oAppObject;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Label lblShipDate;
        private DatePicker dtpShipDate;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.GroupBox grpMessages;
        private System.Windows.Forms.GroupBox grpLineItems;
        private System.Windows.Forms.ListView lvLineItems;
        private iGrid iGridMessages;

        //Holds string representations of line item numbers so that they don't have to be looked up every time the user switches messages
        private Dictionary<Guid, string> m_dcLineItemNumbers = new Dictionary<Guid, string>();

        //Holds the Line Items associated with lead time days
        private SortedList<int, List<Guid>> m_lLeadTimeDaysToLineItems = new SortedList<int, List<Guid>>();
        /// <summary>
        /// Distinct IDs of non-canceled top-level line items plus their child line items.
        /// Initialize builds it, and every message that concerns the whole quote is given it.
        /// </summary>
        private List<Guid> m_AllLineItems = new List<Guid>();
        /// <summary>
        /// Weekdays the client's calendar excludes. They are blocked on the picker, and a chosen
        /// date falling on one raises a client-calendar message.
        /// </summary>
        private List<DayOfWeek> m_lClientExcludedDaysOfWeek = new List<DayOfWeek>();
        /// <summary>
        /// Dates on which no shipping is allowed. The Load handler sorts this list in place, and
        /// because Initialize keeps the caller's reference, the caller's list is sorted too.
        /// </summary>
        private List<DateTime> m_lMasterShippingExclusionDates = new List<DateTime>();

        /// <summary>
        /// The Load handler creates the grid columns under these keys. AddMessageToGrid and the
        /// grouping call then look the columns up by the same keys.
        /// </summary>
        const string MESSAGE_COL_KEY = "MSG_COL";
        const string TYPE_COL_KEY = "TYPE_COL";

        /// <summary>
        /// Starts the picker on today; Initialize then sets the caller's date.
        /// </summary>
        public FormShipDateExclusionMessages()
        {
            InitializeComponent();

            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            this.dtpShipDate.Value = DateTime.Today;
            this.dtpShipDate.EnableTodayButton(true);

            lvLineItems.ListViewItemSorter = new ListViewItemComparer();
        }

        /// <summary>
        /// Keeps references to the caller's lead-time map and master date list, and copies the
        /// weekday list. It then collects line item IDs, dropping duplicates through the Contains
        /// checks. A top-level line item marked canceled is left out, but its child line items are
        /// still added.
        /// </summary>
        public void Initialize(clsQuotation quote, 
            SortedList<int, List<Guid>> leadTimeDaysToLineItems, 
            List<DateTime> masterExclusionDates,
            System.Collections.ArrayList clientExcludedDaysOfWeek, 
            clsApplicationObject appObject,
            DateTime ShipDate)
        {
            m_oQuote = quote;
            m_oAppObject = appObject;
            this.Icon = appObject.AppConfig.ApplicationIconActual;
            m_lLeadTimeDaysToLineItems = leadTimeDaysToLineItems;
            m_lMasterShippingExclusionDates = masterExclusionDates;
            if (clientExcludedDaysOfWeek != null)
            {
                foreach (DayOfWeek o in clientExcludedDaysOfWeek)
                {
                    m_lClientExcludedDaysOfWeek.Add(o);
                }
            }
            this.dtpShipDate.Value = ShipDate;

            if (m_oQuote != null)
            {
                foreach (clsLineItemMaster oLIM in (System.Collections.ArrayList)m_oQuote.LineItemMasters)
                {
                    foreach (clsLineItem oLI in oLIM.LineItems)
                    {
                        if (oLI.Canceled != CanceledStatus.True)
                        {
                            if (!m_AllLineItems.Contains(oLI.LineItemID))
                            {
                                m_AllLineItems.Add(oLI.LineItemID);
                            }
                        }

                        foreach (clsLineItem oInnerLI in oLI.LineItems)
                        {
                            if (!m_AllLineItems.Contains(oInnerLI.LineItemID))
                            {
                                m_AllLineItems.Add(oInnerLI.LineItemID);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Rebuilds the grid for the picker's date and then refreshes the line item list. Messages
        /// stored on the quote for that date come first. Computed ones follow in this order: lead
        /// time, then either the minimum or the maximum range, then master exclusion, then client
        /// weekday.
        /// </summary>
        private void LoadMessagesForShipDate()
        {
            DateTime dtSelectedShipDate = this.dtpShipDate.Value;
            iGridMessages.BeginUpdate();

            //Clear the grid
            iGridMessages.Rows.Clear();

            //If the selected ship date has any messages, add them
            if (m_oQuote.ShipDateExclusions.ContainsKey(dtSelectedShipDate))
            {
                foreach (AShipDateExclusionMessage oMessage in m_oQuote.ShipDateExclusions[dtSelectedShipDate])
                {
                    AddMessageToGrid(oMessage);
                }
            }

            //Determine the user selected ship date's lead time days
            int userSelectedDateLeadTimeDays = dtSelectedShipDate.Subtract(DateTime.Today).Days;
            //Check if lead times should be bumped with excluded dates
            if (m_oAppObject.AppConfig.ShipDateRespectsExcludedDatesWithLeadTimes)
            {
                //Bump the User Selected Date Lead Time Days for all dates in Master Ship Date Exlcusions between today's date and the user selected date (inclusive)
                userSelectedDateLeadTimeDays -= m_lMasterShippingExclusionDates.Count(x => x >= DateTime.Today && x <= dtSelectedShipDate);
            }
            //Look up all line items with lead time days equal to the user selected date's lead time days
            if (m_lLeadTimeDaysToLineItems.ContainsKey(userSelectedDateLeadTimeDays + 1))
            {
                //Add the message to the grid
                PKLeadTimeShipDateExclusionMessage message = new PKLeadTimeShipDateExclusionMessage();
                // The lead-time key looked up is one above the day gap. Example: a date five days
                // from today, with two master exclusion dates in that span and the setting on,
                // gives 5 - 2 = 3, so line items under key 4 are listed.
                message.LineItemIDs = m_lLeadTimeDaysToLineItems[userSelectedDateLeadTimeDays + 1];
                AddMessageToGrid(message);
            }

            //Determine the earliest BusinessDay
            int maxDesiredLeadTime = 0;
            if (m_lLeadTimeDaysToLineItems.Count > 0)
            {
                // SortedList keeps its keys ascending, so the last key is the largest lead time,
                // which is then raised to the configured minimum if it is lower. Example: keys 2
                // and 7 with a minimum of 3 give 7, so any date before today plus 7 raises the
                // minimum-days message.
                maxDesiredLeadTime = m_lLeadTimeDaysToLineItems.Keys[m_lLeadTimeDaysToLineItems.Count - 1];
                if (maxDesiredLeadTime < m_oAppObject.AppConfig.ShipDateRestrictionMinShipDateFromTodayDays)
                {
                    maxDesiredLeadTime = m_oAppObject.AppConfig.ShipDateRestrictionMinShipDateFromTodayDays;
                }
            }
            else
            {
                maxDesiredLeadTime = m_oAppObject.AppConfig.ShipDateRestrictionMinShipDateFromTodayDays;
            }

            // At most one of the minimum and maximum range messages is added, and the minimum is
            // checked first.
            if (dtSelectedShipDate < DateTime.Today.AddDays(maxDesiredLeadTime))
            {
                //Add the message to the grid
                MinDaysFromTodayShipDateExclusionMessage message = new MinDaysFromTodayShipDateExclusionMessage(maxDesiredLeadTime);
                message.LineItemIDs = m_AllLineItems;
                AddMessageToGrid(message);
            }
            else if (dtSelectedShipDate > this.dtpShipDate.ExcludedDays.MaxDate)
            {
                //Add the message to the grid
                MaxDaysFromTodayShipDateExclusionMessage message = new MaxDaysFromTodayShipDateExclusionMessage(m_oAppObject.AppConfig.ShipDateRestrictionMaxShipDateFromTodayDays);
                // MaxDate is set by the Load handler from the configured maximum days, so this
                // check relies on Load having run first.
                message.LineItemIDs = m_AllLineItems;
                AddMessageToGrid(message);
            }

            if (m_lMasterShippingExclusionDates.Contains(dtSelectedShipDate))
            {
                //Add the message to the grid
                MasterShipDateExclusionMessage message = new MasterShipDateExclusionMessage();
                // The master-exclusion and client-weekday messages can both appear alongside a
                // range message.
                message.LineItemIDs = m_AllLineItems;
                AddMessageToGrid(message);
            }

            if (m_lClientExcludedDaysOfWeek.Contains(dtSelectedShipDate.DayOfWeek))
            {
                //Add the message to the grid
                ClientShipCalendarShipDateExclusionMessage message = new ClientShipCalendarShipDateExclusionMessage();
                message.LineItemIDs = m_AllLineItems;
                AddMessageToGrid(message);
            }

            //Group messages by type
            iGridMessages.GroupObject.Clear();
            // Grouping is redone on every rebuild because the rows were cleared above. It must
            // come after all the rows are added.
            iGridMessages.GroupObject.Add(TYPE_COL_KEY);
            iGridMessages.Group();
            iGridMessages.EndUpdate();

            //Load the line items for the current selection
            LoadLineItems();
        }

        /// <summary>
        /// The row's Tag keeps the message so that LoadLineItems can read its LineItemIDs when the
        /// row is selected.
        /// </summary>
        void AddMessageToGrid(AShipDateExclusionMessage message)
        {
            iGRow oRow = this.iGridMessages.Rows.Add();
            oRow.Cells[MESSAGE_COL_KEY].Value = message.GetMessage();
            oRow.Cells[TYPE_COL_KEY].Value = ShipDateExclusionsStatic.GetShipDateExclusionTypeDisplayString(message.Type);
            oRow.Tag = message;
        }

        /// <summary>
        /// Uses the row of the first selected cell. With nothing selected, or a message without
        /// IDs, the list stays empty. IDs with no line number found come back as an empty string
        /// and are skipped.
        /// </summary>
        private void LoadLineItems()
        {
            lvLineItems.BeginUpdate();
            lvLineItems.Clear();
            if (this.iGridMessages.SelectedCells != null && this.iGridMessages.SelectedCells.Count > 0)
            {
                AShipDateExclusionMessage oSelectedMessage = (AShipDateExclusionMessage)iGridMessages.SelectedCells[0].Row.Tag;
                if (oSelectedMessage != null && oSelectedMessage.LineItemIDs != null)
                {
                    foreach (Guid g in oSelectedMessage.LineItemIDs)
                    {
                        string sLineNumber = GetLineNumber(g);
                        if (sLineNumber != string.Empty)
                        {
                            this.lvLineItems.Items.Add(sLineNumber);
                        }
                    }
                    this.lvLineItems.Sort();
                }
            }
            lvLineItems.EndUpdate();
        }

        private string GetLineNumber(Guid lineItemID)
        {
            string sLineItemNumber = string.Empty;
            if (!m_dcLineItemNumbers.ContainsKey(lineItemID))
            {
                foreach (clsLineItemMaster oLIM in (System.Collections.ArrayList)m_oQuote.LineItemMasters)
                {
                    clsLineItem oLI = oLIM.GetLineItem(lineItemID);
                    if (oLI != null)
                    {
                        sLineItemNumber = oLIM.NumberForDisplay.ToString() + " - " + oLI.Number.ToString();
                        m_dcLineItemNumbers.Add(lineItemID, sLineItemNumber);
                        break;
                    }
                }
            }
            else
            {
                sLineItemNumber = m_dcLineItemNumbers[lineItemID];
            }

            return sLineItemNumber;
        }

        /// <summary>
        /// A stored exclusion date is blocked outright if any of its messages has a type other than
        /// LeadTimeBranchMfgDaysRegion. A date with only that type is blocked only when the quote
        /// has a shipping branch and a message lists a line item manufactured in that branch.
        /// bFoundLead ends the scan once the date is added.
        /// </summary>
        private void FormShipDateExclusionMessages_Load(object sender, EventArgs e)
        {
            //Determine the special exclude days that correspond to only de facto excluded dates
            foreach (KeyValuePair<DateTime, ShipDateExclusionMessageList> kvp in m_oQuote.ShipDateExclusions)
            {
                if (kvp.Value.Where(x => x.Type != ShipDateExclusionTypes.LeadTimeBranchMfgDaysRegion).Any())
                {
                    this.dtpShipDate.ExcludedDays.ExcludedDayList.Add(kvp.Key);
                    continue;
                }
                //Look for any PKLeadTimeManufacturingInShippingBranchMessages
                if (m_oQuote.ShippingBranchID != Guid.Empty)
                {
                    bool bFoundLead = false;//Using this bool to break from the outter loop
                    foreach (AShipDateExclusionMessage oGridMessage in kvp.Value)
                    {
                        foreach (clsLineItemMaster oILM in m_oQuote.LineItemMasters)
                        {
                            if (oILM.GetAllLineItems().Where(x => x.ManufacturingBranchID == m_oQuote.ShippingBranchID && oGridMessage.LineItemIDs.Contains(x.LineItemID)).Any())
                            {
                                this.dtpShipDate.ExcludedDays.ExcludedDayList.Add(kvp.Key);
                                bFoundLead = true;
                                break;
                            }
                        }
                        //terminate the foreach loop over messages if desired
                        if (bFoundLead)
                        {
                            break;
                        }
                    }
                }
            }
            
            foreach (DateTime mshipdate in m_lMasterShippingExclusionDates)
            {
                this.dtpShipDate.ExcludedDays.ExcludedDayList.Add(mshipdate);
            }

            this.dtpShipDate.ExcludedDays.ExcludedDaysoftheWeek.AddRange(m_lClientExcludedDaysOfWeek);

            // The range limits are day offsets from today taken from configuration; the minimum
            // may be pushed later below.
            this.dtpShipDate.ExcludedDays.MinDate = System.DateTime.Today.AddDays(m_oAppObject.AppConfig.ShipDateRestrictionMinShipDateFromTodayDays);
            this.dtpShipDate.ExcludedDays.MaxDate = System.DateTime.Today.AddDays(m_oAppObject.AppConfig.ShipDateRestrictionMaxShipDateFromTodayDays);

            //Bump the minimum ship date to be the appropriate lead time days from today
            if (m_lLeadTimeDaysToLineItems.Count > 0)
            {
                // The largest lead time, which is the last key of the ascending SortedList.
                int iLeadTimeDays = m_lLeadTimeDaysToLineItems.Keys[m_lLeadTimeDaysToLineItems.Count - 1];
                DateTime bLeadTimeDate = System.DateTime.Today;
                //Take the max PK Lead Time, bump it based on excluded Lead Time Days if applicable, and then use the resulting date to determine how much to bump the min
                if (m_oAppObject.AppConfig.ShipDateRespectsExcludedDatesWithLeadTimes && iLeadTimeDays > 0)
                {
                    m_lMasterShippingExclusionDates.Sort(); //ensure binary search works correctly
                    //Loop over all BusinessDays from today to max selectable SHip Date
                    while (bLeadTimeDate < this.dtpShipDate.ExcludedDays.MaxDate && iLeadTimeDays > 0)
                    {
                        //Check if the BusinessDay is an excluded ship date
                        if (m_lMasterShippingExclusionDates.BinarySearch(bLeadTimeDate) < 0)
                        {
                            // Only days that are not master exclusion dates use up lead time, and
                            // the walk stops at MaxDate. Example: with a lead of 3 and T+1
                            // excluded, T, T+2 and T+3 count, so the date ends at T+4.
                            iLeadTimeDays--;
                        }

                        bLeadTimeDate = bLeadTimeDate.AddDays(1);
                    }
                }
                else
                {
                    // Without the setting, or with a lead of zero or less, the date is simply
                    // today plus the lead days.
                    bLeadTimeDate = bLeadTimeDate.AddDays(iLeadTimeDays);
                }
                // The minimum is only ever raised, never set below the configured one.
                if (bLeadTimeDate > this.dtpShipDate.ExcludedDays.MinDate)
                {
                    this.dtpShipDate.ExcludedDays.MinDate = bLeadTimeDate;
                }
            }

            // The columns must exist before LoadMessagesForShipDate writes cells by key.
            iGridMessages.BeginUpdate();
            //Create columns in the grid
            iGridMessages.Cols.Add(MESSAGE_COL_KEY, "Message", 525);
            iGridMessages.Cols.Add(TYPE_COL_KEY, "Type", 150);

            iGridMessages.EndUpdate();
            
            LoadMessagesForShipDate();
        }

        private void dtShipDate_DateChanged(object sender, EventArgs e)
        {
            // Every date change rebuilds both the message grid and the line item list.
            LoadMessagesForShipDate();
        }

        private void iGridMessages_SelectionChanged(object sender, EventArgs e)
        {
            // Keeps the line item list in step with the selected message.
            LoadLineItems();
        }

        #region Windows Form Designer generated code
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The Close button carries DialogResult.Cancel and is the form's CancelButton, so pressing
        /// Escape also closes the dialog.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormShipDateExclusionMessages));
            this.panel1 = new System.Windows.Forms.Panel();
            this.btnClose = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            this.dtpShipDate = new DorroTo.ZALDETIACalendarControl.DatePicker();
            this.lblShipDate = new System.Windows.Forms.Label();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.grpMessages = new System.Windows.Forms.GroupBox();
            this.iGridMessages = new TenTec.Windows.iGridLib.iGrid();
            this.grpLineItems = new System.Windows.Forms.GroupBox();
            this.lvLineItems = new System.Windows.Forms.ListView();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.grpMessages.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.iGridMessages)).BeginInit();
            this.grpLineItems.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.btnClose);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.dtpShipDate);
            this.panel2.Controls.Add(this.lblShipDate);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // dtpShipDate
            // 
            resources.ApplyResources(this.dtpShipDate, "dtpShipDate");
            this.dtpShipDate.LockExcludedDays = false;
            this.dtpShipDate.Name = "dtpShipDate";
            this.dtpShipDate.Value = new System.DateTime(2011, 4, 26, 0, 0, 0, 0);
            this.dtpShipDate.DateChanged += new System.EventHandler(this.dtShipDate_DateChanged);
            // 
            // lblShipDate
            // 
            resources.ApplyResources(this.lblShipDate, "lblShipDate");
            this.lblShipDate.Name = "lblShipDate";
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.grpMessages);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.grpLineItems);
            // 
            // grpMessages
            // 
            this.grpMessages.Controls.Add(this.iGridMessages);
            resources.ApplyResources(this.grpMessages, "grpMessages");
            this.grpMessages.Name = "grpMessages";
            this.grpMessages.TabStop = false;
            // 
            // iGridMessages
            // 
            resources.ApplyResources(this.iGridMessages, "iGridMessages");
            this.iGridMessages.Name = "iGridMessages";
            this.iGridMessages.ReadOnly = true;
            this.iGridMessages.SingleClickEdit = true;
            this.iGridMessages.SelectionChanged += new System.EventHandler(this.iGridMessages_SelectionChanged);
            // 
            // grpLineItems
            // 
            this.grpLineItems.Controls.Add(this.lvLineItems);
            resources.ApplyResources(this.grpLineItems, "grpLineItems");
            this.grpLineItems.Name = "grpLineItems";
            this.grpLineItems.TabStop = false;
            // 
            // lvLineItems
            // 
            resources.ApplyResources(this.lvLineItems, "lvLineItems");
            this.lvLineItems.FullRowSelect = true;
            this.lvLineItems.Name = "lvLineItems";
            this.lvLineItems.UseCompatibleStateImageBehavior = false;
            this.lvLineItems.View = System.Windows.Forms.View.List;
            // 
            // FormShipDateExclusionMessages
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.Controls.Add(this.splitContainer1);
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormShipDateExclusionMessages";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.FormShipDateExclusionMessages_Load);
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.grpMessages.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.iGridMessages)).EndInit();
            this.grpLineItems.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        #endregion
    }
}
